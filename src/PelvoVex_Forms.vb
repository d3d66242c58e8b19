Imports System.IO
Public Class PelvoVex_Forms

    ''' <summary>
    ''' Backing field for GlobalError; the shown code only stores and returns it through the
    ''' property.
    ''' </summary>
    Dim _GlobalError As Object = Nothing
    Dim _PrubehPopis As String
    Public Property GlobalError() As Object
        Get
            Return _GlobalError
        End Get
        Set(ByVal value As Object)
            _GlobalError = value
        End Set
    End Property


    Public Property PrubehPopis() As String
        Get
            Return _PrubehPopis
        End Get
        Set(ByVal value As String)
            _PrubehPopis = value
        End Set
    End Property

    ''' <summary>
    ''' Runs on every keystroke, so it acts only once the typed text hashes to the stored digest;
    ''' any other text does nothing and the box keeps waiting. On a match it lets the user pick a
    ''' form folder or create a new form, then opens frmFenraVik with switches built from that
    ''' choice.
    ''' </summary>
    Private Sub txtPassword_TextChanged(sender As Object, e As EventArgs) Handles txtPassword.TextChanged
        ' Expected MD5 digest as lowercase hex; VerifyMd5Hash compares it without regard to case.
        Dim hash As String = "15345055e841c4de248adc6ed9ecf647"

        ' Create a new instance of the MD5 object.
        Using md5Hash = System.Security.Cryptography.MD5.Create
            ' sender is read late-bound as Object, so its text property is resolved at run time.
            If VerifyMd5Hash(md5Hash, sender.text, hash) Then
                Dim l_PelvoVex_Form As New frmFenraVik
                ' Preselects the forms folder beside the application-data folder, which is the
                ' same root that Load creates and CheckNewFormOld fills.
                getDir.SelectedPath = Path.GetDirectoryName(Application.CommonAppDataPath) + "\forms"
                getDir.RootFolder = Environment.SpecialFolder.CommonApplicationData
                getDir.Description = "Vyberte adresář formuláře"
                getDir.ShowNewFolderButton = False

                If getDir.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim m_File As String
                    m_File = getDir.SelectedPath
                    ' A folder holding an XML named after itself, such as forms\ABC\ABC.xml, is
                    ' opened through that XML alone; otherwise each .pdt file in the folder is
                    ' passed.
                    If File.Exists(m_File + "\" + Path.GetFileName(m_File) + ".xml") Then
                        l_PelvoVex_Form.CmdLines = New String() {"/Edit", "Formulář", Path.GetFileName(m_File) + ".xml"}
                    Else
                        Dim l_files = Directory.GetFiles(m_File, "*.pdt")
                        ' The array has two slots for the switches plus one per .pdt file, so
                        ' three files give indices 0 to 4; with no .pdt files only the two
                        ' switches are passed.
                        Dim l_CmdLines(0 To l_files.Length + 1) As String
                        l_CmdLines(0) = "/Edit"
                        l_CmdLines(1) = "Formulář"
                        For m = 0 To l_files.GetUpperBound(0)
                            l_CmdLines(2 + m) = Path.GetFileName(l_files(m))
                        Next
                        l_PelvoVex_Form.CmdLines = l_CmdLines
                    End If
                Else
                    ' Cancelling the folder dialog leads to the new-form offer; answering No
                    ' closes this launcher.
                    If MessageBox.Show("Vytvořit nový formulář ?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        Me.Close()
                        Exit Sub
                    End If
                    Dim l_NewForms As New frmNewForms
                    Me.Hide()
                    l_NewForms.ShowDialog()
                    ' An empty name means the new-form dialog produced nothing, which is treated
                    ' like a cancel.
                    If l_NewForms.NewFormName = "" Then
                        Me.Close()
                        Exit Sub
                    End If
                    l_PelvoVex_Form.CmdLines = New String() {"/Edit", "Formulář", Path.GetFileName(l_NewForms.NewFormName) + ".xml"}
                End If
                ' The editor is shown modally, so this form closes only after the editor returns,
                ' and that close runs the installer check in FormClosed.
                Me.Hide()
                l_PelvoVex_Form.ShowDialog()
                Me.Close()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Asks the FTP server for the file's last-modified time with MDTM. Any failure, such as no
    ''' connection, a missing file or a refused login, is swallowed and leaves the default Date,
    ''' which CheckNewFormOld reads as "not available over FTP".
    ''' </summary>
    Private Function FTPCheckFile(p_SubDir As String, p_FileName As String) As Date
        Dim ftpRequest As System.Net.FtpWebRequest
        Dim ret As Date = Nothing
        ' Ensures exactly one slash between folder and file, so "Formulare" becomes "Formulare/".
        If Not p_SubDir.EndsWith("/") Then p_SubDir &= "/"
        ftpRequest = DirectCast(System.Net.WebRequest.Create("ftp://www.formsvendor.example/www/download/" & p_SubDir & Path.GetFileName(p_FileName)), System.Net.FtpWebRequest)
        ' Change this to the address of the FTP site 
        ' you are polling 
        ftpRequest.Method = "MDTM"
        ftpRequest.UseBinary = True
        ftpRequest.KeepAlive = True
        ftpRequest.UsePassive = True
        ' Clearing the proxy sends the request straight to the server instead of through the
        ' system default proxy.
        ftpRequest.Proxy = Nothing
        ' The security information is provided here.
        ftpRequest.Credentials = New System.Net.NetworkCredential("YOUR_FTP_USER", "YOUR_FTP_PASSWORD")

        Try

            Dim FTPresponse As System.Net.FtpWebResponse
            FTPresponse = DirectCast(ftpRequest.GetResponse(), System.Net.FtpWebResponse)
            ret = FTPresponse.LastModified
            FTPresponse.Close()

        Catch ex As Exception
        End Try

        ftpRequest = Nothing
        Return ret
    End Function

    ''' <summary>
    ''' Hashes the UTF-8 bytes of the input and writes each byte as two hex digits, so an MD5 digest
    ''' always gives 32 characters.
    ''' </summary>
    Private Function GetMd5Hash(md5Hash As System.Security.Cryptography.MD5, input As String) As String

        ' Convert the input string to a byte array and compute the hash.
        Dim data As Byte() = md5Hash.ComputeHash(System.Text.Encoding.UTF8.GetBytes(input))
        Dim i As Integer

        ' Create a new Stringbuilder to collect the bytes
        ' and create a string.
        Dim sBuilder As New System.Text.StringBuilder()

        ' Loop through each byte of the hashed data 
        ' and format each one as a hexadecimal string.
        For i = 0 To data.Length - 1
            ' "x2" pads each byte to two lowercase digits, so byte 5 becomes "05" and the string
            ' length stays fixed.
            sBuilder.Append(data(i).ToString("x2"))
        Next i

        ' Return the hexadecimal string.
        Return sBuilder.ToString()

    End Function 'GetMd5Hash

    ' Verify a hash against a string.
    Private Function VerifyMd5Hash(md5Hash As System.Security.Cryptography.MD5, input As String, hash As String) As Boolean
        ' Hash the input.
        Dim hashOfInput As String = GetMd5Hash(md5Hash, input)

        ' Create a StringComparer an compare the hashes.
        Dim comparer As StringComparer = StringComparer.OrdinalIgnoreCase



        ' Ordinal, case-insensitive comparison lets an uppercase stored digest still match.
        If 0 = comparer.Compare(hashOfInput, hash) Then
            Return True
        Else
            Return False
        End If

    End Function 'VerifyMd5Hash

    ''' <summary>
    ''' Downloads INSTALL.XML and compares its Version attribute with the running version. When it
    ''' is newer, the package is downloaded and extracted, the installer is staged in the program
    ''' folder with the other files in its install subfolder, an update notice is posted, and the
    ''' process ends. Any exception is shown as a message and startup continues.
    ''' </summary>
    Private Sub CheckForUpdate(Optional p_Silent As Boolean = True)
        If My.Computer.Network.IsAvailable Then
            Dim l_ProgVer As String()
            Dim l_WEB As New System.Net.WebClient, l_Ser As New System.Xml.XmlDocument
            Try
                l_WEB.DownloadFile("http://" + My.Settings.cDownloadUrl + Application.ProductName + "\INSTALL.XML", CESTY.Temp & "Install.xml")
                l_Ser.Load(CESTY.Temp & "INSTALL.XML")
                ' Both version strings must have at least four dot-separated parts; fewer raise an
                ' index error that the outer Catch reports.
                l_ProgVer = l_Ser.SelectSingleNode("Instalation").Attributes("Version").Value.Split(New String() {"."}, StringSplitOptions.None)
                Dim l_ProgLokVer As String() = Application.ProductVersion.Split(New String() {"."}, StringSplitOptions.None)
                If Val(l_ProgLokVer(0)) < Val(l_ProgVer(0)) OrElse
                   Val(l_ProgLokVer(0)) = Val(l_ProgVer(0)) AndAlso
                   Val(l_ProgLokVer(1)) < Val(l_ProgVer(1)) OrElse
                   Val(l_ProgLokVer(0)) = Val(l_ProgVer(0)) AndAlso
                    Val(l_ProgLokVer(1)) = Val(l_ProgVer(1)) AndAlso
                    Val(l_ProgLokVer(2)) < Val(l_ProgVer(2)) OrElse
                   Val(l_ProgLokVer(0)) = Val(l_ProgVer(0)) AndAlso
                   Val(l_ProgLokVer(1)) = Val(l_ProgVer(1)) AndAlso
                   Val(l_ProgLokVer(2)) = Val(l_ProgVer(2)) AndAlso
                   Val(l_ProgLokVer(3)) < Val(l_ProgVer(3)) Then
                    DownFile(l_WEB, "http://" + My.Settings.cDownloadUrl + Application.ProductName + "\__INSTALL.ZIP", CESTY.Temp & "\__INSTALL.ZIP", "Stahuji novou verzi programu")
                    Dim _fastzip As New ICSharpCode.SharpZipLib.Zip.FastZip
                    ' The package is unpacked into the INSTALL folder under the temp path before
                    ' being copied out.
                    _fastzip.ExtractZip(CESTY.Temp & "__INSTALL.ZIP", CESTY.Temp & "INSTALL", "")
                    _fastzip = Nothing
                    File.Delete(CESTY.Temp & "__INSTALL.ZIP")
                    If Not Directory.Exists(CESTY.AppPath & "\install") Then
                        Directory.CreateDirectory(CESTY.AppPath & "\install")
                    End If
                    ' The installer goes to the program folder root because FormClosed and
                    ' Timer1_Tick look for it there; all other files go to the install subfolder,
                    ' overwriting older copies.
                    File.Copy(CESTY.Temp & "INSTALL\PelvoVexInstall.Exe", CESTY.AppPath & "\PelvoVexInstall.exe", True)
                    For Each _file In Directory.EnumerateFiles(CESTY.Temp & "INSTALL\")
                        If Not Path.GetFileName(_file).ToUpper = "PELVOVEXINSTALL.EXE" Then
                            File.Copy(_file, CESTY.AppPath & "\install\" & Path.GetFileName(_file), True)
                        End If
                    Next
                    ' Install.XML in the program folder, together with the installer, is the
                    ' signal FormClosed uses to launch the installer.
                    File.Copy(CESTY.Temp & "Install.xml", CESTY.AppPath & "\Install.XML", True)
                    ' The serial number and version are URL-encoded into the query string; a
                    ' WebException is ignored so that a failed notice does not stop the update.
                    Dim _STring As String = "acti=upd&guid=" & System.Web.HttpUtility.UrlEncode(My.Settings.cSerialNumber) &
                       "&vers=" & System.Web.HttpUtility.UrlEncode(Application.ProductVersion)
                    Using WC As New System.Net.WebClient()
                        WC.Headers.Add("Content-Type", "multipart/form-data")
                        Try
                            WC.UploadString("http://www.formsvendor.example/vb_prg.php?" & _STring, "POST", "")
                        Catch ex As System.Net.WebException
                        End Try
                    End Using

                    ' Close raises FormClosed, which starts the staged installer, and End then
                    ' terminates the process.
                    Me.Close()
                    End
                End If
            Catch ex As Exception
                ' Any failure during the check is only reported, and startup goes on with the
                ' current version.
                MessageBox.Show("Chyba při kontrole nové verze programu!" + Environment.NewLine +
                                ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If
    End Sub


    Private Sub PelvoVex_Forms_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Starts the installer with three comma-separated arguments: this executable's path,
        ' "Install.XML" and the original command line.
        If File.Exists(CESTY.AppPath & "\PelvoVexInstall.exe") AndAlso File.Exists(CESTY.AppPath & "Install.XML") Then
            Dim _process = Process.GetCurrentProcess()
            Process.Start(CESTY.AppPath & "\PelvoVexInstall.exe", _process.MainModule.FileName & ",Install.XML," & Command())
        End If
    End Sub

    ''' <summary>
    ''' Command-line arguments split in Load and read by Timer1_Tick to decide between password
    ''' entry and opening a form directly.
    ''' </summary>
    Protected g_CmdLines As String()
    ''' <summary>
    ''' Form folder name derived by CheckNewFormOld from the requested file name.
    ''' </summary>
    Public g_Folder As String

    Private Sub PelvoVex_Forms_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Tabs are turned into commas so both work as separators; an empty command line yields a
        ' single empty element, which Timer1_Tick treats as "no arguments".
        g_CmdLines = Command.Replace(vbTab, ",").Split(",")
        Me.Label1.Text = My.Application.Info.Title
        Me.Label2.Text = Application.ProductVersion
        ' The parent of CommonAppDataPath plus "forms" is the same folder that other methods reach
        ' through Path.GetDirectoryName(Application.CommonAppDataPath).
        If Not Directory.Exists(Application.CommonAppDataPath & "\..\forms") Then Directory.CreateDirectory(Application.CommonAppDataPath & "\..\forms")
        ' The update check and form opening are deferred to the timer so the window is shown
        ' first.
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Stopping the timer makes the tick run only once.
        Timer1.Stop()
        Timer1.Enabled = False
        lblPopis.Text = "Kontroluji verzi programu"
        ' Repaints the label before the blocking update check starts.
        Application.DoEvents()

        CheckForUpdate(True)

        If File.Exists(CESTY.AppPath & "\PelvoVexInstall.exe") Then
            ' With Install.XML also present, the command line is saved to settings and the form
            ' closes, so FormClosed can start the installer.
            If Not File.Exists(CESTY.AppPath & "Install.XML") Then
            Else
                My.Settings.cCommandLine = Command()
                My.Settings.Save()
                Me.Close()
            End If

            ' Waits up to 30 seconds for the installer to end and let its file go.
            Dim l_Konec As Date = Now.AddSeconds(30)
            While File.Exists(CESTY.AppPath & "PelvoVexInstall.exe") AndAlso Now < l_Konec
                Try
                    File.Delete(CESTY.AppPath & "PelvoVexInstall.exe")
                Catch ex As Exception
                    Threading.Thread.Sleep(100)
                End Try
            End While
        End If

        ' No arguments show the password entry; otherwise the named form is checked and opened
        ' directly.
        If g_CmdLines.Length = 0 OrElse
           (g_CmdLines.Length = 1 And
            g_CmdLines(0) = "") Then
            lblPassword.Visible = True
            txtPassword.Visible = True
            btnAbort.Visible = True
            lblPopis.Visible = False
        Else
            lblPopis.Text = "Ověřuji verzi formuláře"
            Application.DoEvents()
            ' Chooses the file argument: a single argument is used as it stands, "/Edit" takes the
            ' third element, and anything else takes the second; "/Edit,Formulář,ABC1.pdt" gives
            ' "ABC1.pdt".
            If Not CheckNewFormOld(g_CmdLines(IIf(g_CmdLines.Length = 1, 0, IIf(g_CmdLines(0) = "/Edit", 2, 1)))) Then
                MessageBox.Show("Neexistuje formulář!", Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Close()
            Else
                Dim l_PelvoVex_Form As New frmFenraVik
                l_PelvoVex_Form.CmdLines = g_CmdLines
                Me.Hide()
                l_PelvoVex_Form.ShowDialog()
                Close()
            End If
        End If
        TopMost = False
    End Sub

    ''' <summary>
    ''' Brings the local copy of a form up to date from one source and returns whether the tested
    ''' file exists. The FTP zip is used when MDTM succeeds and the server copy is newer; the web
    ''' file list is used when MDTM fails and the form is missing or older; offline, a matching
    ''' folder on a removable drive is used. In the zip case the return value tests the zip, not the
    ''' requested file.
    ''' </summary>
    Private Function CheckNewFormOld(p_FileName As String) As Boolean
        Dim l_Move As DownloadAction = DownloadAction.Nic
        Dim l_DiskFolder As String = Nothing
        g_Folder = Path.GetFileNameWithoutExtension(p_FileName)
        ' For non-XML names a trailing character above "9" is dropped, so "ABC1a.pdt" maps to
        ' folder "ABC1" while "ABC1.pdt" stays "ABC1".
        If g_Folder.Substring(g_Folder.Length - 1) > "9" And
            Not Path.GetExtension(p_FileName).ToUpper = ".XML" Then
            g_Folder = g_Folder.Substring(0, g_Folder.Length - 1)
        End If

        If Not Directory.Exists(Path.GetDirectoryName(Application.CommonAppDataPath) + "\forms\" + g_Folder) Then
            Directory.CreateDirectory(Path.GetDirectoryName(Application.CommonAppDataPath) + "\forms\" + g_Folder)
        End If

        Dim l_Form As FileInfo = New FileInfo(Path.GetDirectoryName(Application.CommonAppDataPath) + "\forms\" + g_Folder + "\" + p_FileName)


        If My.Computer.Network.IsAvailable Then
            Dim l_CasFTP = FTPCheckFile("Formulare", g_Folder + ".ZIP")
            ' A default date means the MDTM query failed, so the web service is asked instead.
            If l_CasFTP = Nothing Then
                Dim l_WEB As New System.Net.WebClient
                Try
                    Dim l_Return = l_WEB.DownloadData("http://www.formsvendor.example/php/chkformsnew.php?form=" + g_Folder)
                    Dim l_Val As String = System.Text.Encoding.UTF8.GetString(l_Return)
                    Dim l_Pole As String() = l_Val.Split("|")
                    If Not l_Form.Exists Then
                        l_Move = DownloadAction.StahnoutFTP
                        Exit Try
                    End If
                    ' Both values are fixed-width yyyyMMddHHmmss strings, so comparing them as
                    ' strings orders them by time; DownFile stamps creation time to now, so a
                    ' fresh download counts as current.
                    If l_Form.CreationTime.ToString("yyyyMMddHHmmss") < l_Pole(1) Then
                        l_Move = DownloadAction.StahnoutFTP
                    End If
                Catch ex As Exception
                End Try
            Else
                l_Form = New FileInfo(Path.GetDirectoryName(Application.CommonAppDataPath) + "\forms\" + g_Folder + "\" + g_Folder + ".ZIP")
                ' A missing local zip reports the earliest file time, so it is always seen as
                ' older and downloaded.
                If l_Form.LastWriteTime < l_CasFTP Then
                    l_Move = DownloadAction.StahnoutZIP
                End If
            End If
        Else
            ' Checks every ready CD or removable drive for a root folder named after the form; the
            ' last match found wins.
            For Each l_Drive As DriveInfo In DriveInfo.GetDrives()
                If (l_Drive.DriveType = DriveType.CDRom Or l_Drive.DriveType = DriveType.Removable) AndAlso
                   l_Drive.IsReady AndAlso
                   Directory.Exists(l_Drive.Name + g_Folder) Then
                    l_DiskFolder = l_Drive.Name
                    l_Move = DownloadAction.StahnoutDisk
                End If
            Next
        End If

        If l_Move = DownloadAction.StahnoutFTP Then
            Dim l_WEB As New System.Net.WebClient
            Try
                Dim l_Return = l_WEB.DownloadData("http://www.formsvendor.example/php/getforms.php?form=" + g_Folder)
                Dim l_Val As String = System.Text.Encoding.UTF8.GetString(l_Return)
                Dim l_Pole As String() = l_Val.Split("|")
                ' The reply is read as name|value pairs, so only even indices hold names:
                ' "a.pdt|x|b.jpg|y" has UBound 3 and visits i = 0 and 2. Only .jpg and .pdt files
                ' are fetched.
                For i As Integer = 0 To UBound(l_Pole) - 1 Step 2
                    If l_Pole(i).ToLower.EndsWith(".jpg") Or
                        l_Pole(i).ToLower.EndsWith(".pdt") Then
                        DownFile(l_WEB, "http://www.formsvendor.example/download/Formulare/" + g_Folder + "/" + l_Pole(i), Path.GetDirectoryName(Application.CommonAppDataPath) + "\forms\" + g_Folder + "\" + l_Pole(i), "Stahuji " + l_Pole(i))
                    End If
                Next
            Catch ex As Exception
            End Try
            ' A fresh FileInfo makes Exists reflect the files just downloaded.
            l_Form = New FileInfo(Path.GetDirectoryName(Application.CommonAppDataPath) + "\forms\" + g_Folder + "\" + p_FileName)
        ElseIf l_Move = DownloadAction.StahnoutZIP Then
            Dim l_WEB As New System.Net.WebClient
            Try
                DownFile(l_WEB, "http://www.formsvendor.example/download/Formulare/" + g_Folder + ".ZIP", Path.GetDirectoryName(Application.CommonAppDataPath) + "\forms\" + g_Folder + "\" + g_Folder + ".ZIP", "Stahuji formulář " + g_Folder)
                Dim _fastzip As New ICSharpCode.SharpZipLib.Zip.FastZip
                _fastzip.ExtractZip(Path.GetDirectoryName(Application.CommonAppDataPath) + "\forms\" + g_Folder + "\" + g_Folder + ".ZIP", Path.GetDirectoryName(Application.CommonAppDataPath) + "\forms\" + g_Folder + "\", "")
                ' Extracted files with extensions starting ".xml_" are renamed to .XML, replacing
                ' any existing copy; "ABC.xml_" becomes "ABC.XML".
                Dim _FileList = Directory.GetFiles(Path.GetDirectoryName(Application.CommonAppDataPath) + "\forms\" + g_Folder + "\", "*.xml_*")
                For i = 0 To _FileList.GetUpperBound(0)
                    If File.Exists(Path.ChangeExtension(_FileList(i), ".XML")) Then
                        File.Delete(Path.ChangeExtension(_FileList(i), ".XML"))
                    End If
                    My.Computer.FileSystem.RenameFile(_FileList(i), Path.GetFileNameWithoutExtension(_FileList(i)) + ".XML")
                Next
            Catch ex As Exception
            End Try
            l_Form = New FileInfo(Path.GetDirectoryName(Application.CommonAppDataPath) + "\forms\" + g_Folder + "\" + g_Folder + ".ZIP")
        ElseIf l_Move = DownloadAction.StahnoutDisk Then
            ' Copies the disk folder over the local one; l_Form is left unchanged, so the return
            ' value tests the requested file.
            For Each _files In Directory.EnumerateFiles(l_DiskFolder & g_Folder)
                File.Copy(_files, Path.GetDirectoryName(Application.CommonAppDataPath) + "\forms\" + g_Folder + "\" + Path.GetFileName(_files), True)
            Next
        End If

        Return l_Form.Exists

    End Function

    ''' <summary>
    ''' Streams the URL to the local file in 4 KB blocks, growing the progress bar by the fraction
    ''' of Content-Length received, and finally stamps the file's creation time to now for
    ''' CheckNewFormOld's comparison.
    ''' </summary>
    Private Sub DownFile(p_WEB As System.Net.WebClient,
                         p_URL As String,
                         p_Local As String,
                         p_Text As String)
        Dim l_Stream As IO.Stream
        Dim l_Local As IO.Stream
        l_Stream = p_WEB.OpenRead(p_URL)
        If IO.File.Exists(p_Local) Then IO.File.Delete(p_Local)
        l_Local = IO.File.Create(p_Local)
        Dim l_Head As Net.WebHeaderCollection = p_WEB.ResponseHeaders
        ' A missing header converts to 0, which turns off progress scaling below.
        Dim l_Celkem As Long = l_Head.Get("Content-length")
        Dim l_Buffer(4095) As Byte
        Dim l_Nacteno As Long = 0
        lblPopis.Text = p_Text
        MyProgress.Visible = True
        MyProgressMaster.Visible = True
        Do
            Dim l_AktBytes As Integer = l_Stream.Read(l_Buffer, 0, l_Buffer.Length)
            If l_AktBytes = 0 Then
                Exit Do
            End If
            l_Nacteno = l_Nacteno + l_AktBytes
            If l_Celkem > 0 Then
                ' Scales the inner bar to the outer width minus 3; with an outer width of 203 and
                ' half the bytes read, it becomes 100 pixels wide.
                MyProgress.Width = (MyProgressMaster.Width - 3) * l_Nacteno / l_Celkem
            End If
            ' Keeps the window repainting during the download loop.
            Application.DoEvents()
            l_Local.Write(l_Buffer, 0, l_AktBytes)
        Loop

        MyProgress.Visible = False
        MyProgressMaster.Visible = False
        l_Local.Close()
        IO.File.SetCreationTime(p_Local, Now)
        l_Stream.Close()
    End Sub

    Private Sub btnAbort_Click(sender As Object, e As EventArgs) Handles btnAbort.Click
        Close()
    End Sub

    ''' <summary>
    ''' Stahuje se ze směru
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum DownloadAction
        Nic
        StahnoutFTP
        StahnoutDisk
        StahnoutZIP
    End Enum

    Dim g_Down As String()
    Dim g_ToDoBytes As Long
    Dim g_DoBytes As Long
    Dim g_Cycles As Integer
    Dim g_Casovac As New Stopwatch
    Dim g_DownLoaded As List(Of String)


End Class

Imports ICSharpCode.SharpZipLib.Zip

''' <summary>The starter and the upload against the vendor stand-in.</summary>
Public Class VendorTests

    ''' <summary>Runs the starter's form check as it runs before a form opens.</summary>
    Private Function CheckForm(ByVal p_File As String) As Boolean
        ' A starter that is never shown is enough for CheckNewFormOld, which Ui.Invoke calls by
        ' reflection. Any exception thrown inside it is rethrown unwrapped.
        Using l_Starter As New PelvoVex_Forms
            Return CBool(Ui.Invoke(l_Starter, "CheckNewFormOld", p_File))
        End Using
    End Function

    ''' <summary>Lets the starter run its update check, and returns the messages it showed.</summary>
    Private Function UpdateCheck(ByVal p_Version As String) As List(Of String)
        Vendor.Reset()
        Vendor.Offer(p_Version)
        Using l_Ui As New Ui
            ' Start passes a single empty argument, like the starter run without arguments.
            Dim l_Starter = StarterTests.Start("")
            ' The password box appears once the update check is done, so the messages are complete
            ' by then.
            Ui.PumpUntil(Function() l_Starter.txtPassword.Visible)
            l_Starter.Close()
            Return l_Ui.Messages
        End Using
    End Function

    <Fact>
    Public Sub TheSameOrAnOlderVersionLetsTheStarterGoOn()
        Samples.Prepare()
        For Each l_Version In {Vendor.ProgramVersion, Vendor.Moved(Vendor.ProgramVersion, 3, -1), Vendor.Moved(Vendor.Moved(Vendor.ProgramVersion, 0, -1), 1, 5)}
            Assert.Empty(UpdateCheck(l_Version))
        Next
    End Sub

    <Fact>
    Public Sub ANewerVersionIsDownloadedInstalledAndReported()
        ' The update ends the program, so it runs as its own process from a copy of the program.
        Dim l_App As String = Samples.NewFolder()
        ' Only FenraVik.exe and the DLLs are copied, which is enough to run the program in its own
        ' folder.
        For Each l_File In Directory.GetFiles(Samples.Base, "*.dll").Concat({Path.Combine(Samples.Base, "FenraVik.exe")})
            File.Copy(l_File, Path.Combine(l_App, Path.GetFileName(l_File)))
        Next
        Vendor.Reset()
        Vendor.Offer(Vendor.Moved(Vendor.ProgramVersion, 3, 1))
        Dim l_Zip As String = Samples.NewFolder()
        File.Copy(Path.Combine(Samples.Base, "samples", "PelvoVexInstall.Exe"), Path.Combine(l_Zip, "PelvoVexInstall.Exe"))
        File.WriteAllText(Path.Combine(l_Zip, "NOTICE.txt"), "new build")
        ' The archive is built from the flat folder with no recursion and no filter, so it holds
        ' only the installer and NOTICE.txt.
        Call New FastZip().CreateZip(Path.Combine(Vendor.Update, "__INSTALL.ZIP"), l_Zip, False, "")
        ' Deleting the request log first means the later check sees only this run's requests.
        File.Delete(Path.Combine(Vendor.Root, "vb_prg.log"))

        Using l_Run As Process = Process.Start(New ProcessStartInfo("mono", "FenraVik.exe") With {.WorkingDirectory = l_App, .UseShellExecute = False})
            Assert.True(l_Run.WaitForExit(60000))
        End Using
        ' The files are polled after the program has exited, because they keep changing after it
        ' quits.
        Ui.PumpUntil(Function() File.Exists(Path.Combine(l_App, "NOTICE.txt")) AndAlso Not File.Exists(Path.Combine(l_App, "Install.XML")))
        Assert.True(File.Exists(Path.Combine(l_App, "install", "NOTICE.txt")))
        ' The request is logged with an empty guid and the version that was running, not the one
        ' offered.
        Assert.Contains("acti=upd&guid=&vers=" & Vendor.ProgramVersion, File.ReadAllText(Path.Combine(Vendor.Root, "vb_prg.log")))
    End Sub

    <Fact>
    Public Sub AnUploadedFormComesBackAsZipWhenTheLocalCopyIsGone()
        Samples.Prepare()
        Vendor.Reset()
        Using l_Ui As New Ui, l_Form = OpenForm("/Edit", "Formulář", "DEMO.xml")
            ' The Using block disposes the form right after the click, so the archive must already
            ' be on the server when the click returns.
            l_Form.itmFTP.PerformClick()
        End Using
        Using l_Zip As New ZipFile(Path.Combine(Vendor.Forms, "DEMO.ZIP"))
            ' The archive holds the form, its MESTA.xml list and its three pictures, in this
            ' order.
            Assert.Equal({"DEMO.xml", "MESTA.xml", "_DEMO1.jpg", "DEMO1.jpg", "DEMO2.jpg"}, l_Zip.Cast(Of ZipEntry).Select(Function(e) e.Name).ToArray())
        End Using
        Directory.Delete(Path.Combine(Samples.FormsDir(), "DEMO"), True)
        ' With the local folder gone, the check must fetch DEMO.ZIP and unpack it.
        Assert.True(CheckForm("DEMO.xml"))
        Assert.True(File.Exists(Path.Combine(Samples.FormsDir(), "DEMO", "DEMO2.jpg")))
        Using l_Ui As New Ui, l_Form = OpenForm("Formulář", "DEMO.xml")
            ' The unpacked form opens in fill mode and still reads the saved data.
            Assert.Equal("Jan Novák", Field(l_Form, "1", "NAME").Text)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutAZipTheListedPdtAndJpgFilesComeDown()
        Samples.Prepare()
        Vendor.Reset()
        Samples.CopyTree(Path.Combine(Samples.Base, "samples", "forms", "OLD"), Path.Combine(Vendor.Forms, "OLD"))
        ' A file that is neither .pdt nor .jpg is placed on the server to show it is not fetched.
        File.WriteAllText(Path.Combine(Vendor.Forms, "OLD", "notes.txt"), "not a form file")
        Directory.Delete(Path.Combine(Samples.FormsDir(), "OLD"), True)
        Assert.True(CheckForm("OLDa.pdt"))
        ' The names are sorted before comparing, so the order the directory lists them in does not
        ' matter.
        Assert.Equal({"OLDa.jpg", "OLDa.pdt", "OLDb.jpg", "OLDb.pdt"}, Directory.GetFiles(Path.Combine(Samples.FormsDir(), "OLD")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
    End Sub

    <Fact>
    Public Sub AFormMissingEverywhereIsReportedMissing()
        Samples.Prepare()
        Vendor.Reset()
        ' With no local copy and nothing on the server, the check returns False.
        Assert.False(CheckForm("NEEXISTUJE.xml"))
        ' A form present locally opens whether or not the server has it.
        Assert.True(CheckForm("DEMO.xml"))
    End Sub
End Class

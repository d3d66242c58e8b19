''' <summary>
''' Puts the sample forms where the program looks for them (the forms folder beside
''' Application.CommonAppDataPath) and the sample data into a fresh data folder (EkoSoftDir).
''' </summary>
Public Module Samples
    Public ReadOnly Base As String = AppDomain.CurrentDomain.BaseDirectory

    Public Function FormsDir() As String
        Return Path.Combine(Path.GetDirectoryName(Application.CommonAppDataPath), "forms")
    End Function

    ''' <summary>Copies the sample forms afresh and returns a new data folder set as EkoSoftDir.</summary>
    Public Function Prepare() As String
        Dim l_Data As String = NewFolder()
        For Each l_Form As String In {"DEMO", "OLD", "VZOR"}
            If Directory.Exists(Path.Combine(FormsDir(), l_Form)) Then Directory.Delete(Path.Combine(FormsDir(), l_Form), True)
        Next
        CopyTree(Path.Combine(Base, "samples", "forms"), FormsDir())
        Directory.CreateDirectory(Path.Combine(FormsDir(), "VZOR"))
        File.Copy(Path.Combine(Base, "samples", "VZOR.xml"), Path.Combine(FormsDir(), "VZOR", "VZOR.xml"))
        CopyTree(Path.Combine(Base, "samples", "data"), l_Data)
        Environment.SetEnvironmentVariable("EkoSoftDir", l_Data)
        FenraVik.My.MySettings.Default.Item("cPdfReader") = Path.Combine(Base, "PdfReader.exe")
        Return l_Data
    End Function

    ''' <summary>A new empty folder in the temp folder, for one test's files.</summary>
    Public Function NewFolder() As String
        Dim l_Folder As String = Path.Combine(Path.GetTempPath(), "fenravik-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(l_Folder)
        Return l_Folder
    End Function

    Public Sub CopyTree(ByVal p_From As String, ByVal p_To As String)
        Directory.CreateDirectory(p_To)
        For Each l_Dir As String In Directory.GetDirectories(p_From, "*", SearchOption.AllDirectories)
            Directory.CreateDirectory(l_Dir.Replace(p_From, p_To))
        Next
        For Each l_File As String In Directory.GetFiles(p_From, "*", SearchOption.AllDirectories)
            File.Copy(l_File, l_File.Replace(p_From, p_To), True)
        Next
    End Sub

    ''' <summary>Shows frmFenraVik started with these arguments, as the starter hands them on.</summary>
    Public Function OpenForm(ParamArray p_Args As String()) As frmFenraVik
        Dim l_Form As New frmFenraVik
        l_Form.CmdLines = p_Args
        l_Form.Show()
        Ui.Pump(400)
        Return l_Form
    End Function

    ''' <summary>The field control txt&lt;Id&gt; on page Strana&lt;page&gt;.</summary>
    Public Function Field(ByVal p_Form As frmFenraVik, ByVal p_Page As String, ByVal p_Id As String) As ctlGet
        Return CType(p_Form.TabControl.TabPages("Strana" & p_Page).Controls("txt" & p_Id), ctlGet)
    End Function

End Module

Public Module Pdf
    ''' <summary>The text of a PDF as Debian's pdftotext reads it, pages separated by form feeds.</summary>
    Public Function Text(ByVal p_File As String, Optional ByVal p_Options As String = "-layout") As String
        Dim l_Start As New ProcessStartInfo("pdftotext", p_Options & " -enc UTF-8 """ & p_File & """ -") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Global.System.Text.Encoding.UTF8}
        Using l_Process As Process = Process.Start(l_Start)
            Dim l_Text As String = l_Process.StandardOutput.ReadToEnd()
            l_Process.WaitForExit()
            Return l_Text
        End Using
    End Function

    ''' <summary>The decompressed content stream of one page.</summary>
    Public Function Content(ByVal p_File As String, ByVal p_Page As Integer) As String
        Return Global.System.Text.Encoding.GetEncoding(1252).GetString(New iTextSharp.text.pdf.PdfReader(p_File).GetPageContent(p_Page))
    End Function

    ''' <summary>The bytes of the picture laid on one page, as embedded.</summary>
    Public Function Picture(ByVal p_File As String, ByVal p_Page As Integer) As Byte()
        Dim l_Reader As New iTextSharp.text.pdf.PdfReader(p_File)
        Dim l_Objects = l_Reader.GetPageN(p_Page).GetAsDict(iTextSharp.text.pdf.PdfName.Resources).GetAsDict(iTextSharp.text.pdf.PdfName.Xobject)
        For Each l_Name As iTextSharp.text.pdf.PdfName In l_Objects.Keys
            Return iTextSharp.text.pdf.PdfReader.GetStreamBytesRaw(CType(iTextSharp.text.pdf.PdfReader.GetPdfObject(l_Objects.Get(l_Name)), iTextSharp.text.pdf.PrStream))
        Next
        Return Nothing
    End Function

    ''' <summary>The left and right edge, in points, of the first word on the page that is this text.</summary>
    Public Function Edges(ByVal p_File As String, ByVal p_Word As String) As Double()
        Dim l_Word = XElement.Parse(Text(p_File, "-bbox").Replace("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">", "")).Descendants().First(Function(e) e.Name.LocalName = "word" AndAlso e.Value = p_Word)
        Return {CDbl(l_Word.@xMin), CDbl(l_Word.@xMax)}
    End Function
End Module

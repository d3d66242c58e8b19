' Stand-in for the PDF reader, a host program that clsAdobe starts (setting cPdfReader). It shows
' and prints nothing: it appends to PdfReader.log beside itself what it was asked (show or print),
' its switches and the file, then the PDF's text as Debian's pdftotext reads it, and ends.
Imports System.IO

Module PdfReader

    Sub Main(ByVal p_Args As String())
        Dim l_File As String = p_Args(p_Args.Length - 1)
        Dim l_Switches As String = String.Join(" ", p_Args, 0, p_Args.Length - 1)
        Dim l_Text As New Process

        l_Text.StartInfo = New ProcessStartInfo("pdftotext", "-layout -enc UTF-8 """ & l_File & """ -")
        l_Text.StartInfo.UseShellExecute = False
        l_Text.StartInfo.RedirectStandardOutput = True
        l_Text.StartInfo.StandardOutputEncoding = Text.Encoding.UTF8
        l_Text.Start()
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PdfReader.log"),
                           If(l_Switches.Contains("/p"), "print", "show") & " " & l_Switches & " " & l_File & Environment.NewLine &
                           l_Text.StandardOutput.ReadToEnd() & Environment.NewLine)
        l_Text.WaitForExit()
    End Sub

End Module

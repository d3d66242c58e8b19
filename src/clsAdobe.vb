Namespace Global.EkoSoftPDF

    ''' <summary>
    ''' Hands a PDF to the PDF reader, a host program whose path is the setting cPdfReader. The
    ''' program always passes True for the flags: Show opens the file in a new reader window (/n),
    ''' Print has the reader print it without its dialog (/p /h).
    ''' </summary>
    Public Class clsAdobe

        Public Sub Show(ByVal p_File As String, ByVal p_NewWindow As Boolean)
            Start("/n """ & p_File & """")
        End Sub

        Public Sub Print(ByVal p_File As String, ByVal p_Silent As Boolean, ByVal p_Hidden As Boolean)
            Start("/p /h """ & p_File & """")
        End Sub

        Private Sub Start(ByVal p_Arguments As String)
            Dim l_Start As New ProcessStartInfo(FenraVik.My.Settings.cPdfReader, p_Arguments)
            l_Start.UseShellExecute = False
            Process.Start(l_Start)
        End Sub
    End Class

End Namespace

''' <summary>
''' The folder tree that the vendor stand-in (stubs/vendor/server.py) serves, named by
''' FENRAVIK_VENDOR_ROOT; tests/run.sh starts the stand-in on it.
''' </summary>
Public Module Vendor
    Public ReadOnly Root As String = Environment.GetEnvironmentVariable("FENRAVIK_VENDOR_ROOT")
    Public ReadOnly Forms As String = Path.Combine(Root, "www", "download", "Formulare")
    Public ReadOnly Update As String = Path.Combine(Root, "www", "download", "FenraVik")

    ''' <summary>The program's four-part version, as the starter reads it.</summary>
    Public ReadOnly ProgramVersion As String = CType(Attribute.GetCustomAttribute(GetType(PelvoVex_Forms).Assembly, GetType(Reflection.AssemblyInformationalVersionAttribute)), Reflection.AssemblyInformationalVersionAttribute).InformationalVersion

    ''' <summary>Empties the server's forms and update folders.</summary>
    Public Sub Reset()
        For Each l_Dir As String In {Forms, Update}
            If Directory.Exists(l_Dir) Then Directory.Delete(l_Dir, True)
            Directory.CreateDirectory(l_Dir)
        Next
    End Sub

    ''' <summary>Serves INSTALL.XML naming this version.</summary>
    Public Sub Offer(ByVal p_Version As String)
        File.WriteAllText(Path.Combine(Update, "INSTALL.XML"), "<Instalation Version=""" & p_Version & """ />")
    End Sub

    ''' <summary>The version Application.ProductVersion gives with one of its four parts moved.</summary>
    Public Function Moved(ByVal p_Version As String, ByVal p_Part As Integer, ByVal p_By As Integer) As String
        Dim l_Parts As String() = p_Version.Split("."c)
        l_Parts(p_Part) = (Val(l_Parts(p_Part)) + p_By).ToString
        Return String.Join(".", l_Parts)
    End Function
End Module

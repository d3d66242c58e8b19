' Stand-in for the vendor's installer, a host program that the starter runs after an update was
' downloaded, as PelvoVexInstall.exe "<program path>,Install.XML,<command line>" from the program's
' folder. It copies the files of install\ over that folder, removes Install.XML and ends; the next
' start of the program then deletes this installer.
Imports System.IO

Module PelvoVexInstall

    Sub Main(ByVal p_Args As String())
        Dim l_Parts As String() = String.Join(" ", p_Args).Split(","c)
        ' The program starts this file as <folder>\PelvoVexInstall.exe.
        Dim l_Folder As String = Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\", "/"))

        For Each l_File As String In Directory.GetFiles(Path.Combine(l_Folder, "install"))
            File.Copy(l_File, Path.Combine(l_Folder, Path.GetFileName(l_File)), True)
        Next
        File.Delete(Path.Combine(l_Folder, l_Parts(1)))
    End Sub

End Module

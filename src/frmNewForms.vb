Imports System.IO
Imports System.Xml

''' <summary>
''' Creates a new form for the starter: the folder forms\&lt;name&gt;\, its layout &lt;name&gt;.xml
''' (root Formular with Title, PageWidth and PageHeight in millimetres) and, through
''' frmChangePageParams, its first page. NewFormName stays "" when the dialog is cancelled or no
''' page was added.
''' </summary>
Public Class frmNewForms
    Public Property NewFormName As String = ""

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        btnOK.Enabled = txtName.Text.Trim <> ""
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim l_Name As String = txtName.Text.Trim
        Dim l_Dir As String = Path.GetDirectoryName(Application.CommonAppDataPath) & "\forms\" & l_Name & "\"
        Dim l_Xml As New XmlDocument
        Dim l_Root As XmlElement = l_Xml.CreateElement("Formular")

        Directory.CreateDirectory(l_Dir)
        l_Root.SetAttribute("Title", txtTitle.Text.Trim)
        l_Root.SetAttribute("PageWidth", txtPageWidth.Value.ToString)
        l_Root.SetAttribute("PageHeight", txtPageHeight.Value.ToString)
        l_Xml.AppendChild(l_Root)

        Using l_Page As New frmChangePageParams
            l_Page.FromNew = True
            l_Page.SetValues(l_Root, l_Dir)
            l_Page.ShowDialog(Me)
        End Using

        If l_Root.SelectNodes("Pages").Count > 0 Then
            l_Xml.Save(l_Dir & l_Name & ".xml")
            NewFormName = l_Name
        End If
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class

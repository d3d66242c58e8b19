' Sample form assembly, a stand-in for a vendor's: the export class that FenraVik creates for
' Soubor -> XML.
Imports System.Xml

''' <summary>
''' The XML export of the sample form: one Field element for each field of the edited data, with its
''' page, Id and value; a field whose value differs from the original data, or that the original
''' lacks, is marked Changed="1".
''' </summary>
Public Class FormExport
    Implements FenraVik.IFenraVik

    Private ReadOnly g_Data As XmlDocument
    Private ReadOnly g_Original As XmlDocument

    Public Sub New(ByVal p_Data As XmlDocument, ByVal p_Original As XmlDocument)
        g_Data = p_Data
        g_Original = p_Original
    End Sub

    Public Function CreateXML() As XmlDocument Implements FenraVik.IFenraVik.CreateXML
        Dim l_Out As New XmlDocument
        Dim l_Root As XmlElement = l_Out.CreateElement("Export")
        Dim l_Item As XmlElement
        Dim l_Page As String
        Dim l_Was As XmlNode

        l_Root.SetAttribute("Type", g_Data.SelectSingleNode("Formular").Attributes("Type").Value)
        l_Out.AppendChild(l_Root)
        For Each l_Field As XmlElement In g_Data.SelectNodes("Formular/Pages/Field")
            l_Page = l_Field.ParentNode.Attributes("Id").Value
            l_Item = l_Out.CreateElement("Field")
            l_Item.SetAttribute("Page", l_Page)
            l_Item.SetAttribute("Id", l_Field.GetAttribute("Id"))
            l_Item.InnerText = l_Field.InnerText
            l_Was = g_Original.SelectSingleNode("Formular/Pages[@Id='" & l_Page & "']/Field[@Id='" & l_Field.GetAttribute("Id") & "']")
            If l_Was Is Nothing OrElse l_Was.InnerText <> l_Field.InnerText Then l_Item.SetAttribute("Changed", "1")
            l_Root.AppendChild(l_Item)
        Next
        Return l_Out
    End Function
End Class

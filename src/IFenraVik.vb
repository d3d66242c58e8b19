Imports System.Xml

''' <summary>
''' Implemented by the form assemblies that a data file names through Formular/@Type. Their first
''' exported type is created with (edited data, original data); itmXML_Click saves what CreateXML
''' returns.
''' </summary>
Public Interface IFenraVik
    Function CreateXML() As XmlDocument
End Interface

Imports System.Drawing.Drawing2D

''' <summary>
''' The rectangle dragged over the page picture in edit mode while a new field is drawn: only its
''' outline is painted, the picture stays visible inside it.
''' </summary>
Public Class ctlNewField
    Inherits Control

    Public Sub New()
        BackColor = Color.Red
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        Dim l_Frame As New GraphicsPath(FillMode.Alternate)
        l_Frame.AddRectangle(New Rectangle(0, 0, Width, Height))
        l_Frame.AddRectangle(New Rectangle(1, 1, Math.Max(0, Width - 2), Math.Max(0, Height - 2)))
        Region = New Region(l_Frame)
    End Sub
End Class

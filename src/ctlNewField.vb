''' <summary>
''' The rectangle dragged over the page picture in edit mode while a new field is drawn: a red
''' outline, with the part of the page picture it covers showing inside it.
''' </summary>
Public Class ctlNewField
    Inherits Control

    Public Sub New()
        SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' A paint can still arrive after the rectangle has left the page.
        Dim l_Picture As PictureBox = If(Parent Is Nothing, Nothing, TryCast(Parent.Controls("imgPodklad"), PictureBox))
        If l_Picture Is Nothing OrElse l_Picture.Image Is Nothing Then
            MyBase.OnPaintBackground(e)
            Return
        End If
        ' The picture is stretched over its box, so this control's place is scaled back to the image.
        Dim l_X As Single = l_Picture.Image.Width / l_Picture.Width
        Dim l_Y As Single = l_Picture.Image.Height / l_Picture.Height
        e.Graphics.DrawImage(l_Picture.Image, ClientRectangle, New RectangleF((Left - l_Picture.Left) * l_X, (Top - l_Picture.Top) * l_Y, Width * l_X, Height * l_Y), GraphicsUnit.Pixel)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.DrawRectangle(Pens.Red, 0, 0, Width - 1, Height - 1)
    End Sub
End Class

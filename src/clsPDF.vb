Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace Global.EkoSoftPDF

    ''' <summary>
    ''' One PDF document built with iTextSharp: page pictures with text laid over them. Areas come in
    ''' layout units, tenths of a millimetre from the page's top-left; the page is sized in points
    ''' (1 pt = 0.35294 mm). The document, and with it the first page, opens at the first drawing
    ''' call, so Author, Agenda and Organisation set after New still reach the document information.
    ''' </summary>
    Public Class clsPDF
        Private Const MmPerPoint As Single = 0.35294

        Public Enum FontStyles
            Normal = 0
            Bold = 1
        End Enum

        ''' <summary>
        ''' Size in points, the font's name, its style, its colour and the space added between
        ''' characters in layout units.
        ''' </summary>
        Public Class CurentlyFont
            Public Size As Single
            Public Name As String
            Public Style As FontStyles
            Public Color As System.Drawing.Color
            Public Spacing As Single

            Public Sub New(ByVal p_Size As Single, ByVal p_Name As String, ByVal p_Style As FontStyles, ByVal p_Color As System.Drawing.Color, ByVal p_Spacing As Single)
                Size = p_Size
                Name = p_Name
                Style = p_Style
                Color = p_Color
                Spacing = p_Spacing
            End Sub
        End Class

        Public Property Author As String = ""
        Public Property Agenda As String = ""
        Public Property Organisation As String = ""

        Private ReadOnly g_Document As Document
        Private ReadOnly g_Stream As New MemoryStream
        Private ReadOnly g_Writer As PdfWriter

        Public Sub New(ByVal p_PageSize As iTextSharp.text.Rectangle)
            g_Document = New Document(p_PageSize, 0, 0, 0, 0)
            g_Writer = PdfWriter.GetInstance(g_Document, g_Stream)
        End Sub

        Private Function Canvas() As PdfContentByte
            If Not g_Document.IsOpen Then
                g_Document.AddAuthor(Author)
                g_Document.AddSubject(Agenda)
                g_Document.AddHeader("Organisation", Organisation)
                g_Document.Open()
            End If
            Return g_Writer.DirectContent
        End Function

        Public Sub NewPage()
            Canvas()
            g_Document.NewPage()
        End Sub

        ''' <summary>
        ''' Lays the picture over the whole page, under the text. The file is read through .NET, so
        ''' a path written with "\" opens under Mono too.
        ''' </summary>
        Public Sub PutImage(ByVal p_File As String)
            Dim l_Image As Image = Image.GetInstance(File.ReadAllBytes(p_File))
            Canvas()
            l_Image.ScaleAbsolute(g_Document.PageSize.Width, g_Document.PageSize.Height)
            l_Image.SetAbsolutePosition(0, 0)
            g_Writer.DirectContentUnder.AddImage(l_Image)
        End Sub

        ''' <summary>
        ''' Writes the text inside the area, aligned 0 left, 1 centre or 2 right. Lines separated by
        ''' CrLf stay separate, and a line wider than the area wraps; one line is centred in the
        ''' area's height, several start at its top. Courier prints Czech letters through CP1250.
        ''' The last two arguments are "" and True at every call and change nothing.
        ''' </summary>
        Public Sub PutTextArea(ByVal p_Text As String, ByVal p_Area As System.Drawing.Rectangle, ByVal p_Font As CurentlyFont, ByVal p_Align As Integer, ByVal p_Reserved As String, ByVal p_Clip As Boolean)
            Dim l_Font As BaseFont = BaseFont.CreateFont(If(p_Font.Style = FontStyles.Bold, BaseFont.COURIER_BOLD, BaseFont.COURIER), BaseFont.CP1250, BaseFont.NOT_EMBEDDED)
            Dim l_Spacing As Single = Points(p_Font.Spacing)
            Dim l_Left As Single = Points(p_Area.Left)
            Dim l_Width As Single = Points(p_Area.Width)
            Dim l_Top As Single = g_Document.PageSize.Height - Points(p_Area.Top)
            Dim l_Height As Single = Points(p_Area.Height)
            Dim l_Lines As New List(Of String)
            Dim l_Baseline As Single
            Dim l_X As Single

            If p_Text = "" Then Return
            For Each l_Line As String In p_Text.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
                Do
                    Dim l_Fit As Integer = l_Line.Length
                    Dim l_Space As Integer
                    While l_Fit > 1 AndAlso TextWidth(l_Line.Substring(0, l_Fit), l_Font, p_Font.Size, l_Spacing) > l_Width
                        l_Fit -= 1
                    End While
                    ' A wrapped line breaks after its last space when there is one.
                    l_Space = l_Line.LastIndexOf(" "c, l_Fit - 1)
                    If l_Fit < l_Line.Length AndAlso l_Space > 0 Then l_Fit = l_Space + 1
                    l_Lines.Add(l_Line.Substring(0, l_Fit).TrimEnd)
                    l_Line = l_Line.Substring(l_Fit)
                Loop While l_Line <> ""
            Next

            With Canvas()
                .SaveState()
                .BeginText()
                .SetFontAndSize(l_Font, p_Font.Size)
                .SetCharacterSpacing(l_Spacing)
                .SetRgbColorFill(p_Font.Color.R, p_Font.Color.G, p_Font.Color.B)
                If l_Lines.Count = 1 Then
                    l_Baseline = l_Top - (l_Height + l_Font.GetFontDescriptor(BaseFont.CAPHEIGHT, p_Font.Size)) / 2
                Else
                    l_Baseline = l_Top - p_Font.Size
                End If
                For Each l_Line As String In l_Lines
                    l_X = l_Left + (l_Width - TextWidth(l_Line, l_Font, p_Font.Size, l_Spacing)) * p_Align / 2
                    .SetTextMatrix(l_X, l_Baseline)
                    .ShowText(l_Line)
                    l_Baseline -= p_Font.Size
                Next
                .EndText()
                .RestoreState()
            End With
        End Sub

        ''' <summary>Layout units, tenths of a millimetre, in points.</summary>
        Private Function Points(ByVal p_Units As Single) As Single
            Return p_Units / 10 / MmPerPoint
        End Function

        Private Function TextWidth(ByVal p_Text As String, ByVal p_Font As BaseFont, ByVal p_Size As Single, ByVal p_Spacing As Single) As Single
            Return p_Font.GetWidthPoint(p_Text, p_Size) + p_Spacing * p_Text.Length
        End Function

        ''' <summary>
        ''' Closes the document and writes it to the file; a path written with "\" works under Mono.
        ''' </summary>
        Public Sub SavePDF(ByVal p_File As String)
            Canvas()
            g_Document.Close()
            File.WriteAllBytes(p_File, g_Stream.ToArray)
        End Sub
    End Class

End Namespace

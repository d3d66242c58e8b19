' Creates or edits a page entry, which is a Pages element under a shared parent element with Id,
' Title, ImageFull and ImageBlank attributes naming .jpg files in a form directory. The
' three-argument SetValues binds the dialog to an existing tab, and the change handlers then write
' each edit straight into that page's XML node. The two-argument SetValues prepares an empty
' dialog whose New button appends a node instead. Images come from a file, a PDF rendered by
' ImageMagick or a WIA scanner, and each passes through ClearImage before FillCombo relists the
' directory. A SetValues overload must run first, because the handlers read g_XML and g_FormDir.
Imports System.Xml
Imports System.Drawing.Imaging
Imports ImageMagick
Public Class frmChangePageParams

    ''' <summary>
    ''' When True, btnNew closes the dialog after adding the node instead of asking the owner form
    ''' to add a tab for it.
    ''' </summary>
    Public Property FromNew As Boolean = False

    Private Sub txtID_TextChanged(sender As Object, e As EventArgs) Handles txtID.TextChanged
        EnableNew()
    End Sub

    Private Sub txtID_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtID.Validating
        ' Rejects an Id already used by a Pages child of g_XML, clearing the box and cancelling
        ' validation so focus stays in it.
        If g_XML.SelectNodes("Pages[@Id='" & sender.text.Trim & "']").Count > 0 Then
            MessageBox.Show("Toto Id již existuje!", Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            sender.Text = ""
            e.Cancel = True
        End If
    End Sub


    ''' <summary>
    ''' Parent element whose Pages children are looked up by their Id attribute; set by SetValues.
    ''' </summary>
    Protected g_XML As XmlElement

    Protected g_FormDir As String

    ''' <summary>
    ''' Tab being edited, holding the imgPodklad picture box; in new-page mode it is unset, but the
    ''' handlers that use it return early there because txtID is enabled.
    ''' </summary>
    Protected g_SelectedPage As TabPage

    ''' <summary>
    ''' Edit mode: the fields are assigned before the text boxes and combos are filled, because
    ''' those assignments raise change handlers that write through to g_SelectedPage and g_XML. The
    ''' Id is the tab name without its first six characters, e.g. "abcdefP7" gives "P7".
    ''' </summary>
    Public Sub SetValues(p_Tabs As TabPage, p_XML As XmlElement, p_FormDir As String)
        g_SelectedPage = p_Tabs
        g_XML = p_XML
        g_FormDir = p_FormDir
        txtID.Enabled = False
        txtID.Text = p_Tabs.Name.Substring(6)
        txtTitle.Text = p_Tabs.Text
        FillCombo()
        btnNew.Enabled = False
        ' Raises cmbImageFull_SelectedIndexChanged, which writes the value back to the node and
        ' may reload the picture box.
        cmbImageFull.SelectedItem = g_XML.SelectSingleNode("Pages[@Id='" & txtID.Text & "']").Attributes("ImageFull").Value
        ' An empty ImageBlank marks a single-image page; checking chkSingleImage clears and
        ' disables the blank combo.
        If g_XML.SelectSingleNode("Pages[@Id='" & txtID.Text & "']").Attributes("ImageBlank").Value = "" Then
            chkSingleImage.Checked = True
            cmbImageBlank.SelectedIndex = -1
        Else
            chkSingleImage.Checked = False
            cmbImageBlank.SelectedItem = g_XML.SelectSingleNode("Pages[@Id='" & txtID.Text & "']").Attributes("ImageBlank").Value
        End If
        Height = 296
    End Sub

    ''' <summary>
    ''' New-page mode: with txtID enabled, the change handlers only refresh the New button and write
    ''' nothing to XML. FillCombo needs only g_FormDir, so it can run before g_XML is set.
    ''' </summary>
    Public Sub SetValues(p_xml As XmlElement, p_FormDir As String)
        g_FormDir = p_FormDir
        FillCombo()
        g_XML = p_xml
        txtID.Enabled = True
        txtID.Text = ""
        txtTitle.Text = ""
        chkSingleImage.Checked = True
        cmbImageFull.SelectedIndex = -1
        cmbImageBlank.SelectedIndex = -1
        prgBar.Value = 0
        btnNew.Enabled = False
        Height = 343
    End Sub

    Private Sub EnableNew()
        ' The New button is enabled only in new-page mode, and only once Id, title and full image
        ' are all given.
        If txtID.Text.Trim = "" Or txtID.Enabled = False Or txtTitle.Text = "" Or cmbImageFull.SelectedIndex < 0 Then
            btnNew.Enabled = False
        Else
            If txtID.Enabled Then
                btnNew.Enabled = True
            Else
                btnNew.Enabled = False
            End If
        End If
    End Sub


    Private Sub FillCombo()
        cmbImageBlank.Items.Clear()
        cmbImageFull.Items.Clear()
        Dim str As String
        ' Both combos list the same bare file names; other code joins g_FormDir and a name
        ' directly, so g_FormDir must end with a path separator.
        For Each str In IO.Directory.GetFiles(g_FormDir, "*.jpg")
            cmbImageBlank.Items.Add(IO.Path.GetFileName(str))
            cmbImageFull.Items.Add(IO.Path.GetFileName(str))
        Next

    End Sub


    ''' <summary>
    ''' Lets the user pick a scanner and acquires a colour image as BMP into the fixed temp file
    ''' that ClearImage reads when no source file is given. A failure in either step shows a message
    ''' and stops.
    ''' </summary>
    Private Sub GetImageFromScanner()
        Dim sDialog As New WIA.CommonDialog
        Dim simg As WIA.ImageFile
        Dim l_Output As String

        Try
            sDialog.ShowSelectDevice(WIA.WiaDeviceType.ScannerDeviceType)
        Catch ex As Exception
            MessageBox.Show("Žádné zařízení pro skenování není připojen", Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Try
            simg = sDialog.ShowAcquireImage(WIA.WiaDeviceType.ScannerDeviceType,
                                               WIA.WiaImageIntent.ColorIntent,
                                               WIA.WiaImageBias.MaximizeQuality,
                                               FormatID:="{B96B3CAB-0728-11D3-9D7B-0000F81EF32E}") 'guid of BMP file in wia
        Catch ex As Exception
            MessageBox.Show("Nepodařilo se nasnímat obrázek", Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try


        ' Removes the previous scan before writing a new one under the same name.
        If IO.File.Exists(CESTY.Temp & "fenraviks_img.bmp") Then
            IO.File.Delete(CESTY.Temp & "fenraviks_img.bmp")
        End If
        l_Output = txtOutputName.Text.Trim & ".jpg"
        simg.SaveFile(CESTY.Temp & "fenraviks_img.bmp")
        ClearImage(l_Output)
        FillCombo()
        ' Selects the new full image and its underscore-prefixed cleaned copy from the refreshed
        ' lists.
        cmbImageFull.SelectedItem = l_Output
        cmbImageBlank.SelectedItem = "_" & l_Output
    End Sub

    ''' <summary>
    ''' Creates a p_Key element in the owner document with one attribute per row of the two-column
    ''' array (name, value), appends it under p_Doc and returns it.
    ''' </summary>
    Private Function AddNode(ByRef p_Doc As XmlElement, p_Key As String, p_Values(,) As String) As XmlElement
        Dim l_NewNode As XmlElement
        Dim l_NewAttribute As XmlAttribute
        Dim n As Int64
        l_NewNode = p_Doc.OwnerDocument.CreateElement(p_Key)
        For n = 0 To p_Values.GetLength(0) - 1
            l_NewAttribute = p_Doc.OwnerDocument.CreateAttribute(p_Values(n, 0))
            l_NewNode.Attributes.Append(l_NewAttribute).Value = p_Values(n, 1)
        Next
        p_Doc.AppendChild(l_NewNode)
        Return l_NewNode
    End Function

    ''' <summary>
    ''' Saves the source (the temp scan, or p_FromFile) as JPEG p_FileName in g_FormDir. If the user
    ''' agrees, it reduces the image to black and white, removes isolated black dots and saves the
    ''' result as "_" plus p_FileName.
    ''' </summary>
    Private Sub ClearImage(ByVal p_FileName As String, Optional p_FromFile As String = "")
        Dim l_Blank As Color
        Dim h As Integer, w As Integer

        Dim X As Integer, Y As Integer
        Dim l_Bmp As Bitmap

        Dim l_BlankColor As Integer
        Dim l_PixelColor As Integer
        Dim l_Pixel As Color

        If p_FromFile = "" Then
            l_Bmp = New Bitmap((CESTY.Temp & "fenraviks_img.bmp").Replace("\", "/"))
        Else
            l_Bmp = New Bitmap(p_FromFile)
        End If

        l_Bmp.Save((g_FormDir & p_FileName).Replace("\", "/"), Imaging.ImageFormat.Jpeg)

        If MessageBox.Show("Vytvořit obrázek be podkladu ?", Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            l_Bmp.Dispose()
            Exit Sub
        End If

        ' Pixel (2,2) is taken as the background colour, so the image must be at least 3×3.
        l_Blank = l_Bmp.GetPixel(2, 2)

        'odstranění rastru ----------------------------------
        For h = 0 To l_Bmp.Height - 1
            For w = 0 To l_Bmp.Width - 1
                l_Pixel = l_Bmp.GetPixel(w, h)
                ' Brightness is the channel mean rounded to Integer. With a background of
                ' (240,240,240), a pixel (200,210,220) averages 210, which is not above 224, and
                ' its distance 40+30+20=90 is not under 48, so it turns black. A pixel
                ' (235,230,228) averages 231 and turns white.
                l_PixelColor = (Int(l_Pixel.R) + Int(l_Pixel.G) + Int(l_Pixel.B)) / 3
                l_BlankColor = (Int(l_Blank.R) + Int(l_Blank.G) + Int(l_Blank.B)) / 3
                If l_PixelColor > l_BlankColor - 16 OrElse _
                   (Math.Abs(l_BlankColor - l_Pixel.R) + Math.Abs(l_BlankColor - l_Pixel.G) + Math.Abs(l_BlankColor - l_Pixel.B)) < 48 Then
                    l_Bmp.SetPixel(w, h, Color.White)
                Else
                    l_Bmp.SetPixel(w, h, Color.Black)
                End If
            Next
            ' Progress runs 0–99 per row; DoEvents keeps the window responsive, so other handlers
            ' can run during the loop.
            prgBar.Value = ((h * 100) / l_Bmp.Height)
            Application.DoEvents()
        Next h
        prgBar.Value = 0

        'osamělé body -----------------------------
        For Y = 1 To l_Bmp.Height - 2
            ' Border pixels are skipped so all four neighbours exist. A black pixel with no black
            ' neighbour left, right, above or below becomes white. Because the bitmap is changed
            ' in place, two diagonally touching dots are both removed.
            For X = 1 To l_Bmp.Width - 2
                l_Pixel = l_Bmp.GetPixel(X, Y)
                If l_Pixel.ToArgb = Color.Black.ToArgb And
                    l_Bmp.GetPixel(X - 1, Y).ToArgb <> Color.Black.ToArgb And
                    l_Bmp.GetPixel(X + 1, Y).ToArgb <> Color.Black.ToArgb And
                    l_Bmp.GetPixel(X, Y - 1).ToArgb <> Color.Black.ToArgb And
                    l_Bmp.GetPixel(X, Y + 1).ToArgb <> Color.Black.ToArgb Then
                    l_Bmp.SetPixel(X, Y, Color.White)
                End If
            Next
            prgBar.Value = ((Y * 100) / l_Bmp.Height)
            Application.DoEvents()
        Next Y
        prgBar.Value = 0


        Application.DoEvents()
        l_Bmp.Save((g_FormDir & "_" & p_FileName).Replace("\", "/"), Imaging.ImageFormat.Jpeg)
        l_Bmp.Dispose()
    End Sub


    ''' <summary>
    ''' Renders the PDF at 300 dpi next to the source file. A single page is written as name.JPG,
    ''' and several pages as name_1.JPG, name_2.JPG and so on, the names that btnPC_Click looks for.
    ''' </summary>
    Private Sub ConvertPDF(p_SourcePDF As String)
        MagickNative.Load()
        Dim l_Settings As New MagickReadSettings()
        Dim l_Images As MagickImageCollection
        Dim l_Page As Integer

        l_Settings.Density = New Density(300, 300)
        l_Images = New MagickImageCollection(p_SourcePDF, l_Settings)


        Using l_Images
            l_Page = 0
            If l_Images.Count = 1 Then
                l_Images.Item(0).Write(IO.Path.GetDirectoryName(p_SourcePDF) & "/" & IO.Path.GetFileNameWithoutExtension(p_SourcePDF) & ".JPG")
                Exit Sub
            End If
            For Each l_Image As MagickImage In l_Images
                l_Image.Format = MagickFormat.Jpg
                l_Page += 1
                l_Image.Write(IO.Path.GetDirectoryName(p_SourcePDF) & "/" & IO.Path.GetFileNameWithoutExtension(p_SourcePDF) & "_" & l_Page.ToString & ".JPG")
            Next
        End Using
    End Sub

    Private Sub btnPC_Click(sender As Object, e As EventArgs) Handles btnPC.Click
        Dim l_Path As String
        Dim l_Output As String
        ' A chosen PDF is first rendered to JPEG, and that image replaces the PDF as ClearImage's
        ' source.
        If GetImage.ShowDialog = DialogResult.OK Then
            l_Path = GetImage.FileName
            If IO.Path.GetExtension(GetImage.FileName).ToUpper.EndsWith("PDF") Then
                ConvertPDF(GetImage.FileName)
                ' This path matches what ConvertPDF writes for a one-page PDF; pages of a longer
                ' PDF are written with _1, _2 ... suffixes instead, and the new page takes the first.
                l_Path = IO.Path.ChangeExtension(l_Path, "JPG")
                If Not IO.File.Exists(l_Path) Then l_Path = IO.Path.ChangeExtension(l_Path, Nothing) & "_1.JPG"
            End If
            l_Output = txtOutputName.Text.Trim & ".jpg"
            ClearImage(l_Output, l_Path)
            FillCombo()
            cmbImageFull.SelectedItem = l_Output
            cmbImageBlank.SelectedItem = "_" & l_Output
        End If
    End Sub

    Private Sub btnScanner_Click(sender As Object, e As EventArgs) Handles btnScanner.Click
        GetImageFromScanner()
    End Sub

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        ' Adds the node from the form fields. Outside FromNew, the owner must be a frmFenraVik: it
        ' gets a tab for the new node and its mouse handlers are registered again, then the Id is
        ' locked so the page cannot be added twice.
        AddNode(g_XML, "Pages", {{"Id", txtID.Text.Trim},
                                {"Title", txtTitle.Text.Trim},
                                {"ImageFull", cmbImageFull.SelectedItem},
                                {"ImageBlank", cmbImageBlank.SelectedItem}})
        If FromNew = False Then
            DirectCast(Me.Owner, frmFenraVik).AddPage(g_XML.SelectSingleNode("Pages[@Id='" & txtID.Text.Trim & "']"))
            DirectCast(Me.Owner, frmFenraVik).AddMouseHandler(Owner, False)
            DirectCast(Me.Owner, frmFenraVik).AddMouseHandler(Owner, True)
            txtID.Enabled = False
            btnNew.Enabled = False
        Else
            Me.Close()
        End If
    End Sub

    Private Sub txtTitle_TextChanged(sender As Object, e As EventArgs) Handles txtTitle.TextChanged
        ' In new-page mode this only refreshes the New button; in edit mode the title goes
        ' immediately to both the tab and the XML node.
        If txtID.Enabled Then EnableNew() : Exit Sub
        g_SelectedPage.Text = txtTitle.Text.Trim
        g_XML.SelectSingleNode("Pages[@Id='" & txtID.Text & "']").Attributes("Title").Value = txtTitle.Text.Trim
    End Sub

    Private Sub cmbImageFull_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbImageFull.SelectedIndexChanged
        If txtID.Enabled Then EnableNew() : Exit Sub
        g_XML.SelectSingleNode("Pages[@Id='" & txtID.Text & "']").Attributes("ImageFull").Value = cmbImageFull.SelectedItem
        ' Reloads the picture unless the owner form is showing the blank image and the page has a
        ' blank image set.
        If DirectCast(g_SelectedPage.Controls("imgPodklad").FindForm, frmFenraVik).IsBlankImage = False OrElse
            g_XML.SelectSingleNode("Pages[@Id='" & txtID.Text & "']").Attributes("ImageBlank").Value.Trim = "" Then
            DirectCast(g_SelectedPage.Controls("imgPodklad"), PictureBox).Load((g_FormDir + cmbImageFull.SelectedItem).Replace("\", "/"))
        End If
    End Sub

    Private Sub txtOutputName_TextChanged(sender As Object, e As EventArgs) Handles txtOutputName.TextChanged
        Dim l_Value As Boolean
        ' Both acquisition buttons need an output name, because it names the saved JPEG files.
        l_Value = txtOutputName.Text.Trim <> ""
        btnPC.Enabled = l_Value
        btnScanner.Enabled = l_Value
    End Sub

    Private Sub cmbImageBlank_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbImageBlank.SelectedIndexChanged
        If txtID.Enabled Then Exit Sub
        ' ImageBlank is stored empty when single-image is checked or nothing is selected.
        g_XML.SelectSingleNode("Pages[@Id='" & txtID.Text & "']").Attributes("ImageBlank").Value = IIf(chkSingleImage.Checked = False AndAlso cmbImageBlank.SelectedIndex >= 0, cmbImageBlank.SelectedItem, "")

        If chkSingleImage.Checked = False AndAlso cmbImageBlank.SelectedIndex >= 0 Then
            If DirectCast(g_SelectedPage.Controls("imgPodklad").FindForm, frmFenraVik).IsBlankImage Then
                DirectCast(g_SelectedPage.Controls("imgPodklad"), PictureBox).Load((g_FormDir + cmbImageBlank.SelectedItem).Replace("\", "/"))
            End If
        End If
    End Sub

    Private Sub chkSingleImage_CheckedChanged(sender As Object, e As EventArgs) Handles chkSingleImage.CheckedChanged
        If chkSingleImage.Checked Then
            ' Clearing the selection raises cmbImageBlank_SelectedIndexChanged, which in edit mode
            ' empties the ImageBlank attribute.
            cmbImageBlank.SelectedIndex = -1
            cmbImageBlank.Enabled = False
        Else
            cmbImageBlank.Enabled = True
        End If
    End Sub

End Class

''' <summary>
''' Drives the main form through layout editing of the DEMO sample and checks both the controls on
''' screen and the XML layout element each control keeps in its Tag. Each test opens the form
''' through EditDemo, gives the handler for the dialog it expects, then fires the menu item or mouse
''' event that brings that dialog up, and asserts afterwards. Existing fields are edited through
''' ClickField followed by itmOprava or itmZruseni, and new fields are made through Drag. Pages are
''' edited by a mouse-up on Panel1 for a new page or on TabControl for the current one. Layout
''' values stay in form units, while screen positions are scaled by the tab width over FormWidth.
''' </summary>
Public Class EditModeTests

    ''' <summary>Opens the sample form in edit mode and switches to layout editing (Editace).</summary>
    Private Function EditDemo() As frmFenraVik
        ' Prepare comes before opening, because the tests below write pictures and layout files
        ' into the forms folder.
        Samples.Prepare()
        Dim l_Form = OpenForm("/Edit", "Formulář", "DEMO.xml")
        ' Every ClickField and Drag below depends on this click having been made first.
        l_Form.itmOpravy.PerformClick()
        Return l_Form
    End Function

    Private Shared Function Mouse(ByVal p_X As Integer, ByVal p_Y As Integer) As MouseEventArgs
        ' Left button, one click and no wheel delta, at coordinates in the receiving control's
        ' client space.
        Return New MouseEventArgs(MouseButtons.Left, 1, p_X, p_Y, 0)
    End Function

    ''' <summary>A click on a field, which opens the Opravit/Zrušit menu for it.</summary>
    Private Sub ClickField(ByVal p_Field As Control)
        ' Press and release land at the same point, (3,3), inside the field, so no movement is
        ' seen between them.
        Ui.Invoke(p_Field, "OnMouseDown", Mouse(3, 3))
        Ui.Invoke(p_Field, "OnMouseUp", Mouse(3, 3))
    End Sub

    ''' <summary>A drag over the page picture; the field editor it opens gets the action.</summary>
    Private Sub Drag(ByVal p_Ui As Ui, ByVal p_Form As frmFenraVik, ByVal p_From As Point, ByVal p_To As Point, ByVal p_Action As Action(Of frmChangeFieldParams))
        ' imgPodklad is the page picture on the selected tab, so the drag is aimed at it rather
        ' than at the tab.
        Dim l_Picture As Control = p_Form.TabControl.SelectedTab.Controls("imgPodklad")
        Ui.Invoke(l_Picture, "OnMouseDown", Mouse(p_From.X, p_From.Y))
        ' Only one move is sent, so the band's final size comes straight from the press point and
        ' this point.
        Ui.Invoke(l_Picture, "OnMouseMove", Mouse(p_To.X, p_To.Y))
        ' __NEW__ is the band shown while dragging, and it must exist between the move and the
        ' release.
        Dim l_Band As Control = p_Form.TabControl.SelectedTab.Controls("__NEW__")
        Assert.IsType(Of ctlNewField)(l_Band)
        ' The band is normalised to its top-left corner. A drag from (40,300) to (160,320) gives
        ' Rectangle(40,300,120,20), and the reverse drag gives the same rectangle.
        Assert.Equal(New Rectangle(Math.Min(p_From.X, p_To.X), Math.Min(p_From.Y, p_To.Y), Math.Abs(p_To.X - p_From.X), Math.Abs(p_To.Y - p_From.Y)), l_Band.Bounds)
        ' The handler is given before the release because the release is the step that brings up
        ' the field editor. Shut then closes the editor after the caller's changes.
        p_Ui.OnForm(Of frmChangeFieldParams)(Sub(d)
                                                 p_Action(d)
                                                 Shut(d)
                                             End Sub)
        Ui.Invoke(l_Picture, "OnMouseUp", Mouse(p_To.X, p_To.Y))
        ' Once the editor has closed, the band must be gone whether or not a field was created.
        Assert.False(p_Form.TabControl.SelectedTab.Controls.ContainsKey("__NEW__"))
    End Sub

    ''' <summary>
    ''' Closes the field editor as a user does. Under Mono the disabled Id box is still validated on
    ''' closing: an Id that exists is refused once (the message is answered) and the second close goes.
    ''' </summary>
    Private Shared Sub Shut(ByVal p_Dialog As Form)
        p_Dialog.Close()
        ' IsDisposed is tested first, so Visible is never read on a disposed dialog.
        If Not p_Dialog.IsDisposed AndAlso p_Dialog.Visible Then p_Dialog.Close()
    End Sub

    Private Shared Function Layout(ByVal p_Control As Control) As XmlElement
        ' The Tag holds the live XmlElement, so attributes set through it, as in the font test,
        ' change the layout itself.
        Return CType(p_Control.Tag, XmlElement)
    End Function

    <Fact>
    Public Sub EditingAFieldMovesItAndWritesTheLayout()
        Using l_Ui As New Ui, l_Form = EditDemo()
            Dim l_Name As ctlGet = Field(l_Form, "1", "NAME")
            ' This is screen pixels per layout unit, the tab's client width over the form width.
            ' With a scale of 0.4, a Left of 400 becomes CInt(160) pixels while the layout keeps
            ' "400".
            Dim l_Scale As Double = l_Form.TabControl.SelectedTab.ClientSize.Width / l_Form.FormWidth
            l_Ui.OnForm(Of frmChangeFieldParams)(Sub(d)
                                                     d.txtLeft.Value = 400
                                                     d.txtWidth.Value = 600
                                                     d.cmbAlignment.SelectedItem = "Right"
                                                     d.txtMaxChars.Value = 20
                                                     d.chkBold.Checked = True
                                                     Shut(d)
                                                 End Sub)
            ' Clicking the field and then itmOprava opens the field editor for NAME, which runs
            ' the handler given above.
            ClickField(l_Name)
            l_Form.itmOprava.PerformClick()
            Assert.Equal(CInt(400 * l_Scale), l_Name.Left)
            Assert.Equal(CInt(600 * l_Scale), l_Name.Width)
            Assert.Equal(HorizontalAlignment.Right, l_Name.TextAlign)
            Assert.Equal(20, l_Name.MaxChars)
            ' The XML keeps the typed, unscaled units, and the bold flag is written as "1".
            Assert.Equal("400", Layout(l_Name).GetAttribute("Left"))
            Assert.Equal("Right", Layout(l_Name).GetAttribute("Alignment"))
            Assert.Equal("1", Layout(l_Name).GetAttribute("FontBold"))
        End Using
    End Sub

    <Fact>
    Public Sub AFieldWithALargeFontOpensWithItsFontSize()
        Using l_Ui As New Ui, l_Form = EditDemo()
            Dim l_Name As ctlGet = Field(l_Form, "1", "NAME")
            ' Height and FontSize are set straight in the layout element before the editor opens.
            ' The editor must show 45, and closing it without changes must leave "45" in the
            ' layout.
            Layout(l_Name).SetAttribute("Height", "200")
            Layout(l_Name).SetAttribute("FontSize", "45")
            Dim l_Shown As Decimal = 0
            l_Ui.OnForm(Of frmChangeFieldParams)(Sub(d)
                                                     l_Shown = d.txtFontSize.Value
                                                     Shut(d)
                                                 End Sub)
            ClickField(l_Name)
            l_Form.itmOprava.PerformClick()
            Assert.Equal(45D, l_Shown)
            Assert.Equal("45", Layout(l_Name).GetAttribute("FontSize"))
        End Using
    End Sub

    <Fact>
    Public Sub ZrusitDeletesAFieldAndASwitchGroupWithItsLastOption()
        Using l_Ui As New Ui, l_Form = EditDemo()
            ' The page element is taken before any deletion, because once ICO is removed its
            ' control and Tag no longer lead to it.
            Dim l_Page As XmlNode = Layout(Field(l_Form, "1", "ICO")).ParentNode
            ' ICO is a plain field, while SW1 and SW2 are the options of group SW. Removing SW2,
            ' the last option, also removes the group element.
            For Each l_Id In {"ICO", "SW1", "SW2"}
                ClickField(Field(l_Form, "1", l_Id))
                l_Form.itmZruseni.PerformClick()
                Assert.Null(Field(l_Form, "1", l_Id))
            Next
            ' Each deletion asks one confirmation naming the Id, so there are three in all, in
            ' deletion order.
            Assert.Equal({"Opravdu zrušit pole s Id='ICO'", "Opravdu zrušit pole s Id='SW1'", "Opravdu zrušit pole s Id='SW2'"}, l_Ui.Messages)
            Assert.Null(l_Page.SelectSingleNode("Field[@Id='ICO']"))
            Assert.Null(l_Page.SelectSingleNode("Field[@Id='SW']"))
            ' ISW is a separate group and must survive.
            Assert.NotNull(l_Page.SelectSingleNode("Field[@Id='ISW']"))
        End Using
    End Sub

    <Fact>
    Public Sub DraggingANewFieldOfEveryTypePutsItOnThePageAndInTheLayout()
        Using l_Ui As New Ui, l_Form = EditDemo()
            Dim l_Page As XmlNode = Layout(Field(l_Form, "1", "NAME")).ParentNode
            ' Thirteen types are each created once on page 1, and the loop index gives each one a
            ' distinct Id and row.
            Dim l_Types As String() = {"Text", "Numeric", "Digits", "Date", "Check", "ReadOnly", "Calculate", "Copy", "Invisible", "Switch", "InverseSwitch", "List", "EditBox"}
            For l_Index = 0 To l_Types.Length - 1
                Dim l_Type As String = l_Types(l_Index)
                ' Rows are 30 apart and each band is 20 high, so bands never overlap. Index 12
                ' (EditBox) drags from (40,660) to (160,680).
                Dim l_Top As Integer = 300 + l_Index * 30
                Drag(l_Ui, l_Form, New Point(40, l_Top), New Point(160, l_Top + 20),
                     Sub(d)
                         d.cmbTYPE.SelectedItem = l_Type
                         ' The Ids run NEW0 to NEW12, so NEW6 is the Calculate field, NEW7 the
                         ' Copy field, and GROUP9 and GROUP10 are the switch groups.
                         d.txtID.Text = "NEW" & l_Index
                         Select Case l_Type
                             Case "Calculate"
                                 ' The menu handler is invoked directly with the strana1.txtA
                                 ' item, as a click on it would do, and then *2 is appended. This
                                 ' gives the expression checked at the end.
                                 Ui.Invoke(d, "mnuXMLField_ItemClicked", d.mnuXMLField, New ToolStripItemClickedEventArgs(d.mnuXMLField.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = "strana1.txtA")))
                                 d.txtExpresion.Text &= "*2"
                             Case "Copy"
                                 ' The Copy field takes NAME's value, which is checked later as
                                 ' NEW7.
                                 d.cmbExpresion.SelectedItem = "strana1.txtNAME"
                             Case "Switch", "InverseSwitch"
                                 ' Each switch type names a new group, and the option is created
                                 ' inside it.
                                 d.cmbMaster.Text = "GROUP" & l_Index
                             Case "List"
                                 ' The List field is given key and display field names and one
                                 ' option row before btnNew is clicked.
                                 d.txtKeyField.Text = "Key"
                                 d.txtDisplayField.Text = "Text"
                                 d.grdOption.Rows.Add("K", "Klíč")
                         End Select
                         Ui.Click(d.btnNew)
                     End Sub)
                Assert.NotNull(Field(l_Form, "1", "NEW" & l_Index))
                Dim l_Xml As XmlElement = Layout(Field(l_Form, "1", "NEW" & l_Index))
                ' Switch options are written as Type Check inside a group element, so their page
                ' is two levels up. The group itself keeps the switch type, as checked for
                ' GROUP10.
                Assert.Equal(If(l_Type.EndsWith("Switch"), "Check", l_Type), l_Xml.GetAttribute("Type"))
                Assert.Equal(l_Page, If(l_Type.EndsWith("Switch"), l_Xml.ParentNode.ParentNode, l_Xml.ParentNode))
            Next
            Dim l_Scale As Double = l_Form.TabControl.SelectedTab.ClientSize.Width / l_Form.FormWidth
            ' The stored Left is the screen value 40 divided by the scale, so with a scale of 0.4
            ' it would be 100.
            Assert.Equal(CInt(40 / l_Scale), CInt(Layout(Field(l_Form, "1", "NEW0")).GetAttribute("Left")))
            Assert.Equal("strana1.txtA*2", Layout(Field(l_Form, "1", "NEW6")).GetAttribute("Expresion"))
            ' The calculated field shows its result with two decimals as soon as it is created.
            Assert.Equal("200000000.00", Field(l_Form, "1", "NEW6").Text)
            Assert.Equal(Field(l_Form, "1", "NAME").Text, Field(l_Form, "1", "NEW7").Text)
            Assert.Equal("InverseSwitch", l_Page.SelectSingleNode("Field[@Id='GROUP10']").Attributes("Type").Value)
        End Using
    End Sub

    <Fact>
    Public Sub TheCreateButtonWaitsForWhatTheChosenTypeNeeds()
        Using l_Ui As New Ui, l_Form = EditDemo()
            ' One state is recorded after each type change, with the Id already filled in.
            Dim l_States As New List(Of Boolean)
            Drag(l_Ui, l_Form, New Point(40, 300), New Point(160, 320),
                 Sub(d)
                     d.txtID.Text = "NEW"
                     For Each l_Type In {"Text", "Copy", "List", "Text"}
                         d.cmbTYPE.SelectedItem = l_Type
                         l_States.Add(d.btnNew.Enabled)
                     Next
                 End Sub)
            ' Text needs only an Id, while Copy and List stay disabled without their extra inputs.
            ' Going back to Text enables the button again, so the state is recomputed on every
            ' change.
            Assert.Equal({True, False, False, True}, l_States)
        End Using
    End Sub

    <Fact>
    Public Sub ASwitchOptionJoinsAnExistingGroup()
        Using l_Ui As New Ui, l_Form = EditDemo()
            Drag(l_Ui, l_Form, New Point(40, 300), New Point(60, 320),
                 Sub(d)
                     d.cmbTYPE.SelectedItem = "Switch"
                     d.txtID.Text = "SW3"
                     ' SW is an existing group, so the option is added to it instead of a new
                     ' group being made.
                     d.cmbMaster.SelectedItem = "SW"
                     Ui.Click(d.btnNew)
                 End Sub)
            Dim l_Group As XmlNode = Layout(Field(l_Form, "1", "SW1")).ParentNode
            ' The new option is appended after the existing ones in the same group element.
            Assert.Equal({"SW1", "SW2", "SW3"}, l_Group.SelectNodes("Option").Cast(Of XmlElement).Select(Function(o) o.GetAttribute("Id")).ToArray())
            Field(l_Form, "1", "SW3").Text = "X"
            ' Setting SW3 leaves SW1 without "X", which shows the new option acting within the
            ' shared group.
            Assert.False(Field(l_Form, "1", "SW1").Text.StartsWith("X"))
        End Using
    End Sub

    <Fact>
    Public Sub EachDialogRefusesAnIdThatExists()
        Using l_Ui As New Ui, l_Form = EditDemo()
            Drag(l_Ui, l_Form, New Point(40, 300), New Point(160, 320),
                 Sub(d)
                     d.txtID.Text = "NAME"
                     Dim l_Check As New ComponentModel.CancelEventArgs
                     ' NAME is taken, so validation must cancel and also empty the box.
                     Ui.Invoke(d.txtID, "OnValidating", l_Check)
                     Assert.True(l_Check.Cancel)
                     Assert.Equal("", d.txtID.Text)
                 End Sub)
            ' Page Id 2 already exists, and the page dialog must refuse it in the same way.
            l_Ui.OnForm(Of frmChangePageParams)(Sub(d)
                                                    d.txtID.Text = "2"
                                                    Dim l_Check As New ComponentModel.CancelEventArgs
                                                    Ui.Invoke(d.txtID, "OnValidating", l_Check)
                                                    Assert.True(l_Check.Cancel)
                                                    Assert.Equal("", d.txtID.Text)
                                                    Shut(d)
                                                End Sub)
            ' A mouse-up on Panel1 opens the page dialog with an editable Id, unlike the one
            ' opened from TabControl in the next test.
            Ui.Invoke(l_Form.Panel1, "OnMouseUp", Mouse(5, 5))
            ' Each dialog gives one message for its refusal.
            Assert.Equal({"Toto Id již existuje!", "Toto Id již existuje!"}, l_Ui.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub PageSettingsEditThePageAndASinglePicturePageHasNoBlank()
        Using l_Ui As New Ui, l_Form = EditDemo()
            l_Ui.OnForm(Of frmChangePageParams)(Sub(d)
                                                    ' Opened from the tab control, the dialog edits the
                                                    ' current page, so its Id cannot be changed.
                                                    Assert.False(d.txtID.Enabled)
                                                    Assert.Equal("_DEMO1.jpg", d.cmbImageBlank.SelectedItem)
                                                    d.txtTitle.Text = "První strana"
                                                    ' A single-picture page keeps no blank picture, so
                                                    ' ImageBlank is emptied on closing.
                                                    d.chkSingleImage.Checked = True
                                                    Shut(d)
                                                End Sub)
            Ui.Invoke(l_Form.TabControl, "OnMouseUp", Mouse(5, 5))
            Dim l_Page As XmlElement = CType(Layout(Field(l_Form, "1", "NAME")).ParentNode, XmlElement)
            Assert.Equal("První strana", l_Form.TabControl.TabPages("Strana1").Text)
            Assert.Equal("První strana", l_Page.GetAttribute("Title"))
            Assert.Equal("", l_Page.GetAttribute("ImageBlank"))
        End Using
    End Sub

    <Fact>
    Public Sub ANewPageComesFromAPdfAndAppearsAsATab()
        Dim l_Pdf As String = Path.Combine(Samples.NewFolder(), "fenravik-page.pdf")
        ' A one-page PDF of 60 by 80 points holding DEMO2.jpg serves as the source of the page.
        Dim l_Maker As New EkoSoftPDF.clsPDF(New iTextSharp.text.Rectangle(60, 80))
        l_Maker.PutImage(Path.Combine(Samples.Base, "samples", "forms", "DEMO", "DEMO2.jpg"))
        l_Maker.SavePDF(l_Pdf)
        Using l_Ui As New Ui, l_Form = EditDemo()
            l_Ui.OnForm(Of frmChangePageParams)(Sub(d)
                                                    d.txtID.Text = "3"
                                                    d.txtTitle.Text = "Strana 3"
                                                    d.txtOutputName.Text = "DEMO3"
                                                    l_Ui.ChooseFile(d.GetImage, l_Pdf)
                                                    ' btnPC converts the chosen PDF and names the
                                                    ' pictures from txtOutputName, giving DEMO3.jpg as
                                                    ' the full picture and _DEMO3.jpg as the blank.
                                                    Ui.Click(d.btnPC)
                                                    Assert.Equal("DEMO3.jpg", d.cmbImageFull.SelectedItem)
                                                    Assert.Equal("_DEMO3.jpg", d.cmbImageBlank.SelectedItem)
                                                    ' Unchecking keeps a blank picture for the page.
                                                    d.chkSingleImage.Checked = False
                                                    d.cmbImageBlank.SelectedItem = "_DEMO3.jpg"
                                                    Ui.Click(d.btnNew)
                                                    Shut(d)
                                                End Sub)
            Ui.Invoke(l_Form.Panel1, "OnMouseUp", Mouse(5, 5))
            ' The page creation asks this question, and the blank picture file below is checked
            ' after it.
            Assert.Contains("Vytvořit obrázek be podkladu ?", l_Ui.Messages)
            Assert.True(File.Exists(Path.Combine(Samples.FormsDir(), "DEMO", "DEMO3.jpg")))
            Assert.True(File.Exists(Path.Combine(Samples.FormsDir(), "DEMO", "_DEMO3.jpg")))
            Assert.Equal("Strana 3", l_Form.TabControl.TabPages("Strana3").Text)
            Assert.NotNull(l_Form.itmTISK.DropDownItems("itmStrana3"))
            Assert.NotNull(l_Form.mnuFormular.DropDownItems("itmShowStrana3"))
            ' The layout is saved while the form is still open, so the file read after the Using
            ' holds page 3.
            l_Form.itmSaveSource.PerformClick()
        End Using
        Dim l_Saved As New XmlDocument
        l_Saved.Load(Path.Combine(Samples.FormsDir(), "DEMO", "DEMO.xml"))
        Assert.Equal("DEMO3.jpg", l_Saved.SelectSingleNode("Formular/Pages[@Id='3']/@ImageFull").Value)
    End Sub

    <Fact>
    Public Sub ATwoPagePdfGivesAJpgForEachPageAndTheNewPageTakesTheFirst()
        Dim l_Pdf As String = Path.Combine(Samples.NewFolder(), "fenravik-two.pdf")
        Dim l_Maker As New EkoSoftPDF.clsPDF(New iTextSharp.text.Rectangle(60, 80))
        l_Maker.PutImage(Path.Combine(Samples.Base, "samples", "forms", "DEMO", "DEMO2.jpg"))
        ' The PDF has two pages from two different pictures, and each converted JPG is written
        ' next to the PDF with a _1 or _2 suffix.
        l_Maker.NewPage()
        l_Maker.PutImage(Path.Combine(Samples.Base, "samples", "forms", "OLD", "OLDb.jpg"))
        l_Maker.SavePDF(l_Pdf)
        Using l_Ui As New Ui, l_Form = EditDemo()
            ' No is the answer given here, and the test checks at the end that _DVA.jpg was not
            ' made.
            l_Ui.Answer(DialogResult.No)
            l_Ui.OnForm(Of frmChangePageParams)(Sub(d)
                                                    d.txtOutputName.Text = "DVA"
                                                    l_Ui.ChooseFile(d.GetImage, l_Pdf)
                                                    Ui.Click(d.btnPC)
                                                    Assert.Equal("DVA.jpg", d.cmbImageFull.SelectedItem)
                                                    Shut(d)
                                                End Sub)
            Ui.Invoke(l_Form.Panel1, "OnMouseUp", Mouse(5, 5))
        End Using
        Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(l_Pdf), "fenravik-two_2.JPG")))
        ' DVA.jpg has the size of the first page's JPG, which shows the new page took the first
        ' PDF page.
        Assert.Equal(New Bitmap(Path.Combine(Path.GetDirectoryName(l_Pdf), "fenravik-two_1.JPG")).Size, New Bitmap(Path.Combine(Samples.FormsDir(), "DEMO", "DVA.jpg")).Size)
        Assert.False(File.Exists(Path.Combine(Samples.FormsDir(), "DEMO", "_DVA.jpg")))
    End Sub

    <Fact>
    Public Sub SavedLayoutChangesShowWhenTheFormReopens()
        Using l_Ui As New Ui
            ' The form is not in a Using, because it is closed by hand and the test waits for its
            ' disposal.
            Dim l_Form = EditDemo()
            l_Ui.OnForm(Of frmChangeFieldParams)(Sub(d)
                                                     d.txtTop.Value = 250
                                                     Shut(d)
                                                 End Sub)
            ClickField(Field(l_Form, "1", "NAME"))
            l_Form.itmOprava.PerformClick()
            ' Yes answers the save question asked on closing.
            l_Ui.Answer(DialogResult.Yes)
            l_Form.Close()
            Ui.PumpUntil(Function() l_Form.IsDisposed)
            Assert.Equal("Uložit formulář ?", l_Ui.Messages.Last())
        End Using
        ' A fresh open reads the saved file, so a Top of "250" there proves the edit was written.
        Using l_Ui As New Ui, l_Form = OpenForm("/Edit", "Formulář", "DEMO.xml")
            Assert.Equal("250", Layout(Field(l_Form, "1", "NAME")).GetAttribute("Top"))
        End Using
    End Sub

    <Fact>
    Public Sub ANewFormGetsItsFolderLayoutAndFirstPageFromTheScanner()
        Samples.Prepare()
        Dim l_Dir As String = Path.Combine(Samples.FormsDir(), "NOVY")
        ' A NOVY folder left by an earlier run is removed, so the dialog creates the form anew.
        If Directory.Exists(l_Dir) Then Directory.Delete(l_Dir, True)
        ' This variable supplies the scanned image for btnScanner below.
        Environment.SetEnvironmentVariable("FENRAVIK_SCANNER_IMAGE", Path.Combine(Samples.Base, "samples", "forms", "OLD", "OLDb.jpg"))
        Using l_Ui As New Ui, l_New As New frmNewForms
            ' The first handler fills in the new form's name and title. The second handles the
            ' page dialog for page 1.
            l_Ui.OnForm(Of frmNewForms)(Sub(d)
                                            d.txtName.Text = "NOVY"
                                            d.txtTitle.Text = "Nový formulář"
                                            Ui.Click(d.btnOK)
                                        End Sub)
            l_Ui.OnForm(Of frmChangePageParams)(Sub(d)
                                                    d.txtID.Text = "1"
                                                    d.txtTitle.Text = "Strana 1"
                                                    d.txtOutputName.Text = "NOVY1"
                                                    Ui.Click(d.btnScanner)
                                                    Ui.Click(d.btnNew)
                                                    ' btnNew may already have closed the dialog, so Shut
                                                    ' runs only if it still exists.
                                                    If Not d.IsDisposed Then Shut(d)
                                                End Sub)
            l_New.ShowDialog()
            Assert.Equal("NOVY", l_New.NewFormName)
        End Using
        ' The variable is cleared so later tests find no scanner.
        Environment.SetEnvironmentVariable("FENRAVIK_SCANNER_IMAGE", Nothing)
        Dim l_Layout As New XmlDocument
        l_Layout.Load(Path.Combine(l_Dir, "NOVY.xml"))
        Assert.Equal("Nový formulář", l_Layout.SelectSingleNode("Formular/@Title").Value)
        Assert.Equal("210", l_Layout.SelectSingleNode("Formular/@PageWidth").Value)
        Assert.Equal("NOVY1.jpg", l_Layout.SelectSingleNode("Formular/Pages[@Id='1']/@ImageFull").Value)
        ' The scanned page gets both a full and a blank picture.
        Assert.True(File.Exists(Path.Combine(l_Dir, "_NOVY1.jpg")))
        Using l_Ui As New Ui, l_Form = OpenForm("/Edit", "Formulář", "NOVY.xml")
            Assert.Equal("Strana 1", l_Form.TabControl.TabPages("Strana1").Text)
            Assert.NotNull(CType(l_Form.TabControl.TabPages("Strana1").Controls("imgPodklad"), PictureBox).Image)
        End Using
    End Sub

    <Fact>
    Public Sub WithNoScannerThePageDialogSaysSo()
        Samples.Prepare()
        ' The variable is cleared here explicitly, so no scanner is found whatever an earlier test
        ' set.
        Environment.SetEnvironmentVariable("FENRAVIK_SCANNER_IMAGE", Nothing)
        Using l_Ui As New Ui, l_Form = EditDemo()
            l_Ui.OnForm(Of frmChangePageParams)(Sub(d)
                                                    d.txtOutputName.Text = "SCAN"
                                                    Ui.Click(d.btnScanner)
                                                    Shut(d)
                                                End Sub)
            Ui.Invoke(l_Form.Panel1, "OnMouseUp", Mouse(5, 5))
            ' The missing scanner is reported once, and nothing else is asked.
            Assert.Equal({"Žádné zařízení pro skenování není připojen"}, l_Ui.Messages)
        End Using
    End Sub
End Class

''' <summary>
''' Each test drives the program's starter window or its form window through the arguments the
''' program would receive, then checks pages, field values, menus and message boxes. Samples.Prepare
''' comes first in most tests, so that forms and data are fresh copies and EkoSoftDir points at a
''' new data folder. A Ui object is created before any window opens, because its timer answers the
''' message boxes, records their texts and runs checks on forms shown inside the program's own modal
''' loops. Tests that run the update check empty the server folders first and may offer a version.
''' </summary>
Public Class StarterTests

    ''' <summary>Shows the starter as the program does, with these arguments in place of Command().</summary>
    Public Shared Function Start(ParamArray p_Args As String()) As PelvoVex_Forms
        ' The starter is created directly, without the program's startup code.
        Dim l_Starter As New PelvoVex_Forms
        l_Starter.Show()
        ' g_CmdLines is non-public and is written only after Show returns, so the tests rely on
        ' the starter using its arguments on later messages, which PumpUntil delivers. SetField
        ' walks up the base types until it finds the field.
        Ui.SetField(l_Starter, "g_CmdLines", p_Args)
        Return l_Starter
    End Function

    <Fact>
    Public Sub WithoutArgumentsItChecksForUpdatesThenGuardsEditModeWithThePassword()
        Samples.Prepare()
        ' With the update folder emptied, no INSTALL.XML is served, so the update check fails with
        ' the one message asserted below.
        Vendor.Reset()
        Using l_Ui As New Ui
            Dim l_Starter As PelvoVex_Forms = Start("")
            ' Label2 must hold a four-part dotted version, such as 1.0.0.0.
            Assert.Matches("^\d+\.\d+\.\d+\.\d+$", l_Starter.Label2.Text)
            ' While this pumps, the Ui timer answers the error box with OK, because that box has
            ' only an OK button.
            Ui.PumpUntil(Function() l_Starter.txtPassword.Visible)
            ' Single also fails if a second message box appeared.
            Assert.StartsWith("Chyba při kontrole nové verze programu!", l_Ui.Messages.Single())
            Assert.True(l_Starter.btnAbort.Visible)
            l_Starter.txtPassword.Text = "nesprávné heslo"
            ' The pause lets the starter react to the changed text before the checks.
            Ui.Pump(200)
            Assert.True(l_Starter.Visible)
            ' A wrong password neither closes the starter nor opens the form window.
            Assert.Empty(Application.OpenForms.OfType(Of frmFenraVik))
            l_Starter.btnAbort.PerformClick()
            Ui.PumpUntil(Function() l_Starter.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub WithAFormItOpensItsPagesAndFields()
        Samples.Prepare()
        Vendor.Reset()
        ' Offering exactly the running version makes the update check finish without a message.
        Vendor.Offer(Vendor.ProgramVersion)
        Dim l_Seen As frmFenraVik = Nothing
        Using l_Ui As New Ui
            ' The action runs once, on the next frmFenraVik shown, from inside the starter's loop.
            ' If it throws, Ui closes the form and the next PumpUntil rethrows the failure.
            l_Ui.OnForm(Of frmFenraVik)(
                Sub(f)
                    l_Seen = f
                    Assert.Equal(2, f.TabControl.TabPages.Count)
                    ' Field casts the control txt<Id> on Strana1 to ctlGet, so each id must exist
                    ' with that name.
                    For Each l_Id In {"NAME", "ICO", "A", "B", "SUM", "DATUM", "CHK", "CHKTEXT", "SW1", "SW2", "ISW1", "ISW2", "LIST1", "LIST2", "NOTE", "RO", "COPY", "INV"}
                        Assert.NotNull(Field(f, "1", l_Id))
                    Next
                    ' Edit mode shows sample contents of each field's full length.
                    Assert.Equal(40, Field(f, "1", "NAME").Text.Length)
                    Dim l_Picture = CType(f.TabControl.TabPages("Strana1").Controls("imgPodklad"), PictureBox)
                    Assert.NotNull(l_Picture.Image)
                    ' In edit mode the page picture is the file with the underscore prefix;
                    ' itmPodklad switches it to the plain file.
                    Assert.EndsWith("/_DEMO1.jpg", l_Picture.ImageLocation)
                    f.itmPodklad.PerformClick()
                    Assert.EndsWith("/DEMO1.jpg", l_Picture.ImageLocation)
                    Assert.False(l_Picture.ImageLocation.EndsWith("_DEMO1.jpg"))
                    f.mnuFormular.DropDownItems("itmShowStrana2").PerformClick()
                    Assert.Equal("Strana2", f.TabControl.SelectedTab.Name)
                    ' Closing raises the quit question, which Ui answers Yes by default.
                    f.Close()
                End Sub)
            Dim l_Starter As PelvoVex_Forms = Start("/Edit", "Formulář", "DEMO.xml")
            ' The starter disposes itself only after the form window closes, so the wait is
            ' doubled to 60 seconds.
            Ui.PumpUntil(Function() l_Starter.IsDisposed, 60)
            ' Without this check, a starter that closed without opening the form window would
            ' still pass.
            Assert.NotNull(l_Seen)
            ' The only message is the quit question, because the offered version raised no update
            ' error.
            Assert.Equal({"Opravdu skončit ?"}, l_Ui.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub FillModeLoadsThePageDataFromTheDataFolder()
        Samples.Prepare()
        ' Without /Edit the form window opens in fill mode, reading the sample data from the
        ' EkoSoftDir folder.
        Using l_Ui As New Ui, l_Form = OpenForm("Formulář", "DEMO.xml")
            Assert.Equal("Jan Novák", Field(l_Form, "1", "NAME").Text)
            ' SUM keeps two decimals, and DATUM is shown as day.month.year.
            Assert.Equal("1500.50", Field(l_Form, "1", "SUM").Text)
            Assert.Equal("15.12.2026", Field(l_Form, "1", "DATUM").Text)
            Assert.Equal("PRG", Field(l_Form, "1", "LIST2").Text)
            Assert.Equal("První řádek" & vbCrLf & "Druhý řádek", Field(l_Form, "1", "NOTE").Text)
            ' COPY shows the same value as NAME.
            Assert.Equal("Jan Novák", Field(l_Form, "1", "COPY").Text)
            ' In fill mode the menu has no mnuEdit item.
            Assert.False(l_Form.MainMenuStrip.Items.ContainsKey("mnuEdit"))
        End Using
    End Sub

    <Fact>
    Public Sub AClickOnASwitchOptionSelectsItAndClearsTheRestOfItsGroup()
        Samples.Prepare()
        Using l_Ui As New Ui, l_Form = OpenForm("Formulář", "DEMO.xml")
            Dim l_Sw1 As ctlGet = Field(l_Form, "1", "SW1"), l_Sw2 As ctlGet = Field(l_Form, "1", "SW2")
            Dim l_Isw1 As ctlGet = Field(l_Form, "1", "ISW1"), l_Isw2 As ctlGet = Field(l_Form, "1", "ISW2")
            ' A mouse click lands on the option's text box; a wider option shows a label over it.
            Ui.Invoke(l_Sw2._MyTextBox, "OnClick", EventArgs.Empty)
            ' Clicking SW2 marks it X and blanks SW1.
            Assert.Equal({" ", "X"}, {l_Sw1.Text, l_Sw2.Text})
            ' An InverseSwitch marks the selected option blank and the others with X.
            Ui.Invoke(l_Isw2._MyLabel, "OnClick", EventArgs.Empty)
            ' The inverse group uses three-character texts: the selected ISW2 becomes three spaces
            ' and ISW1 becomes XXX.
            Assert.Equal({"XXX", "   "}, {l_Isw1.Text, l_Isw2.Text})
            Ui.Invoke(l_Sw2._MyTextBox, "OnClick", EventArgs.Empty)
            ' A second click on the selected SW2 clears it, leaving the whole group blank.
            Assert.Equal({" ", " "}, {l_Sw1.Text, l_Sw2.Text})
        End Using
    End Sub

    <Fact>
    Public Sub OldPdtPagesAreConvertedAndFilledFromPdu()
        Samples.Prepare()
        ' Each .pdt file becomes one page, so two files give two tabs.
        Using l_Ui As New Ui, l_Form = OpenForm("Formulář", "OLDa.pdt", "OLDb.pdt")
            Assert.Equal(2, l_Form.TabControl.TabPages.Count)
            Assert.Equal("Petr Dvořák", Field(l_Form, "1", "FORM_1").Text)
            Assert.Equal("150.25", Field(l_Form, "1", "FORM_4").Text)
            Assert.Equal("X", Field(l_Form, "1", "FORM_7").Text)
            ' FORM_8 is only checked not to start with X.
            Assert.False(Field(l_Form, "1", "FORM_8").Text.StartsWith("X"))
            Assert.Equal("4455", Field(l_Form, "1", "FORM_9").Text)
            ' FORM_10 must load as an EditBox.
            Assert.Equal(ctlGet.MyControlType.EditBox, Field(l_Form, "1", "FORM_10").ControlType)
            ' An empty numeric field on page 2 shows 0.00.
            Assert.Equal("0.00", Field(l_Form, "2", "FORM_3").Text)
        End Using
    End Sub

    <Fact>
    Public Sub OldPdtDataAreSavedBackToTheLinesTheyCameFrom()
        Dim l_Data As String = Samples.Prepare()
        ' A blank line after the first record of the page description, whose first line is its
        ' header, leaves the second line of the data file empty.
        For Each l_File In {Path.Combine(Samples.FormsDir(), "OLD", "OLDa.pdt"), Path.Combine(l_Data, "OLDa.pdu")}
            ' Both files are read and written in code page 1250.
            Dim l_Lines As List(Of String) = File.ReadAllLines(l_File, Global.System.Text.Encoding.GetEncoding(1250)).ToList()
            ' In the .pdt the blank line goes after the header and the first record, at index 2.
            ' In the .pdu it goes after the first value, at index 1.
            l_Lines.Insert(If(l_File.EndsWith(".pdt"), 2, 1), "")
            File.WriteAllLines(l_File, l_Lines, Global.System.Text.Encoding.GetEncoding(1250))
        Next
        Using l_Ui As New Ui
            Dim l_Form = OpenForm("Formulář", "OLDa.pdt", "OLDb.pdt")
            ' FORM_2 still reads 100.25, so values are taken from their own lines and not shifted
            ' by the blank line.
            Assert.Equal("100.25", Field(l_Form, "1", "FORM_2").Text)
            Field(l_Form, "1", "FORM_1").Text = "Eva Malá"
            ' Queues Yes for the save question raised on closing.
            l_Ui.Answer(DialogResult.Yes)
            l_Form.Close()
            ' Waiting for disposal makes sure the save has finished before the file is read.
            Ui.PumpUntil(Function() l_Form.IsDisposed)
        End Using
        Dim l_Saved As String() = File.ReadAllLines(Path.Combine(l_Data, "OLDa.pdu"), Global.System.Text.Encoding.GetEncoding(1250))
        ' The file keeps 11 lines, including the blank one: the new FORM_1 value, the blank, then
        ' 100.25 and 50.00.
        Assert.Equal(11, l_Saved.Length)
        Assert.Equal({"Eva Malá", "", "100.25", "50.00"}, l_Saved.Take(4))
        ' The last line, index 10, must keep its text with the vertical bar in it.
        Assert.Equal("Text ve více|řádcích", l_Saved(10))
    End Sub

    <Fact>
    Public Sub TheFormWindowStartedWithoutAFormSaysSoAndCloses()
        ' Without Samples.Prepare, the window runs on whatever state earlier tests left.
        Using l_Ui As New Ui, l_Form As New frmFenraVik
            ' As the starter opens it, with no arguments to hand on.
            l_Form.CmdLines = New String() {}
            ' ShowDialog returns only because the Ui timer answers the message box and the form
            ' then closes itself.
            l_Form.ShowDialog()
            Assert.Equal({"Nelze spouštět samostatně!"}, l_Ui.Messages)
        End Using
    End Sub
End Class

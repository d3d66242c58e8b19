Imports System.ComponentModel
Imports System.Windows.Forms.Design

''' <summary>
''' Tests ctlGet, its drop-down property editor MyControlSetup and MyCombinedControl1. Input goes in
''' as window messages, and Grid stands in for a PropertyGrid.
''' </summary>
Public Class ControlTests

    ''' <summary>
    ''' What a PropertyGrid hands to a UITypeEditor: the edited ctlGet, its ControlType property, and a
    ''' drop-down in which the user works the setup control.
    ''' </summary>
    Private Class Grid
        Implements ITypeDescriptorContext, IWindowsFormsEditorService

        Public ReadOnly Property Instance As Object Implements ITypeDescriptorContext.Instance
        ''' <summary>
        ''' The editor finds ControlType through this descriptor. It is looked up by name on the
        ''' edited control.
        ''' </summary>
        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
        ''' <summary>
        ''' Plays the user inside the drop-down: it gets the setup control and works it, ending with
        ''' OK or Cancel.
        ''' </summary>
        Private ReadOnly g_User As Action(Of ctlGetSetup)

        Public Sub New(ByVal p_Control As ctlGet, ByVal p_User As Action(Of ctlGetSetup))
            Instance = p_Control
            PropertyDescriptor = TypeDescriptor.GetProperties(p_Control)("ControlType")
            g_User = p_User
        End Sub

        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
        ''' <summary>
        ''' Only the editor service is offered. Any other service request gets Nothing.
        ''' </summary>
        Public Function GetService(ByVal p_Type As Type) As Object Implements IServiceProvider.GetService
            Return If(p_Type Is GetType(IWindowsFormsEditorService), Me, Nothing)
        End Function
        ''' <summary>
        ''' Returning True lets the editor go on with the change.
        ''' </summary>
        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function
        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub
        Public Sub DropDownControl(ByVal p_Control As Control) Implements IWindowsFormsEditorService.DropDownControl
            ' Like a PropertyGrid's drop-down, it stays until the editor closes it, and the host
            ' stays alive after that. A close asked for while the control is put in, before the user
            ' acts, ends it, and the user's action then does not run.
            Dim l_DropDown As New Form
            ' Reset for each drop-down, so a close from an earlier edit cannot end this one.
            g_Closed = False
            l_DropDown.Controls.Add(p_Control)
            l_DropDown.Show()
            ' Pumping lets the drop-down create its handles and lets any close that the editor
            ' asks for during setup arrive before g_Closed is read.
            Ui.Pump(100)
            If Not g_Closed Then g_User(CType(p_Control, ctlGetSetup))
            ' Waits for the editor to call CloseDropDown but stops at the bound, so a drop-down
            ' that is never closed cannot hang the test.
            Ui.PumpUntil(Function() g_Closed, 5)
            ' The form is hidden, not disposed, so the setup control and its values are still
            ' there when the editor reads them after DropDownControl returns.
            l_DropDown.Hide()
        End Sub
        Private g_Closed As Boolean
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
            ' This is the only place g_Closed becomes True.
            g_Closed = True
        End Sub
        Public Function ShowDialog(ByVal p_Dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return p_Dialog.ShowDialog()
        End Function
    End Class

    ''' <summary>Types the keys into the box as the window system delivers them, as WM_CHAR messages.</summary>
    Private Shared Sub Keys(ByVal p_Box As Control, ByVal p_Keys As String)
        For Each l_Key As Char In p_Keys
            ' WndProc is protected, so it is reached through reflection. wParam carries the
            ' character code, and the box handles it as a typed key. No key-down message is sent.
            Ui.Invoke(p_Box, "WndProc", Message.Create(p_Box.Handle, &H102, New IntPtr(AscW(l_Key)), IntPtr.Zero))
        Next
    End Sub

    ''' <summary>Runs the action with the thread's culture set to Czech, as on a Czech Windows.</summary>
    Private Shared Sub InCzech(ByVal p_Action As Action)
        Dim l_Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("cs-CZ")
        Try
            p_Action()
        Finally
            ' The old culture comes back even when an assertion inside fails, so later tests do
            ' not run in Czech. Only CurrentCulture changes; the UI culture is left alone.
            Threading.Thread.CurrentThread.CurrentCulture = l_Culture
        End Try
    End Sub

    <Fact>
    Public Sub PropertyEditorSetsTypeColoursAndFontOnOkOnly()
        ' MaxChars 5 lets the user action check that the editor loads the field's current values
        ' into the setup control.
        Dim l_Field As New ctlGet With {.ControlType = ctlGet.MyControlType.TextBox, .MaxChars = 5}
        Dim l_Editor As New MyControlSetup
        Dim l_Font As New Font("Courier New", 14, FontStyle.Bold)
        Dim l_Ok As New Grid(l_Field, Sub(s)
                                           Assert.Equal(5, s.MaxChars)
                                           s.cmbType.SelectedItem = "NumericBox"
                                           s.MaxChars = 12
                                           s.btnDisabledBack.BackColor = Color.Red
                                           s.MyFont = l_Font
                                           s.cmbAlignment.SelectedItem = "Right"
                                           s.btnOK.PerformClick()
                                       End Sub)
        ' On OK, EditValue returns the newly chosen type, and the limits, colours, font and
        ' alignment land on the field itself.
        Assert.Equal(ctlGet.MyControlType.NumericBox, l_Editor.EditValue(l_Ok, l_Ok, l_Field.ControlType))
        Assert.Equal(12, l_Field.MaxChars)
        Assert.Equal(Color.Red.ToArgb, l_Field.DisabledBackColor.ToArgb)
        Assert.Equal(14, l_Field.Font.Size)
        Assert.Equal(HorizontalAlignment.Right, l_Field.TextAlign)

        Dim l_Cancel As New Grid(l_Field, Sub(s)
                                               s.cmbType.SelectedItem = "DateBox"
                                               s.MaxChars = 3
                                               s.btnCancel.PerformClick()
                                           End Sub)
        ' On Cancel, the value passed in comes back unchanged, and MaxChars keeps the 12 from the
        ' OK pass.
        Assert.Equal(ctlGet.MyControlType.TextBox, l_Editor.EditValue(l_Cancel, l_Cancel, ctlGet.MyControlType.TextBox))
        Assert.Equal(12, l_Field.MaxChars)
    End Sub

    ''' <summary>Shows a form with a combined control of the type and, below it, a check box one.</summary>
    Private Shared Function CombinedForm(ByVal p_Type As ctlGet.MyControlType) As Form
        Dim l_Form As New Form
        l_Form.Controls.Add(New MyCombinedControl1 With {.ControlType = p_Type})
        ' Top 40 keeps the check box below the first control instead of on top of it.
        l_Form.Controls.Add(New MyCombinedControl1 With {.ControlType = ctlGet.MyControlType.CheckBox, .Top = 40})
        l_Form.Show()
        ' Shown and pumped so the controls have handles before messages are sent to them.
        Ui.Pump(200)
        Return l_Form
    End Function

    <Fact>
    Public Sub CombinedControlShowsAndTakesInputOnAForm()
        Using l_Form = CombinedForm(ctlGet.MyControlType.TextBox)
            Dim l_Text = CType(l_Form.Controls(0), MyCombinedControl1), l_Check = CType(l_Form.Controls(1), MyCombinedControl1)
            Keys(l_Text._MyTextBox, "abc")
            Assert.Equal("abc", l_Text.Text)
            Assert.True(l_Text.Visible)
            l_Check.MaxChars = 1
            l_Check.Checked = True
            ' A check box one character long shows "X" when checked; StartsWith allows anything
            ' after it.
            Assert.StartsWith("X", l_Check.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PropertyEditorKeepsTypeAndAlignmentAndItsDropDownWhenTheGridAsksForTheStyleAgain()
        Dim l_Field As New ctlGet With {.ControlType = ctlGet.MyControlType.NumericBox, .TextAlign = HorizontalAlignment.Center}
        Dim l_Editor As New MyControlSetup
        Dim l_Grid As Grid = Nothing
        l_Grid = New Grid(l_Field, Sub(s)
                                       ' A property grid asks for the edit style again while it repaints.
                                       Assert.Equal(Drawing.Design.UITypeEditorEditStyle.DropDown, l_Editor.GetEditStyle(l_Grid))
                                       s.MaxChars = 9
                                       s.MyFont = New Font("Courier New", 14)
                                       s.btnOK.PerformClick()
                                   End Sub)
        Assert.Equal(ctlGet.MyControlType.NumericBox, l_Editor.EditValue(l_Grid, l_Grid, l_Field.ControlType))
        Assert.Equal(9, l_Field.MaxChars)
        Assert.Equal(14, l_Field.Font.Size)
        Assert.Equal(HorizontalAlignment.Center, l_Field.TextAlign)
    End Sub

    <Fact>
    Public Sub CombinedControlComesBackFromDisabledAndReadOnlyAsItWas()
        Using l_Form = CombinedForm(ctlGet.MyControlType.TextBox)
            Dim l_Text = CType(l_Form.Controls(0), MyCombinedControl1), l_Check = CType(l_Form.Controls(1), MyCombinedControl1)
            l_Text.BackColor = Color.Yellow
            l_Text.Enabled = False
            l_Text.Enabled = True
            ' The colour set before the field was disabled must come back when it is enabled
            ' again.
            Assert.Equal(Color.Yellow.ToArgb, l_Text.BackColor.ToArgb)

            l_Text.Text = "abc"
            l_Text.ReadOnly = True
            l_Text.ReadOnly = False
            ' After three toggles the field ends read-only. The read-only box must sit in the
            ' inner panel, be visible and carry the text.
            l_Text.ReadOnly = True
            Assert.True(l_Text._InnerPanel.Controls.Contains(l_Text._MyRDOBox) AndAlso l_Text._MyRDOBox.Visible)
            Assert.Equal("abc", l_Text._MyRDOBox.Text)

            l_Check.Checked = True
            l_Check.ReadOnly = True
            Assert.Equal("X", l_Check._MyRDOBox.Text)
            l_Check.ReadOnly = False
            ' Leaving read-only must not lose the checked state that the read-only box showed as
            ' "X".
            Assert.True(l_Check.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub CombinedControlKeepsTypedDecimalsAndItsChecks()
        InCzech(Sub()
                    Using l_Form = CombinedForm(ctlGet.MyControlType.NumericBox)
                        Dim l_Number = CType(l_Form.Controls(0), MyCombinedControl1), l_Check = CType(l_Form.Controls(1), MyCombinedControl1)
                        l_Number.Text = "12,5"
                        ' The Czech comma is taken as the decimal separator, and the value comes
                        ' back with two decimals although no DecimalDigits is set here.
                        Assert.Equal("12,50", l_Number.Text)
                        ' A check box of the default length, and one of three characters.
                        l_Check.Checked = True
                        Assert.True(l_Check.Checked)
                        l_Check.MaxChars = 3
                        l_Check.Checked = False
                        ' Unchecking and checking again after MaxChars changes must fill all three
                        ' characters with "X".
                        l_Check.Checked = True
                        Assert.True(l_Check.Checked)
                        Assert.Equal("XXX", l_Check.Text)
                    End Using
                End Sub)
    End Sub

    <Fact>
    Public Sub NumberFieldsTakeDigitsAndTheCulturesDecimalSeparator()
        InCzech(Sub()
                    Using l_Form As New Form, l_Whole As New ctlGet, l_Decimal As New ctlGet
                        l_Whole.ControlType = ctlGet.MyControlType.NumericBox
                        l_Whole.MaxChars = 8
                        l_Decimal.ControlType = ctlGet.MyControlType.NumericBox
                        l_Decimal.MaxChars = 12
                        l_Decimal.DecimalDigits = 2
                        l_Decimal.Top = 40
                        l_Form.Controls.Add(l_Whole)
                        l_Form.Controls.Add(l_Decimal)
                        l_Form.Show()
                        Ui.Pump(200)
                        ' Selecting everything first lets the typed keys replace whatever the box
                        ' already holds.
                        l_Whole._MyTextBox.SelectAll()
                        Keys(l_Whole._MyTextBox, "123")
                        Assert.Equal("123", l_Whole.Text)
                        ' &H100 is WM_KEYDOWN. Backspace at the end of "123" removes the "3".
                        Ui.Invoke(l_Whole._MyTextBox, "WndProc", Message.Create(l_Whole._MyTextBox.Handle, &H100, New IntPtr(Windows.Forms.Keys.Back), IntPtr.Zero))
                        Assert.Equal("12", l_Whole.Text)
                        l_Decimal._MyTextBox.SelectAll()
                        Keys(l_Decimal._MyTextBox, "12,5")
                        ' "12,5" is padded to the two decimals of DecimalDigits, giving "12,50".
                        Assert.Equal("12,50", l_Decimal.Text)
                        ' The separator typed again moves the caret behind it.
                        l_Decimal._MyTextBox.SelectionStart = 1
                        Keys(l_Decimal._MyTextBox, ",7")
                        ' The caret is at index 1, inside "12". The typed "," jumps it behind the
                        ' separator, and the "7" then takes the place of the "5": "12,50" becomes
                        ' "12,75".
                        Assert.Equal("12,75", l_Decimal.Text)
                    End Using
                End Sub)
    End Sub

    <Fact>
    Public Sub AListTakesWildcardsAndBracketsAsPlainLetters()
        Samples.Prepare()
        Using l_Ui As New Ui, l_Form = OpenForm("Formulář", "DEMO.xml")
            Dim l_List As ctlGet = Field(l_Form, "1", "LIST2")
            l_List._MyTextBox.SelectAll()
            ' "*", "%" and "[" are typed as plain characters, and the assertion expects the list
            ' to show its item PRG.
            Keys(l_List._MyTextBox, "*%[")
            Assert.Equal("PRG", l_List.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TheDesignerWritesTheFieldLimitsItSets()
        Dim l_Field As New ctlGet
        For Each l_Property In {"MaxChars", "DecimalDigits", "MaxRows"}
            ' With its default value, a limit is not written by the designer. Once set, each one
            ' must be written; the property name goes into the failure message.
            Assert.False(TypeDescriptor.GetProperties(l_Field)(l_Property).ShouldSerializeValue(l_Field))
        Next
        l_Field.MaxChars = 10
        l_Field.DecimalDigits = 2
        l_Field.MaxRows = 2
        For Each l_Property In {"MaxChars", "DecimalDigits", "MaxRows"}
            Assert.True(TypeDescriptor.GetProperties(l_Field)(l_Property).ShouldSerializeValue(l_Field), l_Property)
        Next
    End Sub
End Class

''' <summary>
''' Setup panel for one form field. The colour properties live in the swatch buttons' BackColor, and
''' the fonts live in private fields shown as text.
''' </summary>
Public Class ctlGetSetup
    Private _ControlType As MyControlType
    Private _MyFont As Font
    Private _MyDropDownFont As Font
    ''' <summary>
    ''' Untyped, and Nothing until OK or Cancel is pressed.
    ''' </summary>
    Private _StatusOk
    'Property for status in the form
    Public Property StatusOk()
        Get
            Return _StatusOk
        End Get
        Set(ByVal value)
            _StatusOk = value
        End Set
    End Property
    'Property for the ControlType
    Public Property ControlType As MyControlType
        Get
            ' Reads the combo's text rather than _ControlType, so it throws when the text is no type
            ' name.
            Return CType([System].Enum.Parse(GetType(MyControlType), cmbType.Text), MyControlType)
        End Get
        Set(ByVal value As MyControlType)
            ' _ControlType is what EnableControls checks, so it is stored here before refreshing.
            _ControlType = value
            cmbType.Text = [System].Enum.GetName(GetType(MyControlType), value)
            EnableControls()
        End Set
    End Property
    'Property for the MaxChars
    Public Property MaxChars As Integer
        Get
            Return CType(txtMaxChars.Value, Integer)
        End Get
        Set(ByVal value As Integer)
            ' NumericUpDown throws for values outside its 1 to 32767 range.
            txtMaxChars.Value = CType(Int(value), Decimal)
        End Set
    End Property
    'Property for the DisabledForeColor
    Public Property DisabledForeColor As Color
        Get
            Return btnDisabledFore.BackColor
        End Get
        Set(ByVal value As Color)
            btnDisabledFore.BackColor = value
        End Set
    End Property
    'Property for the DisabledBackColor
    Public Property DisabledBackColor As Color
        Get
            Return btnDisabledBack.BackColor
        End Get
        Set(ByVal value As Color)
            btnDisabledBack.BackColor = value
        End Set
    End Property
    'Property for the DropDownBackColor
    Public Property DropDownBackColor As Color
        Get
            Return btnDropDownBack.BackColor
        End Get
        Set(ByVal value As Color)
            btnDropDownBack.BackColor = value
        End Set
    End Property
    'Property for the DropDownForeColor
    Public Property DropDownForeColor As Color
        Get
            Return btnDropDownFore.BackColor
        End Get
        Set(ByVal value As Color)
            btnDropDownFore.BackColor = value
        End Set
    End Property
    'Property for the DecimalDigits
    Public Property DecimalDigits As Integer
        Get
            Return CType(txtDesMist.Value, Integer)
        End Get
        Set(ByVal value As Integer)
            ' Throws if outside 0 to the maximum left by MaxChars, so set MaxChars before
            ' DecimalDigits.
            txtDesMist.Value = CType(Int(value), Decimal)
        End Set
    End Property
    'Property for the EnabledForeColor
    Public Property EnabledForeColor As Color
        Get
            Return btnEnabledFore.BackColor
        End Get
        Set(ByVal value As Color)
            btnEnabledFore.BackColor = value
        End Set
    End Property
    'Property for the EnabledBackColor
    Public Property EnabledBackColor As Color
        Get
            Return btnEnabledBack.BackColor
        End Get
        Set(ByVal value As Color)
            btnEnabledBack.BackColor = value
        End Set
    End Property
    'Property for the DropDownFont
    Public Property MyDropDownFont As Font
        Get
            Return _MyDropDownFont
        End Get
        Set(ByVal value As Font)
            _MyDropDownFont = value
            ' Throws if value is Nothing. Text reads like "Arial, 10 pt, BI", with the style
            ' letters empty for a regular font.
            txtDropDownFont.Text = value.Name + ", " + value.SizeInPoints.ToString + " pt, " + IIf(value.Bold, "B", "") + IIf(value.Italic, "I", "")

        End Set
    End Property
    'Property for the Font
    Public Property MyFont As Font
        Get
            Return _MyFont
        End Get
        Set(ByVal value As Font)
            _MyFont = value
            txtFont.Text = value.Name + ", " + value.SizeInPoints.ToString + " pt, " + IIf(value.Bold, "B", "") + IIf(value.Italic, "I", "")
        End Set
    End Property

    'Property for the SelectOnEntry
    Public Property SelectOnEntry As Boolean
        Get
            Return CType(chkSelectOnEntry.Checked, Boolean)
        End Get
        Set(ByVal value As Boolean)
            chkSelectOnEntry.Checked = value
        End Set
    End Property
    'Property for the TextAlignment
    Public Property TextAlignment As HorizontalAlignment
        Get
            Return CType([System].Enum.Parse(GetType(HorizontalAlignment), cmbAlignment.Text), HorizontalAlignment)
        End Get
        Set(ByVal value As HorizontalAlignment)
            cmbAlignment.Text = [System].Enum.GetName(GetType(HorizontalAlignment), value)
        End Set
    End Property
    'Checks the value changed in the MaxChars
    Private Sub txtMaxChars_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaxChars.ValueChanged
        ' Decimals must stay below MaxChars. For example, MaxChars 5 caps decimals at 4, and a
        ' value of 6 drops to 4. The value is clamped before the maximum is lowered. At 2 or fewer
        ' characters decimals are forced to 0, and the maximum keeps its last value.
        If txtMaxChars.Value > 2 Then
            txtDesMist.Value = Math.Min(txtDesMist.Value, txtMaxChars.Value - 1)
            txtDesMist.Maximum = txtMaxChars.Value - 1
        Else
            txtDesMist.Value = 0
        End If
        EnableControls()

    End Sub
    'Hides the control and sets the StatusOK to True
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Set before hiding, so code reacting to the control becoming hidden already sees the
        ' result.
        StatusOk = True
        Me.Hide()
    End Sub
    'Hides the control and sets the StatusOK to False
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        StatusOk = False
        Me.Hide()
    End Sub
    'Enables the controls based on the value selected in the cmbType ComboBox
    Private Sub cmbType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbType.SelectedIndexChanged
        _ControlType = CType([System].Enum.Parse(GetType(MyControlType), CStr(cmbType.SelectedItem)), MyControlType)
        EnableControls()
    End Sub
    'Adds EnumNames to the cmbType and the cmbAlignment
    Private Sub ctlGetSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both combos are filled with enum names only on Load, and the getters parse the combos'
        ' text back.
        cmbType.Items.AddRange([System].Enum.GetNames(GetType(MyControlType)))
        cmbAlignment.Items.AddRange([System].Enum.GetNames(GetType(HorizontalAlignment)))
    End Sub
    'Enables the controls based on the conditions
    Private Sub EnableControls()
        ' Decimal places are editable only for a NumericBox with more than two characters,
        ' matching the clamp in txtMaxChars_ValueChanged.
        If _ControlType = MyControlType.NumericBox AndAlso txtMaxChars.Value > 2 Then
            txtDesMist.Enabled = True
        Else
            txtDesMist.Enabled = False
        End If
        If _ControlType = MyControlType.EditBox Then

        End If
    End Sub
    'Clickhandler for button to Set ForeColor and BackColor MyProperties
    Private Sub btnEnabledBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnabledBack.Click, btnEnabledFore.Click, btnDisabledBack.Click, btnDisabledFore.Click, btnDropDownBack.Click, btnDropDownFore.Click
        ' One handler serves all six colour buttons. Each button's BackColor is the stored colour
        ' that the colour properties return, and cancelling the dialog leaves it unchanged.
        Dim btn As Button = CType(sender, Button)
        ColorDialog.Color = btn.BackColor
        If ColorDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            btn.BackColor = ColorDialog.Color
        End If

    End Sub
    'Clickhandler for button to Set Font MyProperty
    Private Sub btnFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFont.Click
        FontDialog.Font = MyFont
        If FontDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            MyFont = FontDialog.Font
        End If
    End Sub
    'Clickhandler for button to Set DropDownFont MyProperty
    Private Sub btnDropDownFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDropDownFont.Click
        FontDialog.Font = MyDropDownFont
        If FontDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            MyDropDownFont = FontDialog.Font
        End If
    End Sub

End Class

''' <summary>
''' Edits the position, size, font and type-specific settings of one form field stored as an XML
''' element, either for a new field drawn on a page or for an existing ctlGet control whose Tag
''' holds its element. One SetValues overload resets the inputs from two corner points; the other
''' loads them from the control's attributes through GetPar. In edit mode each change handler writes
''' its value straight into the element and usually asks the owner form to redraw. In new mode
''' nothing is written until btnNew_Click builds the element with AddNode and has the owner create
''' the control. EnableNew decides after nearly every input change whether the create button may be
''' used.
''' </summary>
Public Class frmChangeFieldParams
    ''' <summary>
    ''' Stays Nothing while a new field is being set up, which keeps every handler that checks it
    ''' from writing to XML; btnNew_Click sets it to the freshly created control.
    ''' </summary>
    Protected g_Control As ctlGet
    Protected g_Page As TabPage
    ''' <summary>
    ''' Element under which new Field elements are appended and Ids are looked up; in
    ''' SetValues(ctlGet) it starts as the control's own element and is then walked up to the Pages
    ''' ancestor.
    ''' </summary>
    Protected g_XML As Xml.XmlElement

    ''' <summary>
    ''' NumericUpDown whose Value is typed as Object, so results of Val or strings can be assigned
    ''' directly and pass through the filtering setter below.
    ''' </summary>
    Public Class MyNumericUpDown
        Inherits NumericUpDown
        Public Shadows Property Value() As Object
            Get
                Return MyBase.Value
            End Get
            Set(ByVal value As Object)
                ' Values below Minimum, and values equal to the current one, are ignored, so a
                ' field read as "" keeps whatever the control held before when its Minimum is 1.
                ' The base setter still throws for values above Maximum.
                If MyBase.Value <> value AndAlso value >= MyBase.Minimum Then
                    MyBase.Value = value
                    ' Raises ValueChanged explicitly after the assignment, so the handlers run
                    ' with the new value.
                    OnValueChanged(New System.EventArgs())
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Prepares the dialog for a new field drawn between two points on a page. Example: points
    ''' (50,80) and (20,100) give Left 20, Top 80, Width 30, Height 20. g_XML is assigned first
    ''' because the Fill methods at the end read the document through it.
    ''' </summary>
    Public Sub SetValues(ByVal p_Page As TabPage, ByVal p_XML As Xml.XmlElement, ByVal p_Odkud As Point, ByVal p_Kam As Point)
        g_XML = p_XML
        g_Page = p_Page
        g_Control = Nothing
        ' Changing the type raises cmbTYPE_SelectedIndexChanged, which enables the inputs for that
        ' type and calls EnableNew.
        cmbTYPE.SelectedItem = "Text"
        cmbExpresion.Text = ""
        cmbAlignment.SelectedItem = "Left"
        cmbTYPE.Enabled = True
        cmbCheck.SelectedItem = ""
        cmbMaster.Text = ""
        chkBold.Checked = False
        ' Only options of a switch group can highlight their siblings, and a new field is never
        ' such an option yet.
        chkSvazane.Enabled = False
        txtID.Text = ""
        txtID.Enabled = True
        txtMaxChars.Value = 1
        txtFontSize.Value = 10
        txtFontSpacing.Value = 0.0
        txtLeft.Value = Math.Min(p_Kam.X, p_Odkud.X)
        txtTop.Value = Math.Min(p_Kam.Y, p_Odkud.Y)
        txtWidth.Value = Math.Abs(p_Kam.X - p_Odkud.X)
        txtHeight.Value = Math.Abs(p_Kam.Y - p_Odkud.Y)
        txtPrecision.Value = 2
        txtKeyField.Enabled = True
        txtDisplayField.Enabled = True
        txtExpresion.Text = ""
        txtExpresion.Enabled = False
        ' The create button stays off until an Id is typed and EnableNew accepts the type-specific
        ' inputs.
        btnNew.Enabled = False
        FillCmbCheck()
        FillCmbExpresion()
        FillTxtExpresion()
    End Sub

    ''' <summary>
    ''' Loads an existing control's settings. g_Control must be set before any GetPar call, since
    ''' GetPar reads from its Tag and adds every missing attribute as empty, so the handlers can
    ''' later assign those attributes without finding them absent.
    ''' </summary>
    Public Sub SetValues(ByVal p_CTRL As ctlGet)
        Dim x As Xml.XmlElement
        g_Control = p_CTRL

        g_XML = p_CTRL.Tag

        ' The type of an existing field is fixed, so the combo is set for display and then locked.
        cmbTYPE.SelectedItem = GetPar("Type")
        cmbTYPE.Enabled = False
        btnNew.Enabled = False

        FillCmbExpresion()
        FillTxtExpresion()

        ' An Option element is a child of a Switch or InverseSwitch group Field, not a Field of
        ' its own.
        If g_XML.Name = "Option" Then
            ' The combined filter works because FillCmbMaster tests the type with a substring
            ' check, so both group types are listed.
            FillCmbMaster("Switch|InverseSwitch")
            ' For an option, the combos show the group's Switch or InverseSwitch type, replacing
            ' the option's own Check type set above, and the group's Id; the type comes first
            ' because its change refills the group combo.
            cmbTYPE.SelectedItem = g_XML.ParentNode.Attributes("Type").Value
            cmbMaster.SelectedItem = g_XML.ParentNode.Attributes("Id").Value
            ' Lets the user outline all options of the same group while editing one of them.
            chkSvazane.Enabled = True
        Else
            chkSvazane.Enabled = False
        End If

        ' Called after the type and group are set; its EnableNew call can turn the create button
        ' on for a moment, which the last line undoes.
        FillCmbCheck()
        ' An existing option cannot be moved to another group.
        cmbMaster.Enabled = False
        ' An empty or zero NumRows becomes 1; it is loaded before the width because
        ' CalculateMaxChars multiplies by it.
        txtNumRows.Value = Math.Max(1, Val(GetPar("NumRows")))
        ' Val turns an empty attribute into 0.
        txtLeft.Value = Val(GetPar("Left"))
        txtTop.Value = Val(GetPar("Top"))
        txtWidth.Value = Val(GetPar("Width"))
        ' Called explicitly because the width handler does not fire when the value is unchanged;
        ' it must come before MaxChars is loaded so the clamp below uses the right Maximum.
        CalculateMaxChars()
        txtHeight.Value = Val(GetPar("Height"))
        ' After the height, which sets the font size's Maximum; clamped because the base setter
        ' throws above it.
        txtFontSize.Value = Math.Min(Val(GetPar("FontSize")), txtFontSize.Maximum)
        txtID.Text = GetPar("Id")
        txtID.Enabled = False
        cmbAlignment.SelectedItem = GetPar("Alignment")
        cmbCheck.SelectedItem = GetPar("WhenField")
        ' Stored as "1" or "0", which VB converts to a Boolean on assignment.
        chkBold.Checked = GetPar("FontBold")
        ' Clamped to the Maximum that CalculateMaxChars just set, because the base setter throws
        ' above it.
        txtMaxChars.Value = Math.Min(Val(GetPar("MaxChars")), txtMaxChars.Maximum)
        txtFontSpacing.Value = Val(GetPar("FontSpacing"))
        txtPrecision.Value = Val(GetPar("Precision"))
        txtExpresion.Text = GetPar("Expresion")

        ' Climbs to the Pages element so that g_XML points to the same level the other overload
        ' receives: one step for a Field, two for an Option.
        While g_XML.Name <> "Pages"
            g_XML = g_XML.ParentNode
        End While

        If cmbTYPE.Text = "List" Then
            ' These attributes are read directly rather than through GetPar, so no empty attribute
            ' is created for them.
            txtSource.Text = p_CTRL.Tag.attributes("Source").value
            txtKeyField.Text = p_CTRL.Tag.attributes("KeyField").value
            ' Key and display names become attribute names on the stored options, so they are
            ' locked for an existing list.
            txtKeyField.Enabled = False
            txtDisplayField.Text = p_CTRL.Tag.attributes("DisplayField").value
            txtDisplayField.Enabled = False

            ' Clearing and adding rows raises the grid's row events, each of which calls
            ' EnableNew.
            grdOption.Rows.Clear()
            If txtSource.Text.Trim = "" Then
                ' Inline options exist only when no Source is set. Each row takes the option's
                ' attributes named by KeyField and DisplayField; with KeyField "code" and
                ' DisplayField "name", the row is that option's code and name values.
                For Each x In p_CTRL.Tag.selectnodes("Option")
                    grdOption.Rows.Add({x.Attributes.ItemOf(p_CTRL.Tag.attributes("KeyField").value).Value, x.Attributes.ItemOf(p_CTRL.Tag.attributes("DisplayField").value).Value})
                Next
            End If
        End If

        ' Creation is never offered for a loaded control, whatever the earlier EnableNew calls
        ' decided.
        btnNew.Enabled = False
    End Sub

    ''' <summary>
    ''' In edit mode the value goes into the element as text and the owner recomputes the control's
    ''' layout; in new mode it stays in the box until btnNew_Click.
    ''' </summary>
    Private Sub txtTop_ValueChanged(sender As Object, e As EventArgs) Handles txtTop.ValueChanged
        If MyBase.Owner IsNot Nothing AndAlso g_Control IsNot Nothing Then
            g_Control.Tag.attributes("Top").value = sender.Value.ToString
            DirectCast(Me.Owner, frmFenraVik).CalculateSizes(g_Control)
        End If
    End Sub

    Private Sub txtLeft_ValueChanged(sender As Object, e As EventArgs) Handles txtLeft.ValueChanged
        If MyBase.Owner IsNot Nothing AndAlso g_Control IsNot Nothing Then
            g_Control.Tag.attributes("Left").value = sender.Value.ToString
            DirectCast(Me.Owner, frmFenraVik).CalculateSizes(g_Control)
        End If
    End Sub

    Private Sub txtHeight_ValueChanged(sender As Object, e As EventArgs) Handles txtHeight.ValueChanged
        ' The font size limit is a quarter of the height, rounded down: height 42 gives a maximum
        ' of 10. It is set before the owner check, so it also applies while a new field is set up.
        lblMaxFontSize.Text = "(Max." + Int(sender.value / 4).ToString + ")"
        txtFontSize.Maximum = Int(sender.value / 4)
        If MyBase.Owner IsNot Nothing AndAlso g_Control IsNot Nothing Then
            g_Control.Tag.attributes("Height").value = sender.Value.ToString
            DirectCast(Me.Owner, frmFenraVik).CalculateSizes(g_Control)
        End If
    End Sub

    Private Sub txtWidth_ValueChanged(sender As Object, e As EventArgs) Handles txtWidth.ValueChanged
        If MyBase.Owner IsNot Nothing AndAlso g_Control IsNot Nothing Then
            g_Control.Tag.attributes("Width").value = sender.Value.ToString
            DirectCast(Me.Owner, frmFenraVik).CalculateSizes(g_Control)
        End If
        ' Characters per row depend on width, so the MaxChars limit is recomputed in both modes.
        CalculateMaxChars()
    End Sub

    Private Sub cmbAlignment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAlignment.SelectedIndexChanged
        Dim p_Par As String
        If MyBase.Owner IsNot Nothing AndAlso g_Control IsNot Nothing Then
            ' "Default" is removed from the item text before storing. If nothing is left, the
            ' attribute becomes empty and TextAlign keeps its current value; any other value
            ' besides Center and Left maps to Right.
            p_Par = CType(sender, ComboBox).SelectedItem.replace("Default", "")
            g_Control.Tag.attributes("Alignment").value = p_Par
            If p_Par <> "" Then g_Control.TextAlign = IIf(p_Par = "Center", HorizontalAlignment.Center, IIf(p_Par = "Left", HorizontalAlignment.Left, HorizontalAlignment.Right))
        End If
    End Sub

    Private Sub chkBold_CheckedChanged(sender As Object, e As EventArgs) Handles chkBold.CheckedChanged
        If MyBase.Owner IsNot Nothing AndAlso g_Control IsNot Nothing Then g_Control.Tag.attributes("FontBold").value = IIf(CType(sender, CheckBox).Checked, "1", "0")
    End Sub

    Private Sub txtFontSize_ValueChanged(sender As Object, e As EventArgs) Handles txtFontSize.ValueChanged
        If MyBase.Owner IsNot Nothing AndAlso g_Control IsNot Nothing Then g_Control.Tag.attributes("FontSize").value = sender.Value.ToString
        ' A larger font fits fewer characters in the same width, so the MaxChars limit is
        ' recomputed.
        CalculateMaxChars()
    End Sub

    ''' <summary>
    ''' Runs without the owner check and fills the control with sample text of the new length, so
    ''' the designer shows how the field fills.
    ''' </summary>
    Private Sub txtMaxChars_ValueChanged(sender As Object, e As EventArgs) Handles txtMaxChars.ValueChanged
        If g_Control IsNot Nothing Then
            g_Control.Tag.attributes("MaxChars").value = sender.Value.ToString
            g_Control.MaxChars = sender.value
            Select Case cmbTYPE.Text
                Case "Date"
                    g_Control.Text = "12.12.1234"
                Case "Digits"
                    ' The repeated block gives 300 characters, and the Substring takes the first
                    ' MaxChars of them.
                    g_Control.Text = String.Join("", Linq.Enumerable.Repeat("1234567890", 30)).Substring(0, sender.value)
                Case "Text"
                    g_Control.Text = String.Join("", Linq.Enumerable.Repeat("123456789a", 30)).Substring(0, sender.value)
                Case "EditBox"
                    ' Spaces in the block let the multi-line sample wrap; the block gives 4000
                    ' characters.
                    g_Control.Text = String.Join("", Linq.Enumerable.Repeat("123456789 ", 400)).Substring(0, sender.value)
                Case "Numeric"
                    Dim pom As Integer = Integer.Parse(g_Control.Tag.Attributes("Precision").Value)
                    ' Leaves room for the decimal point and the precision digits. Example:
                    ' MaxChars 8 and Precision 2 give 8 − 4 = 4 zeros, so "10000", which with
                    ' ".00" makes 8 characters; with Precision 0 it is "1" and 7 zeros.
                    g_Control.Text = "1" & StrDup(CInt(CType(sender, NumericUpDown).Value - IIf(pom > 0, pom + 2, 1)), "0")
                    g_Control.MaxChars = sender.value
                Case "Check"
                    ' A check with room for more than one character is drawn as a transparent
                    ' check; otherwise it becomes a plain checkbox whose text is reduced to "X" or
                    ' a space, keeping its checked state.
                    If sender.value > 1 Then
                        g_Control.ControlType = ctlGet.MyControlType.TransparentCheck
                    Else
                        g_Control.ControlType = ctlGet.MyControlType.CheckBox
                        If g_Control.Text.StartsWith("X") Then g_Control.Text = "X" Else g_Control.Text = " "
                    End If
            End Select
        End If
    End Sub

    Private Sub txtFontSpacing_ValueChanged(sender As Object, e As EventArgs) Handles txtFontSpacing.ValueChanged
        If MyBase.Owner IsNot Nothing AndAlso g_Control IsNot Nothing Then g_Control.Tag.attributes("FontSpacing").value = sender.Value.ToString
    End Sub

    Private Sub txtPrecision_ValueChanged(sender As Object, e As EventArgs) Handles txtPrecision.ValueChanged
        If MyBase.Owner IsNot Nothing AndAlso g_Control IsNot Nothing Then
            g_Control.Tag.attributes("Precision").value = sender.Value.ToString
            ' Also updates the control's decimal digits directly, so the preview matches the
            ' stored precision.
            g_Control.DecimalDigits = sender.value
        End If
    End Sub

    Private Sub chkSvazane_CheckedChanged(sender As Object, e As EventArgs) Handles chkSvazane.CheckedChanged
        If MyBase.Owner IsNot Nothing AndAlso g_Control IsNot Nothing Then
            ' Every Option of the edited option's group is found on the owner's selected tab by
            ' "txt" plus its Id and gets a single border while the box is checked, and no border
            ' when it is cleared.
            For Each x As Xml.XmlNode In CType(g_Control.Tag, Xml.XmlElement).ParentNode.SelectNodes("Option")
                CType(DirectCast(Me.Owner, frmFenraVik).TabControl.SelectedTab.Controls("txt" + x.Attributes("Id").Value), ctlGet).BorderStyle = IIf(CBool(sender.checked), BorderStyle.FixedSingle, BorderStyle.None)
            Next
        End If
    End Sub

    Private Sub ChangeFieldParams_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Clearing the box runs its handler, so the group outline is removed when the dialog
        ' closes.
        If chkSvazane.Checked Then
            chkSvazane.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the new element for the chosen type under g_XML, has the owner create the control,
    ''' then points g_Control at it so later edits in the dialog write straight into the new
    ''' element.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim it1 As Xml.XmlElement, it2 As DataGridViewRow, it3 As Xml.XmlElement, it4 As Xml.XmlElement, it5 As Xml.XmlElement, it6 As Xml.XmlElement
        Select Case cmbTYPE.SelectedItem
            Case "List"
                ' Each row of the two-column array is an attribute name and its value; String(14,
                ' 1) holds 15 rows.
                it1 = AddNode(g_XML, "Field", New String(14, 1) {
                                                        {"Type", "List"},
                                                        {"Id", txtID.Text.Trim},
                                                        {"Source", txtSource.Text.Trim},
                                                        {"KeyField", txtKeyField.Text.Trim},
                                                        {"DisplayField", txtDisplayField.Text.Trim},
                                                        {"Left", txtLeft.Value.ToString},
                                                        {"Top", txtTop.Value.ToString},
                                                        {"Width", txtWidth.Value.ToString},
                                                        {"Height", txtHeight.Value.ToString},
                                                        {"FontBold", IIf(chkBold.Checked, "1", "0")},
                                                        {"FontSize", txtFontSize.Value.ToString},
                                                        {"FontSpacing", txtFontSpacing.Value.ToString},
                                                        {"MaxChars", txtMaxChars.Value.ToString},
                                                        {"Alignment", cmbAlignment.SelectedItem},
                                                        {"Precision", txtPrecision.Value.ToString}
                                                    })
                ' Inline options are stored only when there is no Source; the grid's placeholder
                ' row for new entries is skipped.
                If txtSource.Text.Trim = "" Then
                    For Each it2 In grdOption.Rows
                        If Not it2.IsNewRow Then
                            ' The attribute names are the typed key and display field names, which
                            ' SetValues later uses to read the options back.
                            it3 = AddNode(it1, "Option", New String(1, 1) {
                                                        {txtKeyField.Text, it2.Cells("colKey").Value},
                                                        {txtDisplayField.Text, it2.Cells("colDisplay").Value}
                                                    })
                        End If
                    Next
                End If
                DirectCast(Owner, frmFenraVik).AddField(g_Page, it1)

                ' The control is looked up on the page by "txt" plus the trimmed Id.
                g_Control = g_Page.Controls("txt" & txtID.Text.Trim)
                g_Control.Visible = True
                g_Control.BringToFront()

                ' Stored options now carry attributes with these names, so they are locked.
                txtKeyField.Enabled = False
                txtDisplayField.Enabled = False

            Case "Switch"
                ' A group name typed rather than picked leaves SelectedItem empty; a new group
                ' Field with that Id is created, and the option is appended to it below.
                If cmbMaster.SelectedItem Is Nothing Then
                    it3 = AddNode(g_XML, "Field", New String(1, 1) {
                                   {"Type", "Switch"},
                                   {"Id", cmbMaster.Text.Trim}
                                    })
                Else
                    it3 = g_XML.SelectSingleNode("Field[@Id='" + cmbMaster.SelectedItem + "']")
                End If

                ' String(12, 1) holds 13 rows; Inverse "0" marks an option of a plain Switch
                ' group.
                it4 = AddNode(it3, "Option", New String(12, 1) {
                                   {"Type", "Check"},
                                   {"Id", txtID.Text.Trim},
                                   {"Left", txtLeft.Value.ToString},
                                   {"Top", txtTop.Value.ToString},
                                   {"Width", txtWidth.Value.ToString},
                                   {"Height", txtHeight.Value.ToString},
                                   {"FontBold", IIf(chkBold.Checked, "1", "0")},
                                   {"FontSize", txtFontSize.Value.ToString},
                                   {"FontSpacing", txtFontSpacing.Value.ToString},
                                   {"MaxChars", txtMaxChars.Value.ToString},
                                   {"Alignment", cmbAlignment.SelectedItem},
                                   {"Precision", txtPrecision.Value.ToString},
                                   {"Inverse", "0"}
                                    })
                If cmbMaster.SelectedItem Is Nothing Then
                    ' A new group is added whole, including the option just appended to it; for an
                    ' existing group only the option is added, drawn as a transparent check.
                    DirectCast(Owner, frmFenraVik).AddField(g_Page, it3)
                Else
                    DirectCast(Owner, frmFenraVik).AddSwitchField(g_Page, it4, MyControlType.TransparentCheck)
                End If
                g_Control = g_Page.Controls("txt" & txtID.Text.Trim)
                ' A space is the unchecked appearance.
                g_Control.Text = " "
                g_Control.Visible = True
                g_Control.BringToFront()

                cmbMaster.Enabled = False

            Case "InverseSwitch"
                If cmbMaster.SelectedItem Is Nothing Then
                    it5 = AddNode(g_XML, "Field", New String(1, 1) {
                                   {"Type", "InverseSwitch"},
                                   {"Id", cmbMaster.Text.Trim}
                                    })
                Else
                    it5 = g_XML.SelectSingleNode("Field[@Id='" + cmbMaster.SelectedItem + "']")
                End If

                ' Same as the Switch case, except that the group type is InverseSwitch and the
                ' option's Inverse is "1".
                it6 = AddNode(it5, "Option", New String(12, 1) {
                                   {"Type", "Check"},
                                   {"Id", txtID.Text.Trim},
                                   {"Left", txtLeft.Value.ToString},
                                   {"Top", txtTop.Value.ToString},
                                   {"Width", txtWidth.Value.ToString},
                                   {"Height", txtHeight.Value.ToString},
                                   {"FontBold", IIf(chkBold.Checked, "1", "0")},
                                   {"FontSize", txtFontSize.Value.ToString},
                                   {"FontSpacing", txtFontSpacing.Value.ToString},
                                   {"MaxChars", txtMaxChars.Value.ToString},
                                   {"Alignment", cmbAlignment.SelectedItem},
                                   {"Precision", txtPrecision.Value.ToString},
                                   {"Inverse", "1"}
                                    })
                If cmbMaster.SelectedItem Is Nothing Then
                    DirectCast(Owner, frmFenraVik).AddField(g_Page, it5)
                Else
                    DirectCast(Owner, frmFenraVik).AddSwitchField(g_Page, it6, MyControlType.TransparentCheck)
                End If
                g_Control = g_Page.Controls("txt" & txtID.Text.Trim)
                g_Control.Text = " "
                g_Control.Visible = True
                g_Control.BringToFront()

            Case "Copy"
                ' The expression is a field reference chosen from cmbExpresion.
                it3 = AddNode(g_XML, "Field", New String(12, 1) {
                                   {"Type", cmbTYPE.SelectedItem},
                                   {"Id", txtID.Text.Trim},
                                   {"Left", txtLeft.Value.ToString},
                                   {"Top", txtTop.Value.ToString},
                                   {"Width", txtWidth.Value.ToString},
                                   {"Height", txtHeight.Value.ToString},
                                   {"FontBold", IIf(chkBold.Checked, "1", "0")},
                                   {"FontSize", txtFontSize.Value.ToString},
                                   {"FontSpacing", txtFontSpacing.Value.ToString},
                                   {"MaxChars", txtMaxChars.Value.ToString},
                                   {"Alignment", cmbAlignment.SelectedItem},
                                   {"Expresion", cmbExpresion.SelectedItem},
                                   {"Precision", txtPrecision.Value.ToString}
                                    })
                DirectCast(Me.Owner, frmFenraVik).AddField(g_Page, it3)
                g_Control = g_Page.Controls("txt" & txtID.Text.Trim)
                g_Control.Visible = True
                g_Control.BringToFront()

            Case "Calculate"
                ' The expression is the free text built in txtExpresion, partly from the Numeric
                ' fields offered by mnuXMLField.
                it3 = AddNode(g_XML, "Field", New String(12, 1) {
                                   {"Type", cmbTYPE.SelectedItem},
                                   {"Id", txtID.Text.Trim},
                                   {"Left", txtLeft.Value.ToString},
                                   {"Top", txtTop.Value.ToString},
                                   {"Width", txtWidth.Value.ToString},
                                   {"Height", txtHeight.Value.ToString},
                                   {"FontBold", IIf(chkBold.Checked, "1", "0")},
                                   {"FontSize", txtFontSize.Value.ToString},
                                   {"FontSpacing", txtFontSpacing.Value.ToString},
                                   {"MaxChars", txtMaxChars.Value.ToString},
                                   {"Alignment", cmbAlignment.SelectedItem},
                                   {"Expresion", txtExpresion.Text.Trim},
                                   {"Precision", txtPrecision.Value.ToString}
                                    })
                DirectCast(Me.Owner, frmFenraVik).AddField(g_Page, it3)
                g_Control = g_Page.Controls("txt" & txtID.Text.Trim)
                g_Control.Visible = True
                g_Control.BringToFront()

            Case Else
                ' Other types store NumRows instead of an expression.
                it3 = AddNode(g_XML, "Field", New String(12, 1) {
                                   {"Type", cmbTYPE.SelectedItem},
                                   {"Id", txtID.Text.Trim},
                                   {"Left", txtLeft.Value.ToString},
                                   {"Top", txtTop.Value.ToString},
                                   {"Width", txtWidth.Value.ToString},
                                   {"Height", txtHeight.Value.ToString},
                                   {"FontBold", IIf(chkBold.Checked, "1", "0")},
                                   {"FontSize", txtFontSize.Value.ToString},
                                   {"FontSpacing", txtFontSpacing.Value.ToString},
                                   {"MaxChars", txtMaxChars.Value.ToString},
                                   {"Alignment", cmbAlignment.SelectedItem},
                                   {"Precision", txtPrecision.Value.ToString},
                                   {"NumRows", txtNumRows.Value.ToString}
                                    })
                DirectCast(Me.Owner, frmFenraVik).AddField(g_Page, it3)
                g_Control = g_Page.Controls("txt" & txtID.Text.Trim)
                g_Control.Visible = True
                g_Control.BringToFront()
        End Select

        ' Runs for every type, after g_Control has been set to the new control.
        DirectCast(Owner, frmFenraVik).CalculateSizes(g_Control)
        DirectCast(Owner, frmFenraVik).CalculateValues()
        DirectCast(Owner, frmFenraVik).AddMouseHandler(Owner, False)
        DirectCast(Owner, frmFenraVik).AddMouseHandler(Owner, True)

        ' A field is created at most once per SetValues call; with txtID disabled, EnableNew also
        ' keeps the button off.
        btnNew.Enabled = False
        txtID.Enabled = False
        cmbTYPE.Enabled = False
        cmbMaster.Enabled = False

    End Sub

    Private Sub txtID_TextChanged(sender As Object, e As EventArgs) Handles txtID.TextChanged
        EnableNew()
    End Sub

    Private Sub txtID_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtID.Validating
        ' Looks only at Field children of g_XML. On a match, the Id is cleared and e.Cancel keeps
        ' the focus in the box.
        If g_XML.SelectNodes("Field[@Id='" + sender.text.Trim + "']").Count > 0 Then
            MessageBox.Show("Toto Id již existuje!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            sender.Text = ""
            e.Cancel = True
        End If
    End Sub

    Private Sub cmbMaster_TextChanged(sender As Object, e As EventArgs) Handles cmbMaster.TextChanged
        EnableNew()
    End Sub

    ''' <summary>
    ''' Lists every Field on every page of the Formular root as "strana" plus the page Id, ".txt"
    ''' and the field Id; page 2 and field A give "strana2.txtA".
    ''' </summary>
    Protected Sub FillCmbExpresion()
        Dim it1 As Xml.XmlElement, it2 As Xml.XmlElement
        cmbExpresion.Items.Clear()
        For Each it1 In g_XML.OwnerDocument.SelectNodes("Formular" + "/Pages")
            For Each it2 In it1.SelectNodes("Field")
                cmbExpresion.Items.Add("strana" + it1.Attributes("Id").Value + ".txt" + it2.Attributes("Id").Value)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same naming as FillCmbExpresion, restricted to Numeric fields; picking an entry inserts it
    ''' at the caret in txtExpresion.
    ''' </summary>
    Private Sub FillTxtExpresion()
        Dim it1 As Xml.XmlElement, it2 As Xml.XmlElement
        mnuXMLField.Items.Clear()
        For Each it1 In g_XML.OwnerDocument.SelectNodes("Formular" + "/Pages")
            For Each it2 In it1.SelectNodes("Field")
                If it2.Attributes("Type").Value = "Numeric" Then mnuXMLField.Items.Add("strana" + it1.Attributes("Id").Value + ".txt" + it2.Attributes("Id").Value)
            Next
        Next
    End Sub

    ''' <summary>
    ''' A field is listed when its Type occurs as a substring of p_Filter, so one filter string can
    ''' cover several types.
    ''' </summary>
    Protected Sub FillCmbMaster(ByVal p_Filter As String)
        Dim it1 As Xml.XmlElement, it2 As Xml.XmlElement

        cmbMaster.Items.Clear()
        If g_XML.Name = "Option" Then
            ' For an option, the Pages element is two levels up: Option, then group Field, then
            ' Pages.
            it1 = g_XML.ParentNode.ParentNode
        Else
            it1 = g_XML
        End If

        For Each it2 In it1.SelectNodes("Field")
            If p_Filter.Contains(it2.Attributes("Type").Value) Then
                cmbMaster.Items.Add(it2.Attributes("Id").Value)
            End If
        Next
        EnableNew()
    End Sub

    ''' <summary>
    ''' The blank first entry lets WhenField be cleared. Check fields on every page and every Option
    ''' of type Check anywhere in the document are offered by Id.
    ''' </summary>
    Protected Sub FillCmbCheck()
        Dim it1 As Xml.XmlElement, it2 As Xml.XmlElement
        Dim it3 As Object
        cmbCheck.Items.Clear()
        cmbCheck.Items.Add("")
        For Each it1 In g_XML.OwnerDocument.SelectNodes("Formular" + "/Pages")
            For Each it2 In it1.SelectNodes("Field")
                If it2.Attributes("Type").Value = "Check" Then
                    cmbCheck.Items.Add(it2.Attributes("Id").Value)
                End If
            Next
        Next

        For Each it3 In g_XML.OwnerDocument.SelectNodes("//Option[@Type='Check']")
            cmbCheck.Items.Add(it3.Attributes("Id").Value)
        Next
        EnableNew()
    End Sub


    ''' <summary>
    ''' Creates the element in g_XML's document, adds the attributes in array row order (column 0
    ''' name, column 1 value), appends it as the last child of p_Doc and returns it.
    ''' </summary>
    Private Function AddNode(ByRef p_Doc As Xml.XmlElement, ByVal p_Key As String, ByVal p_Values(,) As String) As Xml.XmlElement
        Dim p_XRoot As Xml.XmlElement
        Dim p_XAttr As Xml.XmlAttribute
        Dim ii As Int64

        p_XRoot = p_Doc.OwnerDocument.CreateElement(p_Key)
        For ii = 0 To p_Values.GetLength(0) - 1
            p_XAttr = p_Doc.OwnerDocument.CreateAttribute(p_Values(ii, 0))
            p_XRoot.Attributes.Append(p_XAttr).Value = p_Values(ii, 1)
        Next
        p_Doc.AppendChild(p_XRoot)
        Return p_XRoot
    End Function

    ''' <summary>
    ''' An empty or locked Id always disables creation; otherwise each type has its own requirement.
    ''' </summary>
    Protected Sub EnableNew()
        If txtID.Text.Trim = "" OrElse Not txtID.Enabled Then
            btnNew.Enabled = False
            Exit Sub
        End If
        Select Case cmbTYPE.SelectedItem
            Case "List"
                ' A list needs key and display names and then either at least one filled grid row
                ' or a Source. Key and display filled, only the placeholder row and no Source
                ' leaves the button off.
                If txtKeyField.Text.Trim = "" Or txtDisplayField.Text.Trim = "" Then
                    btnNew.Enabled = False
                ElseIf grdOption.Rows.Count > 0 AndAlso Not grdOption.Rows(0).IsNewRow Then
                    btnNew.Enabled = True
                ElseIf txtSource.Text.Trim = "" Then
                    btnNew.Enabled = False
                Else
                    btnNew.Enabled = True
                End If
            Case "Switch"
                ' Either an existing group picked or a new group name typed.
                btnNew.Enabled = cmbMaster.Text <> ""
            Case "InverseSwitch"
                btnNew.Enabled = cmbMaster.Text <> ""
            Case "Copy"
                ' A copy needs a field reference to copy from.
                btnNew.Enabled = cmbExpresion.Text <> ""
            Case Else
                btnNew.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Reads an attribute of the edited control's element; a missing attribute is added with an
    ''' empty value and "" is returned, so every parameter read once exists afterwards.
    ''' </summary>
    Protected Function GetPar(ByVal p_Parametr As String) As String
        Dim p_XML As Xml.XmlElement, p_XAttr As Xml.XmlAttribute

        p_XML = g_Control.Tag
        If p_XML.Attributes(p_Parametr) Is Nothing Then
            p_XAttr = p_XML.OwnerDocument.CreateAttribute(p_Parametr)
            p_XAttr.Value = ""
            p_XML.Attributes.Append(p_XAttr)
            Return ""
        Else
            Return p_XML.Attributes(p_Parametr).Value
        End If
    End Function

    Private Sub CalculateMaxChars()
        ' Widths of 10 or less leave the current limit unchanged.
        If txtWidth.Value > 10 Then
            ' Limit is 990 × width / (font × 2100) × rows, with a font of 0 treated as 1. Width
            ' 200, font 10 and one row give 198000 / 21000 = 9.43, so 9; two rows give 18.
            Dim p_val As Double = 990 * txtWidth.Value / (Math.Max(1, txtFontSize.Value) * 2100) * txtNumRows.Value
            lblMaxChars.Text = "(Max." + Int(p_val).ToString + ")"
            ' The value is lowered before the Maximum shrinks, so it never sits above the new
            ' Maximum.
            If txtMaxChars.Value > Int(p_val) Then txtMaxChars.Value = Int(p_val)
            txtMaxChars.Maximum = Int(p_val)
        End If
    End Sub

    Private Sub cmbTYPE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTYPE.SelectedIndexChanged
        ' Every type-specific input is disabled first, so only the ones of the new type stay
        ' enabled.
        cmbMaster.Enabled = False
        txtPrecision.Enabled = False
        txtExpresion.Enabled = False
        cmbExpresion.Enabled = False
        txtNumRows.Enabled = False
        pnlPopup.Enabled = False

        Select Case CType(sender, ComboBox).SelectedItem
            Case "EditBox", "ReadOnly"
                txtNumRows.Enabled = True

            Case "Copy"
                cmbExpresion.Enabled = True

            Case "Switch"
                ' Lists the existing groups of the same type for the new option to join.
                FillCmbMaster("Switch")
                cmbMaster.Enabled = True

            Case "InverseSwitch"
                FillCmbMaster("InverseSwitch")
                cmbMaster.Enabled = True

            Case "Numeric"
                txtPrecision.Enabled = True

            Case "List"
                pnlPopup.Enabled = True

            Case "Calculate"
                txtExpresion.Enabled = True

        End Select
        EnableNew()
    End Sub

    Private Sub txtSource_TextChanged(sender As Object, e As EventArgs) Handles txtSource.TextChanged
        EnableNew()
    End Sub

    Private Sub txtKeyField_TextChanged(sender As Object, e As EventArgs) Handles txtKeyField.TextChanged
        EnableNew()
    End Sub

    Private Sub txtDisplayField_TextChanged(sender As Object, e As EventArgs) Handles txtDisplayField.TextChanged
        EnableNew()
    End Sub


    Private Sub grdOption_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles grdOption.RowsAdded
        EnableNew()
    End Sub

    Private Sub grdOption_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles grdOption.RowsRemoved
        EnableNew()
    End Sub

    Private Sub mnuXMLField_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles mnuXMLField.ItemClicked
        txtExpresion.Text = txtExpresion.Text.Insert(txtExpresion.SelectionStart, e.ClickedItem.Text)
    End Sub

    Private Sub cmbExpresion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbExpresion.SelectedIndexChanged
        EnableNew()
        If MyBase.Owner IsNot Nothing AndAlso g_Control IsNot Nothing Then
            ' In edit mode the chosen reference is stored and the owner recalculates all field
            ' values.
            g_Control.Tag.attributes("Expresion").value = sender.Text
            DirectCast(Me.Owner, frmFenraVik).CalculateValues()
        End If
    End Sub

    Private Sub txtNumRows_ValueChanged(sender As Object, e As EventArgs) Handles txtNumRows.ValueChanged
        ' More rows fit more characters, so the limit is recomputed before the row count is
        ' stored.
        CalculateMaxChars()
        If MyBase.Owner IsNot Nothing AndAlso g_Control IsNot Nothing Then
            g_Control.Tag.attributes("NumRows").value = sender.Value.ToString
        End If
    End Sub

    Private Sub cmbCheck_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCheck.SelectedIndexChanged
        If MyBase.Owner IsNot Nothing AndAlso g_Control IsNot Nothing Then
            ' The blank entry stores an empty WhenField.
            g_Control.Tag.attributes("WhenField").value = sender.Text
        End If
    End Sub
End Class

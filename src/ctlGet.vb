' A composite input control: one box hosts a text box, a drop-down button and a label, and
' ControlType decides which behaviour applies. The modes are a day/month/year date mask, an
' X-or-blank check, a number with a fixed decimal count, a multi-line box with a row limit, an
' autocompleting pick list and a label-drawn check. Keystrokes first reach MyTextBox, which edits
' or rejects them per mode and raises its KeyPress, KeyDown and TextChanged events. The outer
' ctlGet handlers then add list lookup, pop-up lists and calendars, and relay changes. FillList
' must run before any DropDownBox lookup, because it creates the DataView that the Text setter,
' autocompletion and ShowList all filter and bind.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization

''' <summary>
''' The outer control stores the mode in _ControlType and passes it to _MyTextBox. It lays out
''' _MyTextBox, _MyButton and _MyLabel inside its own bounds, and turns the inner text into Text and
''' Value according to the mode.
''' </summary>
Public Class ctlGet

    Public Class MyListBox

    End Class

    ''' <summary>
    ''' Label whose only addition is a reachable SetStyle, so onMyLabel_Click can clear the Opaque
    ''' style from outside the class.
    ''' </summary>
    Class MyLabel
        Inherits Label

        Protected Friend Overloads Sub SetStyle(ByVal p_Style As ControlStyles, ByVal p_Value As Boolean)
            MyBase.SetStyle(p_Style, p_Value)
        End Sub

    End Class
    ''' <summary>
    ''' The editing surface for every mode except TransparentCheck. Its overridden key, click and
    ''' focus handlers read ControlType and decide for each key whether to edit Text themselves,
    ''' reject it with a beep, or let the base TextBox insert it.
    ''' </summary>
    Class MyTextBox
        Inherits TextBox

        ''' <summary>
        ''' Declaration order matters: the date handlers step through these with (value ± 1) Mod
        ''' count, and the Up/Down keys turn them into a DateInterval through 4 - 2 * value.
        ''' </summary>
        Protected Friend Enum MyDatePosition
            InDay
            InMonth
            InYear
        End Enum

#Region " Promenne   "
        Private _ControlType As MyControlType = MyControlType.TextBox
        ''' <summary>
        ''' Colour to restore when the box becomes enabled again; the BackColor setter updates it
        ''' except while _NoSaveColor is set.
        ''' </summary>
        Private _BackColor As Color = MyBase.BackColor
        Private _DecimalDigits As Integer

        Private _DisabledBackColor As Color = SystemColors.InactiveBorder
        Private _DisabledForeColor As Color = SystemColors.ControlText

        ''' <summary>
        ''' True once a click has handled selection after focus arrived; OnLostFocus clears it, so
        ''' SelectOnEntry acts only on the first click.
        ''' </summary>
        Private _Focused As Boolean = False

        Private _ForeColor As Color = MyBase.ForeColor
        Private _MaxRows As Integer = 0
        ''' <summary>
        ''' Set only during OnEnabledChanged, so that applying the disabled colours neither
        ''' overwrites the remembered enabled colours nor is blocked by the disabled state.
        ''' </summary>
        Private _NoSaveColor As Boolean = False

        ''' <summary>
        ''' The constructor replaces this clone with its own, which has no group separator.
        ''' </summary>
        Private _NumberFormat As NumberFormatInfo = CType(System.Globalization.NumberFormatInfo.CurrentInfo.Clone(), System.Globalization.NumberFormatInfo)
        ''' <summary>
        ''' Which segment of the "dd.MM.yyyy" text is selected in DateBox mode; every date edit
        ''' depends on it.
        ''' </summary>
        Private _DatePosition As MyDatePosition


        ''' <summary>
        ''' The text the box would hold if the current key were accepted, from GetNewText; the outer
        ''' KeyPress handler matches it against the list.
        ''' </summary>
        Private _PreviewText As String

        Private _SelectOnEntry As Boolean
#End Region

#Region " Property  "
        ''' <summary>
        ''' The enabled colour is remembered even while disabled but is only shown when Enabled is
        ''' true, or while OnEnabledChanged applies colours with _NoSaveColor set.
        ''' </summary>
        Public Overrides Property BackColor As System.Drawing.Color
            Get
                Return MyBase.BackColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                If Not _NoSaveColor Then
                    _BackColor = Value
                End If
                If Enabled Or _NoSaveColor Then
                    MyBase.BackColor = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Besides storing the mode, this sets the matching TextBox traits: only EditBox is
        ''' multi-line, only CheckBox shows a hand cursor, and NumericBox aligns right. Alignment is
        ''' not reset when the mode later changes away from NumericBox.
        ''' </summary>
        Public Property ControlType As MyControlType
            Get
                Return _ControlType
            End Get
            Set(Value As MyControlType)
                _ControlType = Value
                If Value = MyControlType.EditBox Then
                    Me.Multiline = True
                Else
                    Me.Multiline = False
                End If

                If Value = MyControlType.CheckBox Then
                    Cursor = Cursors.Hand
                Else
                    Cursor = Cursors.Default
                End If

                If Value = MyControlType.NumericBox Then
                    Me.TextAlign = HorizontalAlignment.Right
                End If

            End Set
        End Property

        ''' <summary>
        ''' Setting the position, even to its current value, reselects that segment. Handlers assign
        ''' DatePosition = DatePosition after an edit just for that reselection.
        ''' </summary>
        Protected Friend Property DatePosition As MyDatePosition
            Get
                Return _DatePosition
            End Get
            Set(Value As MyDatePosition)
                Dim myDate As DateTime
                ' The text is only normalised when the position actually changes and the box is
                ' not the empty mask. A parseable date is rewritten as two-digit day and month and
                ' a four-digit year, so the fixed offsets below stay valid.
                If Value <> _DatePosition AndAlso Me.Text <> "  .  .    " Then
                    If DateTime.TryParse(Me.Text, myDate) Then
                        Me.Text = myDate.ToString("dd.MM.yyyy")
                    End If
                End If

                _DatePosition = Value

                ' Fixed offsets within "dd.MM.yyyy": day 0–1 (start 0, length 2), month 3–4 (start
                ' 3, length 2), year 6–9 (start 6, length 4).
                Select Case _DatePosition
                    Case MyDatePosition.InDay
                        Me.SelectionStart = 0
                        Me.SelectionLength = 2
                    Case MyDatePosition.InMonth
                        Me.SelectionStart = 3
                        Me.SelectionLength = 2
                    Case Else

                        Me.SelectionStart = 6
                        Me.SelectionLength = 4
                End Select
            End Set
        End Property
        ''' <summary>
        ''' A change updates the shared format's decimal count and reformats the current text at
        ''' once. For example, "12" with the digit count raised to 2 becomes "12" plus the separator
        ''' plus "00".
        ''' </summary>
        Public Property DecimalDigits As Integer
            Get
                Return _DecimalDigits
            End Get
            Set(ByVal Value As Integer)
                If _DecimalDigits <> Value Then
                    _DecimalDigits = Value
                    _NumberFormat.NumberDecimalDigits = Value
                    Numeric_SetFormatedText(Text)
                End If
            End Set
        End Property
        ''' <summary>
        ''' A new disabled colour is shown at once only while disabled; otherwise it waits for
        ''' OnEnabledChanged.
        ''' </summary>
        Public Property DisabledBackColor As Color
            Get
                Return _DisabledBackColor
            End Get
            Set(ByVal Value As Color)
                _DisabledBackColor = Value
                If Not Enabled Then
                    MyBase.BackColor = Value
                End If
            End Set
        End Property
        Public Property DisabledForeColor As Color
            Get
                Return _DisabledForeColor
            End Get
            Set(ByVal Value As Color)
                _DisabledForeColor = Value
                If Not Enabled Then
                    MyBase.ForeColor = Value
                End If
            End Set
        End Property
        Public Overrides Property ForeColor As Color
            Get
                Return MyBase.ForeColor
            End Get
            Set(ByVal Value As Color)
                If Not _NoSaveColor Then
                    _ForeColor = Value
                End If

                If Enabled Or _NoSaveColor Then
                    MyBase.ForeColor = Value
                End If
            End Set
        End Property
        Public Property MaxRows As Integer
            Get
                Return _MaxRows
            End Get
            Set(ByVal Value As Integer)
                _MaxRows = Value
            End Set
        End Property

        ''' <summary>
        ''' The outer control's NumberFormat returns this same object, so changing its members there
        ''' changes how the next formatting here looks.
        ''' </summary>
        Public Property NumberFormat As System.Globalization.NumberFormatInfo
            Get
                Return _NumberFormat
            End Get
            Set(Value As NumberFormatInfo)
                _NumberFormat = Value
            End Set
        End Property
        Public Property PreviewText As String
            Get
                Return _PreviewText
            End Get
            Set(ByVal value As String)
                _PreviewText = value
            End Set
        End Property

        ''' <summary>
        ''' While Enabled is false, bit &amp;H8000000 is cleared from the window style the native
        ''' box is created with; the enabled case keeps the base parameters unchanged.
        ''' </summary>
        Protected Overrides ReadOnly Property CreateParams() As CreateParams
            Get
                Dim myCp As CreateParams
                If Not Enabled Then
                    myCp = MyBase.CreateParams
                    myCp.Style = myCp.Style And (Not &H8000000)
                Else
                    myCp = MyBase.CreateParams
                End If
                Return myCp
            End Get
        End Property

        Public Property SelectOnEntry As Boolean
            Get
                Return _SelectOnEntry
            End Get
            Set(ByVal Value As Boolean)
                _SelectOnEntry = Value
            End Set
        End Property

        Protected Friend Overloads Sub SetStyle(ByVal p_Style As ControlStyles, ByVal p_Value As Boolean)
            MyBase.SetStyle(p_Style, p_Value)
        End Sub

        ''' <summary>
        ''' In NumericBox mode every assignment goes through Numeric_SetFormatedText, so the box
        ''' always holds the "N" formatted form. Text that does not parse leaves the old text in
        ''' place. Other modes store the value as given.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal Value As String)
                Dim pos As Integer
                Select Case ControlType
                    Case MyControlType.NumericBox
                        If Not IsNothing(Value) Then

                            ' Reformatting replaces the whole text, so the caret is saved and put
                            ' back with no selection.
                            pos = Me.SelectionStart
                            Numeric_SetFormatedText(Value)
                            Me.SelectionStart = pos
                            Me.SelectionLength = 0

                        Else
                            ' A Nothing value displays as zero in the current format.
                            Numeric_SetFormatedText(0.0)
                        End If
                    Case Else
                        MyBase.Text = Value
                End Select
            End Set
        End Property


#End Region

#Region " New   "
        ''' <summary>
        ''' Builds a fresh format from the current culture with no thousands separator. The decimal
        ''' count comes from DecimalDigits, which is 0 until set, so "N" formatting gives plain
        ''' digits such as 1234.
        ''' </summary>
        Sub New()
            MyBase.New()

            NumberFormat = CType(System.Globalization.NumberFormatInfo.CurrentInfo.Clone(), System.Globalization.NumberFormatInfo)
            NumberFormat.NumberGroupSeparator = ""
            NumberFormat.NumberDecimalDigits = DecimalDigits

            ' The TextBox shows these bars only in multi-line mode, so in practice this affects
            ' only EditBox.
            ScrollBars = ScrollBars.Both
        End Sub


#End Region

#Region " My        "

#Region " Myši      "
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
        End Sub
        ''' <summary>
        ''' The base OnClick is not called, so the Click event of the inner box is not raised by
        ''' this override.
        ''' </summary>
        Protected Overrides Sub OnClick(ByVal e As EventArgs)

            If ControlType = MyControlType.DateBox Then
                _Focused = True
                ' The caret picks the segment: before 2 is the day, before 5 the month, anything
                ' later the year. For example, a click putting the caret at 4, between the month
                ' digits, selects the month.
                If SelectionStart < 2 Then
                    DatePosition = MyDatePosition.InDay
                ElseIf SelectionStart < 5 Then
                    DatePosition = MyDatePosition.InMonth
                Else
                    DatePosition = MyDatePosition.InYear
                End If
            ElseIf ControlType = MyControlType.CheckBox Or ControlType = MyControlType.TransparentCheck Then
                CheckSwitch()
            Else
                ' Only the first click after focus arrives applies SelectOnEntry; later clicks
                ' keep the caret the user placed.
                If Not _Focused Then
                    _Focused = True
                    If SelectOnEntry Then
                        SelectionStart = 0
                        SelectionLength = Text.Length
                    Else
                        Me.SelectionLength = 0
                    End If
                End If
            End If
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            _Focused = False
        End Sub


#End Region

#Region " Text      "

        ''' <summary>
        ''' The colour setters run with _NoSaveColor on, so the disabled colours are painted without
        ''' replacing the remembered enabled ones. Turning Enabled back on then restores the saved
        ''' _BackColor and _ForeColor.
        ''' </summary>
        Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
            MyBase.OnEnabledChanged(e)

            _NoSaveColor = True
            If Enabled Then
                BackColor = _BackColor
                ForeColor = _ForeColor
            Else
                BackColor = _DisabledBackColor
                ForeColor = _DisabledForeColor
            End If
            _NoSaveColor = False
        End Sub
        ''' <summary>
        ''' For EditBox with a MaxRows limit, whole trailing lines are cut from the last line break
        ''' until the limit holds. For example, with MaxRows 2, three lines "a", "b", "c" become "a"
        ''' and "b". The caret goes back to its old spot, clamped to the shorter text. Each cut
        ''' re-enters this method through the Text setter, and the loop condition then holds there.
        ''' </summary>
        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            If ControlType = MyControlType.EditBox AndAlso MaxRows > 0 Then
                Dim myPos As Integer = Me.SelectionStart
                Do While Me.Lines.Count > MaxRows
                    Text = Text.Remove(Text.LastIndexOf(Environment.NewLine))
                Loop
                Me.SelectionStart = Math.Min(myPos, Me.TextLength)
            End If
            MyBase.OnTextChanged(e)
        End Sub
        ''' <summary>
        ''' Each mode either edits Text itself and marks the key handled, rejects it with a beep, or
        ''' leaves it unhandled so the base TextBox inserts it. For keys left unhandled, calling
        ''' MyBase.OnKeyPress is what raises the KeyPress event the outer control listens to.
        ''' </summary>
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            Select Case ControlType
                Case MyControlType.DropDownBox

                    ' The candidate text is computed before the event is raised, because the outer
                    ' KeyPress handler filters the list by PreviewText.
                    PreviewText = GetNewText(e.KeyChar)
                    MyBase.OnKeyPress(e)

                Case MyControlType.CheckBox

                    ' Only the space bar toggles a CheckBox; every key is marked handled so the
                    ' X/blank text is never typed over.
                    If e.KeyChar = " " Then
                        CheckSwitch()
                    Else
                        Beep()
                    End If

                    e.Handled = True
                    Return

                Case MyControlType.DateBox

                    ' Characters of the first string are replaced by the character at the same
                    ' index of the second, so "+" becomes "1" and "," becomes the separator ".".
                    If "+ěščřžýáíé,".Contains(e.KeyChar) Then
                        e.KeyChar = "1234567890."("+ěščřžýáíé,".IndexOf(e.KeyChar))
                    End If

                    Dim myEnabled As String = "0123456789."
                    If myEnabled.IndexOf(e.KeyChar) < 0 Then
                        e.Handled = True
                        Beep()
                        Return
                    End If

                    ' The separator never enters the text; it jumps to the next segment and wraps
                    ' around, for example from the year (2) to (2 + 1) Mod 3 = 0, the day.
                    If e.KeyChar = "." Then

                        DatePosition = CType((DatePosition + 1) Mod [Enum].GetValues(GetType(MyDatePosition)).Length, MyDatePosition)
                        e.Handled = True
                        Return
                    End If

                    ' Typing into an empty box first fills in today's date and selects the day, so
                    ' the digit is applied to a complete, parseable date.
                    If Text = "  .  .    " Or Text = "" Then
                        Text = Now.ToString("dd.MM.yyyy")
                        DatePosition = MyDatePosition.InDay
                        SelectionStart = 0
                        SelectionLength = 2
                    End If

                    ' Day and month segments are two characters wide and take at most two digits,
                    ' typed from the right.
                    If DatePosition <> MyDatePosition.InYear Then

                        ' When both digits are selected, as after tabbing into the segment, the
                        ' typed digit starts a fresh value padded to width: selecting "12" and
                        ' typing 3 gives " 3".
                        If SelectedText.Trim.Length = 2 Then
                            SelectedText = " " & e.KeyChar.ToString
                            e.Handled = True
                            DatePosition = DatePosition
                            Return

                        End If
                        ' Otherwise the segment's one digit and the new one are joined into a
                        ' candidate date. For example, " 3" plus 1 tests "31" in place of the day.
                        Dim myText As String = Text.Substring(0, SelectionStart) & SelectedText.Trim() & e.KeyChar.ToString() & Text.Substring(SelectionStart + SelectionLength)
                        Dim myDate As DateTime
                        ' If the joined value is not a valid date, such as " 3" plus 5 making
                        ' "35", the new digit alone replaces the segment as " 5". If it is valid,
                        ' both digits are kept.
                        If Not DateTime.TryParse(myText, myDate) Then
                            SelectedText = " " & e.KeyChar.ToString
                            e.Handled = True
                            DatePosition = DatePosition
                            Return

                        Else
                            SelectedText = SelectedText.Trim() & e.KeyChar.ToString
                            e.Handled = True
                            DatePosition = DatePosition
                            Return
                        End If

                    Else

                        ' A year digit replaces the current selection. An invalid candidate is
                        ' rejected; a valid one is left unhandled, so the base TextBox inserts it
                        ' in place of the selection.
                        Dim myText As String = Text.Substring(0, SelectionStart) & e.KeyChar.ToString() & Text.Substring(SelectionStart + SelectionLength)
                        Dim myDate As DateTime
                        If Not DateTime.TryParse(myText, myDate) Then
                            e.Handled = True
                            Beep()
                            Return
                        End If
                    End If

                Case MyControlType.NumericBox

                    ' Backspace with the caret right after the separator (for example at 3 in
                    ' "12.50" with 2 decimals) first moves the caret to just before the separator.
                    If SelectionStart = Text.Length - _NumberFormat.NumberDecimalDigits And e.KeyChar = vbBack Then
                        SelectionStart -= 1
                    End If

                    ' With the decimal part always full, a digit typed at the very end would
                    ' lengthen it, so it is refused. For example, the caret at 5 in "12.50".
                    If SelectionStart = Text.Length And e.KeyChar <> vbBack And Text.Contains(_NumberFormat.NumberDecimalSeparator) Then
                        e.Handled = True
                        Beep()
                        Return
                    End If

                    ' Mapped by index like the date keys: "=" becomes "-" and "+" becomes "1".
                    If "=+ěščřžýáíé".Contains(e.KeyChar) Then
                        e.KeyChar = "-1234567890"("=+ěščřžýáíé".IndexOf(e.KeyChar))
                    End If

                    Dim myEnabled As String = "0123456789" & ChrW(Keys.Back)
                    ' A minus sign is accepted only at position 0, and only if the number has none
                    ' yet or the whole text is selected and will be replaced.
                    If SelectionStart = 0 And (Not Text.StartsWith("-") Or SelectedText = Text) Then
                        myEnabled = myEnabled & "-"
                    End If

                    ' Typing the separator when the number already has one moves the caret just
                    ' past it instead of inserting a second one. Without one, it is inserted at
                    ' the caret, and the decimals are cut to DecimalDigits if more follow.
                    If e.KeyChar = _NumberFormat.NumberDecimalSeparator Then
                        If Text.Contains(_NumberFormat.NumberDecimalSeparator) Then
                            If SelectionStart < Me.MaxLength - DecimalDigits Then
                                SelectionStart = Text.IndexOf(_NumberFormat.NumberDecimalSeparator) + 1
                                e.Handled = True
                                Return
                            End If
                        Else
                            Text = Text.Insert(SelectionStart, _NumberFormat.NumberDecimalSeparator)
                            If Me.TextLength - Text.IndexOf(_NumberFormat.NumberDecimalSeparator) > DecimalDigits Then
                                Text = Text.Substring(0, SelectionStart + 1 + DecimalDigits)
                                SelectionStart = Text.IndexOf(_NumberFormat.NumberDecimalSeparator) + 1
                            End If
                        End If
                    End If

                    ' The separator is a valid key only when decimals are configured and the text
                    ' does not yet contain one.
                    If _NumberFormat.NumberDecimalDigits > 0 And Not Text.Contains(_NumberFormat.NumberDecimalSeparator) Then
                        myEnabled = myEnabled & _NumberFormat.NumberDecimalSeparator
                    End If

                    If myEnabled.IndexOf(e.KeyChar) < 0 Then
                        e.Handled = True
                        Beep()
                        Return
                    End If

                    ' After the separator, digits overwrite: insert, then cut back to the old length
                    ' so the decimal count stays fixed; e.g. "12.50" with the caret at 3 and '7'
                    ' typed gives "12.75". A number without a separator takes digits as typed.
                    If Text.Contains(_NumberFormat.NumberDecimalSeparator) AndAlso SelectionStart > Text.IndexOf(_NumberFormat.NumberDecimalSeparator) Then
                        Text = Text.Insert(SelectionStart, e.KeyChar).Substring(0, Text.Length)
                        SelectionStart += 1
                        e.Handled = True
                        Return
                    End If

                    MyBase.OnKeyPress(e)

                Case MyControlType.EditBox

                    ' Once the text already has more lines than MaxRows and the last one holds
                    ' text, no further key is accepted; the row count is also enforced in
                    ' OnTextChanged.
                    If Lines.Length > 0 AndAlso MaxRows > 0 AndAlso Lines.Length > MaxRows AndAlso Lines(Lines.GetUpperBound(0)) <> "" Then
                        e.Handled = True
                        Beep()
                        Return
                    Else
                        MyBase.OnKeyPress(e)
                    End If

                Case Else
                    MyBase.OnKeyPress(e)

            End Select
        End Sub
        ''' <summary>
        ''' Enter in a single-line box is always passed on as Tab, but only after the mode branches;
        ''' branches that return early never reach that step.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            ' A disabled box refuses all keys, with a beep.
            If Not Enabled Then
                e.Handled = True
                e.SuppressKeyPress = True
                Beep()
                Return
            End If

            Select Case ControlType

                Case MyControlType.DropDownBox

                    ' Delete is blocked in a pick list, whose text must match a list entry.
                    If e.KeyCode = Keys.Delete Then
                        e.Handled = True
                        e.SuppressKeyPress = True
                        Beep()
                        Return
                    End If

                    ' KeyCode turned into a character is only a first guess; OnKeyPress overwrites
                    ' PreviewText from the real character.
                    PreviewText = GetNewText(Chr(e.KeyCode))

                Case MyControlType.NumericBox

                    ' Backspace removes the character left of the caret and, in a number with
                    ' decimals, pads a "0" at the end so the length stays; the Text setter then
                    ' reformats. Right after the '.' it only moves the caret. E.g. "12.75" with the
                    ' caret at 5 becomes "12.70" with the caret at 4.
                    If e.KeyCode = Keys.Back Then
                        If SelectionStart > 0 Then
                            If SelectionStart <> Text.IndexOf(_NumberFormat.NumberDecimalSeparator) + 1 Then
                                Text = Text.Remove(SelectionStart - 1, 1) & IIf(DecimalDigits > 0, "0", "")
                            End If
                            e.Handled = True
                            e.SuppressKeyPress = True
                            SelectionStart -= 1
                        Else
                            e.Handled = True
                            e.SuppressKeyPress = True
                            Return
                        End If
                    End If

                    ' Delete only gets special handling when there are decimals and the caret is
                    ' not at the end.
                    If DecimalDigits > 0 AndAlso SelectionStart < Text.Length Then
                        If e.KeyCode = Keys.Delete Then
                            ' The separator itself cannot be deleted, so the decimal count stays
                            ' fixed.
                            If Text.Substring(SelectionStart, 1) = _NumberFormat.NumberDecimalSeparator Then
                                e.Handled = True
                                e.SuppressKeyPress = True
                                Beep()
                                Return
                            Else
                                ' In the decimal part, Delete removes the digit and pads a "0" at
                                ' the end: caret at 3 in "12.75" gives "12.50". In the integer
                                ' part the key goes to the base TextBox.
                                If SelectionStart > Text.IndexOf(_NumberFormat.NumberDecimalSeparator) Then
                                    Text = Text.Remove(SelectionStart, 1) & "0"
                                    e.Handled = True
                                    e.SuppressKeyPress = True
                                    Return
                                End If
                            End If
                        End If
                    End If

                Case MyControlType.DateBox

                    ' Arrow keys first run CheckDate, so the text is a valid date before any
                    ' offset or arithmetic is applied.
                    Dim myDatePositionCount As Integer = [Enum].GetValues(GetType(MyDatePosition)).Length

                    Select Case e.KeyCode

                        Case Keys.Right
                            CheckDate()
                            ' Right steps to the next segment and wraps from the year back to the
                            ' day.
                            DatePosition = CType((Me.DatePosition + 1) Mod myDatePositionCount, MyDatePosition)
                            e.Handled = True
                            e.SuppressKeyPress = True

                            Return
                        Case Keys.Left
                            CheckDate()
                            ' Adding count - 1 before Mod steps back without going negative: from
                            ' the day, (0 + 3 - 1) Mod 3 = 2, the year.
                            DatePosition = CType((Me.DatePosition + myDatePositionCount - 1) Mod myDatePositionCount, MyDatePosition)
                            e.Handled = True
                            e.SuppressKeyPress = True
                            Return
                        Case Keys.Up
                            CheckDate()
                            ' 4 - 2 * position maps day (0), month (1) and year (2) to the
                            ' DateInterval values Day, Month and Year. The selected unit goes up
                            ' by one and can carry into the next, for example the last day of a
                            ' month rolls into the next month.
                            Text = DateAdd(CType(4 - 2 * DatePosition, DateInterval), 1, DateTime.Parse(Text)).ToString("dd.MM.yyyy")
                            DatePosition = DatePosition
                            e.Handled = True
                            e.SuppressKeyPress = True
                            Return
                        Case Keys.Down
                            CheckDate()
                            Text = DateAdd(CType(4 - 2 * DatePosition, DateInterval), -1, DateTime.Parse(Text)).ToString("dd.MM.yyyy")
                            DatePosition = DatePosition
                            e.Handled = True
                            e.SuppressKeyPress = True
                            Return
                        ' Delete and Backspace never edit the date piecewise; only Shift clears
                        ' the whole text, and the outer Text setter then shows the empty mask.
                        Case Keys.Delete, Keys.Back
                            e.Handled = True
                            e.SuppressKeyPress = True
                            If e.Shift Then
                                Text = ""
                                Return

                            End If
                            Return

                    End Select

            End Select

            ' The base handler raises KeyDown, which the outer control uses to open the list on
            ' the Down key.
            MyBase.OnKeyDown(e)
            If Not Multiline AndAlso e.KeyCode = Keys.Enter Then
                SendKeys.Send("{Tab}")
                e.SuppressKeyPress = True
            End If

        End Sub

        ''' <summary>
        ''' Any text that does not parse, including the empty mask, becomes today's date. The result
        ''' is always in "dd.MM.yyyy" form.
        ''' </summary>
        Private Sub CheckDate()
            Dim myDate As Date
            Try
                myDate = DateTime.Parse(Text)
            Catch ex As Exception
                myDate = Now
            End Try

            Text = myDate.ToString("dd.MM.yyyy")
        End Sub

        ''' <summary>
        ''' DateBox entry fills an empty box with today's date and selects the day. Pick lists and
        ''' SelectOnEntry boxes select everything, so typing replaces the old value.
        ''' </summary>
        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            If ControlType = MyControlType.DateBox Then
                If Text.Trim = "" Or Text = "  .  .    " Then
                    Text = Now.ToString("dd.MM.yyyy")
                End If
                DatePosition = MyDatePosition.InDay
            ElseIf SelectOnEntry Or ControlType = MyControlType.DropDownBox Then
                SelectionStart = 0
                SelectionLength = Text.Length
            Else
                Me.SelectionLength = 0
            End If

        End Sub

        ''' <summary>
        ''' The box holds MaxLength X characters when checked and MaxLength spaces when not; any
        ''' leading x or X counts as checked. Selecting the whole width keeps the caret from showing
        ''' a position.
        ''' </summary>
        Private Sub CheckSwitch()
            If Text.ToUpper.StartsWith("X") Then
                Text = Space(Me.MaxLength)
            Else
                Text = StrDup(Me.MaxLength, "X")
            End If
            SelectionStart = 0
            SelectionLength = Me.MaxLength
        End Sub

        ''' <summary>
        ''' The string is parsed with the current culture and shown with "N" in NumberFormat, so it
        ''' has exactly NumberDecimalDigits decimals and no group separator. Blank input gives 0.
        ''' Overflow and format errors return False and leave the text untouched.
        ''' </summary>
        Private Function Numeric_SetFormatedText(ByVal p_TXT As String) As Boolean
            Try
                Dim myDecimal As Decimal
                If p_TXT.Trim() = "" Then
                    myDecimal = 0
                Else
                    myDecimal = Decimal.Parse(p_TXT)
                End If

                MyBase.Text = myDecimal.ToString("N", NumberFormat)

                Return True
            Catch e1 As OverflowException

            Catch e2 As FormatException
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Predicts the text after one key in the pick-list mode. The typed character replaces or
        ''' inserts at the selection, "." and backspace only delete, and a fully selected text is
        ''' replaced by the key alone or emptied.
        ''' </summary>
        Private Function GetNewText(ByVal p_Char As Char) As String

            ' A full selection makes "." or backspace clear everything, and any other key start
            ' over with that key.
            If SelectionLength = Text.Length And (p_Char = "." Or p_Char = vbBack) Then
                Return ""
            End If
            If SelectionLength = Text.Length Then
                Return p_Char
            End If


            GetNewText = Text

            If p_Char = vbBack Then
                If SelectionStart > 0 Then
                    ' Backspace removes the selection plus one character before it. For example,
                    ' in "Praha" with 2 characters selected from position 3, it gives "Pr".
                    GetNewText = GetNewText.Remove(SelectionStart - 1, SelectionLength + 1)
                End If
            ElseIf p_Char = "." Then
                If SelectionStart < Text.Length Then
                    GetNewText = GetNewText.Remove(SelectionStart, SelectionLength)
                End If
            ElseIf SelectionLength = 0 Then
                ' An ordinary key inserts at the caret, or replaces the selection: "Pra" with the
                ' caret at the end and "h" typed gives "Prah".
                GetNewText = GetNewText.Insert(SelectionStart, p_Char)
            Else
                GetNewText = GetNewText.Substring(0, SelectionStart) & p_Char & GetNewText.Substring(SelectionStart + SelectionLength)
            End If
        End Function

        ''' <summary>
        ''' Window messages numbered 10 are dropped; every other message gets the normal TextBox
        ''' processing.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            If m.Msg = 10 Then
            Else
                MyBase.WndProc(m)
            End If

        End Sub

#End Region

#End Region

    End Class
    ''' <summary>
    ''' TextBoxDigits has no branch of its own in this class and takes the default paths, the same
    ''' as TextBox.
    ''' </summary>
    Enum MyControlType
        DropDownBox
        DateBox
        EditBox
        CheckBox
        NumericBox
        TextBox
        TextBoxDigits
        TransparentCheck
    End Enum

    ''' <summary>
    ''' Only SizeFromFont changes behaviour: with it, a font change resizes the control's height to
    ''' fit the text box.
    ''' </summary>
    Enum MyResizeType
        SizeFromFont
        FontFromSize

    End Enum

#Region " Promenne "

    Private _ControlType As MyControlType = MyControlType.TextBox
    Private _BackColor As Color
    ''' <summary>
    ''' Font of the pop-up list and calendar, separate from the control's own font.
    ''' </summary>
    Private _DropDownFont As Font = New Font("Courier New", 10)
    Private _DropDownKeyField As String = ""
    Private _DropDownDisplayField As String = ""
    Private _DropDownOtherField As String = ""
    Private _MaxRows As Integer = 0
    Private _MyEnabled As Boolean = True
    ''' <summary>
    ''' Key of the list entry currently chosen; in DropDownBox mode Text returns this, not the
    ''' displayed text.
    ''' </summary>
    Private _MyKeyValue As String


    Private _MyResizeType As MyResizeType = ctlGet.MyResizeType.SizeFromFont

    Private _Text As String = ""
    ''' <summary>
    ''' Typed by mode when Text is set: a Date for DateBox, a Boolean for the check modes, the
    ''' displayed string for DropDownBox, otherwise the string itself.
    ''' </summary>
    Private _Value As Object
    Private _DropDownBackColor As Color
    Private _DropDownForeColor As Color
    ''' <summary>
    ''' Width that CopyImage takes as the full source image width when scaling its region.
    ''' </summary>
    Public Property FormWidth As Integer = 2100
#End Region

#Region " Properties "
    <Category(" getFieldAttributes"),
        Browsable(False),
      Description("Barva pozadí editovatelného pole"),
      DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     DefaultValue(GetType(Color), "Window")>
    Public Overloads Property BackColor As Color
        Get
            Return _BackColor
        End Get
        Set(ByVal value As Color)
            _BackColor = value
            MyBase.BackColor = value

            _MyTextBox.BackColor = value

        End Set
    End Property
    <DefaultValue(BorderStyle.Fixed3D),
        Browsable(True),
        Description("Typ rámečku pole"),
        Category(" getFieldAttributes"),
       DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Overloads Property BorderStyle() As BorderStyle
        Get
            Return MyBase.BorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            ' A change refits the height to the new border thickness.
            If MyBase.BorderStyle <> Value Then
                MyBase.BorderStyle = Value
                RecalculateMasterSize()
            End If
        End Set
    End Property

    <DefaultValue(MyControlType.TextBox), Browsable(True),
        Category(" getFieldAttributes"),
        Editor(GetType(MyControlSetup), GetType(System.Drawing.Design.UITypeEditor)),
        RefreshProperties(RefreshProperties.All),
        NotifyParentProperty(True),
        Description("Typ vstupního pole"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property ControlType As MyControlType
        Get
            Return _ControlType
        End Get
        Set(ByVal Value As MyControlType)
            ' Switching modes rebuilds the layout: date and list modes reserve 25 pixels on the
            ' right for the drop-down button, and the others give the text box the full width.
            If _ControlType <> Value Then
                _ControlType = Value
                _MyTextBox.ControlType = Value

                If Value = MyControlType.DateBox Or Value = MyControlType.DropDownBox Then
                    _MyButton.Location = New Point(Width - 25, 0)
                    _MyButton.Visible = True
                    _MyTextBox.Width = Width - 25
                Else
                    _MyButton.Visible = False
                    _MyTextBox.Width = Width

                End If

                ' The label-drawn check hides the text box and covers the whole control with a
                ' transparent label in a tiny struck-through font; its clicks then drive the
                ' state.
                If _ControlType = MyControlType.TransparentCheck Then
                    _MyTextBox.Visible = False
                    With _MyLabel
                        .Cursor = Cursors.Hand
                        .Location = New Point(0, 0)

                        .BackColor = Color.Transparent
                        .Font = New Font("Courier New", 3, FontStyle.Strikeout)
                        .Visible = True
                        .Size = Size
                        .BringToFront()
                    End With
                Else
                    _MyLabel.Visible = False
                    _MyTextBox.Visible = True
                End If
            End If

        End Set
    End Property
    <Browsable(False),
      DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     DefaultValue(GetType(Color), "Control"),
     Category(" getFieldAttributes"),
     Description("Barva pozadí read-only pole")>
    Public Property DisabledBackColor As Color
        Get
            Return _MyTextBox.DisabledBackColor
        End Get
        Set(ByVal Value As Color)
            _MyTextBox.DisabledBackColor = Value
        End Set
    End Property

    <DefaultValue(GetType(Color), "WindowText"), Browsable(False),
       DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Category(" getFieldAttributes"),
        Description("Barva písma readonly pole")>
    Public Property DisabledForeColor As Color
        Get
            Return _MyTextBox.DisabledForeColor
        End Get
        Set(ByVal Value As Color)
            _MyTextBox.DisabledForeColor = Value
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
      DefaultValue(GetType(Color), "Window"),
      Category(" getFieldAttributes"),
       Description("Barva pozadí rozbalovacího pole"), Browsable(False)>
    Public Property DropDownBackColor As Color
        Get
            Return _DropDownBackColor
        End Get
        Set(ByVal Value As Color)
            _DropDownBackColor = Value
        End Set
    End Property
    <DefaultValue(GetType(Color), "WindowText"),
      Category(" getFieldAttributes"),
       DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
       Browsable(False),
    Description("Barva písma rozbalovacího pole")> Public Property DropDownForeColor As Color
        Get
            Return _DropDownForeColor
        End Get
        Set(ByVal Value As Color)
            _DropDownForeColor = Value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Browsable(False), DefaultValue(GetType(Color), "WindowText"),
      Category(" getFieldAttributes"),
    Description("Vrací nebo nastavuje font pro rozbalovací okna")> Public Property DropDownFont As Font
        Get
            Return _DropDownFont
        End Get
        Set(ByVal Value As Font)
            ' The font is replaced only when it differs by Equals from the current one.
            If Not _DropDownFont.Equals(Value) Then
                _DropDownFont = Value
            End If
        End Set
    End Property
    <Category(" getFieldAttributes"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     DefaultValue(""),
    Description("Pole vazebního údaje do číselníku"), Browsable(False)> Public Property DropDownKeyField As String
        Get
            Return _DropDownKeyField
        End Get
        Set(ByVal Value As String)
            ' Passed on to the pop-up list when one exists.
            _DropDownKeyField = Value
            If _MyDropDownBox IsNot Nothing Then
                _MyDropDownBox.ValueMember = Value
            End If
        End Set
    End Property
    <Category(" getFieldAttributes"),
     DefaultValue(""),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Description("Pole zobrazovaného údaje z číselníku"), Browsable(False)>
    Public Property DropDownDisplayField As String
        Get
            Return _DropDownDisplayField
        End Get
        Set(ByVal Value As String)
            _DropDownDisplayField = Value
        End Set
    End Property
    <Category(" getFieldAttributes"),
     DefaultValue(""),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Description("Druhé zobrazované pole z číselníku"), Browsable(False)>
    Public Property DropDownOtherField As String
        Get
            Return _DropDownOtherField
        End Get
        Set(ByVal Value As String)
            ' A changed value makes _MyLabel visible.
            If _DropDownOtherField <> Value Then
                _DropDownOtherField = Value
                _MyLabel.Visible = True
                If Value <> "" Then
                    If Not IsNothing(_DataView) Then

                    End If

                End If
            End If

        End Set
    End Property

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
  DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never),
        Browsable(False),
  Description("Přepsání default Enabled property pro možnost nastavování v designeru")>
    Public Overloads Property Enabled As Boolean
        Get
            Return MyEnabled
        End Get
        Set(ByVal Value As Boolean)
            MyEnabled = Value
        End Set
    End Property


    <Category(" getFieldAttributes"),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Description("Font hlavního ovládacího prvku"),
     EditorBrowsableAttribute(EditorBrowsableState.Always), Browsable(False)>
    Public Overrides Property Font As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal Value As Font)
            ' The font reaches the inner text box too, and in SizeFromFont mode the control height
            ' is refitted to the text box's new height.
            If Not MyBase.Font.Equals(Value) Then
                MyBase.Font = Value
                _MyTextBox.Font = Value
                If ResizeType = MyResizeType.SizeFromFont Then
                    RecalculateMasterSize()
                End If
            End If
        End Set
    End Property

    Public Property FontSize As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal value As Single)
            ' Builds a new font with the same face and style; sizes below 1 are raised to 1, so 0
            ' gives 1.
            Font = New Font(Font.Name, Math.Max(1, value), Font.Style)
        End Set
    End Property

    <Browsable(False),
      DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
      DefaultValue(GetType(Color), "WindowText"),
      Category(" getFieldAttributes"),
       Description("Barva písma editovatelného pole")>
    Public Overrides Property ForeColor As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal Value As Color)
            MyBase.ForeColor = Value
            _MyTextBox.ForeColor = Value
        End Set
    End Property

    <DefaultValue(32767),
    Category(" getFieldAttributes"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Browsable(False),
        Description("Maximální počet zadávaných znaků")>
    Public Property MaxChars As Integer
        Get
            ' The same width CheckBox and TransparentCheck use for their X/blank text.
            Return _MyTextBox.MaxLength
        End Get
        Set(ByVal Value As Integer)
            _MyTextBox.MaxLength = Value
        End Set
    End Property
    <DefaultValue(0),
    Category(" getFieldAttributes"),
       DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Browsable(False),
     Description("Maximální počet řádků desetinných míst NumericBox")>
    Public Property DecimalDigits As Integer
        Get
            Return _MyTextBox.DecimalDigits
        End Get
        Set(ByVal Value As Integer)
            _MyTextBox.DecimalDigits = Value
        End Set
    End Property

    <Category(" getFieldAttributes"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Browsable(False),
        DefaultValue(0),
     Description("Maximální počet řádků pro EditBox")>
    Public Property MaxRows As Integer
        Get
            Return _MaxRows
        End Get
        Set(ByVal Value As Integer)
            _MaxRows = Value
            _MyTextBox.MaxRows = Value
        End Set
    End Property

    <DefaultValue(True), Browsable(False),
    Description("Formát čísla pro zobrazování"),
   DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public ReadOnly Property NumberFormat As System.Globalization.NumberFormatInfo
        Get
            ' This is the text box's live format object, not a copy.
            Return _MyTextBox.NumberFormat
        End Get
    End Property

    <DefaultValue(True), Browsable(True),
      DisplayName("Enabled"),
      DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
      Description("Příznak že pole jde o vstupní pole")>
    Public Property MyEnabled As Boolean
        Get
            Return _MyEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' Only an actual change reaches the child controls, so repeated assignments do
            ' nothing.
            If _MyEnabled <> Value Then
                _MyEnabled = Value
                _MyTextBox.Enabled = _MyEnabled
                _MyButton.Enabled = _MyEnabled
            End If
        End Set
    End Property

    <DefaultValue(ctlGet.MyResizeType.SizeFromFont),
  DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
    Browsable(True),
    Description("Vrací nebo nastavuje způsob výpočtu velikosti objektu")>
    Public Property ResizeType() As MyResizeType
        Get
            Return _MyResizeType
        End Get
        Set(ByVal Value As MyResizeType)
            ' Only stored here; the Font setter reads it on the next font change.
            If Not _MyResizeType.Equals(Value) Then
                _MyResizeType = Value
            End If
        End Set
    End Property

    <DefaultValue(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Browsable(True),
    Category(" getFieldAttributes"),
     Description("Příznak výběru celého pole při vstupu do něj")>
    Public Property SelectOnEntry As Boolean
        Get
            Return _MyTextBox.SelectOnEntry
        End Get
        Set(ByVal Value As Boolean)
            _MyTextBox.SelectOnEntry = Value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Browsable(True)>
    Public Overrides Property [Text]() As String
        Get
            ' A pick list reports its key, not the displayed text, and an empty string before any
            ' choice.
            If ControlType = MyControlType.DropDownBox Then
                If _MyKeyValue Is Nothing Then
                    Return ""
                Else
                    Return _MyKeyValue
                End If
            Else
                Return _MyTextBox.Text
            End If

        End Get
        Set(ByVal p_Value As String)
            ' Assignments equal to the current text are skipped, except for TransparentCheck,
            ' whose label font must be refreshed even when the text is the same.
            If _MyTextBox.Text <> p_Value OrElse ControlType = MyControlType.TransparentCheck Then
                Select Case ControlType
                    Case MyControlType.DateBox
                        ' TryParse writes the parsed date back into Value. Text that does not
                        ' parse shows the empty mask "  .  .    ".
                        If DateTime.TryParse(p_Value, Value) Then
                            _MyTextBox.Text = CDate(Value).ToString("dd.MM.yyyy")
                        Else
                            _MyTextBox.Text = "  .  .    "
                        End If
                    Case MyControlType.CheckBox
                        ' Any leading x or X means checked; the text becomes MaxChars X characters
                        ' or MaxChars spaces.
                        Value = p_Value.ToString.ToUpper.StartsWith("X")
                        _MyTextBox.Text = StrDup(MaxChars, IIf(Value, "X", " "))
                    Case MyControlType.TransparentCheck
                        Value = p_Value.ToString.ToUpper.StartsWith("X")
                        _MyTextBox.Text = StrDup(MaxChars, IIf(Value, "X", " "))
                        ' The label font shows the state: struck through when checked, regular
                        ' when not.
                        If Value Then
                            _MyLabel.Font = New Font("Courier New", 3, FontStyle.Strikeout)
                        Else
                            _MyLabel.Font = New Font("Courier New", 3, FontStyle.Regular)
                        End If
                    Case MyControlType.DropDownBox
                        ' The view is narrowed to rows whose key equals the value, with single
                        ' quotes doubled. The first match supplies the displayed text, and the
                        ' filter is then cleared.
                        _DataView.RowFilter = DropDownKeyField & "='" & Replace(p_Value, "'", "''") & "'"
                        _MyTextBox.Text = _DataView(0)(DropDownDisplayField)
                        _Value = _MyTextBox.Text
                        _DataView.RowFilter = ""
                        _MyKeyValue = p_Value
                    Case Else
                        ' Every other mode, NumericBox included, stores the string unchanged in
                        ' Value.
                        Value = p_Value
                        _MyTextBox.Text = p_Value
                End Select
            End If

        End Set
    End Property
    <Browsable(False),
     DefaultValue(0),
    Category(" getFieldAttributes"),
       DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Description("Zarovnání textového pole")>
    Public Property TextAlign() As HorizontalAlignment
        Get
            Return _MyTextBox.TextAlign
        End Get
        Set(ByVal value As HorizontalAlignment)
            If _MyTextBox.TextAlign <> value Then
                _MyTextBox.TextAlign = value
            End If
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Browsable(True),
    Description("Skutečná hodnota pole typu 'Date' pro DateBox, 'Boolean' pro CheckBox a TransparentCheck, 'Long' pro NumericBox a Precision=0, 'Double' pro NumericBox a Precision>0, 'String' jinak"),
        DefaultValue(GetType(Object), "Nothing")>
    Public Overridable Property Value As Object
        Get
            ' Plain storage: setting Value directly does not change the displayed text.
            Return _Value

        End Get
        Set(ByVal value As Object)
            _Value = value
        End Set
    End Property
#End Region

#Region " Klasicke    "


    ''' <summary>
    ''' The child controls; the WithEvents handlers below are bound to these three.
    ''' </summary>
    Protected Friend WithEvents _MyTextBox As MyTextBox
    Protected Friend WithEvents _MyButton As Button
    Protected Friend WithEvents _MyLabel As MyLabel

    Protected Friend WithEvents _MyDropDownBox As ListBox
    ''' <summary>
    ''' Filled by FillList; _DataView sorts it by DisplayValue and is the filtered view used for
    ''' lookup and by the pop-up list.
    ''' </summary>
    Protected Friend _DataSource As DataTable
    Protected Friend _DataView As DataView
    Protected Friend _MyDateBox As MonthCalendar

    Protected Friend _MyListBox As ListBox

#End Region

#Region " Base      "

    ''' <summary>
    ''' Children are built before Font is assigned, because the Font setter passes the font to
    ''' _MyTextBox and refits the size to it.
    ''' </summary>
    Sub New()
        MyBase.New()

        ' _MyTextBox does not exist yet at this point, so the refit triggered by this assignment
        ' returns without doing anything.
        BorderStyle = BorderStyle.Fixed3D

        _MyButton = New Button
        With _MyButton

            .Size = New Size(21, Height - 4)
            ' Placed off-view and hidden until a date or list mode shows it.
            .Location = New Point(-30, 0)
            .Visible = False
            .Font = New Font("Courier New", 7)
            .BackColor = SystemColors.Control
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "▼"
            .TabStop = False
            .UseCompatibleTextRendering = True
        End With


        _MyTextBox = New MyTextBox
        With _MyTextBox
            .Visible = True
            .Location = New Point(0, 0)
            .BorderStyle = BorderStyle.None
            ' The control starts at the borderless text box's default size.
            Me.Size = New Size(.Width, .Height)
        End With

        _MyLabel = New MyLabel
        With _MyLabel
            .Location = New Point(0, 0)
            .Visible = False
            .Size = Size
            .AutoSize = False
        End With

        Font = New Font("Courier New", 10, FontStyle.Bold)
        Controls.Add(_MyTextBox)
        Controls.Add(_MyButton)
        Controls.Add(_MyLabel)
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        MyBase.OnEnabledChanged(e)
        _MyTextBox.Enabled = Enabled
    End Sub
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        If _MyTextBox IsNot Nothing Then
            ' Date and list modes leave 26 pixels for the button, which is 21 wide and placed 25
            ' pixels from the right.
            _MyTextBox.Size = New Size(Width - IIf(ControlType = MyControlType.DateBox Or ControlType = MyControlType.DropDownBox, 26, 0), Height)
            If ControlType = MyControlType.DateBox Or ControlType = MyControlType.DropDownBox Then
                _MyButton.Size = New Size(21, Height - 4)
                _MyButton.Location = New Point(Width - 25, 0)
            End If
            ' Centres the text box vertically: height 24 with a text box of 18 gives Top = 3.
            _MyTextBox.Top = Int((Height - _MyTextBox.Height) / 2)
            If ControlType = MyControlType.TransparentCheck Then
                _MyLabel.Size = Size
            End If
            ' The whole parent is repainted, children included.
            If Parent IsNot Nothing Then
                Parent.Invalidate(True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clicking the label toggles the TransparentCheck state. The Text setter stores the Boolean in
    ''' Value and the inner text, and OnTextChanged is raised for listeners.
    ''' </summary>
    Protected Friend Sub onMyLabel_Click() Handles _MyLabel.Click
        If ControlType = MyControlType.TransparentCheck Then
            _MyLabel.SetStyle(ControlStyles.Opaque, False)
            _MyLabel.Invalidate(True)
            If Text.ToUpper.StartsWith("X") Then
                Text = Space(MaxChars)
                _MyLabel.Font = New Font("Courier New", 3, FontStyle.Regular)
            Else
                Text = StrDup(MaxChars, "X")
                _MyLabel.Font = New Font("Courier New", 3, FontStyle.Strikeout)
            End If
            OnTextChanged(New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Each resize recomputes how many spaces the label must hold to cover its area.
    ''' </summary>
    Protected Friend Sub OnMyLabel_Resize() Handles _MyLabel.Resize
        If ControlType = MyControlType.TransparentCheck Then
            CalculateLabelText()
        End If
    End Sub


    ''' <summary>
    ''' Edits in the inner box are reported as TextChanged of the outer control.
    ''' </summary>
    Protected Friend Sub _MyTextBox_textChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _MyTextBox.TextChanged
        OnTextChanged(e)
    End Sub
    ''' <summary>
    ''' Runs after MyTextBox has set PreviewText. The first row of the sorted view whose display
    ''' field starts with the candidate fills the box, and its key becomes _MyKeyValue. The part not
    ''' typed stays selected, so the next key replaces it.
    ''' </summary>
    Protected Friend Sub _MyTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles _MyTextBox.KeyPress
        If ControlType = MyControlType.DropDownBox Then
            Dim myFilter As String = _DataView.RowFilter
            ' Prefix match on the display field, with the Like wildcards and brackets typed taken
            ' literally in brackets, and quotes doubled.
            Dim myPrefix As String = Replace(System.Text.RegularExpressions.Regex.Replace(_MyTextBox.PreviewText, "[\[\]*%]", "[$0]"), "'", "''")
            _DataView.RowFilter = DropDownDisplayField & " Like '" & myPrefix & "%'"
            ' A candidate ending in "c" with no match gets a second try with "h" appended, for
            ' example "Mac" then "Mach%".
            If _DataView.Count = 0 And _MyTextBox.PreviewText.ToLower.EndsWith("c") Then
                _DataView.RowFilter = DropDownDisplayField & " Like '" & myPrefix & "h%'"
            End If

            ' A key that would leave no match is swallowed and the previous filter comes back, so
            ' the text never leaves the list.
            If _DataView.Count = 0 Then
                e.Handled = True
                _DataView.RowFilter = myFilter
                Return
            End If

            ' On success the filter stays in place, so a following ShowList shows only the
            ' matching rows.
            Dim myPos As Integer = _MyTextBox.PreviewText.Length
            _MyTextBox.Text = _DataView(0)(_DropDownDisplayField).ToString.Trim
            _MyKeyValue = _DataView(0)(_DropDownKeyField).ToString

            _MyTextBox.SelectionStart = myPos
            _MyTextBox.SelectionLength = _MyTextBox.Text.Length - myPos + 1

            e.Handled = True
        End If
    End Sub

    Protected Friend Sub _MyTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _MyTextBox.KeyDown
        ' In pick-list mode the Down arrow opens the list.
        If ControlType = MyControlType.DropDownBox AndAlso e.KeyCode = Keys.Down Then
            ShowList()
        End If
    End Sub

    ''' <summary>
    ''' The button opens a calendar in date mode and the list in every other mode.
    ''' </summary>
    Protected Friend Sub onMyButton_Click() Handles _MyButton.Click
        If ControlType = MyControlType.DateBox Then
            ShowDatePicker()
        Else
            ShowList()
        End If

    End Sub

    ''' <summary>
    ''' The calendar is removed from the parent by its "_Down" name as soon as it loses focus.
    ''' </summary>
    Private Sub MyDateBox_Leave(sender As Object, e As System.EventArgs)
        RemoveHandler _MyDateBox.DateSelected, AddressOf MyDateBox_Select
        RemoveHandler _MyDateBox.LostFocus, AddressOf MyDateBox_Leave
        Parent.Controls.RemoveByKey(Name & "_Down")
    End Sub

    ''' <summary>
    ''' The chosen day goes through Text, which sets Value and the formatted text. The handlers are
    ''' then detached, the calendar removed and focus returned to the box.
    ''' </summary>
    Private Sub MyDateBox_Select(sender As Object, e As System.EventArgs)
        Text = DirectCast(Parent.Controls(Name & "_Down"), MonthCalendar).SelectionStart.ToString("dd.MM.yyyy")

        RemoveHandler _MyDateBox.DateSelected, AddressOf MyDateBox_Select
        RemoveHandler _MyDateBox.LostFocus, AddressOf MyDateBox_Leave
        Parent.Controls.RemoveByKey(Name & "_Down")
        _MyDateBox = Nothing
        _MyTextBox.Focus()
    End Sub
    ''' <summary>
    ''' Opens a calendar just below the control, on the parent, starting at the current date or at
    ''' today when the text does not parse.
    ''' </summary>
    Private Sub ShowDatePicker()
        Dim oldDate As New DateTime
        If Not DateTime.TryParse(Text, oldDate) Then
            oldDate = Now
        End If
        _MyDateBox = New MonthCalendar

        With _MyDateBox
            .ForeColor = DropDownForeColor
            .BackColor = DropDownBackColor
            .Font = DropDownFont

            .Name = Name & "_Down"
            .Visible = True
            .ShowTodayCircle = True
            .ShowToday = True
            .ShowWeekNumbers = True
            ' Parent coordinates are used because the calendar is added to the parent, not to this
            ' control.
            .Location = New Point(Left, Top + Height + 2)
            .MaxSelectionCount = 1
            .SelectionStart = oldDate
            .SelectionEnd = oldDate

        End With

        Parent.Controls.Add(_MyDateBox)
        _MyDateBox.BringToFront()
        _MyDateBox.Select()

        AddHandler _MyDateBox.LostFocus, AddressOf MyDateBox_Leave
        AddHandler _MyDateBox.DateSelected, AddressOf MyDateBox_Select
    End Sub

    ''' <summary>
    ''' Shows the current _DataView, possibly still filtered by typing, as a list under the box,
    ''' with the width of the text box.
    ''' </summary>
    Private Sub ShowList()
        _MyListBox = New ListBox
        Dim maxItems As Integer
        With _MyListBox
            .ForeColor = DropDownForeColor
            .BackColor = DropDownBackColor
            .Font = DropDownFont

            .Name = Name & "_Down"
            .Visible = True

            .Location = New Point(Left, Top + Height + 2)
            .Width = _MyTextBox.Width
            If DropDownKeyField <> DropDownDisplayField Then
            End If
            .DataSource = _DataView
            ' At most 12 rows are visible: 30 matching rows give a list 12 text lines high plus 4
            ' pixels.
            maxItems = IIf(_DataView.Count < 12, _DataView.Count, 12)
            .Height = (.CreateGraphics.MeasureString("X", .Font).Height * maxItems) + 4

            ' Column names come from FillList: DisplayValue is shown and Key is the value.
            .DisplayMember = "DisplayValue"
            .ValueMember = "Key"

        End With
        Parent.Controls.Add(_MyListBox)
        _MyListBox.BringToFront()
        _MyListBox.Select()
        AddHandler _MyListBox.LostFocus, AddressOf MyListBox_Leave
        AddHandler _MyListBox.DoubleClick, AddressOf MyListBox_Select
        AddHandler _MyListBox.KeyPress, AddressOf MyListBox_KeyPress
        AddHandler _MyListBox.KeyDown, AddressOf MyListBox_KeyDown
    End Sub

    ''' <summary>
    ''' Losing focus closes the list without changing the choice.
    ''' </summary>
    Private Sub MyListBox_Leave(sender As Object, e As System.EventArgs)
        RemoveHandler _MyListBox.DoubleClick, AddressOf MyListBox_Select
        RemoveHandler _MyListBox.LostFocus, AddressOf MyListBox_Leave
        RemoveHandler _MyListBox.KeyPress, AddressOf MyListBox_KeyPress
        RemoveHandler _MyListBox.KeyDown, AddressOf MyListBox_KeyDown
        Parent.Controls.RemoveByKey(Name & "_Down")
    End Sub

    ''' <summary>
    ''' The selected item is a row of the view; the fields named by DropDownDisplayField and
    ''' DropDownKeyField must be columns of it, such as the Key and DisplayValue columns from
    ''' FillList.
    ''' </summary>
    Private Sub MyListBox_Select(sender As Object, e As System.EventArgs)
        _MyTextBox.Text = CType(sender, ListBox).SelectedItem(_DropDownDisplayField).ToString
        _MyKeyValue = CType(sender, ListBox).SelectedItem(_DropDownKeyField).ToString
        _Value = _MyTextBox.Text
        _MyTextBox.SelectionStart = 0
        _MyTextBox.SelectionLength = _MyTextBox.Text.TrimEnd().Length
        RemoveHandler _MyListBox.DoubleClick, AddressOf MyListBox_Select
        RemoveHandler _MyListBox.LostFocus, AddressOf MyListBox_Leave
        RemoveHandler _MyListBox.KeyPress, AddressOf MyListBox_KeyPress
        RemoveHandler _MyListBox.KeyDown, AddressOf MyListBox_KeyDown
        Parent.Controls.RemoveByKey(Name & "_Down")
        _MyDateBox = Nothing
        _MyTextBox.Focus()
    End Sub

    Private Sub MyListBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)

    End Sub
    ''' <summary>
    ''' Enter in the list picks the current item, the same as a double click.
    ''' </summary>
    Private Sub MyListBox_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            MyListBox_Select(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' The label text is a run of spaces long enough to cover the label in its current font.
    ''' </summary>
    Private Sub CalculateLabelText()
        Dim mySizeOf As Drawing.SizeF
        Using myGraphics As System.Drawing.Graphics = _MyLabel.CreateGraphics()
            mySizeOf = myGraphics.MeasureString("_", _MyLabel.Font)
        End Using
        ' Characters per line times lines, with a factor of 1.7: a 60×20 label and a 2×5 character
        ' give 30 × 4 × 1.7 = 204 spaces.
        Dim myLength As Integer = _MyLabel.Width / mySizeOf.Width * (_MyLabel.Height / mySizeOf.Height) * 1.7
        TransparentCheckBoxLength = myLength
        _MyLabel.Text = StrDup(TransparentCheckBoxLength, " ")
    End Sub

    ''' <summary>
    ''' Crops a region given in FormWidth-based units from a picture and recolours it against
    ''' _BackColor. The result becomes this control's stretched background, so the field appears
    ''' over that part of the picture.
    ''' </summary>
    Public Sub CopyImage(p_Source As PictureBox, p_Left As Integer, p_Top As Integer, p_Width As Integer, p_Height As Integer)
        Dim myImage As Image = p_Source.Image
        ' Scale from form units to image pixels: an image 4200 wide with FormWidth 2100 gives 2,
        ' so a region at (50, 10) sized 100×20 is read from (100, 20) sized 200×40.
        Dim myRatio As Double = myImage.Width / Me.FormWidth
        Dim bmp As New Bitmap(CInt(p_Width * myRatio), CInt(p_Height * myRatio))
        Using g As Graphics = Graphics.FromImage(bmp)
            Dim myRectSrc As New Rectangle(p_Left * myRatio, p_Top * myRatio, p_Width * myRatio, p_Height * myRatio)
            Dim myRectDst As New Rectangle(0, 0, p_Width * myRatio, p_Height * myRatio)
            g.DrawImage(p_Source.Image, myRectDst, myRectSrc, GraphicsUnit.Pixel)

        End Using

        For Xp = 0 To bmp.Width - 1
            For YP = 0 To bmp.Height - 1
                Dim myColor As Color = bmp.GetPixel(Xp, YP)
                Dim myDavg = CInt((Int(myColor.R) + Int(myColor.G) + Int(myColor.B)) / 3)
                ' The sum of squared distances from the channel average measures how coloured a
                ' pixel is. Pixel (200,100,100) has average 133 and 67² + 33² + 33² = 6667 above
                ' 300, so it is blended half with _BackColor.
                If (Int(myColor.R) - myDavg) ^ 2 + (Int(myColor.G) - myDavg) ^ 2 + (Int(myColor.B) - myDavg) ^ 2 > 300 Then
                    bmp.SetPixel(Xp, YP, Color.FromArgb(((Int(_BackColor.R) + Int(myColor.R)) / 2), ((Int(_BackColor.G) + Int(myColor.G)) / 2), ((Int(_BackColor.B) + Int(myColor.B)) / 2)))
                ElseIf myDavg > 192 Then
                    bmp.SetPixel(Xp, YP, _BackColor)
                End If
            Next
        Next
        Me.BackgroundImage = bmp
        Me.BackgroundImageLayout = ImageLayout.Stretch
        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Fits the height to the text box plus the border: 4 for Fixed3D, 2 for other borders, 0 for
    ''' none. A text box of 16 with Fixed3D gives 20.
    ''' </summary>
    Private Sub RecalculateMasterSize()
        If _MyTextBox Is Nothing Then Return

        Me.Invalidate()

        Dim myWidth As Integer = Width
        Dim myHeight

        ' The minimum is cleared first so the control can also shrink; it is then fixed at the new
        ' height.
        MinimumSize = New Size(0, 0)


        myHeight = _MyTextBox.Height + IIf(BorderStyle = BorderStyle.None, 0, IIf(BorderStyle = BorderStyle.Fixed3D, 4, 2))

        Size = New Size(myWidth, myHeight)

        Invalidate()

        MinimumSize = New Size(0, myHeight)
    End Sub

    ''' <summary>
    ''' Appends one key/display pair to the pick list. The first call creates the table with string
    ''' columns Key and DisplayValue and the view sorted by DisplayValue. Display text is trimmed,
    ''' and duplicates are not checked.
    ''' </summary>
    Public Sub FillList(ByVal p_Key As String, ByVal p_Display As String)
        If _DataSource Is Nothing Then
            _DataSource = New DataTable
        End If

        If _DataSource.Columns.Count = 0 Then
            _DataSource.Columns.Add(New DataColumn("Key", System.Type.GetType("System.String")))
            _DataSource.Columns.Add(New DataColumn("DisplayValue", System.Type.GetType("System.String")))
            ' The "True" filter lets every row through until typing narrows it.
            _DataView = New DataView(_DataSource, "True", "DisplayValue", DataViewRowState.CurrentRows)
        End If

        _DataSource.Rows.Add({p_Key, p_Display.Trim})
    End Sub

    ''' <summary>
    ''' Space count computed by CalculateLabelText for the label's text.
    ''' </summary>
    Private TransparentCheckBoxLength As Integer

#End Region

End Class

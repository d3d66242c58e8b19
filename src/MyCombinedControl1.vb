' Combines a set of editors in one user control: single-line text, digits only, formatted number,
' multi-line text, date picker, drop-down list with an optional second column, and a check box
' that holds runs of "X" or spaces. Only the editor for the current ControlType is shown inside an
' inner panel; the others stay hidden. Outer property setters push font, colours, lengths and
' alignment into the inner editors and then call Arrange, which does nothing until InitLayout has
' run. After that, Arrange sizes the panel, the editor and the control, either from the font or by
' fitting the font to the control height. Each editor's change handler stores its content in Value
' and raises the outer TextChanged, while assigning Value or Text writes back into the current
' editor, so data moves both ways through Value. Read-only mode copies the editor's text into a
' separate read-only box, and lists come either row by row from FillList or from a data set table
' through SetupCiselnik.
Imports System.Drawing.Text
Imports System.ComponentModel
Public Class MyCombinedControl1
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' ControlType picks the one editor that is shown. While ReadOnly is True, a newly requested
    ''' type is only held in _ControlTypeOld, and _ControlType keeps the editor whose text sits in
    ''' the read-only box.
    ''' </summary>
    Private _ControlTypeOld As MyControlType = MyControlType.DropDownBox
    Private _ControlType As MyControlType = MyControlType.TextBox
    'Datové zdroje
    Private _DisabledBackColor As Color = System.Drawing.SystemColors.InactiveBorder
    Private _DisabledForeColor As Color = System.Drawing.Color.Blue
    ''' <summary>
    ''' Starts as a real font because the DropDownFont setter compares with Equals before assigning,
    ''' and it needs an object to compare against when the constructor sets the list font.
    ''' </summary>
    Private _DropDownFont As Font = New Font("Courier New", 10)
    Private _DropDownKeyField As String = ""
    Private _DropDownKeyValue As String = ""
    Private _DropDownDisplayField As String = ""
    Private _DropDownOtherField As String = ""
    ''' <summary>
    ''' Number of characters reserved for the drop-down's first column. CalculateSize places the
    ''' second box after the measured width of this many plus one "X" characters.
    ''' </summary>
    Private _DropDownOtherFieldLen As Integer = 0
    ''' <summary>
    ''' Set through Empty, and cleared directly when the picker's value changes. The Empty getter
    ''' reports it only while the control is a DateBox.
    ''' </summary>
    Private _Empty As Boolean = False
    Private _Format As DateTimePickerFormat = DateTimePickerFormat.Short
    Private _MyResizeType As MyResizeType = MyResizeType.SizeFromFont
    ''' <summary>
    ''' Longest text the control expects. The setter turns it into the drop-down list width and into
    ''' the maximum length of the text, digits and check boxes.
    ''' </summary>
    Private _MaxChars As Integer = 0
    ''' <summary>
    ''' Read as length.decimals: the integer part becomes the numeric box's MaxLength and the first
    ''' fractional digit its number of decimals, so 10.2 means 10 characters with 2 decimals.
    ''' </summary>
    Private _Precision As Double = 10.2
    Private _ReadOnly As Boolean = False
    Private _SourceColumn As String = Nothing
    Private _SourceTable As String = Nothing
    ''' <summary>
    ''' Enabled back colour, kept apart from MyBase.BackColor. OnEnabledChanged and Arrange
    ''' overwrite the base colour with the disabled or transparent colour, and Arrange reads this
    ''' field to put the enabled colour back.
    ''' </summary>
    Private _BackColor As System.Drawing.Color
    Private _TextAlign As HorizontalAlignment
    ''' <summary>
    ''' Last value taken from the active editor or given by the caller. Its type follows the editor:
    ''' String for text boxes, Boolean for the check box, Double for the numeric box, Date for the
    ''' picker, and the key column's value for the list.
    ''' </summary>
    Private _Value As Object
    ''' <summary>
    ''' When True, the fitted-font layout leaves the edit box's font unchanged and only sizes the
    ''' box.
    ''' </summary>
    Public Property NoRecalculate As Boolean = False
    ''' <summary>
    ''' The combo is bound to g_DataView, so a combo index is also a row index in this view;
    ''' SelectedDropDownRecord relies on that.
    ''' </summary>
    Protected g_DataSource As DataTable
    Protected g_DataView As DataView
    ''' <summary>
    ''' Copy of the current culture's number format. The numeric box's change handler uses its
    ''' decimal separator to turn formatted text back into a number.
    ''' </summary>
    Protected g_NumberFormat As Globalization.NumberFormatInfo
    ''' <summary>
    ''' True while the combo holds focus, set by its GotFocus and LostFocus handlers.
    ''' </summary>
    Protected g_InDropDown As Boolean = False
    ''' <summary>
    ''' False until InitLayout runs. Arrange returns at once while it is False, so setters called
    ''' during construction only store their values.
    ''' </summary>
    Protected g_Initiatet As Boolean = False
    Protected g_Arranged As Boolean = True
    ' Communication to dropDownBox
    Protected Friend WithEvents _MyEditBox As MyEditBox
    Protected Friend WithEvents _MyDateTimePicker As MyDateTimePicker
    Protected Friend WithEvents _MyDropDownBox As MyDropDownBox
    Protected Friend WithEvents _MyCheckBox As MyCheckBoxText
    Protected Friend WithEvents _MyNumericBox As MyNumericBox
    Protected Friend WithEvents _MyRDOBox As MyTextBox
    Protected Friend WithEvents _MyTextBox As MyTextBox
    Protected Friend WithEvents _MyTextBoxDigits As MyTextBoxDigits
    Protected Friend WithEvents _MySecondBox As MyTextBox
    Protected Friend WithEvents _InnerPanel As Panel
    Protected Friend WithEvents _Picture As MyPictureBox

    'API znamá ze WS
    Private Const WM_ENABLE As Integer = &HA
    ''' <summary>
    ''' Win32 message, mouse-key, window-position and style values, used by the WndProc and
    ''' CreateParams overrides and to send a mouse click to the picker.
    ''' </summary>
    Private Const WM_CTLCOLORLISTBOX As Integer = &H134
    Private Const WM_CTLCOLORSTATIC As Integer = &H138
    Private Const MK_LBUTTON As Integer = &H1
    Private Const WM_LBUTTONDOWN As Integer = &H201
    Private Const WM_LBUTTONUP As Integer = &H202
    Private Const WM_ERASEBKGND As Integer = &H14
    Private Const WM_MOUSEWHEEL As Integer = &H20A
    Private Const SWP_NOSIZE = &H1
    ''' <summary>
    ''' Cleared from the window style of disabled editors in their CreateParams overrides.
    ''' </summary>
    Private Const WS_DISABLED As Integer = &H8000000

    ''' <summary>
    ''' Native calls used by the combo to find and move its list window, and by the control to
    ''' forward wheel messages and to click the picker.
    ''' </summary>
    Private Declare Function GetWindowPlacement Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpwndpl As WINDOWPLACEMENT) As Integer
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr,
               ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    Private Declare Function SetWindowPos Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr,
       ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer,
       ByVal wFlags As UInt32) As Boolean
    Private Structure POINTAPI
        Dim x As Integer
        Dim y As Integer
    End Structure
    Private Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure
    ''' <summary>
    ''' Same field layout as the Win32 WINDOWPLACEMENT structure; only rcNormalPosition is read, to
    ''' get the list window's width.
    ''' </summary>
    Private Structure WINDOWPLACEMENT
        Dim Length As Integer
        Dim flags As Integer
        Dim showCmd As Integer
        Dim ptMinPosition As POINTAPI
        Dim ptMaxPosition As POINTAPI
        Dim rcNormalPosition As RECT
    End Structure

    ' trida kazdeho schovavajiciho vstupu
    Public Class MyDateTimePicker
        Inherits DateTimePicker
        ''' <summary>
        ''' Date picker editor that remembers its last non-custom format, draws itself while
        ''' disabled and can show a fixed pattern instead of the date. g_OldFormat is what
        ''' re-enabling and HideText(False) restore.
        ''' </summary>
        Protected g_OldFormat As DateTimePickerFormat = DateTimePickerFormat.Short
        ''' <summary>
        ''' Selects, when the picker is disabled, the pattern of spaces and dots instead of an empty
        ''' custom format.
        ''' </summary>
        Protected g_Hided As Boolean = False
        'colors
        Private _OldForeColor As Color
        Private _OldBackColor As Color
        Private _ColorsSaved As Boolean = False
        ''' <summary>
        ''' True while SetColors assigns colours, so the overridden colour setters do not record
        ''' those assignments as the enabled colours.
        ''' </summary>
        Private _SettingColors As Boolean = False
        Private _DisabledForeColor As Color = System.Drawing.SystemColors.ControlText
        Private _DisabledBackColor As Color = System.Drawing.SystemColors.InactiveBorder

        ''' <summary>
        ''' A colour set from outside becomes the enabled colour, and SetColors then applies the
        ''' right pair. For example, setting White while disabled stores White and then puts the
        ''' disabled back colour on again.
        ''' </summary>
        Public Overrides Property BackColor As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(value As Color)
                MyBase.BackColor = value
                If Not _SettingColors Then
                    _OldBackColor = value
                    SetColors()
                End If
            End Set
        End Property

        ''' <summary>
        ''' While Enabled is False, the native window is created without WS_DISABLED. Both branches
        ''' start from the base parameters.
        ''' </summary>
        Protected Overrides ReadOnly Property CreateParams As System.Windows.Forms.CreateParams
            Get
                Dim CP As CreateParams
                If Not Me.Enabled Then
                    CP = MyBase.CreateParams
                    CP.Style = CP.Style And (Not WS_DISABLED)
                Else
                    CP = MyBase.CreateParams
                End If


                Return CP
            End Get
        End Property

        ''' <summary>
        ''' Takes effect at once on a disabled picker whose colours have been captured, because
        ''' SetColors reapplies the pair.
        ''' </summary>
        Public Property DisabledForeColor() As System.Drawing.Color
            Get
                Return _DisabledForeColor
            End Get
            Set(value As System.Drawing.Color)
                _DisabledForeColor = value
                SetColors()
            End Set
        End Property

        Public Property DisabledBackColor() As System.Drawing.Color
            Get
                Return _DisabledBackColor
            End Get
            Set(value As System.Drawing.Color)
                _DisabledBackColor = value
                SetColors()
            End Set
        End Property

        Public Overrides Property ForeColor As Color
            Get
                Return MyBase.ForeColor
            End Get
            Set(value As Color)
                MyBase.ForeColor = value
                If Not _SettingColors Then
                    _OldForeColor = value
                    SetColors()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Overloads the base Format, so assignments made through this type, including those inside
        ''' the class, pass here. Custom is never stored in g_OldFormat; for example, Long then
        ''' Custom leaves Long to restore.
        ''' </summary>
        Public Overloads Property Format As System.Windows.Forms.DateTimePickerFormat
            Get
                Return MyBase.Format
            End Get
            Set(value As System.Windows.Forms.DateTimePickerFormat)
                MyBase.Format = value
                If value <> Windows.Forms.DateTimePickerFormat.Custom Then
                    g_OldFormat = value
                End If

            End Set
        End Property

        ''' <summary>
        ''' Created hidden; the outer control makes it visible through ShowObjects.
        ''' </summary>
        Sub New()
            Format = DateTimePickerFormat.Short
            Me.Visible = False
        End Sub

        ''' <summary>
        ''' SetColors runs first, so the right colour pair is in place. The disabled branch turns
        ''' UserPaint on, so OnPaint draws text and button, and switches the format to Custom.
        ''' </summary>
        Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
            MyBase.OnEnabledChanged(e)
            SetColors()
            If Me.Enabled Then
                ' g_OldFormat holds the last format other than Custom, so re-enabling restores the
                ' format in use before, and the native drawing.
                Me.SetStyle(ControlStyles.UserPaint, False)
                Me.UpdateStyles()
                Format = g_OldFormat

            Else
                Me.SetStyle(ControlStyles.UserPaint, True)
                Me.UpdateStyles()

                If g_Hided Then
                    CustomFormat = "  .  .    "
                Else
                    CustomFormat = ""
                End If
                Format = DateTimePickerFormat.Custom

            End If

        End Sub

        ''' <summary>
        ''' Each character of the first string is replaced by the character at the same index in the
        ''' digit string before the picker sees the key: the first becomes "1" and the last "0".
        ''' </summary>
        Protected Overrides Sub OnKeyPress(e As System.Windows.Forms.KeyPressEventArgs)
            If "+ěščřžýáíé".Contains(e.KeyChar) Then
                e.KeyChar = "1234567890"("+ěščřžýáíé".IndexOf(e.KeyChar))
            End If
            MyBase.OnKeyPress(e)
        End Sub

        ''' <summary>
        ''' Reached only while UserPaint is on, that is while disabled. It fills the client area
        ''' with BackColor, writes Text at (2,3) in ForeColor, then draws a 17-pixel combo button in
        ''' the rightmost 18 pixels; a width of 120 puts the button at x = 102.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim DDBrect As Rectangle
            '#### changes background color
            Using SolidBrush As Brush = New SolidBrush(BackColor)
                e.Graphics.FillRectangle(SolidBrush, 0, 0, ClientRectangle.Width, ClientRectangle.Height)
            End Using

            '#### draws value string to shade
            Using SolidBrush As Brush = New SolidBrush(ForeColor)
                e.Graphics.DrawString(Me.Text, Me.Font, SolidBrush, 2, 3)
            End Using

            '#### draws dropdown button
            DDBrect = New Rectangle(ClientRectangle.Width - 18, 0, 17, Height - 2)
            ' Uses the visual-style renderer when available, otherwise the classic ControlPaint
            ' button.
            If ComboBoxRenderer.IsSupported Then
                ' Render using the best method.
                If Enabled Then
                    ComboBoxRenderer.DrawDropDownButton(e.Graphics, DDBrect, Windows.Forms.VisualStyles.ComboBoxState.Normal)
                Else
                    ComboBoxRenderer.DrawDropDownButton(e.Graphics, DDBrect, Windows.Forms.VisualStyles.ComboBoxState.Disabled)
                End If

            Else
                ' Render using ControlPaint
                If Enabled Then
                    ControlPaint.DrawComboButton(e.Graphics, DDBrect, Windows.Forms.ButtonState.Normal)
                Else
                    ControlPaint.DrawComboButton(e.Graphics, DDBrect, Windows.Forms.ButtonState.Inactive)
                End If
            End If

        End Sub

        ''' <summary>
        ''' The first time the picker becomes visible, its current colours are taken as the enabled
        ''' colours. Before that, SetColors leaves the colours alone.
        ''' </summary>
        Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not _ColorsSaved AndAlso Me.Visible Then
                _OldForeColor = ForeColor
                _OldBackColor = BackColor
                _ColorsSaved = True
                SetColors()
            End If
        End Sub

        ''' <summary>
        ''' Background erase is done here with BackColor and is not passed to the base, so the
        ''' current back colour fills the area. All other messages, WM_ENABLE included, go to the
        ''' base.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            'isn't it nice to be able to see what's inside the
            'call to the original windows procedure
            If m.Msg = WM_ERASEBKGND Then
                Dim g As Graphics = Graphics.FromHdc(m.WParam)
                g.FillRectangle(New SolidBrush(BackColor), DisplayRectangle)
                g.Dispose()
            ElseIf m.Msg = WM_ENABLE Then
                MyBase.WndProc(m)
            Else
                MyBase.WndProc(m)
            End If

        End Sub

        ''' <summary>
        ''' Applies the enabled or disabled pair under the _SettingColors guard, then repaints. It
        ''' does not touch the colours until OnVisibleChanged has captured them.
        ''' </summary>
        Private Sub SetColors()
            If _ColorsSaved Then
                _SettingColors = True
                If Enabled Then
                    ForeColor = _OldForeColor
                    BackColor = _OldBackColor
                Else
                    ForeColor = DisabledForeColor
                    BackColor = DisabledBackColor
                End If
                _SettingColors = False
            End If
            Refresh()
        End Sub

        ''' <summary>
        ''' True shows the fixed pattern of spaces and dots in Custom format; False returns to
        ''' g_OldFormat. The outer Empty property drives it.
        ''' </summary>
        Public Sub HideText(Optional ByVal p_Hide As Boolean = True)
            If p_Hide Then
                Me.CustomFormat = "  .  .    "
                Me.Format = DateTimePickerFormat.Custom
            Else
                Me.Format = g_OldFormat
            End If
            Me.Invalidate()
        End Sub

    End Class

    'Class for one row of drop down  / combobox
    Public Class MyDropDownBox
        Inherits ComboBox
        ''' <summary>
        ''' Owner-drawn combo. Items are measured and drawn in DropDownFont, optionally with a
        ''' second column appended. The list can be moved left to stay on screen, and the wheel
        ''' scrolls the parent while the list is closed.
        ''' </summary>
        Private _DropDownFont As Font
        'colors
        Private _OldForeColor As Color
        Private _OldBackColor As Color
        Private _ColorsSaved As Boolean = False
        Private _SettingColors As Boolean = False
        Private _DisabledForeColor As Color = System.Drawing.SystemColors.ControlText
        Private _DisabledBackColor As Color = System.Drawing.SystemColors.InactiveBorder
        ''' <summary>
        ''' Nothing means items show only the display member; otherwise this column's trimmed value
        ''' follows after a space.
        ''' </summary>
        Private _DisplaySecondFieldMember As String = Nothing

        'colors
        Public Overrides Property BackColor As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(value As Color)
                MyBase.BackColor = value
                If Not _SettingColors Then
                    _OldBackColor = value
                    SetColors()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same as the picker: disabled instances are created without WS_DISABLED.
        ''' </summary>
        Protected Overrides ReadOnly Property CreateParams As System.Windows.Forms.CreateParams
            Get
                Dim CP As CreateParams
                If Not Me.Enabled Then
                    CP = MyBase.CreateParams
                    CP.Style = CP.Style And (Not WS_DISABLED)
                Else
                    CP = MyBase.CreateParams
                End If

                Return CP
            End Get
        End Property

        Public Property DisabledForeColor() As System.Drawing.Color
            Get
                Return _DisabledForeColor
            End Get
            Set(value As System.Drawing.Color)
                _DisabledForeColor = value
                SetColors()
            End Set
        End Property

        Public Property DisabledBackColor() As System.Drawing.Color
            Get
                Return _DisabledBackColor
            End Get
            Set(value As System.Drawing.Color)
                _DisabledBackColor = value
                SetColors()
            End Set
        End Property

        Public Property DisplaySecondFieldMember() As String
            Get
                Return _DisplaySecondFieldMember
            End Get
            Set(value As String)
                _DisplaySecondFieldMember = value
            End Set
        End Property

        Public Overrides Property ForeColor As Color
            Get
                Return MyBase.ForeColor
            End Get
            Set(value As Color)
                MyBase.ForeColor = value
                If Not _SettingColors Then
                    _OldForeColor = value
                    SetColors()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Item height follows the font: the height of "X" measured in the new font becomes
        ''' ItemHeight, rounded to a whole number, so a measured 15.3 gives 15.
        ''' </summary>
        Public Property DropDownFont As Font
            Get
                Return _DropDownFont
            End Get
            Set(value As Font)
                Dim MyHeight As Single
                _DropDownFont = value

                MyHeight = Me.CreateGraphics().MeasureString("X", DropDownFont).Height
                Me.ItemHeight = MyHeight
            End Set
        End Property

        ''' <summary>
        ''' DropDownList allows only list choices, and OwnerDrawVariable makes OnMeasureItem and
        ''' OnDrawItem run for the items.
        ''' </summary>
        Sub New()
            Me.Visible = False
            Me.IntegralHeight = False
            Me.DropDownStyle = ComboBoxStyle.DropDownList
            Me.DrawMode = DrawMode.OwnerDrawVariable
        End Sub

        Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
            MyBase.OnEnabledChanged(e)
            SetColors()
        End Sub

        ''' <summary>
        ''' The item is indexed late-bound by the DisplayMember name, which the DataRowView rows of
        ''' a bound DataView allow. Index -1 draws nothing, not even the background.
        ''' </summary>
        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            Dim MyString As String

            If e.Index > -1 Then
                e.DrawBackground()
                MyString = Me.Items(e.Index)(Me.DisplayMember).ToString
                If Not IsNothing(Me.DisplaySecondFieldMember) Then
                    MyString = MyString & " " & Me.Items(e.Index)(Me.DisplaySecondFieldMember).ToString.Trim
                End If
                Using MyBrush As New SolidBrush(e.ForeColor)
                    e.Graphics.DrawString(MyString, Me.DropDownFont, MyBrush, e.Bounds)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Measures the item's ToString text in DropDownFont for its height and width. Index -1 is
        ''' skipped, and then the base handler is not called either.
        ''' </summary>
        Protected Overrides Sub OnMeasureItem(ByVal e As System.Windows.Forms.MeasureItemEventArgs)
            Dim MyString As String
            Dim MyGraphic As Graphics
            If e.Index > -1 Then
                MyString = Me.Items(e.Index).ToString
                MyGraphic = Me.CreateGraphics
                e.ItemHeight = MyGraphic.MeasureString(MyString, Me.DropDownFont).Height
                e.ItemWidth = MyGraphic.MeasureString(MyString, Me.DropDownFont).Width
                MyGraphic.Dispose()
                MyBase.OnMeasureItem(e)
            End If
        End Sub

        ''' <summary>
        ''' Captures the enabled colours the first time the combo is shown, as the picker does.
        ''' </summary>
        Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not _ColorsSaved AndAlso Me.Visible Then
                _OldForeColor = ForeColor
                _OldBackColor = BackColor
                _ColorsSaved = True
                SetColors()
            End If
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            ' WM_ENABLE is dropped, wheel messages go to the parent while the list is closed, and
            ' the list colour request may move the list window. Everything else goes to the base.
            If m.Msg = WM_ENABLE Then
            ElseIf m.Msg = WM_MOUSEWHEEL Then
                'pokud je smykadlo v rolovacim menu a šipky stoji na mistě a pouzije se 
                'koleckoMY nemame list ale rolujeme view a nastavujeme index podle toho kde kolecko konci
                'proto je nutné kolečko řešit ne jako ty postrannj šipky, ale jako rolování celého formuláře
                If Not Me.DroppedDown Then
                    SendMessage(Me.Parent.Handle, m.Msg, m.WParam, m.LParam)
                Else
                    MyBase.WndProc(m)
                End If

            ElseIf m.Msg = WM_CTLCOLORLISTBOX Then
                ' The list colour message carries the list window in LParam. If DropDownWidth
                ' exceeds the room from the combo's left edge to the right of the primary screen's
                ' working area, the list is moved to end 2 pixels from that edge. Example: working
                ' width 1920, combo at X 1700, DropDownWidth 300 > 220, list width 300, giving X =
                ' 1618.
                Dim MyPT As New Point(0, 0)
                Dim MyX As Integer
                MyX = Me.PointToScreen(MyPT).X
                If Me.DropDownWidth > Screen.PrimaryScreen.WorkingArea.Width - MyX Then
                    Dim wp As New WINDOWPLACEMENT
                    GetWindowPlacement(m.LParam, wp)
                    Dim dropdownRect As Rectangle = Me.RectangleToScreen(Me.ClientRectangle)

                    ' Calculate drop down position and height
                    Dim DropDownBoxHeight As Integer = 300
                    Dim DropDownBoxWidth As Integer = wp.rcNormalPosition.Right - wp.rcNormalPosition.Left
                    Dim DropDownBoxX As Integer
                    Dim DropDownBoxY As Integer = 0
                    DropDownBoxX = Screen.PrimaryScreen.WorkingArea.Width - DropDownBoxWidth - 2
                    ' With an assumed height of 300, the list opens above the combo when fewer
                    ' than 300 pixels remain below the combo's top, and below it otherwise.
                    ' Example: working height 1040 and top 900 leave 140, so Y = 900 - 300 + 2 =
                    ' 602.
                    If (DropDownBoxHeight > (Screen.PrimaryScreen.WorkingArea.Height - Me.PointToScreen(New Point(0, 0)).Y)) Then
                        DropDownBoxY = dropdownRect.Top - DropDownBoxHeight + 2
                    Else
                        DropDownBoxY = dropdownRect.Bottom
                    End If

                    ' Set drop down position
                    SetWindowPos(m.LParam, IntPtr.Zero, DropDownBoxX, DropDownBoxY, 0, 0, SWP_NOSIZE)

                End If
            Else
                MyBase.WndProc(m)
            End If
        End Sub

        ''' <summary>
        ''' Same colour switch as the picker's, without the repaint.
        ''' </summary>
        Private Sub SetColors()
            If _ColorsSaved Then
                _SettingColors = True
                If Enabled Then
                    ForeColor = _OldForeColor
                    BackColor = _OldBackColor
                Else
                    ForeColor = DisabledForeColor
                    BackColor = DisabledBackColor
                End If
                _SettingColors = False
            End If
        End Sub
    End Class

    ' class for multiline edit box
    Public Class MyEditBox
        Inherits MyTextBox
        ''' <summary>
        ''' Multi-line with a vertical scroll bar, starting two lines high: the measured height of
        ''' "X" in the current font, doubled, so 16 gives 32.
        ''' </summary>
        Sub New()
            Me.Multiline = True
            Me.Visible = False
            Me.ScrollBars = ScrollBars.Vertical
            Me.Height = Me.CreateGraphics().MeasureString("X", Me.Font).Height * 2
        End Sub
    End Class


    ' class for checkBox which returns values X or space
    Public Class MyCheckBoxText
        Inherits MyTextBox
        ''' <summary>
        ''' Check box built from a text box: centred text, hand cursor, hidden until shown.
        ''' </summary>
        Sub New()
            Me.TextAlign = HorizontalAlignment.Center
            Me.Visible = False
            Me.Cursor = Cursors.Hand
        End Sub

        ''' <summary>
        ''' Lets the outer control toggle the box for clicks on the picture or on itself in
        ''' TransparentCheck mode.
        ''' </summary>
        Public Sub ForceClick()
            Me.OnClick(New System.EventArgs)
        End Sub

        ''' <summary>
        ''' Toggles between MaxLength copies of "X" and MaxLength spaces, judged by the first
        ''' character; with MaxLength 3, "X  " becomes three spaces. The base handler is not called,
        ''' so this box raises no Click event.
        ''' </summary>
        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            If Me.Text.ToUpper.StartsWith("X") Then
                Me.Text = StrDup(Me.MaxLength, " ")
            Else
                Me.Text = StrDup(Me.MaxLength, "X")
            End If
        End Sub

        ''' <summary>
        ''' Every key is swallowed; only the space bar toggles.
        ''' </summary>
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            e.Handled = True
            If e.KeyChar = " "c Then
                Me.OnClick(e)
            End If
        End Sub
    End Class

    ' Class for numbers
    Public Class MyNumericBox
        Inherits MyTextBox

        ''' <summary>
        ''' Matches the outer control's default, so both start with 2 decimals and length 10.
        ''' </summary>
        Private _Precision As Decimal = 10.2D
        ''' <summary>
        ''' Own copy of the culture's number format without group separator. Its NumberDecimalDigits
        ''' follows Precision.
        ''' </summary>
        Protected Friend g_NumberFormat As Globalization.NumberFormatInfo

        ''' <summary>
        ''' For example, 8.3 gives 3 decimals and MaxLength 8. The current text is then reformatted
        ''' with the new number of decimals.
        ''' </summary>
        Public Property Precision As Decimal
            Get
                Return _Precision
            End Get
            Set(value As Decimal)
                _Precision = value
                g_NumberFormat.NumberDecimalDigits = (value Mod 1) * 10
                Me.MaxLength = CInt(Int(Precision))
                Numeric_SetFormatedText(Me.Text)
            End Set
        End Property

        ''' <summary>
        ''' Formats the assigned text, then puts the caret back where it was with nothing selected,
        ''' which undoes the SelectAll in Numeric_SetFormatedText. Nothing is ignored.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                Dim MyPos As Integer
                If Not IsNothing(value) Then
                    MyPos = Me.SelectionStart
                    Numeric_SetFormatedText(value)
                    Me.SelectionStart = MyPos
                    Me.SelectionLength = 0
                End If
            End Set
        End Property

        Sub New()
            g_NumberFormat = DirectCast(Globalization.CultureInfo.CurrentCulture.NumberFormat.Clone(), Globalization.NumberFormatInfo)
            g_NumberFormat = DirectCast(Globalization.CultureInfo.CurrentCulture.NumberFormat.Clone(), Globalization.NumberFormatInfo)
            g_NumberFormat.NumberGroupSeparator = ""
            ' Precision starts at 10.2, the outer control's default, so the box starts with 2 decimals
            ' and MaxLength 10.
            g_NumberFormat.NumberDecimalDigits = (Precision Mod 1) * 10
            Me.MaxLength = CInt(Int(Precision))
        End Sub

        ''' <summary>
        ''' Parses with Double.Parse in the current culture and writes the number back in the "N"
        ''' format with this box's digits; empty text counts as 0. With 2 decimals and "." as
        ''' separator, "3.5" becomes "3.50". On unparsable or overflowing text it returns False and
        ''' leaves the text as it was.
        ''' </summary>
        Private Function Numeric_SetFormatedText(ByVal p_TXT As String) As Boolean
            Try
                Dim MyDEC As Decimal

                If p_TXT = "" Then
                    MyDEC = CDec(0)
                Else
                    MyDEC = CType(Double.Parse(p_TXT), Decimal)
                End If
                MyBase.Text = MyDEC.ToString("N", Me.g_NumberFormat)
                Me.SelectAll()
                Return True
            Catch ex As OverflowException
                Exit Try
            Catch ex As FormatException
                Exit Try
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Three adjustments run before the allowed-character test. The first: backspace with the
        ''' caret right after the decimal separator moves the caret one step left first. So in
        ''' "12.50" with 2 decimals and the caret at 3, the "2" is deleted rather than the
        ''' separator.
        ''' </summary>
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            ' modify for  minus key - if backspace and last before decimal separator - just move before
            If Me.SelectionStart = (Text.Length - g_NumberFormat.NumberDecimalDigits) And e.KeyChar = CChar(Chr(8)) Then
                Me.SelectionStart = Me.SelectionStart - 1
            End If
            ' modify for point key - need to erase following letters only if cursor before decimal separator
            If Me.SelectionStart = Me.Text.Length And e.KeyChar <> CChar(Chr(8)) And Me.Text.Contains(g_NumberFormat.NumberDecimalSeparator) Then
                ' Any key other than backspace is dropped when the caret is at the end and the
                ' text already has a separator; typing "7" after "12.50" does nothing.
                e.Handled = True
                Exit Sub

            End If
            ' modify for numblock with different keycodes
            If "=+ěščřžýáíé".Contains(e.KeyChar) Then
                ' Same index mapping as the digits box, one position longer: "=" becomes "-", "+"
                ' becomes "1", and the last character becomes "0".
                e.KeyChar = "-1234567890"("=+ěščřžýáíé".IndexOf(e.KeyChar))
            End If
            ' Digits and backspace always pass. "-" passes at position 0 if the text has no
            ' leading minus or is fully selected, and the separator passes when decimals are used
            ' and the text lacks one. So caret 0 in "5.00" allows "-", but in "-5.00" only when
            ' all is selected.
            Dim Allowed As String
            Allowed = "0123456789" & Chr(8)
            ' if cursor at start and text not start with minus - allow minus
            If Me.SelectionStart = 0 And (Not (Text.StartsWith("-")) Or (Me.SelectedText = Me.Text)) Then Allowed = Allowed & "-"
            If (g_NumberFormat.NumberDecimalDigits > 0) And Not (Text.Contains(g_NumberFormat.NumberDecimalSeparator)) Then Allowed = Allowed & g_NumberFormat.NumberDecimalSeparator
            ' Anything outside Allowed is marked handled, so the base never inserts it.
            If Allowed.IndexOf(e.KeyChar) < 0 Then
                e.Handled = True
                Exit Sub
            End If
            MyBase.OnKeyPress(e)
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            ' As in MyTextBox, WM_ENABLE never reaches the base window procedure.
            If m.Msg <> WM_ENABLE Then MyBase.WndProc(m)

        End Sub

    End Class

    ' Class for only digits in string
    Public Class MyTextBoxDigits
        Inherits MyTextBox

        ''' <summary>
        ''' Keeps only digits and backspace, after mapping the first string's characters to digits
        ''' by index as the picker does.
        ''' </summary>
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            ' modify for numblock with different keycodes
            If "+ěščřžýáíé".Contains(e.KeyChar) Then
                e.KeyChar = "1234567890"("+ěščřžýáíé".IndexOf(e.KeyChar))
            End If

            Dim Allowed As String
            Allowed = "0123456789" & Chr(8)
            If Allowed.IndexOf(e.KeyChar) < 0 Then
                e.Handled = True
                Exit Sub
            End If

            MyBase.OnKeyPress(e)
        End Sub


    End Class

    ' Class for string
    Public Class MyTextBox
        Inherits TextBox
        'colors
        Private _OldForeColor As Color
        Private _OldBackColor As Color
        Private _ColorsSaved As Boolean = False
        Private _SettingColors As Boolean = False
        Private _DisabledForeColor As Color = System.Drawing.SystemColors.ControlText
        Private _DisabledBackColor As Color = System.Drawing.SystemColors.InactiveBorder
        ''' <summary>
        ''' True from the first click after the box takes focus until it loses focus. Only that
        ''' first click applies the SelectOnEntry rule; later clicks leave the selection to the
        ''' mouse.
        ''' </summary>
        Private _Focused As Boolean = False
        Private _SelectOnEntry As Boolean

        'colors
        Public Overrides Property BackColor As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(value As Color)
                MyBase.BackColor = value
                If Not _SettingColors Then
                    _OldBackColor = value
                    SetColors()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Disabled boxes are created without WS_DISABLED. Together with WndProc dropping
        ''' WM_ENABLE, the disabled colours come from SetColors.
        ''' </summary>
        Protected Overrides ReadOnly Property CreateParams As System.Windows.Forms.CreateParams
            Get
                Dim CP As CreateParams
                If Not Me.Enabled Then
                    CP = MyBase.CreateParams
                    CP.Style = CP.Style And (Not WS_DISABLED)
                Else
                    CP = MyBase.CreateParams
                End If

                Return CP
            End Get
        End Property

        Public Property DisabledForeColor() As System.Drawing.Color
            Get
                Return _DisabledForeColor
            End Get
            Set(value As System.Drawing.Color)
                _DisabledForeColor = value
                SetColors()
            End Set
        End Property

        Public Property DisabledBackColor() As System.Drawing.Color
            Get
                Return _DisabledBackColor
            End Get
            Set(value As System.Drawing.Color)
                _DisabledBackColor = value
                SetColors()
            End Set
        End Property

        Public Overrides Property ForeColor As Color
            Get
                Return MyBase.ForeColor
            End Get
            Set(value As Color)
                MyBase.ForeColor = value
                If Not _SettingColors Then
                    _OldForeColor = value
                    SetColors()
                End If
            End Set
        End Property

        Public Property SelectOnEntry As Boolean
            Get
                Return _SelectOnEntry
            End Get
            Set(value As Boolean)
                _SelectOnEntry = value
            End Set
        End Property

        ''' <summary>
        ''' Starts selecting all text on entry, with no border and with transparent back colours
        ''' allowed.
        ''' </summary>
        Sub New()
            Me.SelectOnEntry = True
            BorderStyle = BorderStyle.None
            Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        ' Pro nastaveni vyberu pri vstupu do boxu - ale to asi nebude potřeba
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
        End Sub
        ''' <summary>
        ''' Does not call the base, so the box raises no Click event.
        ''' </summary>
        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            If Not _Focused Then
                _Focused = True
                If SelectOnEntry Then
                    Me.SelectionStart = 0
                    Me.SelectionLength = Me.Text.Length
                Else
                    Me.SelectionLength = 0
                End If
            End If
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            _Focused = False

        End Sub

        Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
            MyBase.OnEnabledChanged(e)
            SetColors()
        End Sub

        ''' <summary>
        ''' In single-line boxes, Down and Enter move focus forward by sending Tab, and Up moves it
        ''' back with Shift+Tab. SuppressKeyPress keeps the key from reaching the box. Multi-line
        ''' boxes keep these keys.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If Not Me.Multiline Then
                If e.KeyCode = Keys.Down Then
                    SendKeys.Send("{Tab}")
                    e.SuppressKeyPress = True
                ElseIf e.KeyCode = Keys.Up Then
                    SendKeys.Send("+{Tab}")
                    e.SuppressKeyPress = True
                ElseIf e.KeyCode = Keys.Enter Then
                    SendKeys.Send("{Tab}")
                    e.SuppressKeyPress = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Covers entry by keyboard as well. OnClick applies the same rule once more for the first
        ''' click after entry.
        ''' </summary>
        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            If SelectOnEntry Then
                Me.SelectionStart = 0
                Me.SelectionLength = Me.Text.Length
            Else
                Me.SelectionLength = 0
            End If

        End Sub

        'sets original colors after control mad visible
        Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
            MyBase.OnVisibleChanged(e)
            ' Runs once. Until then SetColors changes nothing, so colours assigned earlier are
            ' taken here as the enabled pair.
            If Not _ColorsSaved AndAlso Me.Visible Then
                _OldForeColor = ForeColor
                _OldBackColor = BackColor
                _ColorsSaved = True
                SetColors()
            End If
        End Sub

        ''' <summary>
        ''' WM_ENABLE is not passed on, so the native edit window is not told of enable changes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            If m.Msg <> WM_ENABLE Then MyBase.WndProc(m)
        End Sub

        ''' <summary>
        ''' Assigns the enabled or disabled pair under the guard, so these assignments are not
        ''' recorded as new enabled colours.
        ''' </summary>
        Private Sub SetColors()
            If _ColorsSaved Then
                _SettingColors = True
                If Enabled Then
                    ForeColor = _OldForeColor
                    BackColor = _OldBackColor
                Else
                    ForeColor = DisabledForeColor
                    BackColor = DisabledBackColor
                End If
                _SettingColors = False
            End If

        End Sub


    End Class

    Public Class MyPictureBox
        Inherits PictureBox

    End Class

    ''' <summary>
    ''' Re-exposes the base border style so the designer shows and stores it.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Browsable(True),
     System.ComponentModel.DefaultValue(0)>
    Public Property BorderStyle As BorderStyle
        Set(value As BorderStyle)
            MyBase.BorderStyle = value
        End Set
        Get
            Return MyBase.BorderStyle
        End Get
    End Property

    <Browsable(True),
     EditorBrowsable(EditorBrowsableState.Always),
     System.ComponentModel.DefaultValue(MyControlType.TextBox),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     System.ComponentModel.Description("Typ vstupního pole")>
    Public Property ControlType As MyControlType
        Get
            Return _ControlType
        End Get
        Set(value As MyControlType)
            ' While read-only, the requested type is only noted and the shown editor stays.
            If [ReadOnly] Then
                _ControlTypeOld = value
                Exit Property
            End If
            ' A real change hides the old type's editor, shows the new one and lays out again;
            ' assigning the current type does nothing.
            If _ControlType <> value Then
                If Not IsNothing(_ControlTypeOld) Then HideObjects(_ControlType)
                _ControlTypeOld = value
                _ControlType = value
                ShowObjects(value)
                Arrange()
            End If
        End Set
    End Property

    <Browsable(True),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(value As Color)
            ' Stored in _BackColor as the enabled colour. Arrange then passes it to the panel and,
            ' through CalculateSize, to the editor.
            If _BackColor <> value Then
                MyBase.BackColor = value
                _BackColor = value
                Arrange()
            End If

        End Set
    End Property

    <Browsable(True),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property DisabledBackColor As Color
        Get
            Return _DisabledBackColor
        End Get
        Set(value As Color)
            ' Arrange hands the new colour to the editor through CalculateSize, or to the
            ' read-only box when read-only.
            If _DisabledBackColor <> value Then
                _DisabledBackColor = value
                Arrange()
            End If
        End Set
    End Property


    Public Property DisabledForeColor As Color
        Get
            Return _DisabledForeColor
        End Get
        Set(value As Color)
            If _DisabledForeColor <> value Then
                _DisabledForeColor = value
                Arrange()
            End If
        End Set
    End Property

    ' Není vidět v designeru
    <Browsable(True),
     EditorBrowsable(EditorBrowsableState.Always),
     System.ComponentModel.DefaultValue(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Protected Property Empty As Boolean
        Get
            ' True only for a DateBox that is marked empty, so other types read False.
            Return (ControlType = MyControlType.DateBox) AndAlso (_Empty)
        End Get
        Set(value As Boolean)
            _Empty = value
            ' Hides or restores the picker text to match the flag. This runs for any type, though
            ' only the DateBox shows the picker.
            _MyDateTimePicker.HideText(value)
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     Description("Vrací nebo nastavuje formát datumu"),
     System.ComponentModel.DefaultValue(DateTimePickerFormat.Short),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property Format As System.Windows.Forms.DateTimePickerFormat
        Get
            Return _Format
        End Get
        Set(value As System.Windows.Forms.DateTimePickerFormat)
            ' Kept for every type but sent to the picker only for a DateBox. Setting a non-custom
            ' format shows the date, so an empty box is hidden again right after.
            _Format = value
            If ControlType = MyControlType.DateBox Then
                _MyDateTimePicker.Format = value
                If Empty Then
                    _MyDateTimePicker.HideText(True)
                End If

            End If
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     Description("Vrací nebo nastavuje datum pro dropdown box"),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property DropDownFont As Font
        Get
            Return _DropDownFont
        End Get
        Set(value As Font)
            ' Compared with Equals, so reassigning an equal font does nothing; the combo
            ' recomputes its item height from the new font.
            If Not _DropDownFont.Equals(value) Then
                _DropDownFont = value
                _MyDropDownBox.DropDownFont = value
                Arrange()
            End If

        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     Description("Pole vazebního údaje do číselníku"),
     System.ComponentModel.DefaultValue(""),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property DropDownKeyField As String
        Get
            Return _DropDownKeyField
        End Get
        Set(value As String)
            ' ValueMember is set at once; FillList sets it again from this field when it binds.
            _DropDownKeyField = value
            If Not _MyDropDownBox Is Nothing Then
                _MyDropDownBox.ValueMember = value
            End If
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     Description("Hodnota vazebního údaje do číselníku"),
     System.ComponentModel.DefaultValue(""),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property DropDownKeyValue As String
        Get
            Return _DropDownKeyValue
        End Get
        Set(value As String)
            ' Filled from the key column of the selected row by the SelectedIndexChanged handler.
            _DropDownKeyValue = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     Description("Pole zobrazovaného údaje z číselníku"),
     System.ComponentModel.DefaultValue(""),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property DropDownDisplayField As String
        Get
            Return _DropDownDisplayField
        End Get
        Set(value As String)
            ' Only stored. FillList and SetupCiselnik read it when they bind, so a later change
            ' takes effect on the next fill.
            _DropDownDisplayField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     Description("Druhé zobrazované pole z číselníku"),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     System.ComponentModel.DefaultValue("")>
    Public Property DropDownOtherField As String
        Get
            Return _DropDownOtherField
        End Get
        Set(value As String)
            ' Assigning the current value does nothing. A new value also fills the second box from
            ' the selected row when a view exists and a row is selected.
            If _DropDownOtherField <> value Then
                _DropDownOtherField = value
                _MyDropDownBox.DisplaySecondFieldMember = value
                _MySecondBox.Visible = True
                If (value <> "") AndAlso (Not IsNothing(g_DataView)) AndAlso (Not IsNothing(SelectedDropDownRecord)) Then
                    _MySecondBox.Text = SelectedDropDownRecord(DropDownOtherField)
                End If
            End If
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     Description("Délka druhého zobrazované pole z číselníku"),
     System.ComponentModel.DefaultValue(0),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property DropDownOtherFieldLen As Integer
        Get
            Return _DropDownOtherFieldLen
        End Get
        Set(value As Integer)
            ' Arrange recomputes where the second box starts.
            _DropDownOtherFieldLen = value
            Arrange()
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Overrides Property Font As Font
        Get
            Return MyBase.Font
        End Get
        Set(value As Font)
            ' While read-only, only the read-only box receives the font. Otherwise every editor
            ' and the second box do, but the read-only box does not.
            If Not MyBase.Font.Equals(value) Then
                MyBase.Font = value
                If [ReadOnly] Then
                    _MyRDOBox.Font = value
                Else
                    _MyCheckBox.Font = value
                    _MyDateTimePicker.Font = value
                    _MyDropDownBox.Font = value
                    _MySecondBox.Font = value
                    _MyEditBox.Font = value
                    _MyTextBox.Font = value
                    _MyTextBoxDigits.Font = value
                    _MyNumericBox.Font = value
                End If
                Arrange()
            End If
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     Description("Boolean hodnota CheckBoxu"),
     System.ComponentModel.DefaultValue(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property Checked As Boolean
        Get
            ' True when the text starts with "X", as the change handler tests it.
            Return (ControlType = MyControlType.CheckBox) AndAlso _MyCheckBox.Text.ToUpper.StartsWith("X")
        End Get
        Set(value As Boolean)
            ' Writes a single "X" or space. The check box's change handler then sets Value, which
            ' rewrites the text to max(MaxChars, 1) characters.
            If ControlType = MyControlType.CheckBox Then
                _MyCheckBox.Text = IIf(value, "X", " ")
            End If

        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     Description("Vrací nebo nastavuje maximální datum"),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property MaxDate As Date
        Get
            ' For other types the getter returns Nothing, which for Date is the default Date
            ' value, and the setter is ignored.
            If ControlType = MyControlType.DateBox Then
                Return _MyDateTimePicker.MaxDate
            Else
                Return Nothing
            End If

        End Get
        Set(value As Date)
            If ControlType = MyControlType.DateBox Then
                _MyDateTimePicker.MaxDate = value

            End If
        End Set
    End Property

    Public Property MaxChars As Integer
        Get
            Return _MaxChars
        End Get
        Set(value As Integer)
            _MaxChars = value
            ' The list is made wide enough for max(MaxChars, 1) "X" characters in DropDownFont,
            ' measured on the combo's graphics; 0 measures one "X".
            Using MyGraphic As Graphics = _MyDropDownBox.CreateGraphics()
                _MyDropDownBox.DropDownWidth = MyGraphic.MeasureString(StrDup(Math.Max(value, 1), "X"), Me.DropDownFont).Width
            End Using
            _MyTextBox.MaxLength = value
            _MyTextBoxDigits.MaxLength = value
            _MyCheckBox.MaxLength = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     Description("Vrací nebo nastavuje minimální datum"),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property MinDate As Date
        Get
            If ControlType = MyControlType.DateBox Then
                Return _MyDateTimePicker.MinDate
            Else
                Return Nothing
            End If
        End Get
        Set(value As Date)
            If ControlType = MyControlType.DateBox Then
                _MyDateTimePicker.MinDate = value
            End If
        End Set
    End Property

    <Browsable(True),
     System.ComponentModel.DefaultValue(10.2),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Description("Nastavuje formát čísla pro typ Numeric")>
    Public Property Precision As Double
        Get
            Return _Precision
        End Get
        Set(value As Double)
            ' Assigning the value already stored does nothing. The inner box starts from the same
            ' 10.2 and receives only values that differ from it.
            If _Precision <> value Then
                _Precision = value
                _MyNumericBox.Precision = value
                Arrange()
            End If
        End Set
    End Property

    <Browsable(True),
     System.ComponentModel.DefaultValue(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property [ReadOnly] As Boolean
        Get
            Return _ReadOnly
        End Get
        Set(value As Boolean)

            If (_ReadOnly <> value) Then
                ' On entering read-only, the current editor's text is copied into the read-only
                ' box and the editor is hidden. On leaving, the text is copied back and the
                ' read-only box is hidden.
                If value Then
                    _MyRDOBox.Visible = True
                    Select Case ControlType
                        Case MyControlType.DateBox
                            _MyRDOBox.Multiline = False
                            _MyRDOBox.Text = _MyDateTimePicker.Text
                        Case MyControlType.DropDownBox
                            _MyRDOBox.Multiline = False
                            _MyRDOBox.Text = _MyDropDownBox.Text
                        Case MyControlType.EditBox
                            _MyRDOBox.Text = _MyEditBox.Text
                            _MyRDOBox.Multiline = True
                        Case MyControlType.TextBox
                            _MyRDOBox.Multiline = False
                            _MyRDOBox.Text = _MyTextBox.Text
                        Case MyControlType.TextBoxDigits
                            _MyRDOBox.Multiline = False
                            _MyRDOBox.Text = _MyTextBoxDigits.Text
                        Case MyControlType.CheckBox
                            _MyRDOBox.Multiline = False
                            _MyRDOBox.Text = _MyCheckBox.Text
                        Case MyControlType.NumericBox
                            _MyRDOBox.Multiline = False
                            _MyRDOBox.Text = _MyNumericBox.Text
                            ' Only the numeric type copies its alignment, so numbers keep the
                            ' numeric box's right alignment in the read-only box.
                            _MyRDOBox.TextAlign = _MyNumericBox.TextAlign
                    End Select
                    HideObjects(ControlType)

                Else
                    ' The editor is shown before the text is copied back. The numeric box
                    ' reformats the copied text through its Text setter, and the picker parses it
                    ' as a date.
                    ShowObjects(ControlType)
                    Select Case ControlType
                        Case MyControlType.DateBox
                            _MyDateTimePicker.Text = _MyRDOBox.Text
                        Case MyControlType.DropDownBox
                            _MyDropDownBox.Text = _MyRDOBox.Text
                        Case MyControlType.EditBox
                            _MyEditBox.Text = _MyRDOBox.Text
                        Case MyControlType.TextBox
                            _MyTextBox.Text = _MyRDOBox.Text
                        Case MyControlType.TextBoxDigits
                            _MyTextBoxDigits.Text = _MyRDOBox.Text
                        Case MyControlType.CheckBox
                            _MyCheckBox.Text = _MyRDOBox.Text
                        Case MyControlType.NumericBox
                            _MyNumericBox.Text = _MyRDOBox.Text
                    End Select
                    _MyRDOBox.Visible = False
                End If
            End If
            ' Stored after the copy but before Arrange, which reads ReadOnly to choose the layout.
            ' Assigning the current value skips the copy but still lays out again.
            _ReadOnly = value
            Arrange()
        End Set
    End Property

    <Browsable(True),
     System.ComponentModel.DefaultValue(MyResizeType.SizeFromFont),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     Description("Vrací nebo nastavuje způsob výpočtu velikosti objektu")>
    Public Property ResizeType As MyResizeType
        Get
            Return _MyResizeType
        End Get
        Set(value As MyResizeType)
            ' Equals guard; a new mode lays out again.
            If Not _MyResizeType.Equals(value) Then
                _MyResizeType = value
                Arrange()
            End If
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     System.ComponentModel.DefaultValue(0),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property SelectOnEntry() As Boolean
        Get
            ' Read from the text box alone. The setter writes the same value to the four text-like
            ' editors, not to the check, second or read-only boxes.
            Return _MyTextBox.SelectOnEntry
        End Get
        Set(value As Boolean)
            _MyTextBox.SelectOnEntry = value
            _MyNumericBox.SelectOnEntry = value
            _MyEditBox.SelectOnEntry = value
            _MyTextBoxDigits.SelectOnEntry = value
        End Set
    End Property


    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     System.ComponentModel.DefaultValue(0),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property SelectionLength As Integer
        Get
            ' Forwards to the current editor. Date, check and transparent-check types read 0 here,
            ' and the setter ignores them.
            Select Case ControlType
                Case MyControlType.EditBox
                    Return _MyEditBox.SelectionLength
                Case MyControlType.NumericBox
                    Return _MyNumericBox.SelectionLength
                Case MyControlType.TextBox
                    Return _MyTextBox.SelectionLength
                Case MyControlType.TextBoxDigits
                    Return _MyTextBoxDigits.SelectionLength
                Case MyControlType.DropDownBox
                    Return _MyDropDownBox.SelectionLength
                Case Else
                    Return 0
            End Select
        End Get
        Set(value As Integer)
            Select Case ControlType
                Case MyControlType.EditBox
                    _MyEditBox.SelectionLength = value
                Case MyControlType.NumericBox
                    _MyNumericBox.SelectionLength = value
                Case MyControlType.TextBox
                    _MyTextBox.SelectionLength = value
                Case MyControlType.TextBoxDigits
                    _MyTextBoxDigits.SelectionLength = value
                Case MyControlType.DropDownBox
                    _MyDropDownBox.SelectionLength = value
            End Select
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     System.ComponentModel.DefaultValue(0),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property SelectionStart As Integer
        Get
            Select Case ControlType
                Case MyControlType.EditBox
                    Return _MyEditBox.SelectionStart
                Case MyControlType.NumericBox
                    Return _MyNumericBox.SelectionStart
                Case MyControlType.TextBox
                    Return _MyTextBox.SelectionStart
                Case MyControlType.TextBoxDigits
                    Return _MyTextBoxDigits.SelectionStart
                Case MyControlType.DropDownBox
                    Return _MyDropDownBox.SelectionStart
                Case Else
                    Return 0
            End Select
        End Get
        Set(value As Integer)
            Select Case ControlType
                Case MyControlType.EditBox
                    _MyEditBox.SelectionStart = value
                Case MyControlType.NumericBox
                    _MyNumericBox.SelectionStart = value
                Case MyControlType.TextBox
                    _MyTextBox.SelectionStart = value
                Case MyControlType.TextBoxDigits
                    _MyTextBoxDigits.SelectionStart = value
                Case MyControlType.DropDownBox
                    _MyDropDownBox.SelectionStart = value
            End Select
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always),
     Browsable(True),
     System.ComponentModel.DefaultValue(""),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property SelectedText As String
        Get
            ' Same forwarding; the types without a text selection read an empty string.
            Select Case ControlType
                Case MyControlType.EditBox
                    Return _MyEditBox.SelectedText
                Case MyControlType.NumericBox
                    Return _MyNumericBox.SelectedText
                Case MyControlType.TextBox
                    Return _MyTextBox.SelectedText
                Case MyControlType.TextBoxDigits
                    Return _MyTextBoxDigits.SelectedText
                Case MyControlType.DropDownBox
                    Return _MyDropDownBox.SelectedText
                Case Else
                    Return ""

            End Select
        End Get
        Set(value As String)
            Select Case ControlType
                Case MyControlType.EditBox
                    _MyEditBox.SelectedText = value
                Case MyControlType.NumericBox
                    _MyNumericBox.SelectedText = value
                Case MyControlType.TextBox
                    _MyTextBox.SelectedText = value
                Case MyControlType.TextBoxDigits
                    _MyTextBoxDigits.SelectedText = value
                Case MyControlType.DropDownBox
                    _MyDropDownBox.SelectedText = value
            End Select
        End Set
    End Property

    Public ReadOnly Property SelectedDropDownRecord As System.Data.DataRow
        Get
            ' Relies on the combo being bound to g_DataView, so its index picks the same row; with
            ' no selection it returns Nothing.
            If _MyDropDownBox.SelectedIndex >= 0 Then
                Return g_DataView(_MyDropDownBox.SelectedIndex).Row
            Else
                Return Nothing
            End If
        End Get

    End Property

    Public Property SourceColumn() As String
        Set(ByVal Value As String)
            _SourceColumn = Value
        End Set
        Get
            Return _SourceColumn
        End Get
    End Property

    Public Property SourceTable() As String
        Set(ByVal Value As String)
            _SourceTable = Value
        End Set
        Get
            Return _SourceTable
        End Get
    End Property

    <Browsable(True),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Overrides Property Text As String
        Get
            ' The text comes from the current type's editor. An empty DateBox reads as "" even
            ' though the picker still holds a date value.
            Dim MyReadonly As Boolean = False
            If MyReadonly And [ReadOnly] Then
                Return _MyRDOBox.Text
            Else
                Select Case ControlType
                    Case MyControlType.DateBox
                        If Empty Then
                            Return ""
                        Else
                            Return _MyDateTimePicker.Text
                        End If
                    Case MyControlType.DropDownBox
                        Return _MyDropDownBox.Text
                    Case MyControlType.EditBox
                        Return _MyEditBox.Text
                    Case MyControlType.TextBox
                        Return _MyTextBox.Text
                    Case MyControlType.TextBoxDigits
                        Return _MyTextBoxDigits.Text
                    Case MyControlType.CheckBox
                        Return _MyCheckBox.Text
                    Case MyControlType.TransparentCheck
                        Return _MyCheckBox.Text
                    Case MyControlType.NumericBox
                        Return _MyNumericBox.Text
                    Case Else
                        Return ""
                End Select
            End If
        End Get
        Set(value As String)
            Dim MyReadonly As Boolean = False
            If MyReadonly And [ReadOnly] Then
                _MyRDOBox.Text = value
            Else
                Select Case ControlType
                    Case MyControlType.DateBox
                        ' Accepts a date only if the text is not blank and has something left once
                        ' dots are removed and the rest trimmed. It must also parse with CDate to
                        ' a date not earlier than the limit in the code. "  .  .    " marks the
                        ' box empty, and CDate raises an error for other text that is not a date.
                        If (value <> "") AndAlso (value.Replace(".", "").Trim <> "") AndAlso (CDate(value) >= #1/1/1900#) Then
                            Empty = False
                            _MyDateTimePicker.Text = value
                        Else
                            Empty = True
                        End If
                    Case MyControlType.DropDownBox
                        ' Selects the row whose ValueMember column matches, then resets caret and
                        ' selection in the combo's text.
                        _MyDropDownBox.SelectedValue = value
                        SelectionStart = 0
                        SelectionLength = 0
                    Case MyControlType.EditBox
                        _MyEditBox.Text = value
                        ' The text boxes are mirrored into the read-only box so it stays current.
                        _MyRDOBox.Text = value
                    Case MyControlType.NumericBox
                        _MyNumericBox.Text = value
                        ' The read-only box gets the formatted text; with 2 decimals and "." as
                        ' separator, "3" becomes "3.00".
                        _MyRDOBox.Text = _MyNumericBox.Text
                    Case MyControlType.TextBox
                        _MyTextBox.Text = value
                        _MyRDOBox.Text = value
                    Case MyControlType.TextBoxDigits
                        _MyTextBoxDigits.Text = value
                        _MyRDOBox.Text = value
                    Case MyControlType.CheckBox
                        _MyCheckBox.Text = value
                    Case MyControlType.TransparentCheck
                        _MyCheckBox.Text = value
                End Select
            End If
        End Set
    End Property

    <Browsable(True),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     System.ComponentModel.DefaultValue(HorizontalAlignment.Left)>
    Public Property TextAlign As System.Windows.Forms.HorizontalAlignment
        Get
            Return _TextAlign
        End Get
        Set(value As System.Windows.Forms.HorizontalAlignment)
            ' Only the text, digits and numeric boxes take the alignment, and the read-only box
            ' only while read-only. _TextAlign starts at Left while the numeric box starts Right,
            ' so assigning Left does nothing and the numeric box stays right-aligned.
            If _TextAlign <> value Then
                _TextAlign = value
                If [ReadOnly] Then
                    _MyRDOBox.TextAlign = value

                End If

                _MyTextBox.TextAlign = value
                _MyTextBoxDigits.TextAlign = value
                _MyNumericBox.TextAlign = value
            End If

        End Set
    End Property

    Public Property Value As Object
        Get
            Return _Value
        End Get
        Set(value As Object)
            ' Stored first, then written to the current editor through Text. The editors' change
            ' handlers set Value again, so values make a round trip. With MaxChars 3, Checked =
            ' True writes "X", the handler sets Value to True, and this setter rewrites the text
            ' as "XXX".
            _Value = value

            ' nyni se naplni odpovidajici control
            If IsNothing(value) Then
                ' Nothing clears the editor through Text.
                Text = ""
            Else
                Select Case ControlType
                    Case MyControlType.CheckBox
                        ' The check text is MaxChars copies of "X" or a space, at least one. DBNull
                        ' counts as unchecked.
                        Text = StrDup(Math.Max(MaxChars, 1), IIf((Not IsDBNull(value) AndAlso (CBool(value))), "X", " "))
                    ' The picture shows the check image for true values; the hidden check box
                    ' still holds the "X" text that Text reads.
                    Case MyControlType.TransparentCheck
                        _Picture.Visible = (Not IsDBNull(value) AndAlso CBool(value))
                        Text = StrDup(Math.Max(Me.MaxChars, 1), IIf((Not IsDBNull(value) AndAlso (CBool(value))), "X", " "))
                    Case Else
                        ' Other types take the value's ToString, such as a Date or a list key.
                        Me.Text = value.ToString
                End Select
            End If
        End Set
    End Property


    ''' <summary>
    ''' Builds every inner editor first, because the Font, DropDownFont and BackColor setters below
    ''' write into them. Arrange does nothing here, since g_Initiatet stays False until InitLayout.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Controls creation
        g_NumberFormat = DirectCast(Globalization.CultureInfo.CurrentCulture.NumberFormat.Clone(), Globalization.NumberFormatInfo)
        g_DataSource = New Data.DataTable
        MyBase.BackgroundImageLayout = ImageLayout.Stretch
        _InnerPanel = New Panel
        _MyTextBox = New MyTextBox
        With _MyTextBox
            .Visible = True
            .Font = Me.Font
        End With
        _MyTextBoxDigits = New MyTextBoxDigits
        With _MyTextBoxDigits
            .Visible = False
            .Font = Me.Font
        End With
        ' The second box beside the list is disabled, so it only displays the second column.
        _MySecondBox = New MyTextBox
        With _MySecondBox
            .Visible = False
            .Font = Me.Font
            .Enabled = False
        End With
        _MyDateTimePicker = New MyDateTimePicker
        With _MyDateTimePicker
            ' Placed at negative offsets inside the panel, so its top and left edges fall outside
            ' the panel's visible area; CalculateSize widens it past the right edge.
            .Location = New Point(-2, -3)
            .Visible = False
            .Font = Me.Font
        End With

        _MyDropDownBox = New MyDropDownBox
        With _MyDropDownBox
            .Location = New Point(-3, -3)
            .Visible = False
            .ValueMember = Me.DropDownKeyField
            .Font = Me.Font
            ' Typing suggests matching list items.
            .AutoCompleteSource = AutoCompleteSource.ListItems
            .AutoCompleteMode = AutoCompleteMode.Suggest
        End With


        _MyEditBox = New MyEditBox
        With _MyEditBox
            .Visible = False
            .Font = Me.Font
        End With

        _MyCheckBox = New MyCheckBoxText
        With _MyCheckBox
            .Visible = False
            .Font = Me.Font
        End With

        _MyNumericBox = New MyNumericBox
        With _MyNumericBox
            .Visible = False
            .Font = Me.Font
            .TextAlign = HorizontalAlignment.Right
        End With


        _Picture = New MyPictureBox
        With _Picture
            .SizeMode = PictureBoxSizeMode.StretchImage
            ' The check image shown for true values in TransparentCheck mode; the picture fills
            ' the whole control.
            .Image = My.Resources.Check
            .Visible = False
            .Dock = DockStyle.Fill
        End With
        ' Read-only box, shown only in read-only mode and filled from the editor by the ReadOnly
        ' setter.
        _MyRDOBox = New MyTextBox
        _MyRDOBox.ReadOnly = True
        _MyRDOBox.Visible = False

        'Controls settings
        Me.Font = New Font("Courier New", 10, FontStyle.Bold)
        ' The 9-point font differs from the field's initial 10-point font and so passes the Equals
        ' test; the combo gets its item height here.
        Me.DropDownFont = New Font("Courier New", 9)
        Me.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        Me.BackColor = Color.White
        MyBase.Size = New Size(150, 30)
        With _InnerPanel
            .BorderStyle = BorderStyle.None
            .Location = (New Point(0, 0))
            .Visible = True
            ' All editors share the panel, which clips them; Arrange moves and sizes the panel to
            ' show one editor.
            .Controls.Add(_MyTextBox)
            .Controls.Add(_MyTextBoxDigits)
            .Controls.Add(_MyDateTimePicker)
            .Controls.Add(_MyDropDownBox)
            .Controls.Add(_MyEditBox)
            .Controls.Add(_MyCheckBox)
            .Controls.Add(_MyNumericBox)
            .Controls.Add(_MySecondBox)
            .Controls.Add(_MyRDOBox)
        End With
        ' The picture sits directly on the control beside the panel, so moving the panel up out of
        ' view leaves the picture visible.
        MyBase.Controls.Add(_InnerPanel)
        MyBase.Controls.Add(_Picture)
        Me.Arrange()

    End Sub

    ''' <summary>
    ''' First point where layout runs: from here on, g_Initiatet lets Arrange work.
    ''' </summary>
    Protected Overrides Sub InitLayout()
        MyBase.InitLayout()
        g_Initiatet = True
        Arrange()
    End Sub

    ''' <summary>
    ''' In TransparentCheck mode, a click on the picture toggles the hidden check box; otherwise it
    ''' raises the control's own Click.
    ''' </summary>
    Protected Sub _Picturebox_OnClick(sender As Object, e As EventArgs) Handles _Picture.Click
        If ControlType = MyControlType.TransparentCheck Then
            _MyCheckBox.ForceClick()
        Else
            MyBase.OnClick(e)
        End If
    End Sub

    ''' <summary>
    ''' Clicks on the control's own surface follow the same rule.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        If ControlType = MyControlType.TransparentCheck Then
            _MyCheckBox.ForceClick()
        Else
            MyBase.OnClick(e)
        End If
    End Sub

    ' ošetření barev je v každém vnitřním controlu zvlášť....
    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        MyBase.OnEnabledChanged(e)
        If Me.Enabled Then
            ' Inner controls switch their own colours in their OnEnabledChanged; only the outer
            ' back colour is set here, past the setter, so _BackColor keeps the enabled colour.
            MyBase.BackColor = _BackColor
        Else
            MyBase.BackColor = _DisabledBackColor
        End If
        ' Arrange then recolours the panel according to Enabled.
        Arrange()

    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        ' Arrange can assign ClientSize in the font-driven mode, which can bring another resize
        ' here.
        Me.Arrange()

    End Sub
    Protected Overrides Sub OnLocationChanged(ByVal e As System.EventArgs)
        MyBase.OnLocationChanged(e)

    End Sub
    ''' <summary>
    ''' Rozhazování události ontextchanged
    ''' </summary>
    ''' <param name="sender">Instance objektu, který vyvolal událost</param>
    ''' <param name="e">Parametry typu System.EventArgs</param>
    Protected Friend Sub MyCheckBox_textChanged(sender As Object, e As System.EventArgs) Handles _MyCheckBox.TextChanged
        ' Late-bound: Value becomes True when the box text starts with "X", then the outer
        ' TextChanged is raised.
        Value = sender.text.toupper.startswith("X")
        Me.OnTextChanged(e)
    End Sub

    ''' <summary>
    ''' Rozhazování události ontextchanged
    ''' </summary>
    ''' <param name="sender">Instance objektu, který vyvolal událost</param>
    ''' <param name="e">Parametry typu System.EventArgs</param>
    Protected Friend Sub MyTextBox_textChanged(sender As Object, e As System.EventArgs) Handles _MyTextBox.TextChanged
        ' Value takes the box's text, and the outer control reports a text change; the digits and
        ' edit boxes do the same.
        Value = sender.text
        Me.OnTextChanged(e)
    End Sub

    ''' <summary>
    ''' Rozhazování události ontextchanged
    ''' </summary>
    ''' <param name="sender">Instance objektu, který vyvolal událost</param>
    ''' <param name="e">Parametry typu System.EventArgs</param>
    Protected Friend Sub MyTextBoxDigits_textChanged(sender As Object, e As System.EventArgs) Handles _MyTextBoxDigits.TextChanged
        Value = sender.text
        Me.OnTextChanged(e)
    End Sub
    ''' <summary>
    ''' Rozhazování události ontextchanged
    ''' </summary>
    ''' <param name="sender">Instance objektu, který vyvolal událost</param>
    ''' <param name="e">Parametry typu System.EventArgs</param>
    Protected Friend Sub MyMumericBox_textChanged(sender As Object, e As System.EventArgs) Handles _MyNumericBox.TextChanged
        ' Val reads only "." as the decimal point, so the culture separator is replaced first;
        ' "12,50" with a comma separator gives 12.5.
        Value = Val(sender.text.Replace(g_NumberFormat.NumberDecimalSeparator, "."))
        Me.OnTextChanged(e)
    End Sub


    Private Sub _MyEditBox_TextChanged(sender As Object, e As EventArgs) Handles _MyEditBox.TextChanged
        Value = sender.text
        Me.OnTextChanged(e)
    End Sub
    ''' <summary>
    ''' Pri zmene fontu je potřeba pregenerovat pozice a velikosti
    ''' </summary>
    ''' <param name="sender">Instance objektu, který vyvolal událost</param>
    ''' <param name="e">Parametry typu System.EventArgs</param>
    Protected Friend Sub MyDropDownBox_FontChange(sender As Object, e As EventArgs) Handles _MyDropDownBox.FontChanged
        ' Layout depends on the editors' heights, so a font change lays out again.
        Arrange()
    End Sub

    Private Sub _MyDropDownBox_GotFocus(sender As Object, e As EventArgs) Handles _MyDropDownBox.GotFocus
        ' Marks that the combo holds focus until its LostFocus clears the flag.
        g_InDropDown = True
    End Sub
    Private Sub _MyDropDownBox_LostFocus(sender As Object, e As EventArgs) Handles _MyDropDownBox.LostFocus
        g_InDropDown = False
    End Sub

    ''' <summary>
    ''' nastavení zobrazovaných hodnot do contronlu, pokud se stala změna
    ''' </summary>
    ''' <param name="sender">Instance objektu, který vyvolal událost</param>
    ''' <param name="e">Parametry typu System.EventArgs</param>
    Protected Friend Sub MyDropDownBox_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles _MyDropDownBox.SelectedIndexChanged
        ' No selection (-1) changes nothing and raises nothing. Otherwise the key column of the
        ' selected row becomes both Value and DropDownKeyValue. The second box gets the other
        ' column when one is named, and TextChanged is raised.
        If _MyDropDownBox.SelectedIndex >= 0 Then
            Value = SelectedDropDownRecord(DropDownKeyField)
            DropDownKeyValue = SelectedDropDownRecord(DropDownKeyField)
            If DropDownOtherField <> "" Then
                _MySecondBox.Text = SelectedDropDownRecord(DropDownOtherField)
            End If
            Me.OnTextChanged(e)
        End If
    End Sub


    Protected Friend Sub MyDateTimePicker_CloseUp(sender As Object, e As EventArgs) Handles _MyDateTimePicker.CloseUp
        ' Closing the calendar clears Empty, so the hidden date text is shown again.
        Empty = False
    End Sub

    ''' <summary>
    ''' Při změně fontu je nutno znovu nahodit jeho velikosti
    ''' </summary>
    ''' <param name="sender">Instance objektu, který vyvolal událost</param>
    ''' <param name="e">Parametry typu System.EventArgs</param>
    Protected Friend Sub MyDateTimePicker_FontChange(sender As Object, e As EventArgs) Handles _MyDateTimePicker.FontChanged
        Arrange()
    End Sub

    Protected Friend Sub MyDateTimePicker_KeyDown(sender As Object, e As KeyEventArgs) Handles _MyDateTimePicker.KeyDown
        ' if string empty, then repaint it
        If (IsNumeric(Chr(e.KeyCode))) Or (Chr(e.KeyCode) = ".") Then
            ' Chr of the key code is tested, so the main-row digit keys, whose codes equal the
            ' ASCII digits, pass. On an empty box the first such key clears Empty and clicks the
            ' picker through two mouse messages. It then swallows the key and sends it again with
            ' SendKeys.
            If Empty Then
                Empty = False
                Dim MyPoint As Integer = &H60006
                SendMessage(_MyDateTimePicker.Handle, WM_LBUTTONDOWN, MK_LBUTTON, MyPoint)
                SendMessage(_MyDateTimePicker.Handle, WM_LBUTTONUP, 0, MyPoint)
                e.SuppressKeyPress = True
                e.Handled = True
                SendKeys.Send(Chr(e.KeyCode))

            Else
                ' With a date already shown, the key is only passed on as the control's own
                ' KeyDown event; other keys go the same way below.
                MyBase.OnKeyDown(e)
            End If
        Else
            MyBase.OnKeyDown(e)
        End If

    End Sub

    Protected Friend Sub MyDateTimePicker_KeyUp(sender As Object, e As KeyEventArgs) Handles _MyDateTimePicker.KeyUp
        ' Shift+Delete marks the date box empty and reports a text change.
        If (e.KeyCode = Keys.Delete) AndAlso (e.Modifiers = Keys.Shift) Then
            Empty = True
            Me.OnTextChanged(New EventArgs)
        End If
    End Sub

    Protected Friend Sub MyDateTimePicker_ValueChanged(sender As Object, e As EventArgs) Handles _MyDateTimePicker.ValueChanged
        ' Sets the field, not the Empty property, so HideText is not called here.
        _Empty = False
    End Sub

    Protected Friend Sub MyDateTimePicker_TextChanged(sender As Object, e As EventArgs) Handles _MyDateTimePicker.TextChanged
        ' Value keeps only the date part of the picker's value.
        Value = CType(sender, System.Windows.Forms.DateTimePicker).Value.Date
        Me.OnTextChanged(e)
    End Sub

    ''' <summary>
    ''' Lays out the control for the current type and mode. With SizeFromFont, the editor's own
    ''' height sets the control height; in the other mode, the font is fitted to the control height
    ''' and the panel centred. Read-only uses the read-only box with the disabled colours.
    ''' TransparentCheck moves the panel out of view and makes the back colour transparent, so the
    ''' picture and the background image show.
    ''' </summary>
    Private Sub Arrange()
        If Not g_Initiatet Then Exit Sub
        g_Arranged = False
        Dim MyHeight As Int32

        If ResizeType = MyResizeType.SizeFromFont Then
            ' The control must be placed at modified position to do not interfere with picture
            If ControlType = MyControlType.TransparentCheck Then
                ' -200 puts the panel above the visible area, leaving only the picture and the
                ' background.
                _InnerPanel.Top = -200
            Else
                _InnerPanel.Top = 0
            End If
            If [ReadOnly] Then

                If ControlType = MyControlType.EditBox Then
                    ' A read-only EditBox keeps the edit box's height and gets a vertical scroll
                    ' bar; other types use one line.
                    _InnerPanel.Size = New Size(Me.ClientSize.Width, _MyEditBox.Size.Height)
                    _MyRDOBox.ScrollBars = ScrollBars.Vertical
                Else
                    _InnerPanel.Size = New Size(Me.ClientSize.Width, _MyRDOBox.Size.Height)
                    _MyRDOBox.ScrollBars = ScrollBars.None
                End If
                MyHeight = _InnerPanel.Size.Height
                _MyRDOBox.Size = Me.ClientSize
                ' The control's client height is set to the panel height.
                Me.ClientSize = New Size(Me.ClientSize.Width, MyHeight)
                _MyRDOBox.ForeColor = DisabledForeColor
                _MyRDOBox.BackColor = DisabledBackColor
                _InnerPanel.BackColor = DisabledBackColor
                MyBase.BackColor = DisabledBackColor
            Else
                Select Case ControlType
                    Case MyControlType.CheckBox
                        CalculateSize(_MyCheckBox)
                    Case MyControlType.NumericBox
                        CalculateSize(_MyNumericBox)
                    Case MyControlType.TextBox
                        CalculateSize(_MyTextBox)
                    Case MyControlType.TextBoxDigits
                        CalculateSize(_MyTextBoxDigits)
                    Case MyControlType.DropDownBox
                        ' Example: a 24-pixel combo gives a 20-pixel panel, a combo 5 pixels wider
                        ' than the client, and an 18-pixel client height.
                        CalculateSize(_MyDropDownBox, , 4, 5, 2)
                        _MyDropDownBox.DropDownFont = DropDownFont
                    Case MyControlType.EditBox
                        CalculateSize(_MyEditBox, , , , , True)
                    Case MyControlType.DateBox
                        ' The picker loses 4 pixels for the panel height, gains 3 in width, and
                        ' the client ends 3 pixels short of the panel.
                        CalculateSize(_MyDateTimePicker, , 4, 3, 3)
                        _MyDateTimePicker.CalendarFont = DropDownFont
                    Case MyControlType.TransparentCheck
                        CopyImage()
                End Select
                If ControlType = MyControlType.TransparentCheck Then
                    _InnerPanel.Top = -200
                End If

                ' The panel takes the enabled or disabled colour; the control itself takes
                ' _BackColor, or Transparent for TransparentCheck.
                _InnerPanel.BackColor = IIf(Me.Enabled, BackColor, DisabledBackColor)
                If ControlType = MyControlType.TransparentCheck Then
                    MyBase.BackColor = Color.Transparent
                Else
                    MyBase.BackColor = _BackColor
                End If

            End If
        Else
            'nesmi byt vystup readonly
            If [ReadOnly] Then
                ' The read-only box's font is fitted to the client height, then the panel matches
                ' its height and is centred; a client of 40 and a box of 24 give Top = 8.
                Me.CalculateMaxFont(Me.ClientSize.Height, Me._MyRDOBox.CreateGraphics, Me._MyRDOBox.Font)
                _InnerPanel.Size = New Size(Me.ClientSize.Width, _MyRDOBox.Size.Height)
                MyHeight = _InnerPanel.Size.Height
                _MyRDOBox.Width = Me.ClientSize.Width
                _InnerPanel.Top = (Me.ClientSize.Height - MyHeight) / 2
                _MyRDOBox.BackColor = DisabledBackColor
                _InnerPanel.BackColor = DisabledBackColor
                MyBase.BackColor = DisabledBackColor
            Else
                Select Case ControlType
                    Case MyControlType.CheckBox
                        CalculateSize(_MyCheckBox, True)
                    Case MyControlType.NumericBox
                        CalculateSize(_MyNumericBox, True)
                    Case MyControlType.TextBoxDigits
                        CalculateSize(_MyTextBoxDigits, True)
                    Case MyControlType.TextBox
                        CalculateSize(_MyTextBox, True)
                    Case MyControlType.EditBox
                        ' NoRecalculate keeps the edit box's font; the last argument makes the box
                        ' fill the client height.
                        CalculateSize(_MyEditBox, Not (NoRecalculate), , , , True)
                    Case MyControlType.DropDownBox
                        ' Same width and client offsets as the font-driven mode, but 6 pixels are
                        ' taken from the height instead of 4.
                        CalculateSize(_MyDropDownBox, True, 6, 5, 2)
                        _MyDropDownBox.DropDownFont = DropDownFont
                    Case MyControlType.DateBox
                        CalculateSize(_MyDateTimePicker, True, 6, 5, 3)
                        _MyDateTimePicker.CalendarFont = DropDownFont
                    Case MyControlType.TransparentCheck
                        CopyImage()
                End Select

                If ControlType = MyControlType.TransparentCheck Then
                    _InnerPanel.Top = -200
                End If
                _InnerPanel.BackColor = IIf(Me.Enabled, BackColor, DisabledBackColor)
                If ControlType = MyControlType.TransparentCheck Then
                    MyBase.BackColor = Color.Transparent
                Else
                    MyBase.BackColor = _BackColor
                End If
            End If
        End If
        g_Arranged = False

    End Sub
    ''' <summary>
    ''' Zpracování úpravy obrázku na priblizne stejnou barvu jako je v pozadi params * params>
    ''' </summary>
    Private Sub CopyImage()
        ' Runs only when the parent has a control named imgPodklad and no background image is set
        ' yet, so after the first pass that sets one it does nothing more.
        If Me.Parent.Controls.ContainsKey("imgPodklad") And (IsNothing(Me.BackgroundImage)) Then
            Dim MyRect As Rectangle
            Dim MyRect2 As Rectangle
            Dim MyLeft As Integer
            Dim MyTop As Integer
            Dim MyWidth As Integer
            Dim MyHeight As Integer
            Dim MyNewBitmap As Bitmap
            Dim MyN As Double
            Dim MyX As Integer
            Dim MyY As Integer
            Dim MyABS As Integer
            Dim MyColor As Color
            Dim MyGrey As Integer
            'získání hodnot podkladu
            MyTop = CInt(DirectCast(Me.Tag, System.Xml.XmlElement).Attributes("Top").Value)
            ' Tag is read as an XmlElement whose Top, Left, Width and Height attributes give the
            ' control's rectangle in background coordinates; the new bitmap is Width × Height
            ' pixels.
            MyLeft = CInt(DirectCast(Me.Tag, System.Xml.XmlElement).Attributes("Left").Value)
            MyWidth = CInt(DirectCast(Me.Tag, System.Xml.XmlElement).Attributes("Width").Value)
            MyHeight = CInt(DirectCast(Me.Tag, System.Xml.XmlElement).Attributes("Height").Value)
            MyNewBitmap = New Bitmap(MyWidth, MyHeight)
            ' Scale from those coordinates to image pixels: the image width divided by 2100, so an
            ' image 4200 wide gives 2.
            MyN = CType(Me.Parent.Controls("imgPodklad"), System.Windows.Forms.PictureBox).Image.Width / 2100
            ' Copy picture
            Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(MyNewBitmap)
                ' Copies the scaled source rectangle into the whole bitmap; with scale 2, Left 10
                ' and Width 50, the source pixels run from 20 to 119.
                MyRect = New Rectangle(MyLeft * MyN, MyTop * MyN, MyWidth * MyN, MyHeight * MyN)
                MyRect2 = New Rectangle(0, 0, MyWidth, MyHeight)
                g.DrawImage(CType(Me.Parent.Controls("imgPodklad"), PictureBox).Image, MyRect2, MyRect, GraphicsUnit.Pixel)
            End Using
            'rozzpracování barev
            For MyX = 0 To MyWidth - 1
                For MyY = 0 To MyHeight - 1
                    MyColor = MyNewBitmap.GetPixel(MyX, MyY)
                    'vypočítánáme šedou barvu
                    MyGrey = CInt((((CShort(MyColor.R) + CShort(MyColor.G)) + MyColor.B) / 3))
                    ' Squared distance of the pixel from its own grey; (200,180,160) has grey 180
                    ' and distance 400 + 0 + 400 = 800.
                    MyABS = CInt(System.Math.Pow(MyColor.R - MyGrey, 2) + System.Math.Pow(MyColor.G - MyGrey, 2) + System.Math.Pow(MyColor.B - MyGrey, 2))
                    ' Coloured pixels (distance above 300) are averaged with _BackColor, light
                    ' grey ones (grey above 192) become _BackColor, and darker grey ones are kept.
                    ' So (220,220,220) becomes the back colour and (60,60,60) stays.
                    If MyABS > 300 Then
                        MyNewBitmap.SetPixel(MyX, MyY, Color.FromArgb(((CType(Me._BackColor.R, Short) + CType(MyColor.R, Short)) / 2), ((CType(Me._BackColor.G, Short) + CType(MyColor.G, Short)) / 2), ((CType(Me._BackColor.B, Short) + CType(MyColor.B, Short)) / 2)))
                    ElseIf MyGrey > 192 Then
                        MyNewBitmap.SetPixel(MyX, MyY, Me._BackColor)
                    End If
                Next
            Next MyX
            'vložení v novém poli a update
            Me.BackgroundImage = MyNewBitmap
            Me.Invalidate()
        End If
    End Sub


    ''' <summary>
    ''' Sizes the panel, editor and control for one editor. p_CalculateFont first fits the font to
    ''' the client height, and p_Height is taken off the editor height to give the panel height.
    ''' p_Width is added to the editor width, and p_DownHeight is taken off the panel height to give
    ''' the client height. p_NoHeight uses the client height instead and stretches the editor to it.
    ''' </summary>
    Private Sub CalculateSize(ByVal p_Control As Control, Optional ByVal p_CalculateFont As Boolean = False, Optional ByVal p_Height As Integer = 0, Optional ByVal p_Width As Integer = 0, Optional p_DownHeight As Integer = 0, Optional p_NoHeight As Boolean = False)
        Dim MyHeight As Integer
        If p_CalculateFont Then
            Me.CalculateMaxFont(Me.ClientSize.Height, p_Control.CreateGraphics, p_Control.Font)
        End If
        ' napocita se indikovana velikost
        _InnerPanel.Size = New Size(Me.ClientSize.Width, IIf(p_NoHeight, Me.ClientSize.Height, p_Control.Size.Height) - p_Height)
        MyHeight = _InnerPanel.Size.Height
        'Pokud se v controlu nasledne bude menit velikost kodem, je nutno to zohlednit
        If ControlType = MyControlType.DropDownBox AndAlso DropDownOtherField.Trim <> "" Then
            ' With a second column, the second box starts after DropDownOtherFieldLen + 1 "X"
            ' characters plus p_Width and fills the rest, and the combo runs 3 pixels into it.
            ' Example: 40 pixels for "XXXX", p_Width 5 and client width 200 give Left 45, a
            ' second-box width of 160 and a combo width of 48.
            _MySecondBox.Left = p_Control.CreateGraphics.MeasureString(StrDup(DropDownOtherFieldLen + 1, "X"), p_Control.Font).Width + p_Width
            _MySecondBox.Width = Me.ClientSize.Width + p_Width - _MySecondBox.Left
            p_Control.Width = _MySecondBox.Left + 3
        Else
            p_Control.Width = Me.ClientSize.Width + p_Width
        End If
        If p_NoHeight Then p_Control.Height = MyHeight
        ' Fitted-font layouts centre the panel in the fixed client height; font-driven layouts set
        ' the client height to the panel height less p_DownHeight.
        If p_CalculateFont Then
            _InnerPanel.Top = (Me.ClientSize.Height - MyHeight) / 2
        Else
            Me.ClientSize = New Size(Me.ClientSize.Width, MyHeight - p_DownHeight)
        End If

        ' Every type that reaches this point other than DateBox and DropDownBox uses one of the
        ' MyTextBox-derived boxes, which the Else branch casts to.
        Select Case ControlType
            Case MyControlType.DateBox
                DirectCast(p_Control, MyDateTimePicker).DisabledForeColor = Me.DisabledForeColor
                DirectCast(p_Control, MyDateTimePicker).DisabledBackColor = Me.DisabledBackColor
            Case MyControlType.DropDownBox
                DirectCast(p_Control, MyDropDownBox).DisabledForeColor = Me.DisabledForeColor
                DirectCast(p_Control, MyDropDownBox).DisabledBackColor = Me._DisabledBackColor
                _MySecondBox.DisabledForeColor = Me.DisabledForeColor
                _MySecondBox.DisabledBackColor = Me._DisabledBackColor

            Case Else
                DirectCast(p_Control, MyTextBox).DisabledForeColor = Me.DisabledForeColor
                DirectCast(p_Control, MyTextBox).DisabledBackColor = Me._DisabledBackColor
        End Select
        ' Assigned from outside the editors' guards, so these become the editors' enabled colours,
        ' and their SetColors then applies the right pair.
        p_Control.ForeColor = MyBase.ForeColor
        p_Control.BackColor = MyBase.BackColor
    End Sub

    ''' <summary>
    ''' Starts from the font size rounded to whole points. It either grows to the last size whose
    ''' "X" is shorter than p_MaxSize, or shrinks until the "X" is no taller than p_MaxSize,
    ''' stopping at 1. p_Font is ByRef, so when callers pass a control's Font property, Visual Basic
    ''' writes the new font back into that property.
    ''' </summary>
    Private Sub CalculateMaxFont(ByVal p_MaxSize As Integer, ByVal p_Graphics As Graphics, ByRef p_Font As Font)
        Dim MyFontSize As Integer
        MyFontSize = CInt(p_Font.Size)
        ' Example: a limit of 30 with an "X" 16 high at 10 points; sizes go up until the height
        ' reaches 30, then step back one.
        If p_MaxSize > p_Graphics.MeasureString("X", New System.Drawing.Font(p_Font.Name, MyFontSize, p_Font.Style)).Height Then
            While p_MaxSize > p_Graphics.MeasureString("X", New System.Drawing.Font(p_Font.Name, MyFontSize, p_Font.Style)).Height
                MyFontSize = MyFontSize + 1
            End While
            MyFontSize = MyFontSize - 1
        Else
            While (MyFontSize > 1) AndAlso (p_MaxSize < p_Graphics.MeasureString("X", New System.Drawing.Font(p_Font.Name, MyFontSize, p_Font.Style)).Height)
                MyFontSize = MyFontSize - 1
            End While
        End If
        p_Font = New Font(p_Font.Name, MyFontSize, p_Font.Style)
    End Sub

    ''' <summary>
    ''' Adds one key/display row to the control's own table and rebinds the combo. The first call
    ''' creates string columns Key and DisplayValue and a view sorted by DisplayValue. The combo
    ''' shows and keys on the columns named by DropDownDisplayField and DropDownKeyField, so these
    ''' names need to match those columns for a list built here.
    ''' </summary>
    Public Sub FillList(ByVal p_Key As String, ByVal p_Display As String)
        If g_DataSource.Columns.Count = 0 Then
            g_DataSource.Columns.Add(New DataColumn("Key", System.Type.GetType("System.String")))
            g_DataSource.Columns.Add(New DataColumn("DisplayValue", System.Type.GetType("System.String")))
            ' Row filter "True" keeps every row; only the sort matters.
            g_DataView = New DataView(g_DataSource, "True", "DisplayValue", DataViewRowState.CurrentRows)
        End If
        g_DataSource.Rows.Add(p_Key, p_Display.Trim)
        ' MaxChars grows to the longest trimmed display text, which also widens the list.
        If p_Display.Trim.Length > MaxChars Then
            MaxChars = p_Display.Trim.Length
        End If

        _MyDropDownBox.DisplayMember = DropDownDisplayField
        _MyDropDownBox.ValueMember = DropDownKeyField
        _MyDropDownBox.DataSource = g_DataView
    End Sub

    '' Refreshes SetupCiselnik.  Odkomentovane casti by asi nemel zadavat programator
    Public Sub SetupCiselnik(ByRef p_Source As DataSet, ByVal p_Manager As Object)
        ' Refills the table named by SourceTable in p_Source through the manager's table adapter
        ' and rebuilds the view sorted by DropDownDisplayField. It then rebinds the combo, sets
        ' MaxChars from the longest row, and finally pushes the current selection into Value.
        Dim MyWidth As Int32
        Dim MyString As Object

        'kvuli ulozeni selectedindex a zmene firmy to nejprve odstranit
        ' The combo is unbound before the refill, so it does not react to the table being
        ' refilled.
        _MyDropDownBox.DataSource = Nothing
        _MyDropDownBox.DisplayMember = Nothing

        ' Late-bound: p_Manager needs a TableAdapters member indexed by table name whose adapter
        ' accepts Fill(DataSet, String).
        p_Manager.TableAdapters(_SourceTable).Fill(p_Source, _SourceTable)
        g_DataSource = p_Source.Tables(_SourceTable)
        g_DataView = New DataView(g_DataSource, "True", DropDownDisplayField, DataViewRowState.CurrentRows)
        With _MyDropDownBox
            .DisplayMember = DropDownDisplayField
            .DataSource = g_DataView
            MyWidth = 0
            ' Counts the trimmed display text, or the display value, a space and the other column
            ' trimmed together; "AB " and "XYZ" give "AB  XYZ", 7 characters.
            For Each MyString In g_DataView
                If DropDownOtherField = "" Then
                    MyWidth = Math.Max(MyWidth, (MyString(DropDownDisplayField).ToString.Trim.Length))
                Else
                    MyWidth = Math.Max(MyWidth, ((MyString(DropDownDisplayField).ToString & " " & MyString(DropDownOtherField).ToString).Trim.Length))
                End If
            Next
            ' The MaxChars setter turns this length into the list width and the text boxes'
            ' maximum length.
            MaxChars = MyWidth
            'reset selected.  Pozor rekurze, ale kvuli tomu visible v showobject nefunguje....
            MyDropDownBox_SelectedIndexChanged(_MyDropDownBox, New EventArgs)

        End With
    End Sub

    ''' <summary>
    ''' Shows the editor of the given type; the drop-down's second box appears only when a second
    ''' column is named. ControlType hides the previous editor before calling this.
    ''' </summary>
    Protected Friend Sub ShowObjects(ByVal p_Value As MyControlType)
        Select Case p_Value
            Case MyControlType.DateBox
                _MyDateTimePicker.Visible = True
            Case MyControlType.DropDownBox
                _MyDropDownBox.Visible = True
                If DropDownOtherField.Trim <> "" Then
                    _MySecondBox.Visible = True
                End If
            Case MyControlType.EditBox
                _MyEditBox.Visible = True
            Case MyControlType.CheckBox
                _MyCheckBox.Visible = True
            Case MyControlType.TransparentCheck
                _MyCheckBox.Visible = True
            Case MyControlType.NumericBox
                _MyNumericBox.Visible = True
            Case MyControlType.TextBox
                _MyTextBox.Visible = True
            Case MyControlType.TextBoxDigits
                _MyTextBoxDigits.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Hides the editor of the given type, and the second box together with the drop-down.
    ''' </summary>
    Protected Friend Sub HideObjects(ByVal p_Value As MyControlType)
        Select Case p_Value
            Case MyControlType.DateBox
                _MyDateTimePicker.Visible = False
            Case MyControlType.DropDownBox
                _MyDropDownBox.Visible = False
                _MySecondBox.Visible = False
            Case MyControlType.EditBox
                _MyEditBox.Visible = False
            Case MyControlType.CheckBox
                _MyCheckBox.Visible = False
            Case MyControlType.NumericBox
                _MyNumericBox.Visible = False
            Case MyControlType.TextBox
                _MyTextBox.Visible = False
            Case MyControlType.TextBoxDigits
                _MyTextBoxDigits.Visible = False
            Case MyControlType.TransparentCheck
                _MyCheckBox.Visible = True
        End Select

    End Sub

    ''' <summary>
    ''' Normalises the text to six digits, a dash and ten digits. When the third character from the
    ''' end is "-", that dash and the character before it are removed, so "12-3456789-01" becomes
    ''' "12-34567801". The rest is split at "-", and the first two parts are padded with zeros to 6
    ''' and 10, giving "000012-0034567801"; further parts are ignored.
    ''' </summary>
    Public Function NormalizeUcet() As String
        Dim MyArray() As String
        Dim MyString As String = ""
        Dim MyBuff As String
        MyBuff = Me.Text.Trim
        'Pokud je to pasivni ucet, tak je potřeba odmazat ze stringu řetězec -PAS
        If ((MyBuff.Length > 4) AndAlso MyBuff.Substring(MyBuff.Length - 3, 1) = "-") Then MyBuff = MyBuff.Substring(0, MyBuff.Length - 4) & MyBuff.Substring(MyBuff.Length - 2)
        'Rozdělíme podle  " - "
        MyArray = MyBuff.Split("-")
        'Pokud je jen jedno číslo, tak v něm docela dobře může být i pomlčka
        If MyArray.Length = 1 Then
            'Pomocí padstart naplníme požadovaný řetězec
            MyString = MyArray(0).PadLeft(16, "0")
        Else
            'Všechny čísla naplním do řetězce
            MyString = MyArray(0).PadLeft(6, "0") & MyArray(1).PadLeft(10, "0")
        End If
        ' A single part is padded to 16 and split after 6, so "123456789" gives
        ' "000000-0123456789". Parts longer than their padding are kept whole, so the result can
        ' be longer.
        NormalizeUcet = MyString.Substring(0, 6) & "-" & MyString.Substring(6)

    End Function
End Class

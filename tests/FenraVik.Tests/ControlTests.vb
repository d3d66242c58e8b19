Imports System.ComponentModel
Imports System.Windows.Forms.Design

Public Class ControlTests

    ''' <summary>
    ''' What a PropertyGrid hands to a UITypeEditor: the edited ctlGet, its ControlType property, and a
    ''' drop-down in which the user works the setup control.
    ''' </summary>
    Private Class Grid
        Implements ITypeDescriptorContext, IWindowsFormsEditorService

        Public ReadOnly Property Instance As Object Implements ITypeDescriptorContext.Instance
        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
        Private ReadOnly g_User As Action(Of ctlGetSetup)

        Public Sub New(ByVal p_Control As ctlGet, ByVal p_User As Action(Of ctlGetSetup))
            Instance = p_Control
            PropertyDescriptor = TypeDescriptor.GetProperties(p_Control)("ControlType")
            g_User = p_User
        End Sub

        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
        Public Function GetService(ByVal p_Type As Type) As Object Implements IServiceProvider.GetService
            Return If(p_Type Is GetType(IWindowsFormsEditorService), Me, Nothing)
        End Function
        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function
        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub
        Public Sub DropDownControl(ByVal p_Control As Control) Implements IWindowsFormsEditorService.DropDownControl
            ' Like a PropertyGrid's drop-down, the host stays alive after it closes.
            Dim l_DropDown As New Form
            l_DropDown.Controls.Add(p_Control)
            l_DropDown.Show()
            Ui.Pump(100)
            g_User(CType(p_Control, ctlGetSetup))
            Ui.PumpUntil(Function() Not p_Control.Visible)
            l_DropDown.Hide()
        End Sub
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub
        Public Function ShowDialog(ByVal p_Dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return p_Dialog.ShowDialog()
        End Function
    End Class

    <Fact>
    Public Sub PropertyEditorSetsTypeColoursAndFontOnOkOnly()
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
        Assert.Equal(ctlGet.MyControlType.TextBox, l_Editor.EditValue(l_Cancel, l_Cancel, ctlGet.MyControlType.TextBox))
        Assert.Equal(12, l_Field.MaxChars)
    End Sub

    <Fact>
    Public Sub CombinedControlShowsAndTakesInputOnAForm()
        Using l_Form As New Form, l_Text As New MyCombinedControl1, l_Check As New MyCombinedControl1
            l_Check.ControlType = ctlGet.MyControlType.CheckBox
            l_Check.Top = 40
            l_Form.Controls.Add(l_Text)
            l_Form.Controls.Add(l_Check)
            l_Form.Show()
            Ui.Pump(200)
            ' The keys reach the text box as the window system delivers them, as WM_CHAR messages.
            For Each l_Key As Char In "abc"
                Ui.Invoke(l_Text._MyTextBox, "WndProc", Message.Create(l_Text._MyTextBox.Handle, &H102, New IntPtr(AscW(l_Key)), IntPtr.Zero))
            Next
            Assert.Equal("abc", l_Text.Text)
            Assert.True(l_Text.Visible)
            l_Check.MaxChars = 1
            l_Check.Checked = True
            Assert.StartsWith("X", l_Check.Text)
        End Using
    End Sub
End Class

Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.ComponentModel.Design
Imports Microsoft.VisualBasic

Public MustInherit Class PropertyEditorBase
    Inherits UITypeEditor
    Protected IEditorService As IWindowsFormsEditorService
    ''' <summary>
    ''' WithEvents means each new assignment re-hooks PreviewKeyDown on the newly created edit
    ''' control.
    ''' </summary>
    Private WithEvents m_EditControl As System.Windows.Forms.Control
    Private m_EscapePressed As Boolean
    Protected Friend ControlInstance As Object

    ' returns the UI editor style to be used
    ' most cases this should be UITypeEditorEditStyle.DropDown.  
    ' special cases would be:
    '       UITypeEditorEditStyle.Modal (a form)  or
    '       UITypeEditorEditStyle.None
    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Try
            ' The control is built here only to test its type, and any failure falls back to a
            ' drop-down.
            Dim myControl As Control = GetEditControl(context.PropertyDescriptor.Name, _
                                                        context.PropertyDescriptor.GetValue(context.Instance))

            If TypeOf myControl Is Form Then Return UITypeEditorEditStyle.Modal
        Catch
        End Try
        Return UITypeEditorEditStyle.DropDown
    End Function


    ' Logic to display the control for editing, get the altered value and update the property
    ' Most logic is standard.  The special code to retrieve the new value is in the
    ' GetEditedValue method.
    Public Overrides Function EditValue(ByVal p_Context As ITypeDescriptorContext, ByVal provider As IServiceProvider, _
                                        ByVal value As Object) As Object
        Try
            If p_Context IsNot Nothing AndAlso provider IsNot Nothing Then
                ' Access the property browser's UI display service, 
                ' which you use to display a UI. 
                IEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), _
                                                          IWindowsFormsEditorService)
                If IEditorService IsNot Nothing Then
                    ' create the control to place into the dropdown container
                    Dim myPropName As String = p_Context.PropertyDescriptor.Name

                    ' keep the control's instance
                    ControlInstance = p_Context.Instance

                    m_EditControl = GetEditControl(myPropName, value)
                    If m_EditControl IsNot Nothing Then
                        ' Reset before every show, since one editor instance is reused across
                        ' edits and a stale flag would discard the next edit.
                        m_EscapePressed = False
                        If TypeOf (m_EditControl) Is Form Then
                            ' Both calls block until the dialog or drop-down closes, so the edited
                            ' value is read only afterwards.
                            IEditorService.ShowDialog(CType(m_EditControl, Form))
                        Else
                            IEditorService.DropDownControl(m_EditControl)
                        End If
                        ' Escape is caught on the edit control itself, so a cancelled drop-down
                        ' hands back the original value and GetEditedValue is never asked.
                        If m_EscapePressed Then
                            Return value
                        End If
                        Return GetEditedValue(m_EditControl, myPropName, value)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        ' Reached when there is no context, provider or editor service, no edit control, or an
        ' exception; the value is left as passed in.
        Return MyBase.EditValue(p_Context, provider, value)
    End Function

    ' returns the control to be used in the editing process
    Protected MustOverride Function GetEditControl(ByVal PropertyName As String, _
                                                    ByVal CurrentValue As Object) As System.Windows.Forms.Control

    ' returns the new property value
    ' Remember that the instance of the class control is in ControlInstance
    Protected MustOverride Function GetEditedValue(ByVal EditControl As Control, _
                                               ByVal PropertyName As String, _
                                               ByVal OldValue As Object) As Object


    Public Function GetIWindowsFormsEditorService() As IWindowsFormsEditorService
        Return IEditorService
    End Function

    Public Sub CloseDropDownWindow()
        If IEditorService IsNot Nothing Then
            IEditorService.CloseDropDown()
        End If
    End Sub

    Private Sub m_EditControl_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles m_EditControl.PreviewKeyDown
        If e.KeyCode = Keys.Escape Then m_EscapePressed = True
    End Sub

End Class

Public Class MyControlSetup
    Inherits PropertyEditorBase
    ''' <summary>
    ''' The setup control last created. GetEditStyle creates one too, so VisibleChanged is hooked on
    ''' each, and GetEditedValue takes the control that was shown.
    ''' </summary>
    Private g_Control As ctlGetSetup

    Protected Overrides Function GetEditControl(ByVal PropertyName As String, _
                                                ByVal CurrentValue As Object) As System.Windows.Forms.Control

        Dim g_Setup As ctlGet
        g_Control = New ctlGetSetup
        AddHandler g_Control.VisibleChanged, AddressOf myForm_VisibleChanged
        ' The edited component must be a ctlGet; any other type makes CType throw.
        g_Setup = CType(ControlInstance, ctlGet)
        ' copy the properties to the control
        g_Control.Visible = True
        g_Control.MaxChars = g_Setup.MaxChars
        g_Control.DecimalDigits = g_Setup.DecimalDigits

        ' CurrentValue is the value of the property being edited, so this editor only fits a
        ' MyControlType property.
        g_Control.ControlType = CType(CurrentValue, MyControlType)
        g_Control.EnabledBackColor = g_Setup.BackColor
        g_Control.EnabledForeColor = g_Setup.ForeColor
        g_Control.DisabledBackColor = g_Setup.DisabledBackColor
        g_Control.DisabledForeColor = g_Setup.DisabledForeColor
        g_Control.TextAlignment = g_Setup.TextAlign
        g_Control.SelectOnEntry = g_Setup.SelectOnEntry
        g_Control.MyFont = g_Setup.Font
        g_Control.MyDropDownFont = g_Setup.DropDownFont
        g_Control.DropDownBackColor = g_Setup.DropDownBackColor
        g_Control.DropDownForeColor = g_Setup.DropDownForeColor

        g_Setup = Nothing
        Return g_Control
    End Function

    Protected Overrides Function GetEditedValue(ByVal EditControl As System.Windows.Forms.Control, _
                                                ByVal PropertyName As String, _
                                                ByVal OldValue As Object) As Object

        g_Control = CType(EditControl, ctlGetSetup)
        If g_Control Is Nothing Then
            ' I cannot see that it will ever have a 
            ' null g_control, but just in case return
            ' the old value
            Return OldValue
        End If

        ' The other settings are written straight onto the component, and only ControlType goes
        ' back through the return value; when StatusOk is false, nothing is changed.
        If g_Control.StatusOk Then
            ' the user clicked on the OK button
            ' get what we need back
            Dim g_Setup As ctlGet = CType(ControlInstance, ctlGet)
            g_Setup.MaxChars = g_Control.MaxChars
            g_Setup.DecimalDigits = g_Control.DecimalDigits
            g_Setup.BackColor = g_Control.EnabledBackColor
            g_Setup.ForeColor = g_Control.EnabledForeColor
            g_Setup.DisabledBackColor = g_Control.DisabledBackColor
            g_Setup.DisabledForeColor = g_Control.DisabledForeColor
            g_Setup.TextAlign = g_Control.TextAlignment
            g_Setup.SelectOnEntry = g_Control.SelectOnEntry
            g_Setup.Font = g_Control.MyFont
            g_Setup.DropDownFont = g_Control.MyDropDownFont
            g_Setup.DropDownBackColor = g_Control.DropDownBackColor
            g_Setup.DropDownForeColor = g_Control.DropDownForeColor
            g_Setup = Nothing
            Return g_Control.ControlType
        Else
            Return OldValue
        End If
    End Function

    ''' <summary>
    ''' The setup control hides itself when finished; closing the drop-down here releases
    ''' DropDownControl in EditValue. The grid puts it into its drop-down window before showing
    ''' that window, which reads as hidden too, so only a hide while the window is shown counts.
    ''' </summary>
    Private Sub myForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' has the window closed
        If Not CType(sender, Control).Visible AndAlso CType(sender, Control).Parent?.Visible Then
            ' yep
            CloseDropDownWindow()
        End If
    End Sub


End Class

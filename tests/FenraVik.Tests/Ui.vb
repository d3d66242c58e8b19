Imports System.Reflection
Imports System.Threading

''' <summary>
''' Drives the program's windows from a test: answers message boxes and acts on forms that the
''' program shows, from a timer on the test's thread, so that the test can sit in the program's own
''' modal loops.
''' </summary>
Public Class Ui
    Implements IDisposable

    ''' <summary>The texts of the message boxes answered so far.</summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly g_Answers As New Queue(Of DialogResult)
    Private ReadOnly g_Actions As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private ReadOnly g_Done As New HashSet(Of Form)
    Private ReadOnly g_Timer As New Windows.Forms.Timer With {.Interval = 50}
    Private Shared g_Failure As Exception

    Public Sub New()
        AddHandler g_Timer.Tick, AddressOf Tick
        g_Timer.Start()
    End Sub

    ''' <summary>The next message boxes get these answers; later ones get OK or Yes.</summary>
    Public Sub Answer(ParamArray p_Results As DialogResult())
        For Each l_Result In p_Results
            g_Answers.Enqueue(l_Result)
        Next
    End Sub

    ''' <summary>Runs the action once on the next form of type T that is shown.</summary>
    Public Sub OnForm(Of T As Form)(ByVal p_Action As Action(Of T))
        g_Actions.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) p_Action(CType(f, T))))
    End Sub

    ''' <summary>
    ''' Answers the next file dialog with this path, as a user who types it and presses Open or
    ''' Save. Mono shows a FileDialog in a form of its own, DialogForm.
    ''' </summary>
    Public Sub ChooseFile(ByVal p_Dialog As FileDialog, ByVal p_Path As String)
        g_Actions.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(CommonDialog).Assembly.GetType("System.Windows.Forms.CommonDialog+DialogForm"),
            Sub(f)
                CType(Field(p_Dialog, "fileNameComboBox"), ComboBox).Text = p_Path
                Invoke(p_Dialog, "OnClickOpenSaveButton", Nothing, EventArgs.Empty)
            End Sub))
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each l_Form As Form In Application.OpenForms.Cast(Of Form).ToList()
            If g_Done.Contains(l_Form) OrElse Not l_Form.Visible Then Continue For
            If l_Form.GetType().Name = "MessageBoxForm" Then
                g_Done.Add(l_Form)
                Messages.Add(CStr(Field(l_Form, "msgbox_text")))
                Dim l_Result As DialogResult = If(g_Answers.Count > 0, g_Answers.Dequeue(),
                    If(CType(Field(l_Form, "msgbox_buttons"), MessageBoxButtons) = MessageBoxButtons.OK, DialogResult.OK, DialogResult.Yes))
                l_Form.BeginInvoke(Sub() l_Form.DialogResult = l_Result)
                Continue For
            End If
            For Each l_Action In g_Actions.ToList()
                If l_Action.Key.IsInstanceOfType(l_Form) Then
                    g_Done.Add(l_Form)
                    g_Actions.Remove(l_Action)
                    l_Form.BeginInvoke(Sub()
                                           Try
                                               l_Action.Value.Invoke(l_Form)
                                           Catch ex As Exception
                                               g_Failure = ex
                                               l_Form.Close()
                                           End Try
                                       End Sub)
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>Processes the message queue until the condition holds, or fails after the time.</summary>
    Public Shared Sub PumpUntil(ByVal p_Condition As Func(Of Boolean), Optional ByVal p_Seconds As Integer = 30)
        Dim l_End As Date = Now.AddSeconds(p_Seconds)
        Do
            If g_Failure IsNot Nothing Then
                Dim l_Failure As Exception = g_Failure
                g_Failure = Nothing
                Throw New Exception("a step on a shown form failed", l_Failure)
            End If
            If p_Condition() Then Return
            If Now > l_End Then Throw New TimeoutException("condition not reached")
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>A mouse click on a button: the focus moves to it, so the box left is validated first.</summary>
    Public Shared Sub Click(ByVal p_Button As Button)
        p_Button.Focus()
        Application.DoEvents()
        p_Button.PerformClick()
    End Sub

    Public Shared Sub Pump(ByVal p_Milliseconds As Integer)
        Dim l_End As Date = Now.AddMilliseconds(p_Milliseconds)
        While Now < l_End
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Reads a non-public field of the program's objects.</summary>
    Public Shared Function Field(ByVal p_Object As Object, ByVal p_Name As String) As Object
        Return FindField(p_Object.GetType(), p_Name).GetValue(p_Object)
    End Function

    Public Shared Sub SetField(ByVal p_Object As Object, ByVal p_Name As String, ByVal p_Value As Object)
        FindField(p_Object.GetType(), p_Name).SetValue(p_Object, p_Value)
    End Sub

    Private Shared Function FindField(ByVal p_Type As Type, ByVal p_Name As String) As FieldInfo
        While p_Type.GetField(p_Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance) Is Nothing
            p_Type = p_Type.BaseType
        End While
        Return p_Type.GetField(p_Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
    End Function

    ''' <summary>Calls a non-public method, such as an event handler or the Onxxx that raises an event.</summary>
    Public Shared Function Invoke(ByVal p_Object As Object, ByVal p_Name As String, ParamArray p_Args As Object()) As Object
        Dim l_Type As Type = p_Object.GetType()
        While l_Type.GetMethod(p_Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance) Is Nothing
            l_Type = l_Type.BaseType
        End While
        Try
            Return l_Type.GetMethod(p_Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(p_Object, p_Args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        g_Timer.Dispose()
        PumpUntil(Function() True)
    End Sub
End Class

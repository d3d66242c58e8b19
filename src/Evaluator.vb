Imports System.Globalization

''' <summary>
''' Evaluates the expressions of Calculate fields with Decimal arithmetic: numbers with "." as the
''' decimal separator, registered variables, + - * / with the usual precedence, unary minus,
''' parentheses and max(a, b). A name may carry a page prefix ("strana1.txtA" means "txtA"); a name
''' that is not registered counts as 0. A malformed expression raises a FormatException that names
''' the position.
''' </summary>
Public Class Evaluator
    ''' <summary>
    ''' Names are compared without regard to case, so "txtA" and "TXTA" read and write the same
    ''' entry.
    ''' </summary>
    Private ReadOnly g_Variables As New Dictionary(Of String, Decimal)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' g_Expr and g_Pos are the cursor that all the Parse methods share: each one reads from g_Pos
    ''' and advances it past what it consumed. EvaluateExpression resets both on every call.
    ''' </summary>
    Private g_Expr As String
    Private g_Pos As Integer

    ''' <summary>
    ''' Assigning through the indexer replaces the value of a name that is already registered
    ''' instead of throwing.
    ''' </summary>
    Public Sub AddVariables(ByVal p_Name As String, ByVal p_Value As Decimal)
        g_Variables(p_Name) = p_Value
    End Sub

    ''' <summary>
    ''' Precedence comes from the call chain ParseSum → ParseProduct → ParseUnary → ParseOperand.
    ''' For "2 + 3 * 4", ParseSum gets 2, accepts "+", and ParseProduct then takes 3, accepts "*"
    ''' and multiplies by 4, giving 12. The result is 14.
    ''' </summary>
    Public Function EvaluateExpression(ByVal p_Expr As String) As Decimal
        Dim l_Result As Decimal
        g_Expr = p_Expr
        g_Pos = 0
        l_Result = ParseSum()
        SkipSpaces()
        ' Without this check, "1 2" would return 1 and drop the rest. Here the cursor stops on "2"
        ' at index 2, so the message ends "unexpected '2' at position 3".
        If g_Pos < g_Expr.Length Then Throw Fault("unexpected '" & g_Expr(g_Pos) & "'")
        Return l_Result
    End Function

    ''' <summary>
    ''' Folding inside the loop makes the operators left-associative: "10 - 3 - 2" is (10 - 3) - 2 =
    ''' 5.
    ''' </summary>
    Private Function ParseSum() As Decimal
        Dim l_Result As Decimal = ParseProduct()
        Do
            If Accept("+"c) Then
                l_Result += ParseProduct()
            ElseIf Accept("-"c) Then
                l_Result -= ParseProduct()
            Else
                Return l_Result
            End If
        Loop
    End Function

    Private Function ParseProduct() As Decimal
        Dim l_Result As Decimal = ParseUnary()
        Do
            If Accept("*"c) Then
                l_Result *= ParseUnary()
            ElseIf Accept("/"c) Then
                ' Decimal division by zero raises DivideByZeroException, not the FormatException
                ' this class raises for malformed text.
                l_Result /= ParseUnary()
            Else
                Return l_Result
            End If
        Loop
    End Function

    Private Function ParseUnary() As Decimal
        ' The recursion allows stacked signs, so "--3" gives 3. Because ParseProduct reaches this
        ' method after "*", "2 * -3" gives -6.
        If Accept("-"c) Then Return -ParseUnary()
        If Accept("+"c) Then Return ParseUnary()
        Return ParseOperand()
    End Function

    Private Function ParseOperand() As Decimal
        Dim l_Start As Integer
        Dim l_Name As String
        Dim l_Result As Decimal

        SkipSpaces()
        ' The start is taken after spaces are skipped, so fault positions point at the token and
        ' not at the blanks before it.
        l_Start = g_Pos
        If Accept("("c) Then
            l_Result = ParseSum()
            Expect(")"c)
            Return l_Result
        End If
        ' Digits and dots are scanned as one token, so "1.2.3" or a lone "." fails TryParse and
        ' reports "bad number" at the token's start. No sign or thousands separator is allowed
        ' here.
        If g_Pos < g_Expr.Length AndAlso (Char.IsDigit(g_Expr(g_Pos)) OrElse g_Expr(g_Pos) = "."c) Then
            While g_Pos < g_Expr.Length AndAlso (Char.IsDigit(g_Expr(g_Pos)) OrElse g_Expr(g_Pos) = "."c)
                g_Pos += 1
            End While
            If Not Decimal.TryParse(g_Expr.Substring(l_Start, g_Pos - l_Start), NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, l_Result) Then
                Throw Fault("bad number", l_Start)
            End If
            Return l_Result
        End If
        While g_Pos < g_Expr.Length AndAlso (Char.IsLetterOrDigit(g_Expr(g_Pos)) OrElse g_Expr(g_Pos) = "_"c OrElse g_Expr(g_Pos) = "."c)
            g_Pos += 1
        End While
        ' Nothing was consumed: "2 +" ends in "operand missing", and "2 + )" in "unexpected ')'".
        If g_Pos = l_Start Then
            Throw Fault(If(g_Pos < g_Expr.Length, "unexpected '" & g_Expr(g_Pos) & "'", "operand missing"))
        End If
        l_Name = g_Expr.Substring(l_Start, g_Pos - l_Start)
        If Accept("("c) Then
            If Not l_Name.Equals("max", StringComparison.OrdinalIgnoreCase) Then Throw Fault("unknown function '" & l_Name & "'", l_Start)
            l_Result = ParseSum()
            Expect(","c)
            ' Both arguments are full sums, so "max(a - b, 0)" gives 0 whenever b exceeds a.
            l_Result = Math.Max(l_Result, ParseSum())
            Expect(")"c)
            Return l_Result
        End If
        ' A page prefix "strana<page Id>." names the field on this evaluator's page.
        l_Name = l_Name.Substring(l_Name.LastIndexOf("."c) + 1)
        If g_Variables.TryGetValue(l_Name, l_Result) Then Return l_Result
        Return 0
    End Function

    Private Sub SkipSpaces()
        While g_Pos < g_Expr.Length AndAlso Char.IsWhiteSpace(g_Expr(g_Pos))
            g_Pos += 1
        End While
    End Sub

    ''' <summary>
    ''' Spaces are skipped before the test, so blanks are allowed around every operator, comma and
    ''' parenthesis. The cursor moves only on a match.
    ''' </summary>
    Private Function Accept(ByVal p_Char As Char) As Boolean
        SkipSpaces()
        If g_Pos < g_Expr.Length AndAlso g_Expr(g_Pos) = p_Char Then
            g_Pos += 1
            Return True
        End If
        Return False
    End Function

    Private Sub Expect(ByVal p_Char As Char)
        If Not Accept(p_Char) Then Throw Fault("'" & p_Char & "' expected")
    End Sub

    ''' <summary>
    ''' -1 means "at the cursor". Positions are reported from 1, so a fault at index 0 reads
    ''' "position 1".
    ''' </summary>
    Private Function Fault(ByVal p_Text As String, Optional ByVal p_Pos As Integer = -1) As FormatException
        If p_Pos < 0 Then p_Pos = g_Pos
        Return New FormatException("Expression '" & g_Expr & "': " & p_Text & " at position " & (p_Pos + 1).ToString)
    End Function
End Class

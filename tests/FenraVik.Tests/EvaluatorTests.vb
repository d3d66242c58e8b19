''' <summary>
''' Checks the expression evaluator through the DEMO form's calculated fields and directly. It
''' covers precedence, unary minus, max, page-prefixed and unknown names, and the FormatException
''' raised for malformed input.
''' </summary>
Public Class EvaluatorTests

    <Fact>
    Public Sub CalculateFieldFollowsTheNumericFieldsItIsComputedFrom()
        Samples.Prepare()
        Using l_Ui As New Ui, l_Form = OpenForm("/Edit", "Formulář", "DEMO.xml")
            Field(l_Form, "1", "A").Text = "12.50"
            Field(l_Form, "1", "B").Text = "7.25"
            Assert.Equal("19.75", Field(l_Form, "1", "SUM").Text)
            Field(l_Form, "2", "C").Text = "160"
            Assert.Equal("120.00", Field(l_Form, "2", "D").Text)
        End Using
    End Sub

    <Fact>
    Public Sub OperatorsFollowPrecedenceAndParentheses()
        Dim l_Evaluator As New Evaluator
        l_Evaluator.AddVariables("txtA", 2)
        l_Evaluator.AddVariables("txtB", 3.5D)
        ' 2 + 3.5*3 − 0.5*2/2 + 1 − 0.5 = 2 + 10.5 − 0.5 + 1 − 0.5 = 12.5, so * and / bind before
        ' + and −.
        Assert.Equal(12.5D, l_Evaluator.EvaluateExpression("txtA + txtB * 3 - 0.5 * 2 / 2 + 1 - 0.5"))
        Assert.Equal(16.5D, l_Evaluator.EvaluateExpression("(txtA + txtB) * 3"))
        Assert.Equal(-5.5D, l_Evaluator.EvaluateExpression("-(txtA + txtB)"))
        ' A minus after a binary minus is unary, so 2 − (−3.5) = 5.5.
        Assert.Equal(5.5D, l_Evaluator.EvaluateExpression("txtA - -txtB"))
    End Sub

    <Fact>
    Public Sub MaxPageNamesAndUnknownNames()
        Dim l_Evaluator As New Evaluator
        l_Evaluator.AddVariables("txtFORM_1", 80)
        l_Evaluator.AddVariables("txtFORM_2", 120)
        Assert.Equal(0D, l_Evaluator.EvaluateExpression("max(0,txtFORM_1-txtFORM_2)"))
        ' With the strana2. prefix the names still resolve, so 120 − 80 = 40.
        Assert.Equal(40D, l_Evaluator.EvaluateExpression("max(0, strana2.txtFORM_2 - strana2.txtFORM_1)"))
        ' Unknown names count as zero, giving 80 + 0 + 0.
        Assert.Equal(80D, l_Evaluator.EvaluateExpression("txtFORM_1 + txtMISSING + strana9.txtNONE"))
    End Sub

    <Fact>
    Public Sub MalformedExpressionNamesWhere()
        Dim l_Evaluator As New Evaluator
        ' Positions count from 1, and the stray * is the fifth character.
        Assert.Contains("position 5", Assert.Throws(Of FormatException)(Function() l_Evaluator.EvaluateExpression("1 + * 2")).Message)
        Assert.Contains("')' expected", Assert.Throws(Of FormatException)(Function() l_Evaluator.EvaluateExpression("(1 + 2")).Message)
        Assert.Throws(Of FormatException)(Function() l_Evaluator.EvaluateExpression("max(1)"))
        Assert.Throws(Of FormatException)(Function() l_Evaluator.EvaluateExpression("1 2"))
    End Sub
End Class

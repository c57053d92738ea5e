Imports Qualevia.AldeTra.BPMassen
Imports Xunit

Public Class EvaluateTests

    <Theory>
    <InlineData("2+3*4", 14)>
    <InlineData("(1+2)*(3-1)", 6)>
    <InlineData("2,5*4", 10)>
    <InlineData("7\2+7 MOD 3", 4)>
    <InlineData("2^3-3!", 2)>
    <InlineData("SQR(16)+ABS(-3)", 7)>
    <InlineData("8-2-1", 5)>
    <InlineData("3>2", -1)>
    <InlineData("(1=1) AND~ (2<1)", 0)>
    <InlineData("""AB""=""AB""", -1)>
    Public Sub FormulasFollowTheOperatorsAndFunctions(formula As String, value As Double)
        ' The third argument compares to nine decimal places. The cases show that a comma is the
        ' decimal separator (2,5*4 gives 10) and that subtraction runs left to right (8-2-1 gives
        ' 5, not 7). A true comparison gives -1 and a false one 0.
        Assert.Equal(value, modEvaluate.EVALUATE(formula), 9)
    End Sub

    <Fact>
    Public Sub ConstantsStandForTheirValue()
        Assert.Equal(2 * Math.PI, modEvaluate.EVALUATE("2*PI"), 9)
        Assert.Equal(2 * Math.E, modEvaluate.EVALUATE("2*e~"), 9)
    End Sub

    <Fact>
    Public Sub AnUnbalancedFormulaGivesZeroAndIsMarked()
        Dim formula As String = "(1+2"

        Assert.Equal(0, modEvaluate.EVALUATE(formula))
        ' The variable itself changes, so EVALUATE takes the formula by reference and marks an
        ' unbalanced one with a leading "%".
        Assert.Equal("%(1+2", formula)
    End Sub
End Class

Imports Charting

' The power operator (code 6) of the model formulas' postfix evaluator (CurveFitMath.EvaluateOperator).
Public Class CurveFitPowerTests
    <Fact>
    Public Sub NegativeBaseToTheMinusTwoIsTheReciprocalOfTheSquare()
        ' (-2) ^ -2 = 1 / 4.
        Dim stack() As Double = {-2.0, -2.0}
        Dim size As Integer = 2
        Dim errorFlag As Integer
        CurveFitMath.EvaluateOperator(6, size, stack, errorFlag)
        Assert.Equal(0, errorFlag)
        Assert.Equal(1, size)
        Assert.Equal(0.25, stack(0), 12)
    End Sub
End Class

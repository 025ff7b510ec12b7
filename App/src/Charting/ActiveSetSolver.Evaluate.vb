Namespace Charting
Partial Friend NotInheritable Class ActiveSetSolver

    ''' <summary>
    ''' Applies the operator at position EndIndex of OperatorChars to the top of ValueStack, whose
    ''' entries run from 1 to Level - 1: CurveFitMath.EvaluateOperator works on the same stack
    ''' (top at Level - 1, a binary operator leaves its result one lower and lowers Level).
    ''' Too few operands set the same message as CheckTrailingSentinels.
    ''' </summary>
    Private Sub Evaluate()
        Dim errorFlag As Integer
        CurveFitMath.EvaluateOperator(EndIndex, Level, ValueStack, errorFlag)
        If errorFlag = 1 Then Message = StringTable2.GetText(724141)
    End Sub

End Class
End Namespace

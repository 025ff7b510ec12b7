Namespace Charting
Partial Friend Module ConditionChecker

    ''' <summary>
    ''' Whether the filter statement reads a variable in columns Col0..Col1 (1-based), so that an
    ''' edit there can change which rows the filter selects. The statement's variables are the
    ''' records ValidateConditions collected in the first evaluation context.
    ''' </summary>
    Public Function ValidStatements(ByVal Col0 As Integer, ByVal Col1 As Integer) As Boolean
        With AppContext.ChartFormFactory.ActiveForm().Context.EvalContexts(0)
            For i As Integer = 1 To .varCount
                If .valueRecords(i).VarNo >= Col0 And .valueRecords(i).VarNo <= Col1 Then Return True
            Next i
        End With
        Return False
    End Function

End Module
End Namespace

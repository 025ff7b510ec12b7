Namespace Charting
Partial Friend NotInheritable Class ExpressionParser

    ''' <summary>
    ''' Sets the variables the formula writes (TargetVars(1..TargetCount)): the formula's
    ''' own column, FormulaColumn. Every form that writes rows reads its target from there.
    ''' </summary>
    Private Sub ClearExtracts()
        TargetCount = 1
        ReDim TargetVars(TargetCount)
        TargetVars(1).VarNo = FormulaColumn
    End Sub

    ''' <summary>
    ''' Adds a quoted text as one token: its delimiter and the three-digit number under which
    ''' SplitArgumentList keeps the text in KeyNames, e.g. the delimiter and 002 for the second.
    ''' </summary>
    Private Sub ReadQuotedText()
        TokenIndex = TokenIndex + 1
        Tokens(TokenIndex) = Mid(Formula, FormulaPos, 4)
        FormulaPos = FormulaPos + 4
    End Sub

    ''' <summary>
    ''' The forms that rebuild the whole column from every row: the prefix of the formula picks
    ''' the series or the block form and its variant (FormVariant). The longer prefixes are tried
    ''' first; any other text goes to the first series form, which reports it.
    ''' </summary>
    Private Sub ProcessAllRows()
        If InStr(Formula, StringTable2.GetText(520949)) = 1 Then
            FormVariant = 2 : ParseExtendedHeader()
        ElseIf InStr(Formula, StringTable2.GetText(520623)) = 1 Then
            FormVariant = 1 : ParseExtendedHeader()
        ElseIf InStr(Formula, StringTable2.GetText(521507)) = 1 Then
            FormVariant = 2 : ParseSeriesHeader()
        Else
            FormVariant = 1 : ParseSeriesHeader()
        End If
    End Sub

    ''' <summary>
    ''' Applies the operator or function token CurrentToken to the value stack ValueStack (next free
    ''' slot NextValueSlot), as FormulaHelpers.EvaluateFunction does for the filter statements.
    ''' </summary>
    Private Sub EvaluateFunction()
        FormulaHelpers.EvaluateFunction(FunctionPos, FunctionArg1, FunctionArg2, FunctionArg3, FunctionArg4, FunctionArgCount, TokenIndex, PostfixTokens, ValueStack, NextValueSlot, CurrentToken, _errorMessage, FunctionColumnValues, EvalFlag)
    End Sub

End Class
End Namespace

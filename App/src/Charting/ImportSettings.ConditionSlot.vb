Namespace Charting
Partial Module ImportSettings

    ''' <summary>
    ''' One operand of a filter text while it is read into a condition: its kind, how its (at most
    ''' two) parts are combined, and each part's comparison and value (slots 1 and 2).
    ''' </summary>
    Structure ConditionSlot
        Dim Kind As ConditionKind
        Dim Combine As CombineType
        Dim validRowsCount As Integer
        Dim Logics() As LogicRule
        Dim Values() As String
    End Structure

End Module
End Namespace

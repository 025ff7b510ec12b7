Namespace Charting
Partial Module StorageHelper

    ''' <summary>
    ''' Sorts the group values values(1..count) of the grouping variable varNo in the order of
    ''' that variable's kind (numbers ascending, text in text order, missing first).
    ''' </summary>
    Public Sub SortGroupValues(ByVal varNo As Integer, ByVal count As Integer, ByRef values() As Object)
        RankUtilities.SortValues(ExportHelpers.GetVarType(varNo), count, values)
    End Sub

End Module
End Namespace

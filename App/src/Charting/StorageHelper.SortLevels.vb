Namespace Charting
Partial Module StorageHelper

    ''' <summary>The text levels levels(1..count) of the grouping variable varNo in SortGroupValues' order.</summary>
    Public Sub SortLevels(ByVal varNo As Integer, ByVal count As Integer, ByRef levels() As String)
        Dim values(levels.GetUpperBound(0)) As Object
        For index As Integer = 1 To count
            values(index) = levels(index)
        Next index
        SortGroupValues(varNo, count, values)
        For index As Integer = 1 To count
            levels(index) = CStr(values(index))
        Next index
    End Sub

End Module
End Namespace

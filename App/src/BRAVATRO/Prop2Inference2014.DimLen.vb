Namespace BRAVATRO
Partial Public NotInheritable Class Prop2Inference2014

    ''' <summary>
    ''' The number of set (nonzero) flags of a report group: the lines the group's items take, added
    ''' to the line the group starts from.
    ''' </summary>
    Private Function DimLen(ByVal flags() As Integer) As Integer
        Dim count As Integer = 0
        For Each flag As Integer In flags
            If flag <> 0 Then count += 1
        Next
        Return count
    End Function

End Class
End Namespace

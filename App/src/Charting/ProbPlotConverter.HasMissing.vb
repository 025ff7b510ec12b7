Namespace Charting
Partial Module ProbPlotConverter
    ''' <summary>True when any of the values is the missing value -1.7E+308.</summary>
    Public Function HasMissing(ByVal ParamArray values() As Double) As Boolean
        For Each value As Double In values
            If value = -1.7E+308 Then Return True
        Next
        Return False
    End Function
End Module
End Namespace

Namespace Charting
Partial Module ChartHelpers
    ''' <summary>True when the option is one of the given choices.</summary>
    Public Function IsOptionSet(ByVal optionValue As Integer, ByVal ParamArray choices() As Integer) As Boolean
        Return Array.IndexOf(choices, optionValue) >= 0
    End Function
End Module
End Namespace

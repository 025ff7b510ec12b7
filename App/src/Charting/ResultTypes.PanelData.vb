Namespace Charting
Partial Module ResultTypes

    ''' <summary>
    ''' The statistics of one cell of a descriptive table: the (weighted) count and missing count,
    ''' and the statistics, each Nothing until it is computed.
    ''' </summary>
    Public Structure PanelCell
        Public N As Double
        Public NMissing As Double
        Public Sum As Object
        Public Mean As Object
        Public Median As Object
        Public StdDev As Object
        Public StdError As Object
        Public CV As Object
        Public GeoMeanCV As Object
        Public Min As Object
        Public Max As Object
        Public Range As Object
        Public IQR As Object
        Public Pctile10 As Object
        Public Pctile25 As Object
        Public Pctile75 As Object
        Public Pctile90 As Object
        Public Variance As Object
        Public MeanAD As Object
        Public MedianAD As Object
        Public Skewness As Object
        Public Kurtosis As Object
        Public LowerCI As Object
        Public UpperCI As Object
    End Structure

    ''' <summary>
    ''' One panel of a descriptive table: its rows, the break variable and the value that selects
    ''' them (BreakValue 0 takes every row), the groups left out unless IncludeAll, the statistics
    ''' asked for (IncludeStats by statistic code) and the cell they are computed into.
    ''' </summary>
    Partial Public Structure PanelData
        Public NumRows As Integer
        Public BreakIndex As Integer
        Public BreakValue As Double
        Public IncludeAll As Integer
        Public NumGroups As Integer
        Public Excluded() As Integer
        Public IncludeStats() As Integer
        Public Cell As PanelCell
    End Structure

End Module
End Namespace

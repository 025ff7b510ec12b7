Namespace Charting
Partial Module ChartStructures

    ''' <summary>
    ''' The point series of a scatter plot: series 0 holds each group's kept raw points, the others the
    ''' points of the lines drawn through them (regression, limits, spline, loess, residual and connecting
    ''' lines), numbered as the plot assigns them (SeriesIds keeps spare slots).
    ''' </summary>
    Public Structure SeriesTable
        Public NumSeries As Integer
        Public SeriesIds() As Integer
        Public Series() As SeriesGroups
    End Structure

    ''' <summary>One series: its groups 1 to NumGroups.</summary>
    Public Structure SeriesGroups
        Public NumGroups As Integer
        Public Groups() As SeriesPoints
    End Structure

    ''' <summary>
    ''' The points of one group of a series, 1 to validRowsCount: the row each came from, X (predictedSums),
    ''' Y and a second Y, the radius (Z) and label when the plot has them, frequency and weight, and the
    ''' range of indexes in use.
    ''' </summary>
    Public Structure SeriesPoints
        Public validRowsCount As Integer
        Public obsIndex() As Integer
        Public predictedSums() As Double
        Public YValues() As Double
        Public Y2Values() As Double
        Public ZValues() As Double
        Public Labels() As String
        Public Frequencies() As Double
        Public Weights() As Double
        Public LowIndex As Integer
        Public HighIndex As Integer
    End Structure

End Module
End Namespace

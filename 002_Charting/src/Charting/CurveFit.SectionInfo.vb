Namespace Charting
Partial Module CurveFit

    ''' <summary>
    ''' One sequence of a two-period crossover report: its name, label and group name, the
    ''' statistics of each period, of their total and of their difference, the cell statistics
    ''' (Stats, Items, Levels, Values), its counts, missing values and plot positions.
    ''' </summary>
    Public Structure SectionInfo
        Public Name As String
        Public Label As String
        Public GroupName As String
        Public Periods() As CFCellStatsType
        Public Total As CFCellStatsType
        Public Difference As CFCellStatsType
        Public Stats() As CFCellStatsType
        Public Items() As CFCellStatsType
        Public Levels() As CFCellStatsType
        Public Values() As CFCellStatsType
        Public Summary As CFSummaryType
        Public Miss As CFMissingType
        Public Plot() As CFPlotPosType
    End Structure

    ''' <summary>
    ''' Statistics of one column of a section: count of valid rows, mean, sum of squares and
    ''' cross products, standard deviation and standard error.
    ''' </summary>
    Public Structure CFCellStatsType
        Public Count As Double
        Public validRowsCount As Integer
        Public Mean As Double
        Public SumSquares As Double
        Public CrossProduct As Double
        Public CrossTermX As Double
        Public CrossTermY As Double
        Public SumSqX As Double
        Public SumSqY As Double
        Public SumXY As Double
        Public StdDev As Double
        Public StdError As Double
    End Structure

    ''' <summary>
    ''' Count and total of a section.
    ''' </summary>
    Public Structure CFSummaryType
        Public Count As Double
        Public Total As Double
    End Structure

    ''' <summary>
    ''' Missing values of a section.
    ''' </summary>
    Public Structure CFMissingType
        Public NumMiss As Double
    End Structure

    ''' <summary>
    ''' Position of a point of a section on the plot.
    ''' </summary>
    Public Structure CFPlotPosType
        Public Pos As Double
    End Structure

End Module
End Namespace

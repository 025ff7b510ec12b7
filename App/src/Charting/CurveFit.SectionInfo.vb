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
        ' The report steps name the periods' statistics Stats, Items, Levels and Values; the
        ' reading step (ReadData) fills them as Periods: one array.
        Public Property Stats As CFCellStatsType()
            Get
                Return Periods
            End Get
            Set(ByVal value As CFCellStatsType())
                Periods = value
            End Set
        End Property
        Public Property Items As CFCellStatsType()
            Get
                Return Periods
            End Get
            Set(ByVal value As CFCellStatsType())
                Periods = value
            End Set
        End Property
        Public Property Levels As CFCellStatsType()
            Get
                Return Periods
            End Get
            Set(ByVal value As CFCellStatsType())
                Periods = value
            End Set
        End Property
        Public Property Values As CFCellStatsType()
            Get
                Return Periods
            End Get
            Set(ByVal value As CFCellStatsType())
                Periods = value
            End Set
        End Property
        ' The footnotes give each sequence's size as Summary.Count (or Summary.Total) where the
        ' interval table's footnote writes Total.validRowsCount for the same field.
        Public ReadOnly Property Summary As CFSummaryType
            Get
                Return New CFSummaryType With {.Count = Total.validRowsCount, .Total = Total.validRowsCount}
            End Get
        End Property
        Public Miss As CFMissingType
        ' The period plot's point of each period is the sequence's mean in that period.
        Public ReadOnly Property Plot As CFPlotPosType()
            Get
                If Periods Is Nothing Then Return Nothing
                Dim points(UBound(Periods)) As CFPlotPosType
                For i As Integer = 0 To UBound(Periods)
                    points(i).Pos = Periods(i).Mean
                Next
                Return points
            End Get
        End Property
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
        ' The interval step reads the sums of squares of the two periods and their cross product
        ' as SumSqX, SumSqY and SumXY; AccumulateCrossProducts adds them up as CrossTermX,
        ' CrossTermY and CrossProduct.
        Public ReadOnly Property SumSqX As Double
            Get
                Return CrossTermX
            End Get
        End Property
        Public ReadOnly Property SumSqY As Double
            Get
                Return CrossTermY
            End Get
        End Property
        Public ReadOnly Property SumXY As Double
            Get
                Return CrossProduct
            End Get
        End Property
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

Namespace Charting
Partial Module ProbabilityCalculator

    ''' <summary>
    ''' The six result sections of the runs tests, indexed 1 to 6 in DescriptiveStats._items: runs
    ''' above and below the cut (exact, normal, normal with continuity correction), then runs up and
    ''' down (the same three). The report names them by their layout: Count is the exact section
    ''' with the group sizes, Mean and MeanWithInterval the two normal sections, StandardDeviation
    ''' the exact up-and-down section (25 values at most), StandardError and Median its two normal
    ''' sections.
    ''' </summary>
    Public Enum NodePhase
        PrimaryExact = 1
        PrimaryApproximate = 2
        PrimaryCorrected = 3
        SecondaryExact = 4
        SecondaryApproximate = 5
        SecondaryCorrected = 6
        Count = 1
        Mean = 2
        MeanWithInterval = 3
        StandardDeviation = 4
        StandardError = 5
        Median = 6
    End Enum

    ''' <summary>How the sequence is formed: one variable cut into two groups (Labelled), two
    ''' categories (Detailed) or several categories (Ratios).</summary>
    Public Enum ComputeMode
        Labelled = 1
        Detailed = 2
        Ratios = 3
    End Enum

    ''' <summary>The cut that splits the values into two groups.</summary>
    Public Enum StatisticKind
        Mean = 1
        Median = 2
        Mode = 3
        Custom = 4
    End Enum

    ''' <summary>
    ''' Where a tie goes (the first or second group, the group of the value before, or nowhere), and
    ''' the outcome a group of a trial design counts.
    ''' </summary>
    Public Enum Alignment
        First = 1
        Second = 2
        Previous = 3
        Ignore = 4
        EventOccurred = 5
        NoEvent = 6
        Success = 7
        NoImprovement = 8
    End Enum

    ''' <summary>
    ''' One runs-test section: the counts it is computed from (TotalCount values, GroupCount groups of
    ''' Counts, Runs runs against MeanRuns expected, MinRuns to MaxRuns possible), whether it is
    ''' selected and printed, and what the ProbabilityCalculator routines fill in (variance, standard
    ''' deviation, Z and the lower, upper, equal and two-sided probabilities).
    ''' </summary>
    Public Structure DistributionState
        Public Selected As Boolean
        Public Include As Boolean
        Public TotalCount As Double
        Public GroupCount As Integer
        Public Counts() As Double
        Public Runs As Double
        Public MeanRuns As Double
        Public MinRuns As Double
        Public MaxRuns As Double
        Public DegreesOfFreedom As Double
        Public Variance As Double
        Public StdDev As Double
        Public Z As Double
        Public ProbEqual As Double
        Public ProbLower As Double
        Public ProbUpper As Double
        Public ProbTwoSided As Double
    End Structure

    ''' <summary>
    ''' One column of the runs analysis and the parameters of its report: the values read (Runs,
    ''' TrueHalf of them), the cut and how ties are placed, the two-group sequence (ChooseCutBins,
    ''' Break) and the up-and-down sequence (Seq), the category sequence (Sequence, Counts, RowCount
    ''' values in CategoryCount categories) with its runs table, the primary and secondary results,
    ''' and the trial-design and table texts the other layouts print.
    ''' </summary>
    Public Structure ChartInput
        Public Mode As ComputeMode
        Public Horizon_Level As ComputeMode
        Public N As Integer
        ''' <summary>The rows to read (N): ApplyVariableFormat sets it under this name.</summary>
        Public Property SampleCount As Integer
            Get
                Return N
            End Get
            Set(ByVal value As Integer)
                N = value
            End Set
        End Property
        Public SampleSize As Integer
        Public TrueHalf As Integer
        Public SampleMean As Double
        Public ModeValue As Double
        Public CutOrMedian As Double
        Public Runs() As Double
        ' AnalyzeColumn cuts the values into two groups (NumVars of them, the CategoryCount Compute reads).
        Public Property NumVars As Integer
            Get
                Return CategoryCount
            End Get
            Set(ByVal value As Integer)
                CategoryCount = value
            End Set
        End Property
        ' The sizes of the two groups about the cut (Break), which Compute reads as Counts.
        Public Property Break As Double()
            Get
                Return Counts
            End Get
            Set(ByVal value As Double())
                Counts = value
            End Set
        End Property
        Public CutStyle As StatisticKind
        Public CutValue As Double
        Public CustomCut As Double
        Public Text As String
        Public CutEqualBin As Alignment
        Public CutTies As Integer
        Public CutSkipped As Integer
        ' The values placed about the cut (CutCount), the sequence length Compute reads as RowCount.
        Public Property CutCount As Integer
            Get
                Return RowCount
            End Get
            Set(ByVal value As Integer)
                RowCount = value
            End Set
        End Property
        ' The group of each placed value (ChooseCutBins), the sequence Compute reads as Sequence.
        Public Property ChooseCutBins As Integer()
            Get
                Return Sequence
            End Get
            Set(ByVal value As Integer())
                Sequence = value
            End Set
        End Property
        Public TiedRuns As Alignment
        Public RunTies As Integer
        Public RunSkipped As Integer
        Public Seq() As Integer
        Public Scale As Double
        Public Differences As Integer
        Public RunTotal As Integer
        Public RunStarts() As Integer
        Public RunGroups As Integer
        Public RunTable(,) As Integer
        Public RunCounts() As Integer
        Public RowCount As Integer
        Public CategoryCount As Integer
        Public Counts() As Double
        Public Sequence() As Integer
        Public RunCount As Integer
        Public RunLengths() As Integer
        Public RunCategories() As Integer
        Public LongestRun As Integer
        Public TableRows As Integer
        Public RunsTable(,) As Integer
        Public RunTotals() As Integer
        Public ExpectedRuns As Double
        Public MaxRuns As Double
        Public DegreesOfFreedom As Double
        Public SecondaryRowCount As Integer
        Public SecondaryRunCount As Integer
        Public SecondaryExpectedRuns As Double
        Public SecondaryMaxRuns As Double
        Public SecondaryDegreesOfFreedom As Double
        Public PairRowCount As Integer
        Public PairTable(,) As Double
        Public ColumnCount As Integer
        Public ColumnNames() As String
        Public RowNames() As String
        Public SecondaryRowNames() As String
        Public PrimaryTotal As Double
        Public PrimaryCount As Double
        Public PrimaryProb As Double
        Public SecondaryTotal As Double
        Public SecondaryCount As Double
        Public SecondaryProb As Double
        Public VarLabel As String
        Public ItemLabel As String
        Public ItemName As String
        Public Margin As Double
        Public GroupsPerSubject As Double
        Public SampleSizeText As String
        Public SampleSizeDetail As String
        Public ActiveAlignment As Alignment
        Public ReferenceAlignment As Alignment
        Public AllocationText As String
        Public GroupRatio As Double
        Public AllocationRatio As Double
        Public TotalSampleSize As Double
        Public GroupCount As Integer
        Public GroupNames() As String
        Public GroupSizes() As Double
        Public Power As Double
        Public NomDuTableau As String
        Public NbCouples As Integer
        Public ListeCouples() As String
        Public Ligne0000 As Double
        Public Ligne0001 As Double
        Public Ligne0002 As Double
        Public Ligne0003 As Double
        Public Ligne0004 As Double
        Public Ligne0005 As Double
        Public Ligne0006() As Double
        Public Ligne0007 As Object
        Public Ligne0008() As Object
        Public Ligne0009 As Double
        Public Ligne0010 As Double
        Public Ligne0011 As Object
        Public Ligne0012() As Double
        Public Ligne0014() As Object
    End Structure

End Module
End Namespace

Namespace Charting
Partial Module MetaStudy

    ''' <summary>
    ''' The 2 x 2 table of one study (cells A to D), its margins and rates, the continuity
    ''' Correction added to each cell, and its test Interval.
    ''' </summary>
    Public Structure CountTable
        Public CellA As Double
        Public CellB As Double
        Public CellC As Double
        Public CellD As Double
        Public Row1Total As Double
        Public Row2Total As Double
        Public Col1Total As Double
        Public Col2Total As Double
        Public Total As Double
        Public Rate1 As Double
        Public Rate2 As Double
        Public PooledRate As Double
        Public Correction As Double
        Public CriticalValue As Double
        Public Interval As EquivalenceTests.EquivTestType
    End Structure

    ''' <summary>
    ''' Size, mean and standard deviation of one group of a study.
    ''' </summary>
    Public Structure GroupSummary
        Public Total As Double
        Public Mean As Double
        Public SD As Double
    End Structure

    ''' <summary>
    ''' Two group summaries and the t interval of their difference.
    ''' </summary>
    Public Structure MeanComparison
        Public Group1 As GroupSummary
        Public Group2 As GroupSummary
        Public DF As Double
        Public Difference As Double
        Public SE As Double
        Public CriticalValue As Double
    End Structure

    ''' <summary>
    ''' An effect given directly as an estimate with its standard error.
    ''' </summary>
    Public Structure EffectEstimate
        Public Estimate As Double
        Public StdErr As Double
        Public Variance As Double
    End Structure

    ''' <summary>
    ''' Cochran's Q of a set of strata: Q on DF degrees of freedom over K strata, and its p-value.
    ''' </summary>
    Public Structure HeterogeneityResult
        Public Q As Double
        Public DF As Double
        Public PValue As Double
        Public K As Integer
    End Structure

    ''' <summary>
    ''' One row of a meta-analysis: a study read from the data (RowType 1) or a pooled row. Its
    ''' data are in Counts, MeanData or EffectData by the data type; tableCells and LogLimits hold
    ''' one interval per contrast, and the pooled rows add the heterogeneity and pooled tests.
    ''' </summary>
    Public Structure StudyRecord
        Public RowType As Integer
        Public Label As String
        Public Group As String
        Public GroupIndex As Integer
        Public Symbol As Integer
        Public SampleSize As Double
        Public obsIndex As Integer
        Public Counts As CountTable
        Public MeanData As MeanComparison
        Public EffectData As EffectEstimate
        Public tableCells() As EquivalenceTests.ConLimType
        Public LogLimits() As EquivalenceTests.ConLimType
        Public Heterogeneity() As HeterogeneityResult
        Public FixedTest() As HeterogeneityResult
        Public CombinedTest() As HeterogeneityResult
        Public WeightPercent() As Double
    End Structure

    ''' <summary>
    ''' One row of the forest plot: its interval (Low, Center, High) at Position, drawn with
    ''' Symbol in Group.
    ''' </summary>
    Public Structure StudyPoint
        Public Label As String
        Public Group As Integer
        Public Symbol As Integer
        Public Low As Double
        Public Center As Double
        Public High As Double
        Public Position As Double
        Public SampleSize As Double
    End Structure

    ''' <summary>
    ''' Settings of a meta-analysis: the data sheet and its variables, the data and model types,
    ''' the confidence level, the study count and the levels of the grouping variable.
    ''' </summary>
    Public Structure AnalysisSettings
        Public DataSheet As FarPoint.Win.Spread.SheetView
        Public Variables() As StatisticalTypes.FactorType
        Public DataType As Integer
        Public ModelType As Integer
        Public Alpha As Double
        Public CriticalZ As Double
        Public Correction As Double
        Public NumStudies As Integer
        Public NumRows As Integer
        Public NumContrasts As Integer
        Public GroupVarIndex As Integer
        Public LabelVarIndex As Integer
        Public GroupLevels() As String
        Public NumGroupLevels As Integer
        Public MaxSampleSize As Double
        Public SummarySize As Double
        Public ErrorMessage As String
    End Structure

End Module
End Namespace

Namespace Charting
Partial Module Context

    ''' <summary>
    ''' The settings and results of the two-correlation tests and power report (Props2corr2014):
    ''' the proportions entered, the sections asked for (the strata and weights), the sampling
    ''' method and its bounds, alpha and confidence with their texts, the formats of the columns,
    ''' and the estimates, intervals and tests of each section.
    ''' </summary>
    Partial Public Structure ColumnOptionsType
        Public Proportion1 As Double
        Public Proportion2 As Double
        Public Proportion3 As Double
        Public Proportion4 As Double
        Public Proportions As ColumnProportionsType
        Public FirstStratum As Integer
        Public SecondStratum As Integer
        Public ThirdStratum As Integer
        Public FourthStratum As Integer
        Public FifthStratum As Integer
        Public SixthStratum As Integer
        Public SeventhStratum As Integer
        Public EighthStratum As Integer
        Public FirstWeight As Integer
        Public SecondWeight As Integer
        Public ThirdWeight As Integer
        Public FourthWeight As Integer
        Public ExpectedCount As Integer
        Public SamplingMethodCode As Integer
        Public SamplingMethodCodeSecond As Integer
        Public PopulationSizeFirst As Double
        Public PopulationSizeSecond As Double
        Public LowerBoundFirst As Double
        Public LowerBoundSecond As Double
        Public LowerBoundThird As Double
        Public UpperBoundFirst As Double
        Public UpperBoundSecond As Double
        Public UpperBoundThird As Double
        Public Alpha2 As Double
        Public AdjustedAlpha As Double
        Public AbsoluteAlpha As Double
        Public ConfidenceLevel As Double
        Public CriticalValue As Double
        Public AlphaText As String
        Public AlphaLabel As String
        Public ConfidenceText As String
        Public AdjustedConfidenceText As String
        Public ConfidenceLabel As String
        Public StatisticLabel As String
        Public Suffix As String
        Public AlphaFormat As String
        Public PercentFormat As String
        Public NumberFormat As String
        Public ProportionFormat As String
        Public IntervalFormat As String
        Public ValueFormat As String
        Public EstimateFormat As String
        Public DifferenceFormat As String
        Public CIFormat As String
        Public StatisticFormat As String
        Public StatFormat As String
        Public ProbabilityFormat As String
        Public ProbFormat As String
        Public NullDifference As ColumnTestType
        Public FirstRate As ColumnTestType
        Public SecondRate As ColumnTestType
        Public ThirdRate As ColumnTestType
        Public FourthRate As ColumnTestType
        Public SecondSample As ColumnTestType
        Public ThirdSample As ColumnTestType
        Public FourthSample As ColumnTestType
        Public FifthSample As ColumnTestType
        Public SixthSample As ColumnTestType
        Public SeventhSample As ColumnTestType
        Public FirstNumber As ColumnEstimateType
        Public SecondNumber As ColumnEstimateType
        Public FirstProportion As ColumnEstimateType
        Public SecondProportion As ColumnEstimateType
        Public Difference As ColumnEstimateType
        Public Rho As ColumnEstimateType
        Public Z As ColumnEstimateType
        Public FirstInterval As ColumnEstimateType
        Public SecondInterval As ColumnEstimateType
        Public ThirdInterval As ColumnEstimateType
        Public FourthInterval As ColumnEstimateType
        Public DifferenceInterval As ColumnEstimateType
        Public RatioInterval As ColumnEstimateType
        Public FifthEstimate As ColumnEstimateType
        Public SixthEstimate As ColumnEstimateType
        Public FirstRange As ColumnRangeType
        Public SecondRange As ColumnRangeType
        Public FirstGroup As ColumnGroupType
        Public SecondGroup As ColumnGroupType
        Public FirstTest As ColumnStatisticType
        Public SecondTest As ColumnStatisticType
    End Structure

    ''' <summary>The four proportions of a 2 x 2 table.</summary>
    Public Structure ColumnProportionsType
        Public Proportion1 As Double
        Public Proportion2 As Double
        Public Proportion3 As Double
        Public Proportion4 As Double
    End Structure

    ''' <summary>An estimate with its lower and upper limits.</summary>
    Public Structure ColumnEstimateType
        Public Value As Double
        Public Lower As Double
        Public Upper As Double
    End Structure

    ''' <summary>
    ''' One test of a section: the value tested at alpha (AlphaLevel, Level), its statistic
    ''' (Statistic, TestStatistic, Ts), proportion, probabilities (PValue, Prob, ProbLevel) and the
    ''' decision text.
    ''' </summary>
    Public Structure ColumnTestType
        Public Value As Double
        Public AlphaLevel As Double
        Public Level As Double
        Public Proportion As Double
        Public Statistic As Double
        Public TestStatistic As Double
        Public Ts As Double
        Public PValue As Double
        Public Prob As Double
        Public ProbLevel As Double
        Public Decision As String
    End Structure

    ''' <summary>An equivalence range test: the bounds, alpha, the interval, the probability and the decision.</summary>
    Public Structure ColumnRangeType
        Public LowBound As Double
        Public UpBound As Double
        Public Alpha As Double
        Public CI As ColumnEstimateType
        Public PValue As Double
        Public Decision As String
    End Structure

    ''' <summary>A group's estimate and its tolerance (probability).</summary>
    Public Structure ColumnGroupType
        Public Estimate As Double
        Public Tolerance As Double
    End Structure

    ''' <summary>A test statistic and its probability.</summary>
    Public Structure ColumnStatisticType
        Public Statistic As Double
        Public Probability As Double
    End Structure

End Module
End Namespace

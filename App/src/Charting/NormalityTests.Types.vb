Namespace Charting
Partial Module NormalityTests

    ''' <summary>
    ''' The interval a rank-based limit is worked out for: the sample (validRowsCount, Mean,
    ''' StdDev), the kind of interval, the proportion and alpha, the ranks found (RankIndex, LowerRank,
    ''' UpperRank), the confidence they achieve and the limits. Mean and Dispersion also hold a
    ''' location and spread of one range of the summary.
    ''' </summary>
    Public Structure NormSpecType
        Dim validRowsCount As Double
        Dim Mean As Double
        Dim StdDev As Double
        Dim Dispersion As Double
        Dim IntervalType As Integer
        Dim Proportion As Double
        Dim Alpha As Double
        Dim RankIndex As Integer
        Dim LowerRank As Integer
        Dim UpperRank As Integer
        Dim AchievedConfidence As Double
        Dim PercentileEstimate As Double
        Dim LowerLimit As Double
        Dim UpperLimit As Double
    End Structure

    ''' <summary>
    ''' The descriptive summary of one variable with its limits and tests, the biweight settings
    ''' and estimates and the bootstrap of the biweight limits. -1.7E+308 marks a value not
    ''' computed. Ranges(0..6) hold the location and spread of the summary ranges.
    ''' </summary>
    Public Structure NormBoundType
        Dim Minimum As Double
        Dim Maximum As Double
        Dim Range As Double
        Dim Count As Double
        Dim Sum As Double
        Dim SumOfSquares As Double
        Dim Median As Double
        Dim Mode As Double
        Dim GeometricMean As Double
        Dim HarmonicMean As Double
        Dim TrimmedMean As Double
        Dim Skewness As Double
        Dim Kurtosis As Double
        Dim CoefficientOfVariation As Double
        Dim StandardError As Double
        Dim InterquartileRange As Double
        Dim LowerQuartile As Double
        Dim UpperQuartile As Double
        Dim MeanAbsoluteDeviation As Double
        Dim MedianDeviation As Double
        Dim Variance As Double
        Dim SampleStdDev As Double
        Dim MeanLower As Double
        Dim MeanUpper As Double
        Dim StdDevLower As Double
        Dim StdDevUpper As Double
        Dim MedianLower As Double
        Dim MedianUpper As Double
        Dim SkewnessTest As Double
        Dim KurtosisTest As Double
        Dim OmnibusTest As Double
        Dim ShapiroWilk As Double
        Dim AndersonDarling As Double
        Dim StartLocation As Double
        Dim KolmogorovSmirnov As Double
        Dim Mean As Double
        Dim SecondMoment As Double
        Dim ThirdMoment As Double
        Dim FourthMoment As Double
        Dim MissingCount As Double
        Dim SumOfWeights As Double
        Dim Percentile1 As Double
        Dim Percentile5 As Double
        Dim Percentile10 As Double
        Dim Percentile90 As Double
        Dim Percentile95 As Double
        Dim Percentile99 As Double
        Dim Dispersion As Double
        Dim LowerFence As Double
        Dim UpperFence As Double
        Dim LowerOuterFence As Double
        Dim UpperOuterFence As Double
        Dim Midrange As Double
        Dim Trimean As Double
        Dim ToleranceLower As Double
        Dim ToleranceUpper As Double
        Dim PredictionLower As Double
        Dim PredictionUpper As Double
        Dim VarianceLower As Double
        Dim VarianceUpper As Double
        Dim MeanTestValue As Double
        Dim MeanTestProbability As Double
        Dim MedianTestValue As Double
        Dim MedianTestProbability As Double
        Dim VarianceTestValue As Double
        Dim VarianceTestProbability As Double
        Dim SignTestValue As Double
        Dim SignTestProbability As Double
        Dim RankTestValue As Double
        Dim RankTestProbability As Double
        Dim BiweightLocation As Double
        Dim BiweightScale As Double
        Dim BiweightLower As Double
        Dim BiweightUpper As Double
        Dim BootstrapLowerLow As Double
        Dim BootstrapLowerHigh As Double
        Dim BootstrapUpperLow As Double
        Dim BootstrapUpperHigh As Double
        Dim LowerProbability As Double
        Dim UpperProbability As Double
        Dim Coverage As Double
        Dim PercentChange As Double
        Dim BootstrapAlpha As Double
        Dim ConvergenceLimit As Double
        Dim InitialLocation As Double
        Dim LocationTuning As Double
        Dim ScaleTuning As Double
        Dim MadDivisor As Double
        Dim DistinctCount As Integer
        Dim Iterations As Integer
        Dim MaxIterations As Integer
        Dim BootstrapSamples As Integer
        Dim RunBootstrap As Integer
        Dim TuningSpecified As Integer
        Dim IntervalSides As Integer
        Dim PercentileMethod As Integer
        Dim Ranges() As NormSpecType
    End Structure

    ''' <summary>
    ''' The working state of one biweight estimate: the sample, the tuning constants, the t
    ''' multipliers of the two bounds, the iteration limits, the start (the given location, or the
    ''' median when UseMedianStart is set) and the results.
    ''' </summary>
    Public Structure BiweightState
        Dim SampleSize As Double
        Dim validRowsCount As Double
        Dim LocationTuning As Double
        Dim ScaleTuning As Double
        Dim LowerMultiplier As Double
        Dim UpperMultiplier As Double
        Dim MaxIterations As Integer
        Dim ConvergenceLimit As Double
        Dim MadDivisor As Double
        Dim StartLocation As Double
        Dim UseMedianStart As Integer
        Dim BiweightLower As Double
        Dim BiweightUpper As Double
        Dim Iterations As Integer
        Dim PercentChange As Double
    End Structure

End Module
End Namespace

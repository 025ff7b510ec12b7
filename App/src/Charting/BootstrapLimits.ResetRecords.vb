Namespace Charting
Partial Module BootstrapLimits

    ''' <summary>
    ''' Clears a mean record before its values are summed into it: N and Mean (the running sum)
    ''' start at 0, and so does every statistic worked out from them later.
    ''' </summary>
    Public Sub ResetMean(ByRef stats As TestResultTypes.MeanType)
        stats = New TestResultTypes.MeanType
    End Sub

    ''' <summary>
    ''' Clears a two-means test record; Faccept 1 marks the variance test as not run until
    ''' ComputeTwoSampleTest sets 2 or 3.
    ''' </summary>
    Public Sub InitTwoMeans(ByRef result As TestResultTypes.Ttest2TwoMeansType)
        result = New TestResultTypes.Ttest2TwoMeansType
        result.Faccept = 1
    End Sub

    ''' <summary>
    ''' Starts a variance-test record as "not run": Faccept 1 and the ratio and probability at the
    ''' missing marker -1.7E+308, which is what an early exit of the test leaves. Alpha, a
    ''' setting, is kept.
    ''' </summary>
    Public Sub InitializeEqualVariance(ByRef result As TestResultTypes.EqualVarianceType)
        result.Faccept = 1
        result.FRatio = -1.7E+308
        result.FProb = -1.7E+308
    End Sub

    ''' <summary>
    ''' Clears a Mann-Whitney / Kolmogorov-Smirnov record for two groups: the per-group arrays
    ''' (1-based, two groups) are allocated empty, group 1 is taken as the first group and every
    ''' statistic starts at 0. Diff0, the hypothesized difference, is kept.
    ''' </summary>
    Public Sub InitializeMannWhitney(ByRef result As TestResultTypes.MannWhitneytype)
        Dim diff0 As Double = result.Diff0
        result = New TestResultTypes.MannWhitneytype
        result.Diff0 = diff0
        result.G1 = 1
        result.G2 = 2
        ReDim result.N(2)
        ReDim result.VarName(2)
        ReDim result.U(2)
        ReDim result.Wnmean(2)
        ReDim result.SumRanks(2)
    End Sub

End Module
End Namespace

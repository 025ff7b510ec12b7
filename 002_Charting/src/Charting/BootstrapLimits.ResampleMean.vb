Namespace Charting
Partial Module BootstrapLimits

    ''' <summary>
    ''' One bootstrap draw of a one-sample mean: the mean of the observations sample(1..count) picks
    ''' from state.Observations1 goes into slot state.Bootstrap.j of Diff.X, as ComputeGroupMeans does
    ''' for two samples.
    ''' </summary>
    Public Sub ResampleMean(ByRef count As Integer, ByRef sample() As Integer, ByRef state As Network.PairedStatistic)
        Dim j1 As Integer
        Dim total As Double = 0
        For j1 = 1 To count
            total = total + state.Observations1(sample(j1))
        Next j1
        state.Bootstrap.T2B.Diff.X(state.Bootstrap.j) = total / count
    End Sub

End Module
End Namespace

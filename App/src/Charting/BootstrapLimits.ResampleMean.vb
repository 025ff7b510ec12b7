Namespace Charting
Partial Module BootstrapLimits

    ''' <summary>
    ''' One bootstrap resample of a single group: the mean of Observations1 at the drawn indexes
    ''' sample(1..count) goes to slot state.Bootstrap.j of T2B.Diff.X, as ComputeGroupMeans does for
    ''' two groups.
    ''' </summary>
    Public Sub ResampleMean(ByRef count As Integer, ByRef sample() As Integer, ByRef state As Network.PairedStatistic)
        Dim total As Double = 0
        For j1 As Integer = 1 To count
            total = total + state.Observations1(sample(j1))
        Next j1
        state.Bootstrap.T2B.Diff.X(state.Bootstrap.j) = total / count
    End Sub

End Module
End Namespace

Namespace Charting
Partial Module Network

    Partial Public Structure BootType
        ''' <summary>The random seed the resampling starts from (as RandomSource.SetSeed reports it).</summary>
        Public Seed As Integer
        ''' <summary>Whether the Monte Carlo simulation runs, and its number of iterations.</summary>
        Public MCActive As Integer
        Public MCIters As Integer
    End Structure

End Module
End Namespace

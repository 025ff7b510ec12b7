Namespace Charting
Partial Module AgreementStatistics
    ''' <summary>
    ''' The cell weights of a weighted kappa.
    ''' </summary>
    Public Enum Weighting
        Unweighted = 0
        Linear = 1
        Quadratic = 2
    End Enum
End Module
End Namespace

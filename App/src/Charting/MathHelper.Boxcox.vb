Namespace Charting
Partial Module MathHelper
    ''' <summary>
    ''' The third time scale of the probability plots (ProbType / ShowErrorBars 2, after the linear
    ''' and the natural-log ones): the base-10 log of a positive time, the scale of the base-10
    ''' lognormal family (SurvivalFunctions.Density case 1, the 10^ moments of
    ''' ComputeDistributionMoments). Zero or less gives the missing marker.
    ''' </summary>
    Public Function Boxcox(ByVal x As Double) As Double
        Return Log10(x)
    End Function
End Module
End Namespace

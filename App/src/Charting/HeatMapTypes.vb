Namespace Charting
Module HeatMapTypes

    ''' <summary>
    ''' The colour scale of a heat map: NumSteps classes whose break points X(0..NumSteps) are
    ''' equal steps (Scaling 0) or quantiles (Scaling 1) of the data from X0 (smallest) to X100
    ''' (largest), and the legend's range LMin to LMax.
    ''' </summary>
    Public Structure HeatMapPlotType
        Public NumSteps As Integer
        Public Scaling As Integer
        Public X0 As Double
        Public X100 As Double
        Public X() As Double
        Public LMin As Double
        Public LMax As Double
    End Structure

End Module
End Namespace

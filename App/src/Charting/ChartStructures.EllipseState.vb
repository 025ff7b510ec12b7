Namespace Charting
Partial Module ChartStructures
    ''' <summary>Sums, moments and plot range of the confidence ellipse of a scatter plot (ChartHelpers.BuildEllipseCurve).</summary>
    Public Structure EllipseState
        Public Count As Integer
        Public NumPoints As Integer
        Public Alpha As Double
        Public MeanX As Double
        Public MeanY As Double
        Public SumSqX As Double
        Public SumSqY As Double
        Public SumXY As Double
        Public VarX As Double
        Public VarY As Double
        Public CovXY As Double
        Public Determinant As Double
        Public FValue As Double
        Public EllipseXMin As Double
        Public EllipseXMax As Double
        Public PlotXMin As Double
        Public PlotXMax As Double
        Public PlotYMin As Double
        Public PlotYMax As Double
    End Structure
End Module
End Namespace

Namespace Charting
Partial Module RulerReport2
    ''' <summary>
    ''' Settings of a loess curve: N data points, the smoothing fraction Frac and the Q nearest points it gives,
    ''' the degree P of the local fit, the robustness iterations, the X at which the curve is evaluated and the
    ''' X range and number of points of the drawn curve.
    ''' </summary>
    Public Structure LoessType
        Public N As Integer
        Public Frac As Double
        Public Q As Integer
        Public P As Integer
        Public NumIters As Integer
        Public X As Double
        Public XMin As Double
        Public XMax As Double
        Public NumIntervals As Integer
    End Structure
End Module
End Namespace

Option Strict Off
Option Explicit On

Namespace Charting
Partial Module LinearPredictor

    ''' <summary>
    ''' Autocorrelations of the residuals x(1..n) at lags 1..lagCount, taken about zero like
    ''' LevinsonDurbinRecursion: variance = Σ x² / n and correlations(k) = (Σ x(t) x(t - k) / n) /
    ''' variance. status is 1 (and nothing is computed) when n is not above lagCount or the
    ''' variance is not positive, else 0. workSize is not used.
    ''' </summary>
    Private Sub ResidualAutocorrelations(ByVal n As Integer, ByVal lagCount As Integer, ByVal workSize As Integer, ByVal x() As Double, ByRef variance As Double, ByRef correlations() As Double, ByRef status As Integer)
        status = 0
        If n <= lagCount Then status = 1 : Return
        Dim sum As Double = 0
        For t As Integer = 1 To n
            sum += x(t) * x(t)
        Next
        If sum <= 0 Then status = 1 : Return
        variance = sum / n
        If correlations Is Nothing OrElse correlations.Length <= lagCount Then ReDim Preserve correlations(lagCount)
        For k As Integer = 1 To lagCount
            Dim c As Double = 0
            For t As Integer = k + 1 To n
                c += x(t) * x(t - k)
            Next
            correlations(k) = c / sum
        Next
    End Sub

End Module
End Namespace

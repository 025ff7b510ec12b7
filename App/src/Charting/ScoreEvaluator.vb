Option Strict Off
Option Explicit On

Namespace Charting
    ''' <summary>Score-method computations for two proportions and their helpers.</summary>
    Partial Module ScoreEvaluator

        ''' <summary>
        ''' Real roots of a x² + b x + c = 0, smaller first. A slot with no root holds -1.7E+308:
        ''' both with no real root, the second when a = 0 leaves one linear root.
        ''' </summary>
        Public Sub SolveQuadratic(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByRef root1 As Double, ByRef root2 As Double)
            root1 = -1.7E+308
            root2 = -1.7E+308
            If a = 0 Then
                If b <> 0 Then root1 = -c / b
                Return
            End If
            Dim disc As Double = b * b - 4 * a * c
            If disc < 0 Then Return
            ' The root of larger size comes without cancellation; the other from the product c / a.
            Dim q As Double = -0.5 * (b + If(b < 0, -1.0, 1.0) * Math.Sqrt(disc))
            Dim x1 As Double = q / a
            Dim x2 As Double = If(q <> 0, c / q, x1)
            root1 = Math.Min(x1, x2)
            root2 = Math.Max(x1, x2)
        End Sub

    End Module
End Namespace

Option Strict Off
Option Explicit On

Namespace Charting
    Partial Module MathKernels

        ''' <summary>
        ''' The exact (Clopper-Pearson) limits of the proportion x / n into limits, p the
        ''' proportion: kind 0 two-sided at alpha, another kind one-sided at alpha on each side.
        ''' </summary>
        Public Sub Get_Exact_CI(ByVal kind As Integer, ByVal x As Double, ByVal n As Double, ByVal alpha As Double, ByRef p As Double, ByRef limits As EquivalenceTests.ConLimType)
            Dim z As Double = Math.Abs(MathHelper2.InverseNormal(If(kind = 0, alpha / 2, alpha)))
            ScoreEvaluator.ComputeProportionLimits(2, x, n, 0, z, limits)
            p = If(n > 0, x / n, -1.7E+308)
        End Sub

    End Module
End Namespace

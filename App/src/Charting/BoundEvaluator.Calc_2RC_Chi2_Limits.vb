Option Strict Off
Option Explicit On

Namespace Charting
    Partial Module BoundEvaluator

        ''' <summary>
        ''' The odds-ratio limits of the table a, b (row 1), c, d (row 2) where the
        ''' continuity-corrected chi-square meets the two-sided level alpha: the iterative limits of
        ''' ReportWriter3.ComputeOddsRatioLimits.
        ''' </summary>
        Public Sub Calc_2RC_Chi2_Limits(ByVal alpha As Double, ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double, ByRef lower As Double, ByRef upper As Double)
            Dim z As Double = Math.Abs(MathHelper2.InverseNormal(alpha / 2))
            Dim woolf, iterative, uncorrected As EquivalenceTests.ConLimType
            ReportWriter3.ComputeOddsRatioLimits(a, b, c, d, z, woolf, iterative, uncorrected)
            lower = iterative.Lower
            upper = iterative.Upper
        End Sub

    End Module
End Namespace

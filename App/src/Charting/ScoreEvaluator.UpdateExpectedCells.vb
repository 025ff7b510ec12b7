Option Strict Off
Option Explicit On

Namespace Charting
    Partial Module ScoreEvaluator

        ''' <summary>
        ''' The expected cells of a 2 x 2 table with the margins RowTotal1, ColumnTotal1 and
        ''' GrandTotal at the odds ratio OddsRatio (psi): ExpectedA is the root in range of
        ''' (psi - 1) A² - LinearTerm A + psi RowTotal1 ColumnTotal1 = 0, LinearTerm =
        ''' GrandTotal + (psi - 1)(RowTotal1 + ColumnTotal1), SqrtDiscriminant the root of its
        ''' discriminant; the other cells follow from the margins. Psi 1 gives the independence
        ''' cells: margins 15, 14 of 27 give ExpectedA 7.78.
        ''' </summary>
        Public Sub UpdateExpectedCells(ByRef state As AnalysisTypes.IterationState)
            ExpectedFirstCell(state.RowTotal1, state.ColumnTotal1, state.GrandTotal, state.OddsRatio, state.LinearTerm, state.SqrtDiscriminant, state.ExpectedA)
            state.ExpectedB = state.RowTotal1 - state.ExpectedA
            state.ExpectedC = state.ColumnTotal1 - state.ExpectedA
            state.ExpectedD = state.GrandTotal - state.RowTotal1 - state.ColumnTotal1 + state.ExpectedA
        End Sub

        ''' <summary>The first expected cell at odds ratio psi, with the quadratic's linear term and the root of its discriminant.</summary>
        Friend Sub ExpectedFirstCell(ByVal row1 As Double, ByVal column1 As Double, ByVal total As Double, ByVal psi As Double, ByRef linearTerm As Double, ByRef sqrtDiscriminant As Double, ByRef cellA As Double)
            linearTerm = total + (psi - 1) * (row1 + column1)
            sqrtDiscriminant = Math.Sqrt(Math.Max(linearTerm * linearTerm - 4 * (psi - 1) * psi * row1 * column1, 0))
            If psi = 1 Then
                cellA = If(total > 0, row1 * column1 / total, 0.0)
            Else
                cellA = (linearTerm - sqrtDiscriminant) / (2 * (psi - 1))
            End If
        End Sub

    End Module
End Namespace

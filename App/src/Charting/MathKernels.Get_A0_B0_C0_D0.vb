Option Strict Off
Option Explicit On

Namespace Charting
    Partial Module MathKernels

        ''' <summary>
        ''' The expected cells A0, B0, C0, D0 of a 2 x 2 table with the margins Row1Total,
        ''' Col1Total and GrandTotal at the odds ratio F, with the quadratic's linear term Coef and
        ''' the root of its discriminant Root (as ScoreEvaluator.UpdateExpectedCells).
        ''' </summary>
        Public Sub Get_A0_B0_C0_D0(ByRef state As AnalysisTypes.IterationState)
            ScoreEvaluator.ExpectedFirstCell(state.Row1Total, state.Col1Total, state.GrandTotal, state.F, state.Coef, state.Root, state.A0)
            state.B0 = state.Row1Total - state.A0
            state.C0 = state.Col1Total - state.A0
            state.D0 = state.GrandTotal - state.Row1Total - state.Col1Total + state.A0
        End Sub

    End Module
End Namespace

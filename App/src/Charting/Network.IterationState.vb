Namespace Charting
Partial Module Network

    ''' <summary>
    ''' The working values of the iterative odds-ratio limits (ReportWriter3.ComputeOddsRatioLimits
    ''' of four cells): the row and column totals (Total1, Total2, Col1, Col2, Total), the odds
    ''' ratio tried (Var0), the expected cells Wert0 (first), Wert1 (rest of row 1), Wert2 (rest of
    ''' column 1) and Wert, the quadratic's root of the discriminant Wert21 and linear term Wert22
    ''' (ScoreEvaluator.ComputeExpectedCells fills these), and the Newton step's terms.
    ''' </summary>
    Public Structure IterationState
        Public Total1 As Double
        Public Total2 As Double
        Public Col1 As Double
        Public Col2 As Double
        Public Total As Double
        Public Var0 As Double
        Public Wert As Double
        Public Wert0 As Double
        Public Wert1 As Double
        Public Wert2 As Double
        Public Wert21 As Double
        Public Wert22 As Double
        Public Wert23 As Double
        Public W_d_Var As Double
        Public W_d_W As Double
        Public W_d_g As Double
        Public Zielwert21 As Double
    End Structure

End Module
End Namespace

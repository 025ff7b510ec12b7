Namespace Charting
Partial Module AnalysisTypes

    ''' <summary>
    ''' The working values of the iterative (Cornfield) odds-ratio limits of a 2 x 2 table: the
    ''' margins, the odds ratio tried, the expected cells under it with the terms of the quadratic
    ''' they solve, and the Newton step's terms. The odds-ratio limits of ReportWriter3 name them
    ''' RowTotal1 .. Derivative (ScoreEvaluator.UpdateExpectedCells fills them); the paired
    ''' estimates name them Row1Total .. CF1 (MathKernels.Get_A0_B0_C0_D0 fills them).
    ''' </summary>
    Public Structure IterationState
        Public RowTotal1 As Double
        Public RowTotal2 As Double
        Public ColumnTotal1 As Double
        Public ColumnTotal2 As Double
        Public GrandTotal As Double
        Public OddsRatio As Double
        Public ExpectedA As Double
        Public ExpectedB As Double
        Public ExpectedC As Double
        Public ExpectedD As Double
        Public LinearTerm As Double
        Public SqrtDiscriminant As Double
        Public SumInverse As Double
        Public Residual As Double
        Public Factor As Double
        Public InverseSquareSum As Double
        Public Derivative As Double

        Public Row1Total As Double
        Public Row2Total As Double
        Public Col1Total As Double
        Public Col2Total As Double
        Public F As Double
        Public A0 As Double
        Public B0 As Double
        Public C0 As Double
        Public D0 As Double
        Public Coef As Double
        Public Root As Double
        Public SumInv As Double
        Public DF As Double
        Public VAR0 As Double
        Public XE0 As Double
        Public CF1 As Double
    End Structure

End Module
End Namespace

Namespace Charting
Partial Module AnalysisRoutines

    ''' <summary>
    ''' Copies the rows x cols product into target (reallocated to that size) and gives its size
    ''' back in nRows and nCols, so that the next Kronecker step starts from it.
    ''' </summary>
    Sub CopyProduct(ByVal rows As Integer, ByVal cols As Integer, ByRef product(,) As Double, ByRef nRows As Integer, ByRef nCols As Integer, ByRef target(,) As Double)
        ReDim target(rows, cols)
        Call MatrixPrinter.CopyMatrix(rows, cols, product, target)
        nRows = rows
        nCols = cols
    End Sub

End Module
End Namespace

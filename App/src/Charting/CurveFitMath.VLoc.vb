Namespace Charting
Partial Module CurveFitMath

    ''' <summary>
    ''' Position of element (row, column) of a symmetric cross-product matrix kept as its packed
    ''' lower triangle (see PlotCalculations.GetPackedIndex): (1,1) is 1, (2,1) 2, (2,2) 3 ...
    ''' </summary>
    Public Function VLoc(ByVal row As Integer, ByVal column As Integer) As Integer
        Dim index As Integer
        PlotCalculations.GetPackedIndex(row, column, index)
        Return index
    End Function

End Module
End Namespace

Namespace Charting
Partial Module PlotCalculations

    ''' <summary>
    ''' Position of element (row, column) of a symmetric matrix stored as its packed lower
    ''' triangle, row by row from 1: (1,1) is 1, (2,1) 2, (2,2) 3, (3,1) 4 ... The two indices may
    ''' come in either order. n terms take n(n-1)/2 + n slots.
    ''' </summary>
    Public Sub GetPackedIndex(ByVal row As Integer, ByVal column As Integer, ByRef index As Integer)
        If row < column Then
            index = column * (column - 1) \ 2 + row
        Else
            index = row * (row - 1) \ 2 + column
        End If
    End Sub

End Module
End Namespace

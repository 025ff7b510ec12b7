Option Strict Off
Option Explicit On

Namespace Charting
Partial Module MatrixPrinter

    ''' <summary>
    ''' The stored position (i, j) of element (row, col) of a symmetric matrix kept in its upper
    ''' triangle: i is the smaller and j the larger of the two indexes.
    ''' </summary>
    Public Sub EqualSS(ByVal row As Integer, ByVal col As Integer, ByRef i As Integer, ByRef j As Integer)
        If row <= col Then
            i = row
            j = col
        Else
            i = col
            j = row
        End If
    End Sub

End Module
End Namespace

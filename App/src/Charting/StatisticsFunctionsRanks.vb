Option Strict Off
Option Explicit On

Namespace Charting
Partial Module StatisticsFunctions

    ''' <summary>
    ''' The number of entries among w(1..n), a running total of weights, that lie below target;
    ''' plus one it is the index of the entry whose weight holds position target.
    ''' </summary>
    Public Function Rank(ByVal n As Integer, ByVal w() As Double, ByVal target As Double) As Integer
        Dim count As Integer = 0
        For k As Integer = 1 To n
            If w(k) < target Then count += 1 Else Exit For
        Next
        Return count
    End Function

    ''' <summary>
    ''' With counts a running total of counts, the index before the entry of first..last whose
    ''' count holds item number position (counted from first): first - 1 plus the number of
    ''' entries whose total, less counts(first - 1), lies below position.
    ''' </summary>
    Public Function FindCountIndex(ByVal first As Integer, ByVal last As Integer, ByVal counts() As Integer, ByVal position As Integer) As Integer
        Dim start As Integer = counts(first - 1)
        Dim k As Integer = first
        While k <= last AndAlso counts(k) - start < position
            k += 1
        End While
        Return k - 1
    End Function

End Module
End Namespace

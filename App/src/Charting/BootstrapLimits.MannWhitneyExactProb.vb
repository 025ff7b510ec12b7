Namespace Charting
Partial Module BootstrapLimits

    ''' <summary>
    ''' Exact tail probability of the Mann-Whitney U of the first group (n1 values, rank sum
    ''' rankSum, U = rankSum - n1(n1+1)/2) when all C(n1+n2, n1) rankings are equally likely and
    ''' there are no ties. The smaller tail is summed: P(U &lt;= u) when u is at most the
    ''' ceiling of n1·n2/2, otherwise P(U &gt; u); either way 1 minus the other branch's value is
    ''' P(U &lt;= u) read back by the caller. n1 = n2 = 2, rank sum 3 (u = 0) gives 1/6.
    ''' </summary>
    Public Function MannWhitneyExactProb(ByVal n1 As Integer, ByVal n2 As Integer, ByVal rankSum As Double) As Double
        Dim u As Integer = CInt(rankSum - CDbl(n1) * CDbl(n1 + 1) / 2)
        Dim maxU As Integer = n1 * n2
        Dim i, j, k As Integer
        ' previous(i, k) after pass j: the number of orderings of j first-group and i second-group
        ' values whose U is k. A first-group value placed above all i second-group values adds i.
        Dim previous(n2, maxU) As Double
        For i = 0 To n2
            previous(i, 0) = 1
        Next i
        For j = 1 To n1
            Dim current(n2, maxU) As Double
            current(0, 0) = 1
            For i = 1 To n2
                For k = 0 To j * i
                    ' The largest value belongs to the first group (adds i to U) or the second.
                    current(i, k) = current(i - 1, k)
                    If k >= i Then current(i, k) += previous(i, k - i)
                Next k
            Next i
            previous = current
        Next j
        Dim total As Double = 0
        For k = 0 To maxU
            total += previous(n2, k)
        Next k
        Dim tail As Double = 0
        Dim midPoint As Integer = CInt(Math.Ceiling(maxU / 2.0))
        If u <= midPoint Then
            For k = 0 To Math.Min(u, maxU)
                tail += previous(n2, k)
            Next k
        Else
            For k = u + 1 To maxU
                tail += previous(n2, k)
            Next k
        End If
        Return tail / total
    End Function

End Module
End Namespace

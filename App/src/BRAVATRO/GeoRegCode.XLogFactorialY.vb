Namespace BRAVATRO
Partial Public NotInheritable Class GeoRegCode

    ''' <summary>
    ''' Log of Gamma(y + m) / Gamma(m), the sum of Log(k + m) for k = 0 to y - 1 (0 when y is 0): the
    ''' part of the negative binomial log likelihood that depends on the count y and m = 1/alpha.
    ''' For y = 2 and m = 2 it is Log(2) + Log(3) = Log(6).
    ''' </summary>
    Private Function XLogFactorialY(ByVal y As Double, ByVal m As Double) As Double
        Dim total As Double = 0.0
        For k As Integer = 0 To CInt(y) - 1
            total += Math.Log(k + m)
        Next k
        Return total
    End Function

End Class
End Namespace

Namespace Charting
Partial Module RobustStatistics

    ''' <summary>
    ''' The whole part of value, toward zero, after moving it eps away from zero so that a value
    ''' that should be whole but came out just below it (16.9999999) is not cut to the number
    ''' below: 16.99 gives 16, -2.5 gives -2.
    ''' </summary>
    Public Function TruncateValue(ByVal value As Double, ByVal eps As Double) As Double
        Return Math.Truncate(value + Math.Sign(value) * eps)
    End Function

End Module
End Namespace

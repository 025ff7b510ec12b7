Namespace Charting
Partial Module MathHelper2

    ''' <summary>
    ''' The von Mises distribution function with mean direction mu and concentration kappa (kind 0,
    ''' the one kind): the probability from mu - pi up to x, x first taken into [mu - pi, mu + pi).
    ''' The density exp(kappa cos(t - mu)) is integrated by Simpson's rule and divided by its
    ''' integral over the whole circle.
    ''' </summary>
    Public Function CIRC_CDF(ByVal kind As Integer, ByVal x As Double, ByVal mu As Double, ByVal kappa As Double) As Double
        Const Steps As Integer = 2000
        Dim lower As Double = mu - Math.PI
        Dim upper As Double = x - 2 * Math.PI * Math.Floor((x - lower) / (2 * Math.PI))
        Dim total As Double = VonMisesMass(lower, lower + 2 * Math.PI, mu, kappa, Steps)
        Return Math.Max(0, Math.Min(1, VonMisesMass(lower, upper, mu, kappa, Steps) / total))
    End Function

    ' Simpson's rule for exp(kappa (cos(t - mu) - 1)) from a to b over steps (even) intervals.
    Private Function VonMisesMass(ByVal a As Double, ByVal b As Double, ByVal mu As Double, ByVal kappa As Double, ByVal steps As Integer) As Double
        Dim h As Double = (b - a) / steps
        Dim sum As Double = 0
        For k As Integer = 0 To steps
            Dim weight As Double = If(k = 0 Or k = steps, 1, If(k Mod 2 = 1, 4, 2))
            sum += weight * Math.Exp(kappa * (Math.Cos(a + k * h - mu) - 1))
        Next k
        Return sum * h / 3
    End Function

    ''' <summary>
    ''' Upper tail P(U² &gt; u) of Watson's goodness-of-fit statistic for a von Mises sample of
    ''' concentration kappa, taken as its limiting series (ProbW2).
    ''' </summary>
    Public Function ProbK(ByVal u As Double, ByVal kappa As Double) As Double
        Return ProbW2(u)
    End Function

End Module
End Namespace

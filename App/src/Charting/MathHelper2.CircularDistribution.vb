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
    ''' Upper tail P(U² &gt; u) of Watson's goodness-of-fit statistic for a von Mises sample whose mean
    ''' direction and concentration kappa were estimated (maximum likelihood), in the large-sample limit:
    ''' U² tends to a sum of weighted chi-squares (1 df) whose weights are the eigenvalues of Watson's
    ''' kernel 1/12 - |s - t|/2 + (s - t)²/2 less the two estimation terms g(s)g(t)/I for mu and kappa
    ''' (g the derivative of the distribution function at its s-quantile, less its mean; I the Fisher
    ''' information). The kernel is taken on a grid of Points probabilities and the tail by Imhof's
    ''' integral. As kappa goes to 0 the first pair of weights of the known-parameter case drops out:
    ''' P = sum over j &gt;= 2 of 2 (-1)^j (j² - 1) exp(-2 j² pi² u), about 0.1136 at u = 0.05.
    ''' </summary>
    Public Function ProbK(ByVal u As Double, ByVal kappa As Double) As Double
        Const Steps As Integer = 20000
        Const Points As Integer = 120
        If u <= 0 Then Return 1
        kappa = Math.Max(kappa, 0.000001)
        Dim i, j As Integer
        Dim h As Double = 2 * Math.PI / Steps
        Dim x(Steps), f(Steps), cdf(Steps), dk(Steps) As Double
        Dim meanCos, meanSin2 As Double
        For i = 0 To Steps
            x(i) = -Math.PI + i * h
            f(i) = Math.Exp(kappa * (Math.Cos(x(i)) - 1))
        Next i
        ' The density normalised by the trapezoid rule; its mean of cos is A(kappa).
        Dim total As Double = 0
        For i = 1 To Steps
            total += (f(i - 1) + f(i)) * h / 2
        Next i
        For i = 0 To Steps
            f(i) /= total
        Next i
        For i = 1 To Steps
            meanCos += (f(i - 1) * Math.Cos(x(i - 1)) + f(i) * Math.Cos(x(i))) * h / 2
            meanSin2 += (f(i - 1) * Math.Sin(x(i - 1)) ^ 2 + f(i) * Math.Sin(x(i)) ^ 2) * h / 2
        Next i
        Dim infoMu As Double = kappa * kappa * meanSin2
        Dim infoKappa As Double = 1 - meanSin2 - meanCos * meanCos
        ' dF/dkappa at x: the integral of f (cos - A) up to x; dF/dmu is -f(x).
        For i = 1 To Steps
            cdf(i) = cdf(i - 1) + (f(i - 1) + f(i)) * h / 2
            dk(i) = dk(i - 1) + (f(i - 1) * (Math.Cos(x(i - 1)) - meanCos) + f(i) * (Math.Cos(x(i)) - meanCos)) * h / 2
        Next i
        Dim gMu(Points), gKappa(Points), t(Points) As Double
        Dim meanMu, meanKappa As Double
        i = 1
        For j = 1 To Points
            t(j) = (j - 0.5) / Points
            Do While i < Steps AndAlso cdf(i) < t(j)
                i += 1
            Loop
            Dim w As Double = If(cdf(i) > cdf(i - 1), (t(j) - cdf(i - 1)) / (cdf(i) - cdf(i - 1)), 0)
            gMu(j) = -(f(i - 1) + w * (f(i) - f(i - 1)))
            gKappa(j) = dk(i - 1) + w * (dk(i) - dk(i - 1))
            meanMu += gMu(j) / Points
            meanKappa += gKappa(j) / Points
        Next j
        Dim kernel(Points, Points) As Double
        For i = 1 To Points
            For j = 1 To Points
                Dim d As Double = t(i) - t(j)
                kernel(i, j) = (1.0# / 12 - Math.Abs(d) / 2 + d * d / 2 _
                    - (gMu(i) - meanMu) * (gMu(j) - meanMu) / infoMu _
                    - (gKappa(i) - meanKappa) * (gKappa(j) - meanKappa) / infoKappa) / Points
            Next j
        Next i
        Dim weights() As Double = Nothing
        Dim vectors(,) As Double = Nothing
        MatrixPrinter.EigenDecompose(Points, 1, kernel, weights, vectors)
        Return Math.Max(0, Math.Min(1, ImhofTail(u, weights)))
    End Function

    ' Imhof's integral for P(sum of weights(k) chi-square(1) &gt; u), over the positive weights.
    Private Function ImhofTail(ByVal u As Double, ByVal weights() As Double) As Double
        Const Steps As Integer = 20000
        Dim top As Double = 0
        For k As Integer = 1 To weights.GetUpperBound(0)
            If weights(k) > top Then top = weights(k)
        Next k
        ' The integrand falls as v^(-1 - r/2) with r weights; it is cut where the largest weight's
        ' factor alone is below 1E-10.
        Dim upper As Double = 200 / (top * Math.Min(1, u / top))
        Dim h As Double = upper / Steps
        Dim sum As Double = 0
        For i As Integer = 0 To Steps
            Dim v As Double = If(i = 0, h * 0.000001, i * h)
            Dim theta As Double = -u * v / 2
            Dim logRho As Double = 0
            For k As Integer = 1 To weights.GetUpperBound(0)
                If weights(k) > 0 Then
                    theta += Math.Atan(weights(k) * v) / 2
                    logRho += Math.Log(1 + weights(k) * weights(k) * v * v) / 4
                End If
            Next k
            Dim weight As Double = If(i = 0 Or i = Steps, 1, If(i Mod 2 = 1, 4, 2))
            sum += weight * Math.Sin(theta) / (v * Math.Exp(logRho))
        Next i
        Return 0.5 + sum * h / 3 / Math.PI
    End Function

End Module
End Namespace

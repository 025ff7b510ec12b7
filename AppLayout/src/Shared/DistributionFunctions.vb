''' <summary>
''' Normal and Student t distribution functions used by the power calculations: lower-tail
''' probabilities, quantiles and the noncentral t (Lenth's algorithm AS 243).
''' </summary>
Public Module DistributionFunctions

    Private Const Eps As Double = 0.000000000000001

    ''' <summary>P(Z &lt;= z) for the standard normal distribution.</summary>
    Public Function NormalCdf(ByVal z As Double) As Double
        ' Phi(z) = erfc(-z / Sqrt(2)) / 2, and erfc(u) = Q(1/2, u^2) for u &gt;= 0.
        Dim u As Double = z / Math.Sqrt(2.0#)
        If u >= 0 Then
            Return 1.0# - 0.5 * GammaQ(0.5, u * u)
        Else
            Return 0.5 * GammaQ(0.5, u * u)
        End If
    End Function

    ''' <summary>The z with NormalCdf(z) = p, for 0 &lt; p &lt; 1.</summary>
    Public Function NormalInverse(ByVal p As Double) As Double
        If p <= 0 Then Return Double.NegativeInfinity
        If p >= 1 Then Return Double.PositiveInfinity
        ' Rational start (Abramowitz and Stegun 26.2.23), then Newton steps on the exact CDF.
        Dim q As Double = Math.Min(p, 1.0# - p)
        Dim t As Double = Math.Sqrt(-2.0# * Math.Log(q))
        Dim z As Double = t - (2.515517 + 0.802853 * t + 0.010328 * t * t) / (1.0# + 1.432788 * t + 0.189269 * t * t + 0.001308 * t * t * t)
        If p < 0.5 Then z = -z
        For i As Integer = 1 To 6
            Dim dens As Double = Math.Exp(-0.5 * z * z) / Math.Sqrt(2.0# * Math.PI)
            If dens <= 0 Then Exit For
            Dim dz As Double = (NormalCdf(z) - p) / dens
            z -= dz
            If Math.Abs(dz) < 0.000000000001 * (1.0# + Math.Abs(z)) Then Exit For
        Next
        Return z
    End Function

    ''' <summary>P(T &lt;= t) for Student's t with df degrees of freedom (df need not be whole).</summary>
    Public Function CumulativeT(ByVal t As Double, ByVal df As Double) As Double
        If Double.IsPositiveInfinity(t) Then Return 1.0#
        If Double.IsNegativeInfinity(t) Then Return 0.0#
        Dim tail As Double = 0.5 * RegularizedBeta(df / (df + t * t), df / 2.0#, 0.5)
        If t > 0 Then Return 1.0# - tail
        Return tail
    End Function

    ''' <summary>The t with CumulativeT(t, df) = p.</summary>
    Public Function InverseT(ByVal p As Double, ByVal df As Double) As Double
        If p <= 0 Then Return Double.NegativeInfinity
        If p >= 1 Then Return Double.PositiveInfinity
        If p = 0.5 Then Return 0.0#
        ' Bracket the root, then Newton steps kept inside the bracket (bisection otherwise).
        Dim lo As Double = -1.0#, hi As Double = 1.0#
        While CumulativeT(lo, df) > p
            lo *= 2.0#
        End While
        While CumulativeT(hi, df) < p
            hi *= 2.0#
        End While
        Dim t As Double = NormalInverse(p)
        If t <= lo Or t >= hi Then t = (lo + hi) / 2.0#
        For i As Integer = 1 To 200
            Dim f As Double = CumulativeT(t, df) - p
            If f > 0 Then hi = t Else lo = t
            Dim dens As Double = TDensity(t, df)
            Dim nt As Double
            If dens > 0 Then nt = t - f / dens Else nt = (lo + hi) / 2.0#
            If nt <= lo Or nt >= hi Then nt = (lo + hi) / 2.0#
            If Math.Abs(nt - t) < 0.000000000001 * (1.0# + Math.Abs(t)) Then Return nt
            t = nt
        Next
        Return t
    End Function

    ''' <summary>
    ''' P(T' &lt;= t) for the noncentral t with df degrees of freedom and noncentrality delta
    ''' (Lenth 1989, algorithm AS 243).
    ''' </summary>
    Public Function NoncentralTCdf(ByVal t As Double, ByVal df As Double, ByVal delta As Double) As Double
        If df <= 0 Then Return Double.NaN
        Dim negdel As Boolean = False
        Dim tt As Double = t, del As Double = delta
        If t < 0 Then
            negdel = True
            tt = -t
            del = -delta
        End If
        Dim tnc As Double = 0.0#
        Dim x As Double = tt * tt / (tt * tt + df)
        If x > 0 Then
            Dim lambda As Double = del * del
            Dim p As Double = 0.5 * Math.Exp(-0.5 * lambda)
            Dim q As Double = Math.Sqrt(2.0# / Math.PI) * p * del
            Dim s As Double = 0.5 - p
            Dim a As Double = 0.5
            Dim b As Double = 0.5 * df
            Dim rxb As Double = Math.Pow(1.0# - x, b)
            Dim albeta As Double = 0.5 * Math.Log(Math.PI) + LogGamma(b) - LogGamma(a + b)
            Dim xodd As Double = RegularizedBeta(x, a, b)
            Dim godd As Double = 2.0# * rxb * Math.Exp(a * Math.Log(x) - albeta)
            Dim xeven As Double = 1.0# - rxb
            Dim geven As Double = b * x * rxb
            tnc = p * xodd + q * xeven
            Dim en As Double = 1.0#
            Do
                a += 1.0#
                xodd -= godd
                xeven -= geven
                godd *= x * (a + b - 1.0#) / a
                geven *= x * (a + b - 0.5) / (a + 0.5)
                p *= lambda / (2.0# * en)
                q *= lambda / (2.0# * en + 1.0#)
                s -= p
                en += 1.0#
                tnc += p * xodd + q * xeven
            Loop While 2.0# * s * (xodd - godd) > 0.000000000001 And en <= 1000
        End If
        tnc += NormalCdf(-del)
        If negdel Then tnc = 1.0# - tnc
        Return Math.Min(1.0#, Math.Max(0.0#, tnc))
    End Function

    Private Function TDensity(ByVal t As Double, ByVal df As Double) As Double
        Return Math.Exp(LogGamma((df + 1.0#) / 2.0#) - LogGamma(df / 2.0#) - 0.5 * Math.Log(df * Math.PI) - (df + 1.0#) / 2.0# * Math.Log(1.0# + t * t / df))
    End Function

    ''' <summary>Log of the gamma function (Lanczos approximation, g = 7).</summary>
    Friend Function LogGamma(ByVal x As Double) As Double
        Static coef() As Double = {0.99999999999980993, 676.5203681218851, -1259.1392167224028, 771.32342877765313, -176.61502916214059, 12.507343278686905, -0.13857109526572012, 0.0000099843695780195716, 0.00000015056327351493116}
        If x < 0.5 Then
            Return Math.Log(Math.PI / Math.Abs(Math.Sin(Math.PI * x))) - LogGamma(1.0# - x)
        End If
        x -= 1.0#
        Dim sum As Double = coef(0)
        For i As Integer = 1 To 8
            sum += coef(i) / (x + i)
        Next
        Dim tg As Double = x + 7.5
        Return 0.5 * Math.Log(2.0# * Math.PI) + (x + 0.5) * Math.Log(tg) - tg + Math.Log(sum)
    End Function

    ''' <summary>The regularized incomplete beta function I_x(a, b).</summary>
    Friend Function RegularizedBeta(ByVal x As Double, ByVal a As Double, ByVal b As Double) As Double
        If x <= 0 Then Return 0.0#
        If x >= 1 Then Return 1.0#
        Dim front As Double = Math.Exp(LogGamma(a + b) - LogGamma(a) - LogGamma(b) + a * Math.Log(x) + b * Math.Log(1.0# - x))
        If x < (a + 1.0#) / (a + b + 2.0#) Then
            Return front * BetaFraction(x, a, b) / a
        End If
        Return 1.0# - front * BetaFraction(1.0# - x, b, a) / b
    End Function

    ' Continued fraction for the incomplete beta (modified Lentz).
    Private Function BetaFraction(ByVal x As Double, ByVal a As Double, ByVal b As Double) As Double
        Const Tiny As Double = 1.0E-300
        Dim qab As Double = a + b, qap As Double = a + 1.0#, qam As Double = a - 1.0#
        Dim c As Double = 1.0#
        Dim d As Double = 1.0# - qab * x / qap
        If Math.Abs(d) < Tiny Then d = Tiny
        d = 1.0# / d
        Dim h As Double = d
        For m As Integer = 1 To 1000
            Dim m2 As Integer = 2 * m
            Dim aa As Double = m * (b - m) * x / ((qam + m2) * (a + m2))
            d = 1.0# + aa * d
            If Math.Abs(d) < Tiny Then d = Tiny
            c = 1.0# + aa / c
            If Math.Abs(c) < Tiny Then c = Tiny
            d = 1.0# / d
            h *= d * c
            aa = -(a + m) * (qab + m) * x / ((a + m2) * (qap + m2))
            d = 1.0# + aa * d
            If Math.Abs(d) < Tiny Then d = Tiny
            c = 1.0# + aa / c
            If Math.Abs(c) < Tiny Then c = Tiny
            d = 1.0# / d
            Dim del As Double = d * c
            h *= del
            If Math.Abs(del - 1.0#) < Eps Then Exit For
        Next
        Return h
    End Function

    ' The regularized upper incomplete gamma Q(a, x): series below a + 1, continued fraction above.
    Private Function GammaQ(ByVal a As Double, ByVal x As Double) As Double
        If x <= 0 Then Return 1.0#
        Dim lead As Double = -x + a * Math.Log(x) - LogGamma(a)
        If x < a + 1.0# Then
            Dim ap As Double = a, sum As Double = 1.0# / a, del As Double = sum
            For n As Integer = 1 To 1000
                ap += 1.0#
                del *= x / ap
                sum += del
                If Math.Abs(del) < Math.Abs(sum) * Eps Then Exit For
            Next
            Return 1.0# - sum * Math.Exp(lead)
        End If
        Const Tiny As Double = 1.0E-300
        Dim bb As Double = x + 1.0# - a
        Dim c As Double = 1.0# / Tiny
        Dim d As Double = 1.0# / bb
        Dim h As Double = d
        For i As Integer = 1 To 1000
            Dim an As Double = -i * (i - a)
            bb += 2.0#
            d = an * d + bb
            If Math.Abs(d) < Tiny Then d = Tiny
            c = bb + an / c
            If Math.Abs(c) < Tiny Then c = Tiny
            d = 1.0# / d
            Dim del As Double = d * c
            h *= del
            If Math.Abs(del - 1.0#) < Eps Then Exit For
        Next
        Return Math.Exp(lead) * h
    End Function

End Module

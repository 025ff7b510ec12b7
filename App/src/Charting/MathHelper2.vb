Option Strict Off
Option Explicit On

Namespace Charting
    ''' <summary>
    ''' Probability distributions used by the analyses: normal, t, chi-square, F, beta, gamma,
    ''' noncentral t, the life-data distributions and a few exact test distributions. Cumulative
    ''' functions give the lower tail P(X &lt;= x); inverse functions take a lower-tail probability.
    ''' </summary>
    Module MathHelper2

        Private Const Eps As Double = 0.000000000000001
        Private Const TinyValue As Double = 1.0E-300

#Region "Gamma and beta functions"

        ''' <summary>ln Γ(x) for x &gt; 0 (Lanczos approximation, g = 7).</summary>
        Public Function LogGamma(ByVal x As Double) As Double
            Static coef() As Double = {0.99999999999980993, 676.5203681218851, -1259.1392167224028, _
                771.32342877765313, -176.61502916214059, 12.507343278686905, _
                -0.13857109526572012, 0.0000099843695780195716, 0.00000015056327351493116}
            If x < 0.5 Then
                ' Reflection: Γ(x)Γ(1-x) = π / sin(πx)
                Return Math.Log(Math.PI / Math.Abs(Math.Sin(Math.PI * x))) - LogGamma(1.0 - x)
            End If
            x -= 1.0
            Dim a As Double = coef(0)
            Dim t As Double = x + 7.5
            For i As Integer = 1 To 8
                a += coef(i) / (x + i)
            Next
            Return 0.5 * Math.Log(2 * Math.PI) + (x + 0.5) * Math.Log(t) - t + Math.Log(a)
        End Function

        ''' <summary>Γ(x).</summary>
        Public Function GammaFunction(ByVal x As Double) As Double
            If x <= 0 AndAlso x = Math.Floor(x) Then Return -1.7E+308
            Dim g As Double = Math.Exp(LogGamma(x))
            If x < 0 AndAlso (CLng(Math.Floor(x)) Mod 2) <> 0 Then g = -g
            Return g
        End Function

        ''' <summary>Trigamma ψ'(x), the second derivative of ln Γ(x).</summary>
        Public Function Trigamma(ByVal x As Double) As Double
            Dim result As Double = 0
            If x <= 0 AndAlso x = Math.Floor(x) Then Return -1.7E+308
            While x < 6
                result += 1.0 / (x * x)
                x += 1.0
            End While
            Dim y As Double = 1.0 / (x * x)
            result += 1.0 / x + y / 2.0 + y / x * (1.0 / 6.0 - y * (1.0 / 30.0 - y * (1.0 / 42.0 - y / 30.0)))
            Return result
        End Function

        ''' <summary>Regularized lower incomplete gamma P(a, x).</summary>
        Private Function GammaP(ByVal a As Double, ByVal x As Double) As Double
            If x <= 0 Then Return 0
            If x < a + 1 Then
                Return GammaSeries(a, x)
            Else
                Return 1.0 - GammaContinued(a, x)
            End If
        End Function

        ''' <summary>Regularized upper incomplete gamma Q(a, x) = 1 - P(a, x).</summary>
        Private Function GammaQ(ByVal a As Double, ByVal x As Double) As Double
            If x <= 0 Then Return 1
            If x < a + 1 Then
                Return 1.0 - GammaSeries(a, x)
            Else
                Return GammaContinued(a, x)
            End If
        End Function

        Private Function GammaSeries(ByVal a As Double, ByVal x As Double) As Double
            Dim ap As Double = a
            Dim del As Double = 1.0 / a
            Dim sum As Double = del
            For n As Integer = 1 To 10000
                ap += 1
                del *= x / ap
                sum += del
                If Math.Abs(del) < Math.Abs(sum) * Eps Then Exit For
            Next
            Return sum * Math.Exp(-x + a * Math.Log(x) - LogGamma(a))
        End Function

        Private Function GammaContinued(ByVal a As Double, ByVal x As Double) As Double
            Dim b As Double = x + 1 - a
            Dim c As Double = 1.0 / TinyValue
            Dim d As Double = 1.0 / b
            Dim h As Double = d
            For i As Integer = 1 To 10000
                Dim an As Double = -i * (i - a)
                b += 2
                d = an * d + b
                If Math.Abs(d) < TinyValue Then d = TinyValue
                c = b + an / c
                If Math.Abs(c) < TinyValue Then c = TinyValue
                d = 1.0 / d
                Dim del As Double = d * c
                h *= del
                If Math.Abs(del - 1) < Eps Then Exit For
            Next
            Return Math.Exp(-x + a * Math.Log(x) - LogGamma(a)) * h
        End Function

        ''' <summary>Regularized incomplete beta I_x(a, b).</summary>
        Public Function IncompleteBeta(ByVal x As Double, ByVal a As Double, ByVal b As Double) As Double
            If x <= 0 Then Return 0
            If x >= 1 Then Return 1
            Dim bt As Double = Math.Exp(LogGamma(a + b) - LogGamma(a) - LogGamma(b) + a * Math.Log(x) + b * Math.Log(1 - x))
            If x < (a + 1) / (a + b + 2) Then
                Return bt * BetaContinued(x, a, b) / a
            Else
                Return 1.0 - bt * BetaContinued(1 - x, b, a) / b
            End If
        End Function

        Private Function BetaContinued(ByVal x As Double, ByVal a As Double, ByVal b As Double) As Double
            Dim qab As Double = a + b
            Dim qap As Double = a + 1
            Dim qam As Double = a - 1
            Dim c As Double = 1
            Dim d As Double = 1 - qab * x / qap
            If Math.Abs(d) < TinyValue Then d = TinyValue
            d = 1 / d
            Dim h As Double = d
            For m As Integer = 1 To 10000
                Dim m2 As Integer = 2 * m
                Dim aa As Double = m * (b - m) * x / ((qam + m2) * (a + m2))
                d = 1 + aa * d
                If Math.Abs(d) < TinyValue Then d = TinyValue
                c = 1 + aa / c
                If Math.Abs(c) < TinyValue Then c = TinyValue
                d = 1 / d
                h *= d * c
                aa = -(a + m) * (qab + m) * x / ((a + m2) * (qap + m2))
                d = 1 + aa * d
                If Math.Abs(d) < TinyValue Then d = TinyValue
                c = 1 + aa / c
                If Math.Abs(c) < TinyValue Then c = TinyValue
                d = 1 / d
                Dim del As Double = d * c
                h *= del
                If Math.Abs(del - 1) < Eps Then Exit For
            Next
            Return h
        End Function

        ''' <summary>The x with I_x(a, b) = p.</summary>
        Public Function InverseIncompleteBeta(ByVal p As Double, ByVal a As Double, ByVal b As Double) As Double
            If p <= 0 Then Return 0
            If p >= 1 Then Return 1
            Dim lo As Double = 0, hi As Double = 1
            Dim x As Double = a / (a + b)
            For i As Integer = 1 To 300
                Dim f As Double = IncompleteBeta(x, a, b) - p
                If Math.Abs(f) < 0.000000000000001 Then Exit For
                If f < 0 Then lo = x Else hi = x
                ' Newton step on the beta density, kept inside the bracket
                Dim dens As Double = Math.Exp((a - 1) * Math.Log(x) + (b - 1) * Math.Log(1 - x) + LogGamma(a + b) - LogGamma(a) - LogGamma(b))
                Dim xn As Double = x - f / dens
                If Double.IsNaN(xn) OrElse xn <= lo OrElse xn >= hi Then xn = (lo + hi) / 2
                If Math.Abs(xn - x) < 0.0000000000000001 Then x = xn : Exit For
                x = xn
            Next
            Return x
        End Function

        ''' <summary>Finds x in [lo, hi] with cdf(x) = p for a nondecreasing cdf (bisection).</summary>
        Private Function InvertCdf(ByVal cdf As Func(Of Double, Double), ByVal p As Double, ByVal lo As Double, ByVal hi As Double) As Double
            For i As Integer = 1 To 400
                Dim mid As Double = (lo + hi) / 2
                If mid = lo OrElse mid = hi Then Exit For
                If cdf(mid) < p Then lo = mid Else hi = mid
            Next
            Return (lo + hi) / 2
        End Function

#End Region

#Region "Normal distribution"

        ''' <summary>
        ''' The one-sided p-value of a z found where a confidence limit meets the test's bound:
        ''' the upper tail 1 - Φ(z) (z 1.645 gives 0.05).
        ''' </summary>
        Public Function CNpValue_Auto(ByVal z As Double) As Double
            Return NormalCdf(-z)
        End Function

        ''' <summary>Standard normal lower tail Φ(z).</summary>
        Public Function NormalCdf(ByVal z As Double) As Double
            If z = -1.7E+308 Then Return 0
            Dim h As Double = z * z / 2
            If z < 0 Then
                Return 0.5 * GammaQ(0.5, h)
            Else
                Return 0.5 + 0.5 * GammaP(0.5, h)
            End If
        End Function

        ''' <summary>Standard normal lower tail Φ(z) (same as NormalCdf).</summary>
        Public Function NormalProbability(ByVal z As Double) As Double
            Return NormalCdf(z)
        End Function

        ''' <summary>Standard normal lower tail Φ(z) (same as NormalCdf).</summary>
        Public Function NormalProb(ByVal z As Double) As Double
            Return NormalCdf(z)
        End Function

        ''' <summary>Standard normal lower tail Φ(z) (same as NormalCdf).</summary>
        Public Function zprob(ByVal z As Double) As Double
            Return NormalCdf(z)
        End Function

        ''' <summary>Standard normal lower tail Φ(z) (same as NormalCdf).</summary>
        Public Function Normal(ByVal z As Double) As Double
            Return NormalCdf(z)
        End Function

        ''' <summary>Standard normal density φ(z).</summary>
        Public Function NormalDensity(ByVal z As Double) As Double
            Return Math.Exp(-z * z / 2) / Math.Sqrt(2 * Math.PI)
        End Function

        ''' <summary>The standard normal quantile z with Φ(z) = p (Acklam's start, one Halley step).</summary>
        Public Function InverseNormal(ByVal p As Double) As Double
            If p <= 0 Then Return -1.0E+300
            If p >= 1 Then Return 1.0E+300
            Static a() As Double = {-39.696830286653757, 220.9460984245205, -275.92851044696869, 138.357751867269, -30.66479806614716, 2.5066282774592392}
            Static b() As Double = {-54.476098798224058, 161.58583685804089, -155.69897985988661, 66.80131188771972, -13.280681552885721}
            Static c() As Double = {-0.0077848940024302926, -0.32239645804113648, -2.4007582771618381, -2.5497325393437338, 4.3746641414649678, 2.9381639826987831}
            Static d() As Double = {0.0077846957090414622, 0.32246712907003983, 2.445134137142996, 3.7544086619074162}
            Dim q, r, x As Double
            If p < 0.02425 Then
                q = Math.Sqrt(-2 * Math.Log(p))
                x = (((((c(0) * q + c(1)) * q + c(2)) * q + c(3)) * q + c(4)) * q + c(5)) / ((((d(0) * q + d(1)) * q + d(2)) * q + d(3)) * q + 1)
            ElseIf p <= 1 - 0.02425 Then
                q = p - 0.5
                r = q * q
                x = (((((a(0) * r + a(1)) * r + a(2)) * r + a(3)) * r + a(4)) * r + a(5)) * q / (((((b(0) * r + b(1)) * r + b(2)) * r + b(3)) * r + b(4)) * r + 1)
            Else
                q = Math.Sqrt(-2 * Math.Log(1 - p))
                x = -(((((c(0) * q + c(1)) * q + c(2)) * q + c(3)) * q + c(4)) * q + c(5)) / ((((d(0) * q + d(1)) * q + d(2)) * q + d(3)) * q + 1)
            End If
            ' Halley refinement
            Dim e As Double = NormalCdf(x) - p
            Dim u As Double = e * Math.Sqrt(2 * Math.PI) * Math.Exp(x * x / 2)
            x = x - u / (1 + x * u / 2)
            Return x
        End Function

        ''' <summary>Normal quantile (same as InverseNormal); callers take Math.Abs for a critical value.</summary>
        Public Function NormalQuantile(ByVal p As Double) As Double
            Return InverseNormal(p)
        End Function

        ''' <summary>Normal quantile (same as InverseNormal).</summary>
        Public Function Normal_Inverse(ByVal p As Double) As Double
            Return InverseNormal(p)
        End Function

#End Region

#Region "t, chi-square and F"

        ''' <summary>Student t lower tail P(T &lt;= t) with df degrees of freedom.</summary>
        Public Function TCdf(ByVal t As Double, ByVal df As Double) As Double
            If df <= 0 Then Return 0
            Dim tail As Double = 0.5 * IncompleteBeta(df / (df + t * t), df / 2, 0.5)
            If t > 0 Then Return 1 - tail Else Return tail
        End Function

        ''' <summary>Student t lower tail (same as TCdf).</summary>
        Public Function tprob(ByVal t As Double, ByVal df As Double) As Double
            Return TCdf(t, df)
        End Function

        ''' <summary>Student t lower tail (same as TCdf).</summary>
        Public Function ProbT(ByVal t As Double, ByVal df As Double) As Double
            Return TCdf(t, df)
        End Function

        ''' <summary>Student t lower tail (same as TCdf).</summary>
        Public Function TDist(ByVal t As Double, ByVal df As Double) As Double
            Return TCdf(t, df)
        End Function

        ''' <summary>Student t lower tail (same as TCdf).</summary>
        Public Function TDistribution(ByVal t As Double, ByVal df As Double) As Double
            Return TCdf(t, df)
        End Function

        ''' <summary>Student t lower tail (same as TCdf).</summary>
        Public Function TDistributionProbability(ByVal t As Double, ByVal df As Double) As Double
            Return TCdf(t, df)
        End Function

        ''' <summary>The t quantile with P(T &lt;= t) = p.</summary>
        Public Function InverseT(ByVal p As Double, ByVal df As Double) As Double
            If p <= 0 Then Return -1.0E+300
            If p >= 1 Then Return 1.0E+300
            If p = 0.5 Then Return 0
            Dim tail As Double = Math.Min(p, 1 - p)
            Dim x As Double = InverseIncompleteBeta(2 * tail, df / 2, 0.5)
            Dim t As Double = Math.Sqrt(df * (1 - x) / x)
            If p < 0.5 Then Return -t Else Return t
        End Function

        ''' <summary>t quantile (same as InverseT).</summary>
        Public Function tinv(ByVal p As Double, ByVal df As Double) As Double
            Return InverseT(p, df)
        End Function

        ''' <summary>t quantile (same as InverseT).</summary>
        Public Function TInverse(ByVal p As Double, ByVal df As Double) As Double
            Return InverseT(p, df)
        End Function

        ''' <summary>t quantile (same as InverseT); callers take Math.Abs for a critical value.</summary>
        Public Function TCrit(ByVal p As Double, ByVal df As Double) As Double
            Return InverseT(p, df)
        End Function

        ''' <summary>t quantile (same as InverseT).</summary>
        Public Function TQuantile(ByVal p As Double, ByVal df As Double) As Double
            Return InverseT(p, df)
        End Function

        ''' <summary>Chi-square lower tail P(X &lt;= x) with df degrees of freedom.</summary>
        Public Function Evaluate(ByVal x As Double, ByVal df As Double) As Double
            If x <= 0 OrElse df <= 0 Then Return 0
            Return GammaP(df / 2, x / 2)
        End Function

        ''' <summary>Chi-square lower tail (same as Evaluate).</summary>
        Public Function ChiSquareCdf(ByVal x As Double, ByVal df As Double) As Double
            Return Evaluate(x, df)
        End Function

        ''' <summary>The chi-square quantile with P(X &lt;= x) = p.</summary>
        Public Function InverseChiSquare(ByVal p As Double, ByVal df As Double) As Double
            If p <= 0 OrElse df <= 0 Then Return 0
            Dim hi As Double = Math.Max(1, df)
            While Evaluate(hi, df) < p AndAlso hi < 1.0E+300
                hi *= 2
            End While
            Return InvertCdf(Function(v) Evaluate(v, df), p, 0, hi)
        End Function

        ''' <summary>F lower tail P(F &lt;= f) with df1 and df2 degrees of freedom.</summary>
        Public Function FProb(ByVal f As Double, ByVal df1 As Double, ByVal df2 As Double) As Double
            If f <= 0 OrElse df1 <= 0 OrElse df2 <= 0 Then Return 0
            Return IncompleteBeta(df1 * f / (df1 * f + df2), df1 / 2, df2 / 2)
        End Function

        ''' <summary>F lower tail (same as FProb).</summary>
        Public Function FProbability(ByVal f As Double, ByVal df1 As Double, ByVal df2 As Double) As Double
            Return FProb(f, df1, df2)
        End Function

        ''' <summary>F lower tail (same as FProb).</summary>
        Public Function FDist(ByVal f As Double, ByVal df1 As Double, ByVal df2 As Double) As Double
            Return FProb(f, df1, df2)
        End Function

        ''' <summary>F lower tail (same as FProb).</summary>
        Public Function FCumulative(ByVal f As Double, ByVal df1 As Double, ByVal df2 As Double) As Double
            Return FProb(f, df1, df2)
        End Function

        ''' <summary>F lower tail (same as FProb).</summary>
        Public Function ProbF(ByVal f As Double, ByVal df1 As Double, ByVal df2 As Double) As Double
            Return FProb(f, df1, df2)
        End Function

        ''' <summary>The F quantile with P(F &lt;= f) = p.</summary>
        Public Function FInverse(ByVal p As Double, ByVal df1 As Double, ByVal df2 As Double) As Double
            If p <= 0 Then Return 0
            If p >= 1 Then Return 1.0E+300
            Dim x As Double = InverseIncompleteBeta(p, df1 / 2, df2 / 2)
            If x >= 1 Then Return 1.0E+300
            Return df2 * x / (df1 * (1 - x))
        End Function

        ''' <summary>
        ''' F quantile (same as FInverse). The confidence limits of a standardized ratio call it
        ''' with a very large second df, where it gives a chi-square quantile divided by df1.
        ''' </summary>
        Public Function FQuantile(ByVal p As Double, ByVal df1 As Double, ByVal df2 As Double) As Double
            Return FInverse(p, df1, df2)
        End Function

#End Region

#Region "Noncentral t and power"

        ''' <summary>Noncentral t lower tail P(T &lt;= t) with df and noncentrality delta (AS 243).</summary>
        Public Function NoncentralTCdf(ByVal t As Double, ByVal df As Double, ByVal delta As Double) As Double
            If df <= 0 Then Return 0
            If delta = 0 Then Return TCdf(t, df)
            Dim negative As Boolean = t < 0
            Dim tt As Double = t, del As Double = delta
            If negative Then
                tt = -t
                del = -delta
            End If
            Dim x As Double = tt * tt / (tt * tt + df)
            Dim tnc As Double = 0
            If x > 0 Then
                Dim lambda As Double = del * del
                Dim p As Double = 0.5 * Math.Exp(-0.5 * lambda)
                Dim q As Double = Math.Sqrt(2 / Math.PI) * p * del
                Dim s As Double = 0.5 - p
                Dim a As Double = 0.5
                Dim b As Double = 0.5 * df
                Dim rxb As Double = Math.Pow(1 - x, b)
                Dim albeta As Double = 0.5 * Math.Log(Math.PI) + LogGamma(b) - LogGamma(0.5 + b)
                Dim xodd As Double = IncompleteBeta(x, a, b)
                Dim godd As Double = 2 * rxb * Math.Exp(a * Math.Log(x) - albeta)
                Dim xeven As Double = 1 - rxb
                Dim geven As Double = b * x * rxb
                tnc = p * xodd + q * xeven
                For en As Integer = 1 To 2000
                    a += 1
                    xodd -= godd
                    xeven -= geven
                    godd *= x * (a + b - 1) / a
                    geven *= x * (a + b - 0.5) / (a + 0.5)
                    p *= lambda / (2 * en)
                    q *= lambda / (2 * en + 1)
                    s -= p
                    tnc += p * xodd + q * xeven
                    If s <= 0 AndAlso en > 1 Then Exit For
                    If Math.Abs(2 * s * (xodd - godd)) < 0.000000000001 Then Exit For
                Next
            End If
            tnc += NormalCdf(-del)
            If negative Then tnc = 1 - tnc
            If tnc < 0 Then tnc = 0
            If tnc > 1 Then tnc = 1
            Return tnc
        End Function

        ''' <summary>The noncentral t quantile with P(T &lt;= t) = p.</summary>
        Public Function InverseNoncentralT(ByVal p As Double, ByVal df As Double, ByVal delta As Double) As Double
            If p <= 0 Then Return -1.0E+300
            If p >= 1 Then Return 1.0E+300
            Dim lo As Double = delta - 10, hi As Double = delta + 10
            While NoncentralTCdf(lo, df, delta) > p AndAlso lo > -1.0E+100
                lo = delta - 2 * (delta - lo)
            End While
            While NoncentralTCdf(hi, df, delta) < p AndAlso hi < 1.0E+100
                hi = delta + 2 * (hi - delta)
            End While
            Return InvertCdf(Function(v) NoncentralTCdf(v, df, delta), p, lo, hi)
        End Function

        ''' <summary>
        ''' Power of a t test at level alpha, taking the observed t value as the noncentrality.
        ''' kind 0: two-sided, 1: lower one-sided (H1: less), 2: upper one-sided (H1: greater).
        ''' </summary>
        Public Function PowerT(ByVal kind As Integer, ByVal tValue As Double, ByVal df As Double, ByVal alpha As Double) As Double
            If df <= 0 OrElse alpha <= 0 OrElse alpha >= 1 Then Return 0
            Dim crit As Double
            Select Case kind
                Case 0
                    crit = InverseT(1 - alpha / 2, df)
                    Return 1 - NoncentralTCdf(crit, df, tValue) + NoncentralTCdf(-crit, df, tValue)
                Case 1
                    crit = InverseT(1 - alpha, df)
                    Return NoncentralTCdf(-crit, df, tValue)
                Case Else
                    crit = InverseT(1 - alpha, df)
                    Return 1 - NoncentralTCdf(crit, df, tValue)
            End Select
        End Function

        ''' <summary>Power of a t test (same as PowerT).</summary>
        Public Function Equal2Pow(ByVal kind As Integer, ByVal tValue As Double, ByVal df As Double, ByVal alpha As Double) As Double
            Return PowerT(kind, tValue, df, alpha)
        End Function

        ''' <summary>Power of a t test (same as PowerT).</summary>
        Public Function TPower(ByVal kind As Integer, ByVal tValue As Double, ByVal df As Double, ByVal alpha As Double) As Double
            Return PowerT(kind, tValue, df, alpha)
        End Function

#End Region

#Region "Life-data distributions"

        ''' <summary>Exponential lower tail 1 - exp(-z) of a standardized value z.</summary>
        Public Function ExpCDF(ByVal z As Double) As Double
            If z <= 0 Then Return 0
            Return 1 - Math.Exp(-z)
        End Function

        ''' <summary>Smallest extreme value lower tail 1 - exp(-exp(z)).</summary>
        Public Function ExtremeValue(ByVal z As Double) As Double
            If z > 700 Then Return 1
            Return 1 - Math.Exp(-Math.Exp(z))
        End Function

        ''' <summary>Smallest extreme value quantile ln(-ln(1 - p)) (the Weibull plotting scale).</summary>
        Public Function InverseExtremeValue(ByVal p As Double) As Double
            Return Math.Log(-Math.Log(1 - p))
        End Function

        ''' <summary>Smallest extreme value quantile (same as InverseExtremeValue).</summary>
        Public Function InverseCdf(ByVal p As Double) As Double
            Return InverseExtremeValue(p)
        End Function

        ''' <summary>Logistic lower tail 1 / (1 + exp(-z)).</summary>
        Public Function LogisticCdf(ByVal z As Double) As Double
            Return 1 / (1 + Math.Exp(-z))
        End Function

        ''' <summary>Logistic quantile ln(p / (1 - p)).</summary>
        Public Function Inverse_LogisticDist(ByVal p As Double) As Double
            Return Math.Log(p / (1 - p))
        End Function

        ''' <summary>The p quantile of a Weibull with the given shape and unit scale: (-ln(1 - p))^(1/shape).</summary>
        Public Function FindQuantileWeibull(ByVal p As Double, ByVal shape As Double) As Double
            Return Math.Pow(-Math.Log(1 - p), 1 / shape)
        End Function

        ''' <summary>Lognormal lower tail Φ(ln x) of the standard lognormal.</summary>
        Public Function LogNormalFunction(ByVal x As Double) As Double
            If x <= 0 Then Return 0
            Return NormalCdf(Math.Log(x))
        End Function

        ''' <summary>Density of the standard lognormal at x.</summary>
        Public Function LogNormalDensity(ByVal x As Double) As Double
            If x <= 0 Then Return 0
            Return NormalDensity(Math.Log(x)) / x
        End Function

#End Region

#Region "Exact test distributions"

        ''' <summary>P(X1 = x1) P(X2 = x2) for independent binomials X1 ~ B(n1, p1) and X2 ~ B(n2, p2).</summary>
        Public Function GR_PMF2(ByVal x1 As Double, ByVal x2 As Double, ByVal n1 As Double, ByVal n2 As Double, ByVal p1 As Double, ByVal p2 As Double) As Double
            Return BinomialPmf(x1, n1, p1) * BinomialPmf(x2, n2, p2)
        End Function

        Private Function BinomialPmf(ByVal x As Double, ByVal n As Double, ByVal p As Double) As Double
            If x < 0 OrElse x > n Then Return 0
            If p <= 0 Then Return If(x = 0, 1.0, 0.0)
            If p >= 1 Then Return If(x = n, 1.0, 0.0)
            Return Math.Exp(LogGamma(n + 1) - LogGamma(x + 1) - LogGamma(n - x + 1) + x * Math.Log(p) + (n - x) * Math.Log(1 - p))
        End Function

        ''' <summary>
        ''' Exact two-sample Kolmogorov-Smirnov probability P(D &gt;= d) for samples of n1 and n2,
        ''' counting the lattice paths that stay within the distance d.
        ''' </summary>
        Public Function KolmogorovSmirnovProb(ByVal n1 As Double, ByVal n2 As Double, ByVal d As Double) As Double
            Dim m As Integer = CInt(n1), n As Integer = CInt(n2)
            If m <= 0 OrElse n <= 0 Then Return 1
            d = Math.Abs(d) - 0.0000001
            If d <= 0 Then Return 1
            ' u(j) holds the share of paths to (i, j), scaled to avoid overflow
            Dim u(n) As Double
            For j As Integer = 0 To n
                u(j) = If(j / n > d, 0.0, 1.0)
            Next
            For i As Integer = 1 To m
                Dim w As Double = i / (i + n)
                If i / m > d Then u(0) = 0 Else u(0) = w * u(0)
                For j As Integer = 1 To n
                    If Math.Abs(i / m - j / n) > d Then
                        u(j) = 0
                    Else
                        u(j) = w * u(j) + u(j - 1)
                    End If
                Next
            Next
            Dim p As Double = 1 - u(n)
            If p < 0 Then p = 0
            Return p
        End Function

        ''' <summary>
        ''' P(R &lt;= r) for the sample correlation of n bivariate normal pairs with population
        ''' correlation rho, integrating the exact density (hypergeometric form).
        ''' </summary>
        Public Function CorrelationProbability(ByVal r As Double, ByVal n As Double, ByVal rho As Double) As Double
            If n < 3 Then Return 0.5
            If r <= -1 Then Return 0
            If r >= 1 Then Return 1
            If rho >= 1 Then Return 0
            If rho <= -1 Then Return 1
            ' r = sin(phi): the (1 - r^2)^((n-4)/2) dr factor becomes cos(phi)^(n-3) dphi
            Dim top As Double = Math.Asin(r)
            Dim bottom As Double = -Math.PI / 2
            Dim steps As Integer = 2000
            Dim h As Double = (top - bottom) / steps
            Dim logc As Double = Math.Log(n - 2) + LogGamma(n - 1) - 0.5 * Math.Log(2 * Math.PI) - LogGamma(n - 0.5) + (n - 1) / 2 * Math.Log(1 - rho * rho)
            Dim sum As Double = 0
            For i As Integer = 0 To steps
                Dim phi As Double = bottom + i * h
                Dim v As Double = CorrelationIntegrand(phi, n, rho, logc)
                Dim w As Double = If(i = 0 OrElse i = steps, 1.0, If(i Mod 2 = 1, 4.0, 2.0))
                sum += w * v
            Next
            Dim p As Double = sum * h / 3
            If p < 0 Then p = 0
            If p > 1 Then p = 1
            Return p
        End Function

        Private Function CorrelationIntegrand(ByVal phi As Double, ByVal n As Double, ByVal rho As Double, ByVal logc As Double) As Double
            Dim c As Double = Math.Max(Math.Cos(phi), 0.0)
            Dim r As Double = Math.Sin(phi)
            Return Math.Exp(logc - (n - 1.5) * Math.Log(1 - rho * r)) * Math.Pow(c, n - 3) * Hypergeometric((1 + rho * r) / 2, n - 0.5)
        End Function

        ''' <summary>Gauss series 2F1(1/2, 1/2; c; y) for 0 &lt;= y &lt; 1.</summary>
        Private Function Hypergeometric(ByVal y As Double, ByVal c As Double) As Double
            Dim term As Double = 1, sum As Double = 1
            For k As Integer = 0 To 20000
                term *= (k + 0.5) * (k + 0.5) / ((c + k) * (k + 1)) * y
                sum += term
                If term < sum * 0.000000000001 Then Exit For
            Next
            Return sum
        End Function

#End Region

#Region "More aliases and test distributions"

        ''' <summary>Standard normal lower tail (same as NormalCdf).</summary>
        Public Function ProbZ(ByVal z As Double) As Double
            Return NormalCdf(z)
        End Function

        ''' <summary>Standard normal lower tail (same as NormalCdf).</summary>
        Public Function NormalLowerTail(ByVal z As Double) As Double
            Return NormalCdf(z)
        End Function

        ''' <summary>Standard normal lower tail (same as NormalCdf); callers double the upper tail of |z|.</summary>
        Public Function StandardNormalCdf(ByVal z As Double) As Double
            Return NormalCdf(z)
        End Function

        ''' <summary>Student t lower tail (same as TCdf).</summary>
        Public Function StudentTCdf(ByVal t As Double, ByVal df As Double) As Double
            Return TCdf(t, df)
        End Function

        ''' <summary>Student t lower tail (same as TCdf), used for the one-sided tests of an equivalence range.</summary>
        Public Function TailProbability(ByVal t As Double, ByVal df As Double) As Double
            Return TCdf(t, df)
        End Function

        ''' <summary>t quantile (same as InverseT); callers take Math.Abs for a critical value.</summary>
        Public Function CriticalValue(ByVal p As Double, ByVal df As Double) As Double
            Return InverseT(p, df)
        End Function

        ''' <summary>F lower tail (same as FProb).</summary>
        Public Function FDistribution(ByVal f As Double, ByVal df1 As Double, ByVal df2 As Double) As Double
            Return FProb(f, df1, df2)
        End Function

        ''' <summary>F lower tail (same as FProb).</summary>
        Public Function CumulativeF(ByVal f As Double, ByVal df1 As Double, ByVal df2 As Double) As Double
            Return FProb(f, df1, df2)
        End Function

        ''' <summary>F quantile (same as FInverse).</summary>
        Public Function InverseFDistribution(ByVal p As Double, ByVal df1 As Double, ByVal df2 As Double) As Double
            Return FInverse(p, df1, df2)
        End Function

        ''' <summary>F lower tail (same as FProb).</summary>
        Public Function Getf(ByVal f As Double, ByVal df1 As Double, ByVal df2 As Double) As Double
            Return FProb(f, df1, df2)
        End Function

        ''' <summary>F quantile (same as FInverse).</summary>
        Public Function InverseF(ByVal p As Double, ByVal df1 As Double, ByVal df2 As Double) As Double
            Return FInverse(p, df1, df2)
        End Function

        ''' <summary>
        ''' Lower tail of Hotelling's T² for p variables and df error degrees of freedom, through
        ''' F = (df - p + 1) T² / (p df) on p and df - p + 1 degrees of freedom.
        ''' </summary>
        Public Function HotellingT2Cdf(ByVal t2 As Double, ByVal p As Double, ByVal df As Double) As Double
            If df - p + 1 <= 0 OrElse p <= 0 Then Return 0
            Return FProb((df - p + 1) * t2 / (p * df), p, df - p + 1)
        End Function

        ''' <summary>
        ''' Exact probability of exactly r runs in a random arrangement of n1 items of one kind and
        ''' n2 of the other (n = n1 + n2).
        ''' </summary>
        Public Function RunsProbability(ByVal n As Double, ByVal n1 As Double, ByVal n2 As Double, ByVal r As Double) As Double
            If n1 <= 0 OrElse n2 <= 0 OrElse r < 2 Then Return 0
            Dim logTotal As Double = TableUtil.LogChoose(n1 + n2, n1)
            Dim k As Double
            If r Mod 2 = 0 Then
                k = r / 2
                Return 2 * Math.Exp(TableUtil.LogChoose(n1 - 1, k - 1) + TableUtil.LogChoose(n2 - 1, k - 1) - logTotal)
            Else
                k = (r - 1) / 2
                Return Math.Exp(TableUtil.LogChoose(n1 - 1, k) + TableUtil.LogChoose(n2 - 1, k - 1) - logTotal) + Math.Exp(TableUtil.LogChoose(n1 - 1, k - 1) + TableUtil.LogChoose(n2 - 1, k) - logTotal)
            End If
        End Function

        ''' <summary>
        ''' P(R &lt;= r) for the number of runs up and down in a random ordering of n distinct
        ''' values, from the count recursion R(n, r) = r R(n-1, r) + 2 R(n-1, r-1) + (n-r) R(n-1, r-2).
        ''' </summary>
        Public Function RunsUpDownCdf(ByVal n As Double, ByVal r As Double) As Double
            Dim size As Integer = CInt(n)
            If size < 2 Then Return 1
            If r < 1 Then Return 0
            If r >= size - 1 Then Return 1
            ' Shares of the n! orderings, kept as probabilities to avoid overflow
            Dim prev(size) As Double
            prev(1) = 1.0
            For m As Integer = 3 To size
                Dim cur(size) As Double
                For k As Integer = 1 To m - 1
                    Dim v As Double = k * prev(k)
                    If k >= 2 Then v += 2 * prev(k - 1)
                    If k >= 3 Then v += (m - k) * prev(k - 2)
                    cur(k) = v / m
                Next
                prev = cur
            Next
            Dim total As Double = 0
            For k As Integer = 1 To Math.Min(CInt(Math.Floor(r)), size - 1)
                total += prev(k)
            Next
            Return Math.Min(total, 1.0)
        End Function

#End Region

#Region "Circular statistics"

        ''' <summary>An angle in radians as degrees in [0, 360).</summary>
        Public Function RadToDeg360(ByVal radians As Double) As Double
            Dim degrees As Double = radians * 180.0 / Math.PI
            degrees = degrees - 360.0 * Math.Floor(degrees / 360.0)
            If degrees >= 360.0 Then degrees -= 360.0
            Return degrees
        End Function

        ''' <summary>The modified Bessel function I_order(x) for order 0 or 1 (power series).</summary>
        Public Function BesselI(ByVal order As Integer, ByVal x As Double) As Double
            Dim half As Double = x / 2
            Dim term As Double = If(order = 0, 1.0, half)
            Dim sum As Double = term
            For k As Integer = 1 To 1000
                term *= half * half / (k * (k + order))
                sum += term
                If term < sum * 0.0000000000000001 Then Exit For
            Next
            Return sum
        End Function

        ''' <summary>
        ''' Estimates of the von Mises concentration from the mean resultant length rbar of n
        ''' angles: kappa solves I1(kappa)/I0(kappa) = rbar (Best and Fisher's approximation), and
        ''' kappaHat is its small-sample correction.
        ''' </summary>
        Public Sub EstimateVonMisesKappa(ByVal n As Double, ByVal rbar As Double, ByRef kappa As Double, ByRef kappaHat As Double)
            If rbar < 0.53 Then
                kappa = 2 * rbar + rbar ^ 3 + 5 * rbar ^ 5 / 6
            ElseIf rbar < 0.85 Then
                kappa = -0.4 + 1.39 * rbar + 0.43 / (1 - rbar)
            ElseIf rbar < 1 Then
                kappa = 1 / (rbar ^ 3 - 4 * rbar ^ 2 + 3 * rbar)
            Else
                kappa = 0
            End If
            If n <= 0 Then
                kappaHat = kappa
            ElseIf kappa < 2 Then
                kappaHat = Math.Max(kappa - 2 / (n * kappa), 0)
            Else
                kappaHat = (n - 1) ^ 3 * kappa / (n ^ 3 + n)
            End If
        End Sub

#End Region

#Region "Control chart constants"

        ' The control chart code computes the same four constants of the subgroup size n under many
        ' names: d2 and d3 (mean and standard deviation of the range, each with a table the caller
        ' keeps), c4 (mean of the standard deviation) and sqrt(1 - c4²) from a c4 already found.

        Private ReadOnly RangeMoments As New Dictionary(Of Integer, Double())

        ''' <summary>
        ''' d2(n) or d3(n) of the range of n standard normal values, from P(R &gt; w) =
        ''' 1 - n ∫ φ(x) [Φ(x + w) - Φ(x)]^(n-1) dx: d2 = ∫ P(R &gt; w) dw and
        ''' E(R²) = ∫ 2w P(R &gt; w) dw. The table holds the constants already found, by n.
        ''' </summary>
        Private Function RangeConstant(ByVal n As Double, ByRef table() As Double, ByVal spread As Boolean) As Double
            Dim size As Integer = CInt(Math.Round(n))
            If size < 2 Then Return 0
            If table Is Nothing OrElse table.Length <= size Then ReDim Preserve table(size)
            If table(size) <> 0 Then Return table(size)
            Dim moments() As Double = Nothing
            SyncLock RangeMoments
                If Not RangeMoments.TryGetValue(size, moments) Then
                    moments = ComputeRangeMoments(size)
                    RangeMoments(size) = moments
                End If
            End SyncLock
            If spread Then
                table(size) = Math.Sqrt(Math.Max(moments(1) - moments(0) * moments(0), 0))
            Else
                table(size) = moments(0)
            End If
            Return table(size)
        End Function

        Private Function ComputeRangeMoments(ByVal n As Integer) As Double()
            ' One grid step for x and w, so that x + w falls on the grid of Φ values.
            Const StepX As Double = 0.02
            Const StepW As Double = StepX
            Dim nx As Integer = CInt(16 / StepX)
            Dim nw As Integer = CInt(12 / StepW)
            Dim phi(nx + nw) As Double, dens(nx) As Double
            For i As Integer = 0 To nx + nw
                Dim x As Double = -8 + i * StepX
                phi(i) = NormalCdf(x)
                If i <= nx Then dens(i) = NormalDensity(x)
            Next
            Dim mean As Double = 0, second As Double = 0
            For j As Integer = 0 To nw
                Dim w As Double = j * StepW
                Dim inner As Double = 0
                For i As Integer = 0 To nx
                    Dim v As Double = dens(i) * Math.Pow(Math.Max(phi(i + j) - phi(i), 0), n - 1)
                    inner += SimpsonWeight(i, nx) * v
                Next
                Dim tail As Double = 1 - n * inner * StepX / 3
                mean += SimpsonWeight(j, nw) * tail
                second += SimpsonWeight(j, nw) * 2 * w * tail
            Next
            Return New Double() {mean * StepW / 3, second * StepW / 3}
        End Function

        Private Function SimpsonWeight(ByVal i As Integer, ByVal last As Integer) As Double
            If i = 0 OrElse i = last Then Return 1
            If i Mod 2 = 1 Then Return 4
            Return 2
        End Function

        ''' <summary>c4(n) = sqrt(2 / (n - 1)) Γ(n / 2) / Γ((n - 1) / 2); 1 for n below 2.</summary>
        Private Function C4Constant(ByVal n As Double) As Double
            If n < 2 Then Return 1
            Return Math.Sqrt(2 / (n - 1)) * Math.Exp(LogGamma(n / 2) - LogGamma((n - 1) / 2))
        End Function

        Private Function SdOfStdDev(ByVal c4 As Double) As Double
            Return Math.Sqrt(Math.Max(1 - c4 * c4, 0))
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function CalculateMeanFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function LookupTableValue2(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function D2OfCount(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function AnnXSigmaSecondary(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function InterceptFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function GetRangeFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function LookupDivisor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function LookupDivisorFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function GetD2(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function GetD2Factor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function D2Factor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function ComputeD2(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function GetUpperFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function LookupValueFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function GetSigmaFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function RangeSpreadFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function LookupSeriesFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d2(n), the mean range of n normal values in sigmas; table caches the constants.</summary>
        Public Function D2ForMinCount(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, False)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function CalculateD3Factor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function LookupTableValue(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function D3Factor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function AnnXSigmaPrimary(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function D3ForMinCount(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function LookupSigmaFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function GetD3Factor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function LookupCoefficient(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function LookupSigmaLimitFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function GetD3(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function ComputeD3(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function GetLowerFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function LookupSampleFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function GetD3ForCount(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function GetSampleSigmaFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function RangeCenterFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function LookupCountFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function D3OfCount(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function LookupFactor(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function d3(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function GetD3OfCount(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function D3Rout(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function D3Constant(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function d3Compute(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>d3(n), the standard deviation of the range of n normal values in sigmas; table caches the constants.</summary>
        Public Function GetD3Constant(ByVal n As Double, ByRef table() As Double) As Double
            Return RangeConstant(n, table, True)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function CalculateC4Factor(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function ComputeF1Factor(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function ComputeFactor(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function C4OfCount(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function QCFirstStageGSigma(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function SigmaFactor(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function GetBiasFactor(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function C4OfSize(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function C4Factor(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function EstimateSigmaFactor(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function GetC4(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function GetC4Factor(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function ComputeC4(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function ComputeBias(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function GetCountFactor(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function C4ForMinCount(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function AdjustCount(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function C4ForSubgroup(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function ComputeOrigin(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function ComputeOffset(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function GetDeviationFactor(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function SubgroupC4(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function SigmaArgument(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function UnbiasingConstant(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function ComputeGroupSigma(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function SigmaCenterFactor(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function SubgroupSizeC4(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function NormalizeCount(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>c4(n), the mean of the sample standard deviation of n normal values in sigmas.</summary>
        Public Function GetC4OfCount(ByVal n As Double) As Double
            Return C4Constant(n)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function CalculateF1Factor(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function LookupScaledFactor(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function ComputeFactor2(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function F1Factor(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function AnnSSigmaPrimary(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function SecondarySigmaFactor(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function GetF1Factor(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function MeanConstant(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function ComputeRangeSigmaFactor(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function GetMeanConstant(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function GetFirstMeanConstant(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function GetF1(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function MeanFactor(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function ComputeF1(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function ComputeDenominator(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function GetSigmaFactor(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function SdOfStdDevFactor(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function SigmaFactor(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function f1(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function ComputeUpperFactor(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function GetSdOfStdDevFactor(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function GetRangeDeviationFactor(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function SubgroupSdOfStdDev(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function F1Constant(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function SdOfStdDevForGroup(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function SigmaSpreadFactor(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function F1Rout(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

        ''' <summary>sqrt(1 - c4²), the standard deviation of the sample standard deviation in sigmas, from c4 of subgroup size n.</summary>
        Public Function GetF1Constant(ByVal n As Double, ByVal c4 As Double) As Double
            Return SdOfStdDev(c4)
        End Function

#End Region

#Region "t and F under the names of the equivalence and band code"

        ''' <summary>t quantile (same as InverseT).</summary>
        Public Function BandTQuantile(ByVal p As Double, ByVal df As Double) As Double
            Return InverseT(p, df)
        End Function

        ''' <summary>F quantile (same as FInverse).</summary>
        Public Function BandFQuantile(ByVal p As Double, ByVal df1 As Double, ByVal df2 As Double) As Double
            Return FInverse(p, df1, df2)
        End Function

#End Region

#Region "Uniformity tests on the circle and order-statistic limits"

        ''' <summary>
        ''' Upper tail P(V &gt; v) of Kuiper's statistic in Stephens' modified form,
        ''' 2 Σ (4j²v² - 1) exp(-2j²v²).
        ''' </summary>
        Public Function ProbHod(ByVal v As Double) As Double
            If v <= 0.4 Then Return 1
            Dim sum As Double = 0
            For j As Integer = 1 To 100
                Dim term As Double = (4 * j * j * v * v - 1) * Math.Exp(-2 * j * j * v * v)
                sum += term
                If Math.Abs(term) < 0.000000000001 Then Exit For
            Next
            Return Math.Max(0, Math.Min(1, 2 * sum))
        End Function

        ''' <summary>
        ''' Upper tail P(U² &gt; u) of Watson's statistic in Stephens' modified form,
        ''' 2 Σ (-1)^(j-1) exp(-2j²π²u).
        ''' </summary>
        Public Function ProbW2(ByVal u As Double) As Double
            If u <= 0.01 Then Return 1
            Dim sum As Double = 0
            For j As Integer = 1 To 100
                Dim term As Double = Math.Exp(-2 * j * j * Math.PI * Math.PI * u)
                sum += If(j Mod 2 = 1, term, -term)
                If term < 0.000000000001 Then Exit For
            Next
            Return Math.Max(0, Math.Min(1, 2 * sum))
        End Function

        ''' <summary>
        ''' Distribution-free confidence limits for the p quantile of n sorted values: the ranks
        ''' lowerRank and upperRank of the order statistics with P(X &lt; lowerRank) and
        ''' P(X &gt;= upperRank) each at most alpha / 2 for X ~ Binomial(n, p); lowerTail is the
        ''' first of these. A rank that no order statistic meets is 0. An alpha outside (0, 1) (the
        ''' callers pass one not yet set) is taken as 0.05 and handed back.
        ''' </summary>
        Public Sub ComputeMedianLimits(ByVal n As Double, ByVal p As Double, ByRef alpha As Double, ByRef lowerRank As Double, ByRef upperRank As Double, ByRef lowerTail As Double)
            If alpha <= 0 OrElse alpha >= 1 Then alpha = 0.05
            Dim size As Integer = CInt(n)
            lowerRank = 0
            upperRank = 0
            lowerTail = 0
            If size <= 0 Then Return
            Dim cum(size) As Double
            Dim running As Double = 0
            For k As Integer = 0 To size
                running += Math.Exp(TableUtil.LogChoose(size, k) + k * Math.Log(p) + (size - k) * Math.Log(1 - p))
                cum(k) = running
            Next
            For r As Integer = 1 To size
                If cum(r - 1) > alpha / 2 Then Exit For
                lowerRank = r
                lowerTail = cum(r - 1)
            Next
            For s As Integer = 1 To size
                If 1 - cum(s - 1) <= alpha / 2 Then
                    upperRank = s
                    Exit For
                End If
            Next
        End Sub

#End Region

#Region "Noncentral F and power"

        ''' <summary>Noncentral F lower tail with noncentrality lambda (Poisson mixture of beta tails).</summary>
        Public Function NoncentralFCdf(ByVal f As Double, ByVal df1 As Double, ByVal df2 As Double, ByVal lambda As Double) As Double
            If f <= 0 Then Return 0
            Dim x As Double = df1 * f / (df1 * f + df2)
            Dim half As Double = lambda / 2
            Dim last As Integer = CInt(half + 10 * Math.Sqrt(half) + 50)
            Dim sum As Double = 0
            For j As Integer = 0 To last
                Dim weight As Double = Math.Exp(-half + If(j = 0, 0.0, j * Math.Log(half)) - LogGamma(j + 1))
                If half = 0 AndAlso j > 0 Then Exit For
                sum += weight * IncompleteBeta(x, df1 / 2 + j, df2 / 2)
            Next
            Return Math.Min(sum, 1.0)
        End Function

        ''' <summary>
        ''' Power of the F test at level alpha for the observed F ratio, with the effect taken as
        ''' Cohen's f² = F df1 / df2 and noncentrality λ = f² n for n observations.
        ''' </summary>
        Public Function FPower(ByVal fRatio As Double, ByVal df1 As Double, ByVal df2 As Double, ByVal n As Double, ByVal alpha As Double) As Double
            If df1 <= 0 OrElse df2 <= 0 OrElse fRatio < 0 OrElse alpha <= 0 OrElse alpha >= 1 Then Return -1.7E+308
            Dim lambda As Double = fRatio * df1 / df2 * n
            Dim critical As Double = FInverse(1 - alpha, df1, df2)
            Return 1 - NoncentralFCdf(critical, df1, df2, lambda)
        End Function

#End Region

    End Module
End Namespace

Namespace Charting
''' <summary>
''' The moment tests of normality on a NormTestType: D'Agostino's skewness (sqrt(b1)) and kurtosis
''' (b2) z tests and their omnibus K2. The callers pass the sample size, the sums of the powers of
''' the deviations (index k) and the central moments m_k = sum / n, as BootstrapLimits.ComputeSeriesTerms
''' leaves them.
''' </summary>
Module MomentsCalculator

    ''' <summary>Clears a test: no statistic yet (-1.7E+308), four moments wanted.</summary>
    Public Sub InitNormTest(ByRef test As NormalityTests.NormTestType)
        test = New NormalityTests.NormTestType
        test.MaxMoments = 4
        test.SqrtB1 = -1.7E+308
        test.SqrtB1ZScore = -1.7E+308
        test.Sb1Prob = -1.7E+308
        test.B2Statistic = -1.7E+308
        test.B2ZScore = -1.7E+308
        test.B2prob = -1.7E+308
        test.OmnibusK2 = -1.7E+308
        test.OmniProb = -1.7E+308
        test.Skewness = -1.7E+308
        test.Kurtosis = -1.7E+308
        test.SkewnessSE = -1.7E+308
        test.KurtosisSE = -1.7E+308
    End Sub

    ''' <summary>Same as InitNormTest.</summary>
    Public Sub InitializeNormTest(ByRef test As NormalityTests.NormTestType)
        InitNormTest(test)
    End Sub

    ''' <summary>Same as InitNormTest.</summary>
    Public Sub InitializeMoments(ByRef test As NormalityTests.NormTestType)
        InitNormTest(test)
    End Sub

    ''' <summary>
    ''' sqrt(b1) = m3 / m2^1.5 and b2 = m4 / m2^2 with their z scores (skewness from n = 8,
    ''' kurtosis from n = 20), two-sided probabilities and K2 = z1^2 + z2^2 against chi-square(2).
    ''' </summary>
    Public Sub ComputeMomentTest(ByVal n As Double, ByRef sums() As Double, ByRef moments() As Double, ByRef test As NormalityTests.NormTestType)
        Dim m2, m3, m4, y, beta2, w2, delta, alpha, e, v, x, sb1, a, t As Double
        test.SampleSize = n
        If n < 3 OrElse moments Is Nothing OrElse UBound(moments) < 4 Then Exit Sub
        m2 = moments(2) : m3 = moments(3) : m4 = moments(4)
        If m2 <= 0 Then Exit Sub
        test.SqrtB1 = m3 / m2 ^ 1.5
        test.B2Statistic = m4 / (m2 * m2)
        test.Skewness = test.SqrtB1
        test.Kurtosis = test.B2Statistic
        test.SkewnessSE = Math.Sqrt(6.0# * n * (n - 1) / ((n - 2) * (n + 1) * (n + 3)))
        If n > 3 Then test.KurtosisSE = 2.0# * test.SkewnessSE * Math.Sqrt((n * n - 1) / ((n - 3) * (n + 5)))
        If n >= 8 Then
            y = test.SqrtB1 * Math.Sqrt((n + 1) * (n + 3) / (6.0# * (n - 2)))
            beta2 = 3.0# * (n * n + 27 * n - 70) * (n + 1) * (n + 3) / ((n - 2) * (n + 5) * (n + 7) * (n + 9))
            w2 = -1.0# + Math.Sqrt(2.0# * (beta2 - 1))
            delta = 1.0# / Math.Sqrt(Math.Log(Math.Sqrt(w2)))
            alpha = Math.Sqrt(2.0# / (w2 - 1))
            test.SqrtB1ZScore = delta * Math.Log(y / alpha + Math.Sqrt((y / alpha) ^ 2 + 1))
            test.Sb1Prob = 2.0# * (1.0# - MathHelper2.NormalCdf(Math.Abs(test.SqrtB1ZScore)))
        End If
        If n >= 20 Then
            e = 3.0# * (n - 1) / (n + 1)
            v = 24.0# * n * (n - 2) * (n - 3) / ((n + 1) ^ 2 * (n + 3) * (n + 5))
            x = (test.B2Statistic - e) / Math.Sqrt(v)
            sb1 = 6.0# * (n * n - 5 * n + 2) / ((n + 7) * (n + 9)) * Math.Sqrt(6.0# * (n + 3) * (n + 5) / (n * (n - 2) * (n - 3)))
            a = 6.0# + 8.0# / sb1 * (2.0# / sb1 + Math.Sqrt(1.0# + 4.0# / (sb1 * sb1)))
            t = (1.0# - 2.0# / a) / (1.0# + x * Math.Sqrt(2.0# / (a - 4)))
            test.B2ZScore = ((1.0# - 2.0# / (9.0# * a)) - Math.Sign(t) * Math.Abs(t) ^ (1.0# / 3.0#)) / Math.Sqrt(2.0# / (9.0# * a))
            test.B2prob = 2.0# * (1.0# - MathHelper2.NormalCdf(Math.Abs(test.B2ZScore)))
            If n >= 8 Then
                test.OmnibusK2 = test.SqrtB1ZScore ^ 2 + test.B2ZScore ^ 2
                test.OmniProb = Math.Exp(-test.OmnibusK2 / 2.0#)
            End If
        End If
    End Sub

    ''' <summary>Same as ComputeMomentTest.</summary>
    Public Sub RunNormalityTests(ByVal n As Double, ByRef sums() As Double, ByRef moments() As Double, ByRef test As NormalityTests.NormTestType)
        ComputeMomentTest(n, sums, moments, test)
    End Sub

    ''' <summary>Same as ComputeMomentTest.</summary>
    Public Sub ComputeNormalityTests(ByVal n As Double, ByRef sums() As Double, ByRef moments() As Double, ByRef test As NormalityTests.NormTestType)
        ComputeMomentTest(n, sums, moments, test)
    End Sub

End Module
End Namespace

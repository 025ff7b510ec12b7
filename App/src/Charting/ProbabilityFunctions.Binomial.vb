Namespace Charting
''' <summary>
''' The binomial (finite population: hypergeometric) probabilities and the short-named normal
''' and t functions that the proportion power calculations call unqualified (SwapValues is
''' MathHelper's).
''' </summary>
Partial Public Module ProbabilityFunctions

    ''' <summary>
    ''' P(X = Cnt) for X binomial with N trials and success probability P. ErrorFlag is set to
    ''' 1 when the arguments are out of range (the result is then 0), else 0.
    ''' </summary>
    Public Function BinomPDF(ByRef ErrorFlag As Integer, ByVal Cnt As Double, ByVal N As Double, ByVal P As Double) As Double
        ErrorFlag = 0
        If N < 0 Or P < 0 Or P > 1 Then
            ErrorFlag = 1
            Return 0
        End If
        If Cnt < 0 Or Cnt > N Or Cnt <> Math.Floor(Cnt) Then Return 0
        If P = 0 Then Return If(Cnt = 0, 1.0#, 0.0#)
        If P = 1 Then Return If(Cnt = N, 1.0#, 0.0#)
        Return Math.Exp(LogChoose(N, Cnt) + Cnt * Math.Log(P) + (N - Cnt) * Math.Log(1.0# - P))
    End Function

    ''' <summary>
    ''' P(X &lt;= R) for a sample of N with success probability P. With PopN &gt; 0 the sample
    ''' is drawn without replacement from a population of PopN holding P * PopN successes
    ''' (hypergeometric); otherwise X is binomial.
    ''' </summary>
    Public Function BinomCDF(ByVal R As Double, ByVal N As Double, ByVal P As Double, ByVal PopN As Double) As Double
        If R < 0 Then Return 0
        If R >= N Then Return 1
        Dim sum As Double = 0
        Dim flag As Integer
        For x As Integer = 0 To CInt(Math.Floor(R))
            If PopN > 0 Then
                sum += HyperPDF(x, N, P, PopN)
            Else
                sum += BinomPDF(flag, x, N, P)
            End If
        Next
        Return Math.Min(1.0#, sum)
    End Function

    ''' <summary>The smallest count R with BinomCDF(R, N, P, PopN) &gt;= G.</summary>
    Public Function BinomCDFi(ByVal G As Double, ByVal N As Double, ByVal P As Double, ByVal PopN As Double) As Double
        Dim sum As Double = 0
        Dim flag As Integer
        For x As Integer = 0 To CInt(Math.Floor(N))
            If PopN > 0 Then
                sum += HyperPDF(x, N, P, PopN)
            Else
                sum += BinomPDF(flag, x, N, P)
            End If
            If sum >= G - 0.000000000001 Then Return x
        Next
        Return Math.Floor(N)
    End Function

    Public Function ucNormalCDF(ByVal Z As Double) As Double
        Return MathHelper2.NormalCdf(Z)
    End Function

    Public Function ucNormalQtl1(ByVal P As Double) As Double
        Return MathHelper2.InverseNormal(P)
    End Function

    Public Function ucTCDFi(ByVal P As Double, ByVal DF As Double) As Double
        Return MathHelper2.InverseT(P, DF)
    End Function

    Public Sub SwapD(ByRef A As Double, ByRef B As Double)
        MathHelper.Swap(A, B)
    End Sub

    ' Hypergeometric P(X = x): population PopN with Round(P * PopN) successes, sample N.
    Private Function HyperPDF(ByVal x As Double, ByVal N As Double, ByVal P As Double, ByVal PopN As Double) As Double
        Dim succ As Double = Math.Round(P * PopN)
        If x > succ Or N - x > PopN - succ Or N > PopN Then Return 0
        Return Math.Exp(LogChoose(succ, x) + LogChoose(PopN - succ, N - x) - LogChoose(PopN, N))
    End Function

    Private Function LogChoose(ByVal n As Double, ByVal k As Double) As Double
        Return MathHelper2.LogGamma(n + 1.0#) - MathHelper2.LogGamma(k + 1.0#) - MathHelper2.LogGamma(n - k + 1.0#)
    End Function

End Module
End Namespace

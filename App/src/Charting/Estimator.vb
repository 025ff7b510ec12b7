Namespace Charting
''' <summary>
''' The Durbin-Watson test of a regression's residuals (MatrixSolver.BuildDesignMatrix).
''' </summary>
Module Estimator

    ''' <summary>
    ''' d = sum (e(t) - e(t-1))^2 / sum e(t)^2 over resid(1..n) goes to dw.P. Its exact
    ''' distribution under independent normal errors follows from the design: with M the residual
    ''' projection of the regressors design(1..k, 1..n) (XType 0; any other XType uses none) and a
    ''' constant column when noInt = 0, and A the first-difference matrix, P(D &lt;= d) is
    ''' P(sum mu(i) z(i)^2 &lt;= 0) for the eigenvalues mu of M (A - d I) M, found by Imhof's
    ''' integral. PosProb = P(D &lt;= d) (small d: positive serial correlation), NegProb = P(D &gt;= d).
    ''' </summary>
    Public Sub ComputeDurbinWatson(ByVal n As Integer, ByVal k As Integer, ByVal noInt As Integer, ByRef resid() As Double, ByRef design(,) As Double, ByRef dw As Network.MRDWType)
        Dim t, i, j, c, m As Integer
        Dim num, den, d, norm, dot As Double
        Dim q(,) As Double
        Dim b(,) As Double
        Dim ma(,) As Double
        If n < 2 Then Exit Sub
        For t = 2 To n
            num = num + (resid(t) - resid(t - 1)) ^ 2
        Next t
        For t = 1 To n
            den = den + resid(t) ^ 2
        Next t
        If den <= 0 Then Exit Sub
        d = num / den
        dw.P = d
        ' Orthonormal columns of the regressors (Gram-Schmidt); collinear columns drop out.
        ReDim q(n, k + 1)
        m = 0
        For c = 0 To k
            If c = 0 And noInt <> 0 Then Continue For
            If c > 0 And dw.XType <> 0 Then Exit For
            m = m + 1
            For t = 1 To n
                q(t, m) = If(c = 0, 1.0#, design(c, t))
            Next t
            For j = 1 To m - 1
                dot = 0
                For t = 1 To n
                    dot = dot + q(t, j) * q(t, m)
                Next t
                For t = 1 To n
                    q(t, m) = q(t, m) - dot * q(t, j)
                Next t
            Next j
            norm = 0
            For t = 1 To n
                norm = norm + q(t, m) ^ 2
            Next t
            If norm < 0.000000001 Then
                m = m - 1
            Else
                norm = Math.Sqrt(norm)
                For t = 1 To n
                    q(t, m) = q(t, m) / norm
                Next t
            End If
        Next c
        ' M (A - d I) M with M = I - Q Q'.
        ReDim ma(n, n)
        For i = 1 To n
            For j = 1 To n
                ma(i, j) = If(i = j, 1.0#, 0.0#)
                For c = 1 To m
                    ma(i, j) = ma(i, j) - q(i, c) * q(j, c)
                Next c
            Next j
        Next i
        Dim a(n, n) As Double
        For i = 1 To n
            a(i, i) = If(i = 1 Or i = n, 1.0#, 2.0#) - d
            If i > 1 Then a(i, i - 1) = -1.0# : a(i - 1, i) = -1.0#
        Next i
        b = Multiply(Multiply(ma, a, n), ma, n)
        Dim mu() As Double = SymmetricEigenvalues(b, n)
        dw.PosProb = ImhofLowerTail(mu, n)
        dw.NegProb = 1.0# - dw.PosProb
    End Sub

    Private Function Multiply(ByRef x(,) As Double, ByRef y(,) As Double, ByVal n As Integer) As Double(,)
        Dim r(n, n) As Double
        For i As Integer = 1 To n
            For l As Integer = 1 To n
                If x(i, l) <> 0 Then
                    For j As Integer = 1 To n
                        r(i, j) = r(i, j) + x(i, l) * y(l, j)
                    Next j
                End If
            Next l
        Next i
        Return r
    End Function

    ''' <summary>Eigenvalues (1..n) of a symmetric matrix by cyclic Jacobi rotations.</summary>
    Private Function SymmetricEigenvalues(ByVal s(,) As Double, ByVal n As Integer) As Double()
        Dim sweep, p, r, i As Integer
        Dim off, theta, tn, cs, sn, spp, srr, spr, sip, sir As Double
        For sweep = 1 To 100
            off = 0
            For p = 1 To n - 1
                For r = p + 1 To n
                    off = off + s(p, r) ^ 2
                Next r
            Next p
            If off < 1.0E-22 Then Exit For
            For p = 1 To n - 1
                For r = p + 1 To n
                    If Math.Abs(s(p, r)) > 1.0E-300 Then
                        theta = (s(r, r) - s(p, p)) / (2.0# * s(p, r))
                        tn = Math.Sign(theta) / (Math.Abs(theta) + Math.Sqrt(theta * theta + 1.0#))
                        If theta = 0 Then tn = 1.0#
                        cs = 1.0# / Math.Sqrt(tn * tn + 1.0#)
                        sn = tn * cs
                        spp = s(p, p) : srr = s(r, r) : spr = s(p, r)
                        For i = 1 To n
                            If i <> p And i <> r Then
                                sip = s(i, p) : sir = s(i, r)
                                s(i, p) = cs * sip - sn * sir : s(p, i) = s(i, p)
                                s(i, r) = sn * sip + cs * sir : s(r, i) = s(i, r)
                            End If
                        Next i
                        s(p, p) = spp - tn * spr
                        s(r, r) = srr + tn * spr
                        s(p, r) = 0 : s(r, p) = 0
                    End If
                Next r
            Next p
        Next sweep
        Dim ev(n) As Double
        For i = 1 To n
            ev(i) = s(i, i)
        Next i
        Return ev
    End Function

    ''' <summary>
    ''' P(sum mu(i) z(i)^2 &lt;= 0) = 1/2 - (1/pi) * integral over u &gt; 0 of sin(theta(u)) / (u rho(u)),
    ''' theta(u) = sum atan(mu(i) u) / 2, rho(u) = prod (1 + mu(i)^2 u^2)^(1/4) (Imhof, 1961).
    ''' </summary>
    Private Function ImhofLowerTail(ByRef mu() As Double, ByVal n As Integer) As Double
        Dim scale, u, h, f, sum, upper As Double
        Dim i, steps As Integer
        For i = 1 To n
            scale = Math.Max(scale, Math.Abs(mu(i)))
        Next i
        If scale = 0 Then Return 0.5
        Dim w(n) As Double
        For i = 1 To n
            w(i) = mu(i) / scale
            If Math.Abs(w(i)) < 0.000000001 Then w(i) = 0
        Next i
        ' u = exp(v): the integrand times u falls off exponentially at both ends.
        upper = 80.0#
        steps = 40000
        h = (upper + 30.0#) / steps
        For i = 0 To steps
            u = Math.Exp(-30.0# + i * h)
            f = ImhofIntegrand(w, n, u) * u
            If i = 0 Or i = steps Then
                sum = sum + f
            ElseIf i Mod 2 = 1 Then
                sum = sum + 4 * f
            Else
                sum = sum + 2 * f
            End If
        Next i
        Return Math.Min(1.0#, Math.Max(0.0#, 0.5 - sum * h / 3.0# / Math.PI))
    End Function

    Private Function ImhofIntegrand(ByRef w() As Double, ByVal n As Integer, ByVal u As Double) As Double
        Dim theta, logRho As Double
        For i As Integer = 1 To n
            If w(i) <> 0 Then
                theta = theta + Math.Atan(w(i) * u)
                logRho = logRho + Math.Log(1.0# + (w(i) * u) ^ 2) / 4.0#
            End If
        Next i
        Return Math.Sin(theta / 2.0#) / (u * Math.Exp(logRho))
    End Function

End Module
End Namespace

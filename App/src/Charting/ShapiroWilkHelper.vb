Option Strict Off
Option Explicit On

Namespace Charting
    ''' <summary>
    ''' Normality tests on sorted values x(1..n) (slot 0 unused), as the capability and Box-Cox
    ''' reports call them: the Shapiro-Wilk W test (Royston's approximation, 3 to 5000 values) and
    ''' D'Agostino's skewness test (8 values or more).
    ''' </summary>
    Module ShapiroWilkHelper

        ''' <summary>
        ''' Shapiro-Wilk W of x(1..n), sorted ascending, and its p-value. ErrorCode is 0, 1 when n is
        ''' outside 3..5000, 6 when all values are equal (W and p then stay as they were).
        ''' </summary>
        Public Sub ComputeShapiroWilk(ByVal n As Integer, ByVal x() As Double, ByRef W As Double, ByRef Prob As Double, ByRef ErrorCode As Integer)
            ErrorCode = 0
            If n < 3 Or n > 5000 Then
                ErrorCode = 1
                Return
            End If
            Dim range As Double = x(n) - x(1)
            If range < 1.0E-19 Then
                ErrorCode = 6
                Return
            End If
            Dim nn2 As Integer = n \ 2
            Dim a(nn2) As Double
            If n = 3 Then
                a(1) = Math.Sqrt(0.5)
            Else
                Dim m(nn2) As Double
                Dim summ2 As Double = 0
                For i As Integer = 1 To nn2
                    m(i) = MathHelper2.InverseNormal((i - 0.375) / (n + 0.25))
                    summ2 += m(i) * m(i)
                Next
                summ2 *= 2
                Dim ssumm2 As Double = Math.Sqrt(summ2)
                Dim rsn As Double = 1 / Math.Sqrt(n)
                Dim a1 As Double = Poly({0.0, 0.221157, -0.147981, -2.07119, 4.434685, -2.706056}, rsn) - m(1) / ssumm2
                Dim i1 As Integer, fac As Double
                If n > 5 Then
                    i1 = 3
                    Dim a2 As Double = -m(2) / ssumm2 + Poly({0.0, 0.042981, -0.293762, -1.752461, 5.682633, -3.582633}, rsn)
                    fac = Math.Sqrt((summ2 - 2 * m(1) * m(1) - 2 * m(2) * m(2)) / (1 - 2 * a1 * a1 - 2 * a2 * a2))
                    a(2) = a2
                Else
                    i1 = 2
                    fac = Math.Sqrt((summ2 - 2 * m(1) * m(1)) / (1 - 2 * a1 * a1))
                End If
                a(1) = a1
                For i As Integer = i1 To nn2
                    a(i) = -m(i) / fac
                Next
            End If

            ' W is the squared correlation of the ordered values with the coefficients.
            Dim mean As Double = 0
            For i As Integer = 1 To n
                mean += x(i)
            Next
            mean /= n
            Dim ssq As Double = 0, num As Double = 0
            For i As Integer = 1 To n
                ssq += (x(i) - mean) ^ 2
            Next
            For i As Integer = 1 To nn2
                num += a(i) * (x(n + 1 - i) - x(i))
            Next
            W = num * num / ssq
            If W > 1 Then W = 1

            If n = 3 Then
                Prob = Math.Max(0, 6 / Math.PI * (Math.Asin(Math.Sqrt(W)) - Math.Asin(Math.Sqrt(0.75))))
                Return
            End If
            Dim w1 As Double = Math.Log(1 - W)
            Dim mu, s, z As Double
            If n <= 11 Then
                Dim gamma As Double = Poly({-2.273, 0.459}, n)
                If w1 >= gamma Then
                    Prob = 1.0E-99
                    Return
                End If
                w1 = -Math.Log(gamma - w1)
                mu = Poly({0.544, -0.39978, 0.025054, -0.0006714}, n)
                s = Math.Exp(Poly({1.3822, -0.77857, 0.062767, -0.0020322}, n))
            Else
                Dim xx As Double = Math.Log(n)
                mu = Poly({-1.5861, -0.31082, -0.083751, 0.0038915}, xx)
                s = Math.Exp(Poly({-0.4803, -0.082676, 0.0030302}, xx))
            End If
            z = (w1 - mu) / s
            Prob = 1 - MathHelper2.NormalCdf(z)
        End Sub

        ''' <summary>
        ''' D'Agostino's skewness test of x(1..n) (n of 8 or more): Z and its p-value over Tails
        ''' tails (1 or 2). ErrorCode is 0, 1 when n is below 8, 6 when all values are equal.
        ''' </summary>
        Public Sub ComputeSkewnessTest(ByVal n As Integer, ByVal x() As Double, ByVal Tails As Integer, ByRef Z As Double, ByRef Prob As Double, ByRef ErrorCode As Integer)
            ErrorCode = 0
            If n < 8 Then
                ErrorCode = 1
                Return
            End If
            Dim mean As Double = 0
            For i As Integer = 1 To n
                mean += x(i)
            Next
            mean /= n
            Dim m2 As Double = 0, m3 As Double = 0
            For i As Integer = 1 To n
                m2 += (x(i) - mean) ^ 2
                m3 += (x(i) - mean) ^ 3
            Next
            m2 /= n
            m3 /= n
            If m2 <= 0 Then
                ErrorCode = 6
                Return
            End If
            Dim b1 As Double = m3 / m2 ^ 1.5
            Dim y As Double = b1 * Math.Sqrt((n + 1) * (n + 3) / (6.0 * (n - 2)))
            Dim beta2 As Double = 3.0 * (n * n + 27 * n - 70) * (n + 1) * (n + 3) / ((n - 2.0) * (n + 5) * (n + 7) * (n + 9))
            Dim w2 As Double = -1 + Math.Sqrt(2 * (beta2 - 1))
            Dim delta As Double = 1 / Math.Sqrt(Math.Log(Math.Sqrt(w2)))
            Dim alpha As Double = Math.Sqrt(2 / (w2 - 1))
            Dim t As Double = y / alpha
            Z = delta * Math.Log(t + Math.Sqrt(t * t + 1))
            If Tails = 1 Then
                Prob = 1 - MathHelper2.NormalCdf(Math.Abs(Z))
            Else
                Prob = 2 * (1 - MathHelper2.NormalCdf(Math.Abs(Z)))
            End If
        End Sub

        Private Function Poly(ByVal c() As Double, ByVal x As Double) As Double
            Dim r As Double = 0
            For i As Integer = c.Length - 1 To 0 Step -1
                r = r * x + c(i)
            Next
            Return r
        End Function

    End Module
End Namespace

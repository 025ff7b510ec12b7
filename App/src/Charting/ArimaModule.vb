Namespace Charting
''' <summary>
''' The seasonal ARIMA computations of ARIMA11 and CorrelogramReport. Polynomials use the
''' Box-Jenkins signs: phi(B) = 1 - phi1 B - ..., theta(B) = 1 - theta1 B - ..., and the model
''' w(t) = sum phi*(i) w(t-i) + a(t) - sum theta*(j) a(t-j).
''' </summary>
Module ArimaModule

    ''' <summary>
    ''' Expands phi(B) Phi(B^s) (1-B)^d (1-B^s)^D into the generalized AR coefficients arExp(1..nAr)
    ''' and theta(B) Theta(B^s) into the MA coefficients maExp(1..nMa) (terms past the product are
    ''' zero), and gives the psi weights psi(1..leads) of the forecast errors:
    ''' psi(j) = sum phi*(i) psi(j-i) - theta*(j), psi(0) = 1.
    ''' </summary>
    Public Sub ComputeMaPolynomial(ByVal leads As Integer, ByVal p As Integer, ByVal sp As Integer, ByVal d As Integer, ByVal sd As Integer, ByVal s As Integer, ByVal q As Integer, ByVal sq As Integer, ByVal nAr As Integer, ByVal nMa As Integer, ByRef phi() As Double, ByRef sPhi() As Double, ByRef theta() As Double, ByRef sTheta() As Double, ByRef psi() As Double, ByRef arExp() As Double, ByRef maExp() As Double)
        Dim poly() As Double = {1.0#}
        Dim i, j As Integer
        Dim c() As Double
        Dim psiAll() As Double
        ' AR side as a polynomial in B with a leading 1: 1 - sum phi*(i) B^i.
        poly = MultiplyBy(poly, LagPolynomial(phi, p, 1))
        poly = MultiplyBy(poly, LagPolynomial(sPhi, sp, s))
        For i = 1 To d
            poly = MultiplyBy(poly, New Double() {1.0#, -1.0#})
        Next i
        For i = 1 To sd
            c = New Double(s) {}
            c(0) = 1.0# : c(s) = -1.0#
            poly = MultiplyBy(poly, c)
        Next i
        ReDim arExp(Math.Max(nAr, 0))
        For i = 1 To Math.Min(nAr, UBound(poly))
            arExp(i) = -poly(i)
        Next i
        poly = New Double() {1.0#}
        poly = MultiplyBy(poly, LagPolynomial(theta, q, 1))
        poly = MultiplyBy(poly, LagPolynomial(sTheta, sq, s))
        ReDim maExp(Math.Max(nMa, 0))
        For i = 1 To Math.Min(nMa, UBound(poly))
            maExp(i) = -poly(i)
        Next i
        ReDim psiAll(Math.Max(leads, 0))
        psiAll(0) = 1.0#
        For j = 1 To leads
            If j <= nMa Then psiAll(j) = -maExp(j)
            For i = 1 To Math.Min(j, nAr)
                psiAll(j) = psiAll(j) + arExp(i) * psiAll(j - i)
            Next i
        Next j
        ReDim psi(Math.Max(leads, 0))
        For j = 1 To leads
            psi(j) = psiAll(j)
        Next j
    End Sub

    ''' <summary>1 - c(1) B^s - c(2) B^2s - ... for the first n coefficients of c.</summary>
    Private Function LagPolynomial(ByRef coef() As Double, ByVal n As Integer, ByVal s As Integer) As Double()
        Dim r(Math.Max(n, 0) * Math.Max(s, 1)) As Double
        r(0) = 1.0#
        For i As Integer = 1 To n
            r(i * Math.Max(s, 1)) = -coef(i)
        Next i
        Return r
    End Function

    Private Function MultiplyBy(ByVal a() As Double, ByVal b() As Double) As Double()
        Dim r(UBound(a) + UBound(b)) As Double
        For i As Integer = 0 To UBound(a)
            For j As Integer = 0 To UBound(b)
                r(i + j) = r(i + j) + a(i) * b(j)
            Next j
        Next i
        Return r
    End Function

    ''' <summary>
    ''' Box-Jenkins back-forecasting. The series w stands at w(off + 1 .. off + n); the arrays run to
    ''' total. The backward model gives e(t) (eBack), from which w is forecast back into the lead
    ''' slots; the forward pass then gives the residuals a(t) (resid) from the first lead slot on,
    ''' and ss their sum of squares. A run that blows up (a non-invertible model) gives ss = -100.
    ''' phi, theta are the regular and sPhi, sTheta the seasonal (period s) coefficients.
    ''' </summary>
    Public Sub ForwardBackwardPass(ByRef resid() As Double, ByRef w() As Double, ByRef eBack() As Double, ByRef phi() As Double, ByRef sPhi() As Double, ByRef theta() As Double, ByRef sTheta() As Double, ByVal s As Integer, ByVal off As Integer, ByVal n As Integer, ByVal total As Integer, ByVal pad As Integer, ByVal p As Integer, ByVal q As Integer, ByVal sp As Integer, ByVal sq As Integer, ByRef ss As Double)
        Dim arExp() As Double = Nothing, maExp() As Double = Nothing, psi() As Double = Nothing
        Dim nAr, nMa, t, i, last, first As Integer
        Dim v As Double
        If s < 1 Then s = 1
        nAr = p + sp * s
        nMa = q + sq * s
        ComputeMaPolynomial(0, p, sp, 0, 0, s, q, sq, nAr, nMa, phi, sPhi, theta, sTheta, psi, arExp, maExp)
        ReDim resid(total)
        ReDim eBack(total)
        For t = 1 To off
            w(t) = 0.0#
        Next t
        last = off + n
        ' Backward residuals: e(t) = w(t) - sum phi* w(t+i) + sum theta* e(t+j), from the end
        ' (where the later e are taken as 0) back to the first observation.
        For t = last - nAr To off + 1 Step -1
            v = w(t)
            For i = 1 To nAr
                v = v - arExp(i) * w(t + i)
            Next i
            For i = 1 To nMa
                If t + i <= last Then v = v + maExp(i) * eBack(t + i)
            Next i
            eBack(t) = v
        Next t
        ' Back-forecasts: e(t) = 0 before the series, so w(t) = sum phi* w(t+i) - sum theta* e(t+j).
        For t = off To 1 Step -1
            v = 0.0#
            For i = 1 To nAr
                v = v + arExp(i) * w(t + i)
            Next i
            For i = 1 To nMa
                If t + i > off And t + i <= last Then v = v - maExp(i) * eBack(t + i)
            Next i
            w(t) = v
            If Double.IsNaN(v) OrElse Math.Abs(v) > 1.0E+150 Then ss = -100 : Exit Sub
        Next t
        ' Forward residuals from the first back-forecast: a(t) = w(t) - sum phi* w(t-i) + sum theta* a(t-j).
        first = 1
        ss = 0.0#
        For t = first To last
            v = w(t)
            For i = 1 To nAr
                If t - i >= first Then v = v - arExp(i) * w(t - i)
            Next i
            For i = 1 To nMa
                If t - i >= first Then v = v + maExp(i) * resid(t - i)
            Next i
            resid(t) = v
            ss = ss + v * v
        Next t
        If Double.IsNaN(ss) OrElse Double.IsInfinity(ss) OrElse ss > 1.0E+300 Then ss = -100
    End Sub

End Module
End Namespace

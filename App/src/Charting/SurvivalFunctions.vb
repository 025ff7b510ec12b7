' Fits a two-parameter lifetime distribution to count-weighted, censored failure times by maximum
' likelihood, and also supplies a hazard helper and a boundary-corrected kernel weight. FitModel
' seeds a location and a spread from the data, refines them with a differential-evolution
' population search, then takes damped Newton steps whose gradient and Hessian come from finite
' differences of LogLikelihood. The shared state is the group's wMLE. FitModel writes either a
' trial point into row 2 of wMLE.B or the current estimate into row 1 before each LogLikelihood
' call. Each such call can raise the best-so-far in wMLE.MxLike, which the restart logic later
' reads back. After the Newton stage, the inverted finite-difference matrix gives the standard
' errors and confidence bounds stored on wMLE.
#Region " Imports "

Imports System.Math

#End Region

Namespace Charting
''' <summary>
''' These functions work on pr.Groups(pr.CurrentGroup). Fit state, estimates and best-so-far values
''' live in its wMLE.
''' </summary>
Module SurvivalFunctions

#Region "Likelihoods"
    '--------------------------------------------------------------------------------
    'Density  Computes the probability density function at x.

    Function Density(ByRef x As Double, ByRef PDFType As Integer, ByRef BV() As Double) As Double

        Dim Z As Double
        Dim Scale As Double
        Dim Shape As Double
        Dim expMu As Double
        Dim K As Double
        Dim Dens As Double
        Dim Term As Double

        ' Returns zero when BV(2) is zero or x is not positive. Otherwise each case returns
        ' density divided by survival at x, which is the hazard rate, not the plain density. BV(1)
        ' acts as the location (the shape for Weibull) and BV(2) as the spread (the scale for
        ' Weibull). For example, Weibull with BV(1) 2 and BV(2) 10 at x 5 gives 0.2 times 0.5,
        ' which is 0.1.
        If BV(2) <> 0 And x > 0 Then
            Select Case PDFType
                Case 8                   'Weibull
                    Density = (BV(1) / BV(2)) * ((x / BV(2)) ^ (BV(1) - 1))
                Case 4                   'Exponential
                    ' The exponential hazard is constant, so x matters only through the positivity
                    ' check above.
                    Density = 1 / BV(2)
                Case 5                   'Extreme Value
                    ' For this form the density over the survival reduces to this single
                    ' exponential term, so no survival value is computed.
                    Density = 1 / BV(2) * Exp((x - BV(1)) / BV(2))
                Case 3                   'Normal (Gaussian)
                    Z = (x - BV(1)) / BV(2)
                    ' Dens is the normal density at Z. Dividing it by the upper tail 1 -
                    ' NormalCdf(Z) gives the hazard. When the tail is zero, the division is
                    ' skipped and Density keeps its default of zero.
                    Dens = 1 / Sqrt(6.28318530717958) / BV(2) * Exp(-Z * Z / 2)
                    Term = 1 - MathHelper2.NormalCdf(Z)
                    If Term > 0 Then Density = Dens / Term
                Case 1                   'Lognormal base 10
                    K = 0.17325843097624179
                    ' Z is taken on the base-10 log of x. The trailing division by x in Dens is
                    ' the change of variable from log time back to time.
                    Z = (MathHelper.Log10(x) - BV(1)) / BV(2)
                    Dens = K / BV(2) * Exp(-Z * Z / 2) / x
                    Term = 1 - MathHelper2.NormalCdf(Z)
                    If Term > 0 Then Density = Dens / Term
                Case 2                   'Lognormal natural
                    ' Same as the base-10 case, but on the natural log of x.
                    Z = (Log(x) - BV(1)) / BV(2)
                    Dens = 1 / Sqrt(6.28318530717958) / BV(2) * Exp(-Z * Z / 2) / x
                    Term = 1 - MathHelper2.NormalCdf(Z)
                    If Term > 0 Then Density = Dens / Term
                Case 6                   'Log-logistic
                    ' Shape is the reciprocal of the spread, and Scale starts as the exponent
                    ' -BV(1)/BV(2). When that exponent is 300 or more, Exp is skipped and Density
                    ' stays zero.
                    Shape = 1 / BV(2)
                    Scale = -BV(1) / BV(2)
                    If Scale < 300 Then
                        Scale = Exp(Scale)
                        expMu = x ^ Shape
                        ' Example: BV(1) 0 and BV(2) 1 at x 1 give Shape 1, Scale 1 and expMu 1,
                        ' so Density is 1 / (1 + 1) = 0.5.
                        Density = Shape * Scale * expMu / x / (1 + Scale * expMu)
                    End If
                Case 7                   'Logistic
                    Z = (x - BV(1)) / BV(2)
                    ' The logistic hazard equals the cdf divided by the spread, which is what this
                    ' line computes. Z at or below -300 skips the very large Exp(-Z) and leaves
                    ' Density at zero. Z = 0 gives 1 / (2 * BV(2)).
                    If Z > -300 Then Density = 1 / BV(2) / (1 + Exp(-Z))
                ' Any other PDFType returns zero, because Density is never assigned.
                Case Else
                    Term = 1
            End Select
        Else
            Density = 0
        End If

    End Function

    '--------------------------------------------------------------------------------
    'KernelWeight  Computes the kernel weight at x for the data value Xi, with
    'a boundary correction near zero and near Upper.
    Function KernelWeight(ByRef KernelType As Integer, ByRef Bandwidth As Double, ByRef x As Double, ByRef Xi As Double, ByRef Upper As Double) As Double

        Dim q As Double
        Dim u As Double
        Dim u2 As Double
        Dim a As Double
        Dim b As Double
        Dim c As Double
        Dim Boundary As Integer = 0
        ' w starts at zero, so every path that sets no weight returns 0. That includes x at or
        ' beyond Upper, points outside the support, and unknown kernel types.
        Dim w As Double = 0
        Dim t As Double
        Dim tPow As Double
        Dim q2 As Double
        Dim q3 As Double
        Dim q4 As Double

        ' There are three regions. When x is at least one Bandwidth from both 0 and Upper, the
        ' plain kernel is used. When x lies within Bandwidth of Upper, or below Bandwidth, the
        ' boundary kernel is used, with q as the distance to that edge in bandwidths.
        If x >= Bandwidth Then
            If x <= Upper - Bandwidth Then
                ' u is the scaled distance, and the plain kernel is nonzero only for u squared up
                ' to 1.
                u = (x - Xi) / Bandwidth
                u2 = u * u
                If Not (u2 > 1 Or u2 < 0) Then
                    Select Case KernelType
                        ' Types 0, 1 and 2 are the uniform (height 0.5), Epanechnikov and biweight
                        ' shapes, each integrating to one over [-1, 1].
                        Case 0
                            w = 0.5
                        Case 1
                            w = 0.75 * (1 - u2)
                        Case 2
                            w = 0.9375 * (1 - u2) ^ 2
                    End Select
                End If
            ElseIf x < Upper Then
                ' Near Upper, u is measured as Xi - x, the reverse of the interior case. This
                ' mirroring lets the same boundary formulas below serve both edges, with support
                ' [-1, q].
                q = (Upper - x) / Bandwidth
                u = (Xi - x) / Bandwidth
                If -1 <= u And u <= q Then Boundary = 1
            End If
        Else
            ' Near zero, q = x / Bandwidth is below 1, and the support of u is cut to [-1, q].
            q = x / Bandwidth
            u = (x - Xi) / Bandwidth
            If -1 <= u And u <= q Then Boundary = 1
        End If

        ' Each boundary weight is linear in u (times the kernel shape for types 1 and 2), and at q
        ' = 1 it matches the interior kernel. For type 0, t = 2 gives 0 + 8/16 = 0.5. For type 1,
        ' c = 4 and a = 64/64 = 1 with b = 0. For type 2, a = 128/128 = 1 with b = 0. So the
        ' weight is continuous where the regions meet.
        If Boundary = 1 Then
            t = 1 + q
            Select Case KernelType
                Case 0
                    ' At q = 0 (x at zero), t = 1 and w = 6u + 4 for u in [-1, 0], which
                    ' integrates to one over that support.
                    w = 6 * (1 - q) / t ^ 3 * u
                    w = w + 4 * (1 + q * q * q) / t ^ 4
                Case 1
                    tPow = t ^ 4
                    q2 = q * q
                    ' a and b share the denominator t^4 * c. For example, q = 0 gives t = 1, c =
                    ' 19, a = 128/19 and b = 240/19.
                    c = 19 - 18 * q + 3 * q2
                    a = 64 * (2 - 4 * q + 6 * q2 - 3 * q2 * q)
                    a = a / (tPow * c)
                    b = 240 * (1 - q) ^ 2
                    b = b / (tPow * c)
                    w = 0.75 * (1 - u * u) * (a + b * u)
                Case 2
                    tPow = t ^ 5
                    q2 = q * q
                    q3 = q2 * q
                    q4 = q3 * q
                    ' The biweight version uses t^5 and a quartic c. At q = 0 this gives c = 81, a
                    ' = 512/81 and b = 1120/81.
                    c = tPow * (81 - 168 * q + 126 * q2 - 40 * q3 + 5 * q4)
                    a = 64 * (8 - 24 * q + 48 * q2 - 45 * q3 + 15 * q4)
                    a = a / c
                    b = 1120 * (1 - q) ^ 3
                    b = b / c
                    w = 0.9375 * (1 - u * u) ^ 2
                    w = w * (a + b * u)
            End Select
        End If

        KernelWeight = w
    End Function

    '--------------------------------------------------------------------------------
    'LogLikelihood  Computes the log-likelihood given the current estimates of
    'the bvs in row Which of B.  Returns LL.
    Function LogLikelihood(ByRef Which As Integer, ByRef pr As StatisticalRecords.ChartSettings, ByRef Row() As StatisticalRecords.WeibullRowType) As Double
        Dim j As Integer
        ' CurrentGroup selects the group and DistributionType the distribution. Which picks the row of
        ' wMLE.B to evaluate; FitModel passes 1 for the current estimate and 2 for trial points.
        Dim CurGroup As Integer = pr.CurrentGroup
        Dim n As Integer = pr.Groups(CurGroup).N

        Dim Temp As Double
        Dim Temp1 As Double
        Dim k As Double

        Dim Z As Double
        Dim Z0 As Double
        Dim expZ As Double
        Dim expZ0 As Double
        Dim prZ0 As Double

        Dim Alpha As Double
        Dim pdfN As Double
        Dim bv1 As Double
        Dim bv2 As Double

        Dim th As Double         'threshold

        With pr.Groups(CurGroup)
            th = .wMLE.Threshold.Value
            ' Column 1 of the chosen row is the location on the distribution's scale and column 2
            ' is the spread.
            bv1 = .wMLE.B(Which, 1)
            bv2 = .wMLE.B(Which, 2)

            'Loop and sum observations

            LogLikelihood = 0
            ' Every branch builds the Count-weighted sum of log contributions over rows 1..n,
            ' chosen by Censor. Code 0 adds the log survival at Time, 1 the log density, 2 the log
            ' cdf, and 3 the log probability between Time0 and Time. Times are shifted by the
            ' threshold first. A spread of zero or less skips the loop and scores the -1.7E+308
            ' sentinel.
            Select Case pr.DistributionType
                Case 4, 8
                    'Exponential - Weibull
                    Temp = 0

                    If bv2 > 0 Then
                        ' Temp1 is the log of the spread. It is subtracted once in each exact
                        ' observation's log density.
                        Temp1 = Log(bv2)
                        For j = 1 To n
                            With Row(j)
                                If .Count > 0 Then
                                    k = .Time - th
                                    ' A shifted time at or below zero cannot be scored normally. A
                                    ' right-censored row there adds 0, the log of survival 1. Any
                                    ' other censor code adds a -1E+24 penalty, which is heavy but
                                    ' keeps the sum finite.
                                    If k <= 0 Then
                                        If .Censor = 0 Then
                                            pdfN = 0
                                        Else
                                            pdfN = -1.0E+24
                                        End If
                                    Else
                                        'Augment log lkhd for this time.
                                        k = Log(k)
                                        ' Exponential and Weibull are fitted on log time as a
                                        ' smallest-extreme-value location and spread family, and Z
                                        ' is the standardized log time.
                                        Z = (k - bv1) / bv2
                                        Select Case .Censor
                                            Case 0     'Exp
                                                ' The log survival is -exp(Z). Z is capped at 300 so
                                                ' Exp stays finite, since exp(300) is about
                                                ' 1.9E+130.
                                                If Z < 300 Then
                                                    pdfN = -Exp(Z)
                                                Else
                                                    pdfN = -Exp(300)
                                                End If

                                            Case 1     'extreme value
                                                If Z < 300 Then
                                                    expZ = Exp(Z)
                                                Else
                                                    expZ = Exp(300)
                                                End If
                                                ' This is the log density of the log time minus k,
                                                ' where k is the Jacobian from log time back to
                                                ' time.
                                                pdfN = Z - Temp1 - expZ - k

                                            Case 2     'Cum extreme value
                                                If Z < 300 Then
                                                    expZ = Exp(Z)
                                                Else
                                                    expZ = Exp(300)
                                                End If
                                                ' expZ now holds the survival exp(-exp(Z)), and the
                                                ' log cdf is log(1 - survival). When the survival
                                                ' rounds to 1, the penalty replaces log(0).
                                                expZ = Exp(-expZ)
                                                If expZ < 1 Then
                                                    pdfN = Log(Abs(1 - expZ))
                                                Else
                                                    pdfN = -1.0E+24
                                                End If

                                            Case 3     'Interval
                                                'Compute cdf of Time0
                                                expZ0 = .Time0 - th
                                                ' An interval whose lower end Time0 is at or before
                                                ' the threshold is scored as left-censored at Time.
                                                If expZ0 <= 0 Then
                                                    If Z < 300 Then
                                                        expZ = Exp(Z)
                                                    Else
                                                        expZ = Exp(300)
                                                    End If
                                                    expZ = Exp(-expZ)
                                                    If expZ < 1 Then
                                                        pdfN = Log(Abs(1 - expZ))
                                                    Else
                                                        pdfN = -1.0E+24
                                                    End If
                                                Else
                                                    expZ0 = Log(expZ0)
                                                    Z0 = (expZ0 - bv1) / bv2
                                                    ' Both ends become survival values, and the interval
                                                    ' probability is their difference. Abs makes the
                                                    ' result the same whichever end is larger.
                                                    If Z < 300 Then
                                                        pdfN = Exp(-Exp(Z))
                                                    Else
                                                        pdfN = 0
                                                    End If
                                                    If Z0 < 300 Then
                                                        prZ0 = Exp(-Exp(Z0))
                                                    Else
                                                        prZ0 = 0
                                                    End If
                                                    If Abs(pdfN - prZ0) > 0 Then
                                                        pdfN = Log(Abs(pdfN - prZ0))
                                                    Else
                                                        'Use obs pdf
                                                        If Z < 300 Then
                                                            expZ = Exp(Z)
                                                        Else
                                                            expZ = Exp(300)
                                                        End If
                                                        pdfN = Z - Temp1 - expZ - k
                                                    End If
                                                End If
                                        End Select
                                    End If
                                    ' A row counts .Count times, standing for that many identical
                                    ' observations.
                                    Temp = Temp + pdfN * .Count
                                End If
                            End With
                        Next j

                        ' A sum of exactly zero is replaced by the sentinel, so such a data set
                        ' scores at the bottom instead of at zero. This happens, for example, when
                        ' no row has a positive Count, or every counted row is right-censored at
                        ' or before the threshold.
                        If Temp = 0 Then Temp = -1.7E+308
                        LogLikelihood = Temp
                    Else
                        Temp = -1.7E+308
                        LogLikelihood = -1.7E+308
                    End If

                Case 1
                    'Log-Normal Base 10
                    Temp = 0
                    If bv2 > 0 Then
                        Alpha = -1.75297097845263
                        Temp1 = Log(bv2)
                        For j = 1 To n
                            With Row(j)
                                If .Count > 0 Then
                                    k = .Time - th
                                    If k <= 0 Then
                                        If .Censor = 0 Then
                                            pdfN = 0
                                        Else
                                            pdfN = -1.0E+24
                                        End If
                                    Else
                                        'Augment log lkhd for this time.
                                        k = MathHelper.Log10(k)
                                        ' Base-10 lognormal scores log10 of the shifted time, and
                                        ' Z is its standard normal score.
                                        Z = (k - bv1) / bv2
                                        Select Case .Censor
                                            Case 0     'rc = exp
                                                ' For a right-censored row this is the log of the
                                                ' upper normal tail, with the penalty when that tail
                                                ' is zero.
                                                pdfN = 1 - MathHelper2.NormalCdf(Z)
                                                If pdfN > 0 Then
                                                    pdfN = Log(pdfN)
                                                Else
                                                    pdfN = -1.0E+24
                                                End If

                                            Case 1     'pdf
                                                ' For an exact row, Alpha, the log spread and the
                                                ' squared score form the log density. The k term
                                                ' accounts for the change from log10 time to time.
                                                pdfN = Alpha - Temp1 - 0.5 * Z * Z - k * 2.30258509299405

                                            Case 2     'cdf
                                                pdfN = MathHelper2.NormalCdf(Z)
                                                If pdfN > 0 Then
                                                    pdfN = Log(pdfN)
                                                Else
                                                    pdfN = -1.0E+24
                                                End If

                                            Case 3     'interval
                                                'Compute z at time
                                                expZ0 = .Time0 - th
                                                If expZ0 <= 0 Then
                                                    ' When Time0 is at or before the threshold, the
                                                    ' interval is scored as left-censored at Time.
                                                    pdfN = MathHelper2.NormalCdf(Z)
                                                    If pdfN > 0 Then
                                                        pdfN = Log(pdfN)
                                                    Else
                                                        pdfN = -1.0E+24
                                                    End If
                                                Else
                                                    'Compute cdf of Time0
                                                    expZ0 = MathHelper.Log10(expZ0)
                                                    Z0 = (expZ0 - bv1) / bv2
                                                    ' The interval probability is the difference of the
                                                    ' normal cdf at the two ends. If the two values are
                                                    ' equal, the exact log density at Time is used
                                                    ' instead.
                                                    pdfN = MathHelper2.NormalCdf(Z)
                                                    prZ0 = MathHelper2.NormalCdf(Z0)
                                                    If Abs(pdfN - prZ0) > 0 Then
                                                        pdfN = Log(Abs(pdfN - prZ0))
                                                    Else
                                                        'Use pdf at mid point
                                                        pdfN = Alpha - Temp1 - 0.5 * Z * Z - k * 2.30258509299405
                                                    End If
                                                End If
                                        End Select
                                    End If
                                    Temp = Temp + pdfN * .Count
                                End If
                            End With
                        Next j

                        If Temp = 0 Then Temp = -1.7E+308
                        LogLikelihood = Temp
                    Else
                        Temp = -1.7E+308
                        LogLikelihood = -1.7E+308
                    End If

                Case 2
                    'Log-Normal Natural Base
                    Temp = 0
                    If bv2 > 0 Then
                        Alpha = -0.918938533204672
                        Temp1 = Log(bv2)
                        For j = 1 To n
                            With Row(j)
                                If .Count > 0 Then
                                    k = .Time - th
                                    If k <= 0 Then
                                        If .Censor = 0 Then
                                            pdfN = 0
                                        Else
                                            pdfN = -1.0E+24
                                        End If
                                    Else
                                        'Augment log lkhd for this time.
                                        k = Log(k)
                                        ' Natural-log lognormal has the same structure as base 10,
                                        ' but Z uses Log, and the exact term subtracts k directly.
                                        Z = (k - bv1) / bv2
                                        Select Case .Censor
                                            Case 0     'rc = exp
                                                pdfN = 1 - MathHelper2.NormalCdf(Z)
                                                If pdfN > 0 Then
                                                    pdfN = Log(pdfN)
                                                Else
                                                    pdfN = -1.0E+24
                                                End If
                                            Case 1     'pdf
                                                pdfN = Alpha - Temp1 - 0.5 * Z * Z - k
                                            Case 2     'cdf
                                                pdfN = MathHelper2.NormalCdf(Z)
                                                If pdfN > 0 Then
                                                    pdfN = Log(pdfN)
                                                Else
                                                    pdfN = -1.0E+24
                                                End If
                                            Case 3     'interval
                                                'Compute z at time
                                                expZ0 = .Time0 - th
                                                If expZ0 <= 0 Then
                                                    pdfN = MathHelper2.NormalCdf(Z)
                                                    If pdfN > 0 Then
                                                        pdfN = Log(pdfN)
                                                    Else
                                                        pdfN = -1.0E+24
                                                    End If
                                                Else
                                                    'Compute cdf of Time0
                                                    expZ0 = Log(expZ0)
                                                    Z0 = (expZ0 - bv1) / bv2
                                                    pdfN = MathHelper2.NormalCdf(Z)
                                                    prZ0 = MathHelper2.NormalCdf(Z0)
                                                    ' Unlike the base-10 case, equal cdf values at both
                                                    ' ends get the -1E+24 penalty instead of a density
                                                    ' fallback.
                                                    If Abs(pdfN - prZ0) > 0 Then
                                                        pdfN = Log(Abs(pdfN - prZ0))
                                                    Else
                                                        pdfN = -1.0E+24
                                                    End If
                                                End If
                                        End Select
                                    End If
                                    Temp = Temp + pdfN * .Count
                                End If
                            End With
                        Next j

                        If Temp = 0 Then Temp = -1.7E+308
                        LogLikelihood = Temp
                    Else
                        Temp = -1.7E+308
                        LogLikelihood = -1.7E+308
                    End If

                Case 3
                    'Normal
                    Temp = 0
                    If bv2 > 0 Then
                        Alpha = -0.918938533204672
                        Temp1 = Log(bv2)
                        For j = 1 To n
                            With Row(j)
                                If .Count > 0 Then
                                    k = .Time - th
                                    If k <= 0 Then
                                        If .Censor = 0 Then
                                            pdfN = 0
                                        Else
                                            pdfN = -1.0E+24
                                        End If
                                    Else
                                        'Augment log lkhd for this time.
                                        Z = (k - bv1) / bv2
                                        Select Case .Censor
                                            Case 0     'rc = exp
                                                pdfN = 1 - MathHelper2.NormalCdf(Z)
                                                If pdfN > 0 Then
                                                    pdfN = Log(pdfN)
                                                Else
                                                    pdfN = -1.0E+24
                                                End If
                                            Case 1     'pdf
                                                ' The exact normal log density is Alpha minus the
                                                ' log spread minus half the squared score.
                                                pdfN = Alpha - Temp1 - 0.5 * Z * Z
                                            Case 2     'cdf
                                                pdfN = MathHelper2.NormalCdf(Z)
                                                If pdfN > 0 Then
                                                    pdfN = Log(pdfN)
                                                Else
                                                    pdfN = -1.0E+24
                                                End If
                                            Case 3     'interval
                                                'Compute z at time
                                                expZ0 = .Time0 - th
                                                If expZ0 <= 0 Then
                                                    pdfN = MathHelper2.NormalCdf(Z)
                                                    If pdfN > 0 Then
                                                        pdfN = Log(pdfN)
                                                    Else
                                                        pdfN = -1.0E+24
                                                    End If
                                                Else
                                                    expZ0 = .Time0 - th
                                                    Z0 = (expZ0 - bv1) / bv2
                                                    pdfN = MathHelper2.NormalCdf(Z)
                                                    prZ0 = MathHelper2.NormalCdf(Z0)
                                                    If Abs(pdfN - prZ0) > 0 Then
                                                        ' As in the natural lognormal case, equal cdf values
                                                        ' at the two ends get the penalty.
                                                        pdfN = Log(Abs(pdfN - prZ0))
                                                    Else
                                                        pdfN = -1.0E+24
                                                    End If
                                                End If
                                        End Select
                                    End If
                                    Temp = Temp + pdfN * .Count
                                End If
                            End With
                        Next j

                        If Temp = 0 Then Temp = -1.7E+308
                        LogLikelihood = Temp
                    Else
                        Temp = -1.7E+308
                        LogLikelihood = -1.7E+308
                    End If

                Case 5
                    'Extreme Value
                    Temp = 0
                    If bv2 > 0 Then
                        Temp1 = Log(bv2)

                        For j = 1 To n
                            With Row(j)
                                If .Count > 0 Then
                                    k = .Time - th
                                    If k <= 0 Then
                                        If .Censor = 0 Then
                                            pdfN = 0
                                        Else
                                            pdfN = -1.0E+24
                                        End If
                                    Else
                                        'Augment log lkhd for this time.
                                        Z = (k - bv1) / bv2
                                        Select Case .Censor
                                            Case 0
                                                If Z < 300 Then
                                                    pdfN = -Exp(Z)
                                                Else
                                                    pdfN = -Exp(300)
                                                End If

                                            Case 1     'pdf
                                                If Z < 300 Then
                                                    expZ = Exp(Z)
                                                Else
                                                    expZ = Exp(300)
                                                End If
                                                ' The exact log density is Z minus the log spread
                                                ' minus exp(Z), with exp(Z) capped as above.
                                                pdfN = Z - Temp1 - expZ

                                            Case 2     'cum pdf
                                                If Z < 300 Then
                                                    expZ = Exp(Z)
                                                Else
                                                    expZ = Exp(300)
                                                End If
                                                expZ = Exp(-expZ)
                                                If expZ < 1 Then
                                                    pdfN = Log(Abs(1 - expZ))
                                                Else
                                                    pdfN = -1.0E+24
                                                End If

                                            Case 3     'interval
                                                expZ0 = .Time0 - th
                                                If expZ0 <= 0 Then
                                                    If Z < 300 Then
                                                        expZ = Exp(Z)
                                                    Else
                                                        expZ = Exp(300)
                                                    End If
                                                    expZ = Exp(-expZ)

                                                    If expZ < 1 Then
                                                        pdfN = Log(Abs(1 - expZ))
                                                    Else
                                                        pdfN = -1.0E+24
                                                    End If
                                                Else
                                                    ' Z0 is the score of the raw shifted Time0, on the
                                                    ' same scale as Z. The survival values at the two
                                                    ' ends are then differenced as in the Weibull
                                                    ' branch.
                                                    Z0 = (expZ0 - bv1) / bv2
                                                    If Z < 300 Then
                                                        pdfN = Exp(-Exp(Z))
                                                    Else
                                                        pdfN = 0
                                                    End If
                                                    If Z0 < 300 Then
                                                        prZ0 = Exp(-Exp(Z0))
                                                    Else
                                                        prZ0 = 0
                                                    End If

                                                    If Abs(pdfN - prZ0) > 0 Then
                                                        pdfN = Log(Abs(pdfN - prZ0))
                                                    Else
                                                        'use pdf at mid point
                                                        If Z < 300 Then
                                                            expZ = Exp(Z)
                                                        Else
                                                            expZ = Exp(300)
                                                        End If
                                                        ' When both survival values round to the same
                                                        ' number, the exact log density at Time replaces the
                                                        ' interval probability.
                                                        pdfN = Z - Temp1 - expZ
                                                    End If
                                                End If
                                        End Select
                                    End If
                                    Temp = Temp + pdfN * .Count
                                End If
                            End With
                        Next j

                        If Temp = 0 Then Temp = -1.7E+308
                        LogLikelihood = Temp
                    Else
                        Temp = -1.7E+308
                        LogLikelihood = -1.7E+308
                    End If

                Case 6
                    'Log-Logistic
                    Temp = 0
                    If bv2 > 0 Then
                        Temp1 = Log(bv2)
                        For j = 1 To n
                            With Row(j)
                                If .Count > 0 Then
                                    k = .Time - th
                                    If k <= 0 Then
                                        If .Censor = 0 Then
                                            pdfN = 0
                                        Else
                                            pdfN = -1.0E+24
                                        End If
                                    Else
                                        'Augment log lkhd for this time.
                                        k = Log(k)
                                        ' Log-logistic scores log time, so the exact term below
                                        ' carries -k as its Jacobian.
                                        Z = (k - bv1) / bv2

                                        Select Case .Censor
                                            Case 0
                                                If Z < 300 Then
                                                    ' The log survival is -log(1 + e^Z). Above 300 it is
                                                    ' approximated by -Z, which is off by less than
                                                    ' e^-300.
                                                    pdfN = -Log(1 + Exp(Z))
                                                Else
                                                    pdfN = -Z
                                                End If

                                            Case 1
                                                'pdf
                                                If Z < 300 Then
                                                    ' For an exact row this is the logistic log density
                                                    ' of the log time, minus k and the log spread. For Z
                                                    ' of 300 or more, log(1 + e^Z) is taken as Z, giving
                                                    ' -2Z.
                                                    pdfN = -k - Temp1 + Z - 2 * Log(1 + Exp(Z))
                                                Else
                                                    pdfN = -k - Temp1 + Z - 2 * Z
                                                End If
                                            Case 2
                                                ' cdf
                                                pdfN = MathHelper2.LogisticCdf(Z)
                                                If pdfN > 0 Then
                                                    pdfN = Log(pdfN)
                                                Else
                                                    pdfN = -1.0E+24
                                                End If
                                            Case 3      'interval
                                                'Compute z at time
                                                expZ0 = .Time0 - th
                                                If expZ0 <= 0 Then
                                                    pdfN = MathHelper2.LogisticCdf(Z)
                                                    If pdfN > 0 Then
                                                        pdfN = Log(pdfN)
                                                    Else
                                                        pdfN = -1.0E+24
                                                    End If
                                                Else
                                                    expZ0 = Log(expZ0)
                                                    Z0 = (expZ0 - bv1) / bv2
                                                    pdfN = MathHelper2.LogisticCdf(Z)
                                                    prZ0 = MathHelper2.LogisticCdf(Z0)
                                                    If Abs(pdfN - prZ0) > 0 Then
                                                        pdfN = Log(Abs(pdfN - prZ0))
                                                    Else
                                                        pdfN = -1.0E+24
                                                    End If
                                                End If
                                        End Select
                                    End If
                                    Temp = Temp + pdfN * .Count
                                End If
                            End With
                        Next j

                        If Temp = 0 Then Temp = -1.7E+308
                        LogLikelihood = Temp
                    Else
                        Temp = -1.7E+308
                        LogLikelihood = -1.7E+308
                    End If

                Case 7
                    'Logistic
                    Temp = 0

                    If bv2 > 0 Then
                        Temp1 = Log(bv2)

                        For j = 1 To n
                            With Row(j)
                                If .Count > 0 Then
                                    k = .Time - th

                                    If k <= 0 Then
                                        ' Here a nonpositive shifted time is flagged by setting k
                                        ' to -1.7E+308 and tested on the next line. The outcome is
                                        ' the same 0 or penalty as in the other branches.
                                        k = -1.7E+308
                                    End If

                                    If k = -1.7E+308 Then
                                        If .Censor = 0 Then
                                            pdfN = 0
                                        Else
                                            pdfN = -1.0E+24
                                        End If
                                    Else
                                        'Augment log lkhd for this time.
                                        Z = (k - bv1) / bv2

                                        Select Case .Censor
                                            Case 0
                                                If Z < 300 Then
                                                    ' Logistic scores the shifted time itself, and log(1
                                                    ' / (1 + e^Z)) is its log survival.
                                                    pdfN = Log(1 / (1 + Exp(Z)))
                                                Else
                                                    pdfN = -Z
                                                End If

                                            Case 1
                                                'pdf
                                                If Z < 300 Then
                                                    ' This is the logistic log density with no Jacobian
                                                    ' term, since no log transform is applied.
                                                    pdfN = -Temp1 + Z - 2 * Log(1 + Exp(Z))
                                                Else
                                                    pdfN = -Temp1 + Z - 2 * Z
                                                End If
                                            Case 2
                                                'cdf
                                                pdfN = MathHelper2.LogisticCdf(Z)
                                                If pdfN > 0 Then
                                                    pdfN = Log(pdfN)
                                                Else
                                                    pdfN = -1.0E+24
                                                End If
                                            Case 3
                                                'interval
                                                'Compute z at time
                                                expZ0 = .Time0 - th
                                                If expZ0 <= 0 Then
                                                    pdfN = MathHelper2.LogisticCdf(Z)
                                                    If pdfN > 0 Then
                                                        pdfN = Log(pdfN)
                                                    Else
                                                        pdfN = -1.0E+24
                                                    End If
                                                Else
                                                    ' Z0 uses the raw shifted Time0, matching Z.
                                                    Z0 = (expZ0 - bv1) / bv2
                                                    pdfN = MathHelper2.LogisticCdf(Z)
                                                    prZ0 = MathHelper2.LogisticCdf(Z0)
                                                    If Abs(pdfN - prZ0) > 0 Then
                                                        pdfN = Log(Abs(pdfN - prZ0))
                                                    Else
                                                        pdfN = -1.0E+24
                                                    End If
                                                End If
                                        End Select
                                    End If
                                    Temp = Temp + pdfN * .Count
                                End If
                            End With
                        Next j
                        If Temp = 0 Then Temp = -1.7E+308
                        LogLikelihood = Temp
                    Else
                        Temp = -1.7E+308
                        LogLikelihood = -1.7E+308
                    End If
            End Select

            'Keep track of best so far.
            If Temp > .wMLE.MxLike.Likelihood Then
                ' The comparison uses the raw Temp, so sentinel and penalty scores take part too.
                ' Only a strict improvement replaces MxLike, copying columns 1..M of row Which.
                ' FitModel resets MxLike.Likelihood to the sentinel before fitting, and its
                ' restarts start from MxLike.B.
                .wMLE.MxLike.Likelihood = Temp
                For j = 1 To .wMLE.M
                    .wMLE.MxLike.B(j) = .wMLE.B(Which, j)
                Next j
            End If
        End With

    End Function

#End Region


#Region " Estimate Parms "
    '--------------------------------------------------------------------------------
    'FitModel
    '  Finds the maximum likelihood estimates, MLEs, of the shape and scale
    '  for the current group.
    Sub FitModel(ByRef pr As StatisticalRecords.ChartSettings, ByRef Row() As StatisticalRecords.WeibullRowType, ByRef PanelForm As BRAVATRO.PanelFrm)

        Dim which As Integer

        Dim i As Integer
        Dim j As Integer
        Dim ii As Integer

        Dim Temp As Double
        Dim LL As Double

        Dim MaxLL As Double
        Dim m As Integer
        Dim cg As Integer
        Dim Base() As Double
        Dim BasBV() As Double
        Dim Pop(,) As Double
        Dim PopLL() As Double
        Dim Best As Integer
        Dim Improved As Integer
        Dim Donor1 As Integer
        Dim Donor2 As Integer
        Dim DiffWeight As Double
        Dim CrossProb As Double
        Dim Trial As Double
        Dim Change As Double
        Dim CurGroup As Integer = pr.CurrentGroup
        Dim n As Integer = pr.Groups(CurGroup).N
        Dim th As Double
        Dim BasBV1 As Double
        Dim k As Double
        Dim kk As Double
        Dim Ave As Double
        Dim ConvIter As Integer
        Dim Series As Integer
        Dim StepMove As Double
        Dim Diff As Double
        Dim m1 As Double
        Dim m2 As Double
        Dim m3 As Double
        Dim lLR As Double
        Dim uLR As Double
        Dim MxChng As Double
        Dim sl As Double
        Dim skw As Double
        Dim sd As Double
        Dim Jiter As Integer
        Dim BSpread As Double
        Dim gxMinusB2 As Double
        Dim GRad() As Double
        Dim FMinus() As Double
        Dim BasisInc As Double
        Dim InvStatus As Double
        Dim Zval As Double
        Dim Ratio As Double
        Dim msgtxt As String

        With pr.Groups(CurGroup)
            ' The fit has three stages that share wMLE.B. Row 1 holds the estimate, and row 2
            ' holds the trial points that LogLikelihood scores. Row 0 is the basis each Newton
            ' step starts from, and row 3 receives a copy of each Newton run's start. M is fixed
            ' at two columns: location and spread.
            .wMLE.M = 2
            m = .wMLE.M

            ' The exponential (DistributionType 4) varies only the location, so cg = 1. The spread in
            ' column 2 stays at 1, which turns the Weibull likelihood into its exponential special
            ' case.
            If pr.DistributionType = 4 Then cg = 1 Else cg = m
            ' ReDim clears every row to zero. MxLike.Likelihood is reset to the sentinel so the
            ' first scored point becomes the best-so-far.
            ReDim .wMLE.B(3, m)
            .wMLE.MxLike.Likelihood = -1.7E+308

            pr.Groups(CurGroup).wMLE.MxLike.B = New Double(0 To m) {}

            th = .wMLE.Threshold.Value

            '----------------
            'Set basic value as the log of the mean of the times
            '----------------

            Temp = 0
            Ave = 0

            For i = 1 To n
                With Row(i)
                    ' Only rows with a positive Count and a Time beyond the threshold feed the
                    ' starting location, and Temp accumulates their total Count.
                    If .Count > 0 And .Time - th > 0 Then
                        Select Case .Censor
                            Case 0, 1, 2
                                Temp = Temp + .Count
                                ' TimeTransform picks the scale of the starting location: 1 is
                                ' natural log, 2 is log10, anything else is raw time. The start
                                ' lands near the optimum only when this scale matches the one
                                ' LogLikelihood uses for the distribution chosen by DistributionType.
                                Select Case pr.TimeTransform
                                    Case 1
                                        Ave = Ave + Log(.Time - th) * .Count
                                    Case 2
                                        Ave = Ave + MathHelper.Log10(.Time - th) * .Count
                                    Case Else
                                        Ave = Ave + (.Time - th) * .Count
                                End Select

                            Case 3
                                ' An interval row uses the midpoint of Time0 and Time, but only
                                ' when Time0 is positive and that midpoint lies beyond the
                                ' threshold. For example, Time0 4, Time 6 and threshold 1 give
                                ' Diff 4.
                                If .Time0 > 0 And (.Time + .Time0) / 2 - th > 0 Then
                                    Diff = (.Time + .Time0) / 2 - th
                                    Select Case pr.TimeTransform
                                        Case 1
                                            Ave = Ave + Log(Diff) * .Count
                                        Case 2
                                            Ave = Ave + MathHelper.Log10(Diff) * .Count
                                        Case Else
                                            Ave = Ave + Diff * .Count
                                    End Select
                                    Temp = Temp + .Count
                                End If
                        End Select
                    End If
                End With
            Next i

            ' With no usable rows, the starting location falls back to zero.
            If Temp > 0 Then
                Ave = Ave / Temp
            Else
                Ave = 0
            End If

            k = Ave

            'Now compute the standard deviation

            '----------------
            If pr.DistributionType <> 4 Then
                '----------------
                If pr.FixedSpread <> 0 Then
                    ' A nonzero FixedSpread overrides the estimated spread.
                    sd = pr.FixedSpread
                Else
                    ' The starting spread is the Count-weighted root mean square deviation of the
                    ' transformed Time from k. Interval rows enter here at Time rather than their
                    ' midpoint, and censored rows count as exact. For example, two rows of Count 1
                    ' at e^1 and e^3, with natural-log transform and threshold 0, give k = 2, sl =
                    ' 2, skw = 2 and sd = 1.
                    sl = 0
                    skw = 0
                    For j = 1 To n
                        With Row(j)
                            If .Count > 0 Then
                                If th < .Time Then
                                    skw = skw + .Count
                                    Select Case pr.TimeTransform
                                        Case 1
                                            sl = sl + .Count * (Log(.Time - th) - k) ^ 2
                                        Case 2
                                            sl = sl + .Count * (MathHelper.Log10(.Time - th) - k) ^ 2
                                        Case Else
                                            sl = sl + .Count * (.Time - th - k) ^ 2
                                    End Select
                                End If
                            End If
                        End With
                    Next j

                    If skw > 0 Then
                        sd = Sqrt(Abs(sl / skw))
                    Else
                        sd = 1
                    End If
                End If
                '----------------
            Else
                ' Exponential fixes the spread at 1, and only the location is searched.
                sd = 1
            End If

            .wMLE.B(1, 1) = k
            .wMLE.B(1, 2) = sd

            ' PopulationSize sets the member count, and StepSpread the half-width of the starting
            ' cloud. DifferentialWeight scales both the pull toward the best member and the donor
            ' difference. CrossoverProbability is the chance that the donor term is skipped.
            Series = pr.PopulationSize
            StepMove = pr.StepSpread
            ReDim Pop(Series, m)
            ReDim PopLL(Series)
            MaxLL = -1.7E+308
            DiffWeight = pr.DifferentialWeight
            CrossProb = pr.CrossoverProbability
            AppHelpers.Tick()

            'Build the starting population around the basic values.
            For i = 1 To Series
                For j = 1 To m
                    If j <= cg Then
                        ' NextDouble is in [0, 1), so (2 * NextDouble - 1) lies in [-1, 1). Every
                        ' starting member therefore sits within StepMove of the basic value.
                        ' With StepMove 0.5 and a basic value of 1.5, the range is [1.0, 2.0).
                        Pop(i, j) = .wMLE.B(1, j) + (2 * RandomSource.NextDouble() - 1) * StepMove
                        ' The spread column is kept nonnegative by Abs, but LogLikelihood still
                        ' scores an exact zero spread at the sentinel.
                        If j = 2 Then Pop(i, j) = Abs(Pop(i, j))
                        .wMLE.B(2, j) = Pop(i, j)
                    Else
                        ' Columns beyond cg stay at the basic value, so the exponential keeps
                        ' spread 1 for the whole search.
                        Pop(i, j) = .wMLE.B(1, j)
                        .wMLE.B(2, j) = .wMLE.B(1, j)
                    End If
                Next j
                ' Scoring through row 2 lets LogLikelihood update MxLike, so the best member of
                ' the starting cloud is already recorded there.
                PopLL(i) = LogLikelihood(2, pr, Row)
                If PopLL(i) > MaxLL Then
                    MaxLL = PopLL(i)
                    Best = i
                End If
            Next i
            ' If every member scored at or below the -1.7E+308 start, no Best was recorded, and
            ' member 1 is used instead.
            If Best = 0 Then Best = 1

            ' pr.MaxGenerations caps the number of generations, with a progress note every fifth.
            For Jiter = 1 To pr.MaxGenerations
                ' DeIters records how many generations actually ran.
                .wMLE.DeIters = Jiter
                If Jiter Mod 5 = 0 Then
                    RichTextHelper.AppendNote(PanelForm.RichTextBox_Notes, StringTable2.GetText(908975) & Jiter)
                    AppHelpers.Tick()
                End If

                Improved = 0
                For i = 1 To Series
                    ' CInt rounds, so the product can round up to Series, and the +1 can then give
                    ' Series + 1, which is clamped. For example, Series 10 and a draw of 0.97 give
                    ' 9.7, then 10, then 11, clamped to 10. The two donors may coincide with each
                    ' other or with member i.
                    Donor1 = CInt(CSng(RandomSource.NextDouble() * Series)) + 1
                    If Donor1 > Series Then Donor1 = Series
                    Donor2 = CInt(CSng(RandomSource.NextDouble() * Series)) + 1
                    If Donor2 > Series Then Donor2 = Series
                    For j = 1 To cg
                        ' The trial blends member i with the best member by DiffWeight, then adds
                        ' DiffWeight times the donor difference when the draw exceeds CrossProb.
                        ' With DiffWeight 0.5, member 1.0, best 2.0 and donors 1.8 and 1.2, the
                        ' trial is 1.5 + 0.3 = 1.8.
                        Trial = Pop(i, j) * (1 - DiffWeight) + Pop(Best, j) * DiffWeight
                        If RandomSource.NextDouble() > CrossProb Then
                            Trial = Trial + DiffWeight * (Pop(Donor1, j) - Pop(Donor2, j))
                        End If
                        .wMLE.B(2, j) = Trial
                        If j = 2 Then .wMLE.B(2, j) = Abs(.wMLE.B(2, j))
                    Next j
                    ' Selection is greedy: the trial replaces member i only if it scores strictly
                    ' higher. Otherwise the member is kept, and row 2 is overwritten by the next
                    ' trial.
                    LL = LogLikelihood(2, pr, Row)
                    If LL > PopLL(i) Then
                        Improved = Improved + 1
                        For j = 1 To cg
                            Pop(i, j) = .wMLE.B(2, j)
                        Next j
                        PopLL(i) = LL
                        If LL > MaxLL Then
                            MaxLL = LL
                            Best = i
                        End If
                    End If
                Next i
                ' A generation in which no member improved ends the search early.
                If Improved = 0 Then Exit For
            Next Jiter

            ' The best member becomes the Newton starting point in row 1.
            For j = 1 To cg
                .wMLE.B(1, j) = Pop(Best, j)
            Next j

            ' BSpread keeps the starting spread for the failure message. BasBV1 holds the
            ' best-so-far likelihood seen at the previous restart and starts at the sentinel.
            ' MxChng scales each Newton move.
            BSpread = sd
            ConvIter = 0
            BasBV1 = -1.7E+308
            MxChng = pr.InitialStep
            '---------------
Loop1:
            ' Each pass through Loop1 is one Newton run, and NwRestarts reports how many runs have
            ' begun.
            ConvIter = ConvIter + 1
            .wMLE.NwRestarts = ConvIter

            If ConvIter > 1 Then
                ' Restarts stop after pr.MaxRestarts runs. They also stop at once if no evaluation
                ' has ever beaten the -1.7E+308 sentinel, because MxLike.B would then hold no
                ' scored point.
                If ConvIter > pr.MaxRestarts OrElse Not (.wMLE.MxLike.Likelihood > -1.7E+308) Then GoTo Est_End

                ' Each restart multiplies the step by pr.StepFactor. Once the step falls below 0.001
                ' it resets to pr.InitialStep, and the start becomes each best-so-far value times a
                ' random factor in [0, 1).
                MxChng = MxChng * pr.StepFactor
                If MxChng < 0.001 Then
                    MxChng = pr.InitialStep

                    'if no improvement found then restart
                    'With a new basic value for each random search.
                    For j = 1 To cg
                        ' For example, a best-so-far location of 3.0 and a draw of 0.4 restart
                        ' from 1.2.
                        .wMLE.B(1, j) = .wMLE.MxLike.B(j) * RandomSource.NextDouble()
                    Next j
                    '-----------------------
                Else
                    ' If the best-so-far has not improved since the previous restart, the step
                    ' shrinks a second time. The run then restarts from the best-so-far point.
                    If BasBV1 = .wMLE.MxLike.Likelihood Then
                        MxChng = MxChng * pr.StepFactor
                    End If
                    For j = 1 To cg
                        .wMLE.B(1, j) = .wMLE.MxLike.B(j)
                    Next j
                End If
                '-----------------------
                BasBV1 = .wMLE.MxLike.Likelihood
            End If

            'Below is code to search from the base(0) value.

            GRad = New Double(m) {}
            FMinus = New Double(m) {}

            ' which = 0 means the run is still stepping. which = 1 means the last step was small
            ' enough, and the next pass only refreshes the derivatives and leaves the loop.
            which = 0
            For j = 1 To cg
                .wMLE.B(0, j) = .wMLE.B(1, j)
                .wMLE.B(3, j) = .wMLE.B(1, j)
            Next j
            ' pr.MaxIterations caps the Newton iterations in each run.
            For Jiter = 1 To pr.MaxIterations
                If Jiter Mod 5 = 0 Then
                    RichTextHelper.AppendNote(PanelForm.RichTextBox_Notes, StringTable2.GetText(909008) & Jiter)
                    AppHelpers.Tick()
                End If

                ' iter and NwIters both record the Newton iteration count within the current run.
                .wMLE.iter = Jiter
                .wMLE.NwIters = Jiter
                '-----------
                ' Find Hessian
                '----
                'Initialize Hessian matrix and gradient vector

                .wMLE.Vc = New Double(0 To m, 0 To m) {}

                ' FMinus is cleared so that gradient entries skipped below read as zero.
                FMinus = New Double(m) {}

                ' LL is the log-likelihood at the current estimate in row 1. It also serves as the
                ' f(b) term of the second differences below.
                LL = LogLikelihood(1, pr, Row)

                .wMLE.LogLikelihood = LL
                For j = 1 To m
                    .wMLE.B(2, j) = .wMLE.B(1, j)
                Next j

                BasisInc = pr.DerivativeStep
                BasBV = New Double(m) {}
                Base = New Double(m) {}

                For i = 1 To cg
                    ' The difference step scales with the parameter, Base = DerivativeStep * (|b|
                    ' + DerivativeStep). It is then recomputed as (b + Base) - b, so the divisions
                    ' use the step actually stored. DerivativeStep 0.01 with b = 2 gives 0.0201.
                    Base(i) = BasisInc * (Abs(.wMLE.B(1, i)) + BasisInc)
                    .wMLE.B(2, i) = .wMLE.B(1, i) + Base(i)
                    Base(i) = .wMLE.B(2, i) - .wMLE.B(1, i)

                    ' BasBV(i) is the log-likelihood one Base step up in coordinate i, and it is
                    ' reused in the second differences. m1 and m2 are taken at plus and minus half
                    ' a step for a central-difference gradient.
                    BasBV(i) = LogLikelihood(2, pr, Row)
                    .wMLE.B(2, i) = .wMLE.B(1, i) + Base(i) / 2

                    m1 = LogLikelihood(2, pr, Row)
                    .wMLE.B(2, i) = .wMLE.B(1, i) - Base(i) / 2

                    m2 = LogLikelihood(2, pr, Row)

                    'Calculate Grad
                    If Base(i) <> 0 And m1 <> -1.7E+308 And m2 <> -1.7E+308 Then
                        ' A gradient entry stays zero when either half-step scored the sentinel.
                        FMinus(i) = (m1 - m2) / Base(i)
                    End If

                    '---------------------------------------------------
                    .wMLE.B(2, i) = .wMLE.B(1, i)
                Next i

                'Now calc columns of Hessian Matrix
                For i = 1 To cg
                    For ii = 1 To i
                        ' Row 2 is moved by Base in coordinates i and ii; when i = ii the same
                        ' coordinate moves twice, to b + 2h.
                        .wMLE.B(2, i) = .wMLE.B(2, i) + Base(i)
                        .wMLE.B(2, ii) = .wMLE.B(2, ii) + Base(ii)

                        m3 = LogLikelihood(2, pr, Row)

                        If m3 <> -1.7E+308 Then
                            ' The entry is the negated forward second difference (f(b+hi+hj) -
                            ' f(b+hi) - f(b+hj) + f(b)) / (hi*hj). On the diagonal it becomes
                            ' (f(b+2h) - 2f(b+h) + f(b)) / h^2. Vc is therefore minus the Hessian,
                            ' kept symmetric by the copy below. A sentinel score leaves the entry
                            ' at zero.
                            .wMLE.Vc(i, ii) = -(m3 - BasBV(i) - BasBV(ii) + LL) / Base(i) / Base(ii)
                            .wMLE.Vc(ii, i) = .wMLE.Vc(i, ii)
                        End If
                        ' Both coordinates are restored before the next pair is tried.
                        .wMLE.B(2, ii) = .wMLE.B(1, ii)
                        .wMLE.B(2, i) = .wMLE.B(1, i)
                    Next ii
                Next i
                '----------------
                'Now compute the variance covariances using the inverse of the Hessian matrix
                MatrixPrinter.InvertGaussJordan(.wMLE.Vc, cg, InvStatus, ReportSettings.Tolerance)
                ' When which = 1, the previous step converged. Row 1 is set from the basis row,
                ' the log-likelihood there is stored, and the loop ends with Vc freshly recomputed
                ' at that point.
                If which = 1 Then
                    For i = 1 To cg
                        .wMLE.B(1, i) = .wMLE.B(0, i)
                    Next i

                    .wMLE.LogLikelihood = LogLikelihood(1, pr, Row)
                    Exit For
                End If

                ' A nonpositive InvStatus sends control to a new run at Loop1 instead of taking a
                ' step.
                If InvStatus <= 0 Then GoTo Loop1

                ' GRad is filled from the inverted Vc and the gradient FMinus. Adding MxChng times
                ' it below is a Newton step damped by MxChng, because Vc held minus the Hessian.
                MatrixRoutines.MultiplyByMode(0, cg, cg, .wMLE.Vc, FMinus, GRad)

                gxMinusB2 = 0
                For i = 1 To cg
                    ' gxMinusB2 tracks the largest absolute parameter change in this step. For
                    ' example, MxChng 0.5 with GRad (0.2, -0.6) moves the parameters by 0.1 and
                    ' 0.3, giving 0.3.
                    Trial = .wMLE.B(1, i) + MxChng * GRad(i)
                    Change = Abs(Trial - .wMLE.B(1, i))
                    If Change > gxMinusB2 Then gxMinusB2 = Change
                    .wMLE.B(1, i) = Trial
                Next i

                ' The fit counts as converged once no parameter moves by pr.ConvergenceTolerance or more. The
                ' next pass then only recomputes the covariance.
                If gxMinusB2 < pr.ConvergenceTolerance Then which = 1

                ' On the last iteration of the last allowed run, which is forced to 1 and Jiter is
                ' stepped back. Next then repeats the final iteration once more, which refreshes
                ' Vc and leaves through the which = 1 branch.
                If Jiter = pr.MaxIterations And ConvIter >= pr.MaxRestarts Then
                    which = 1
                    Jiter = Jiter - 1
                End If

                'Set basis to current estimate of mode.
                For i = 1 To cg
                    ' The new estimate becomes the basis for the next iteration, so a converged
                    ' pass restores row 1 to this same point.
                    .wMLE.B(0, i) = .wMLE.B(1, i)
                Next i
            Next Jiter
            '----------------
            AppHelpers.Tick()

            ' Vc1 starts as a copy of the fitted block of Vc, and the cases below convert it to
            ' the reported parameters.
            .wMLE.Vc1 = New Double(0 To m, 0 To m) {}

            For j = 1 To cg
                For i = 1 To cg
                    .wMLE.Vc1(j, i) = .wMLE.Vc(j, i)
                Next i
            Next j

            '----------------
            pr.Groups(CurGroup).LogLikelihood = .wMLE.LogLikelihood
            ' Abs makes the multiplier positive. With the usual normal quantile, a ConfidenceAlpha
            ' of 0.05 gives about 1.96.
            Zval = Abs(MathHelper2.NormalQuantile(pr.ConfidenceAlpha / 2))

            Select Case pr.DistributionType
                Case 4, 8
                    ' Weibull and exponential report scale = exp(location) and shape = 1/spread. A
                    ' location of 300 or more gives scale 0, and a zero spread gives shape 0. For
                    ' the exponential the spread stayed 1, so the shape comes out as 1.
                    k = .wMLE.B(1, 1)
                    kk = .wMLE.B(1, 2)

                    'Estimates of scale and shape
                    If k < 300 Then
                        .wMLE.Scale.Value = Exp(k)
                    Else
                        .wMLE.Scale.Value = 0
                    End If

                    If kk <> 0 Then
                        .wMLE.Shape.Value = 1 / kk
                    Else
                        .wMLE.Shape.Value = 0
                    End If

                    'Variance of shape and scale
                    .wMLE.Vc1(2, 2) = .wMLE.Vc(1, 1) * .wMLE.Scale.Value ^ 2
                    .wMLE.Vc1(1, 1) = .wMLE.Vc(2, 2) / kk ^ 4
                    .wMLE.Vc1(1, 2) = - .wMLE.Vc1(1, 2) * .wMLE.Scale.Value / kk ^ 2
                    .wMLE.Vc1(2, 1) = .wMLE.Vc1(1, 2)

                    'Standard error of shape and scale
                    lLR = Sqrt(Abs(.wMLE.Vc1(1, 1)))
                    uLR = Sqrt(Abs(.wMLE.Vc1(2, 2)))

                    .wMLE.Shape.SE = lLR
                    .wMLE.Scale.SE = uLR

                    'Confidence intervals of shape and scale
                    If .wMLE.Scale.Value <> 0 Then
                        ' Bounds are symmetric on the log scale: Value is divided and multiplied
                        ' by exp(Zval * SE / Value). Scale 100, SE 10 and Zval 1.96 give a ratio
                        ' of 0.196 and bounds of about 82.2 and 121.7. A ratio of 300 or more
                        ' leaves the bounds unchanged.
                        Ratio = Zval * uLR / .wMLE.Scale.Value
                        If Ratio < 300 Then
                            .wMLE.Scale.Lower = .wMLE.Scale.Value / Exp(Ratio)
                            .wMLE.Scale.Upper = .wMLE.Scale.Value * Exp(Ratio)
                        End If
                    End If

                    If .wMLE.Shape.Value <> 0 Then
                        Ratio = Zval * lLR / .wMLE.Shape.Value
                        If Ratio < 300 Then
                            .wMLE.Shape.Lower = .wMLE.Shape.Value / Exp(Ratio)
                            .wMLE.Shape.Upper = .wMLE.Shape.Value * Exp(Ratio)
                        End If
                    End If
                Case Else
                    ' Other distributions report the location in Shape and the spread in Scale,
                    ' with standard errors taken straight from Vc.
                    k = .wMLE.B(1, 1)
                    kk = .wMLE.B(1, 2)

                    lLR = Sqrt(Abs(.wMLE.Vc(1, 1)))

                    uLR = Sqrt(Abs(.wMLE.Vc(2, 2)))

                    .wMLE.Shape.Value = k
                    .wMLE.Scale.Value = kk

                    .wMLE.Shape.SE = lLR
                    .wMLE.Scale.SE = uLR

                    ' The location gets a symmetric interval, and the spread gets the log-scale
                    ' interval used above.
                    .wMLE.Shape.Lower = k - Zval * lLR
                    .wMLE.Shape.Upper = k + Zval * lLR

                    If kk <> 0 Then
                        Ratio = Zval * uLR / kk
                        If Ratio < 300 Then
                            .wMLE.Scale.Lower = kk / Exp(Ratio)
                            .wMLE.Scale.Upper = kk * Exp(Ratio)
                        End If
                    End If
            End Select

            ' Normal completion leaves here, so the message below appears only after a GoTo
            ' Est_End.
            Exit Sub
        End With

Est_End:
        ' Control arrives here when the restarts run out or no point ever beat the sentinel. Row 1
        ' is rescored, but the estimates, errors and bounds computed after the Newton stage are
        ' not set on this path.
        pr.Groups(CurGroup).wMLE.LogLikelihood = LogLikelihood(1, pr, Row)

        ' The message includes the starting spread BSpread, converted to Single.
        msgtxt = StringTable2.GetText(909045) & CSng(BSpread)
        msgtxt = msgtxt & StringTable2.GetText(909185)
        MsgBox(msgtxt, MsgBoxStyle.OkOnly)

    End Sub
#End Region

End Module
End Namespace

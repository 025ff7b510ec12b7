' Collects the numeric routines behind several charted statistics: percentile limits and summary
' moments over the values in a BootDetailType record, weighted least-squares line or quadratic
' coefficients, inference for a correlation coefficient, and Kendall's tau with its normal score.
' The correlation routines cover a t test of zero correlation, Fisher z intervals and tests with
' three standard-error forms, and exact-distribution limits and probabilities. The module keeps no
' state of its own; every routine reads its inputs and writes its results through ByRef parameters
' or the record passed in. The value -1.7E+308 is the missing-value marker throughout: an incoming
' r equal to it makes a routine exit early, and it is written out wherever a result cannot be
' formed.
Namespace Charting
Partial Module BootstrapRegression
    ''' <summary>
    ''' Fills B.Mean and B.S from the first N entries of B.X. For each level in r(1..n_limit) it
    ''' then writes a two-sided pair into B.LCL(j) and B.UCL(j). limit_type 0 gives plain percentile
    ''' endpoints; any other value reflects the endpoints about B.Value and clamps them to
    ''' B.Min..B.Max.
    ''' </summary>
    Public Sub ComputeBootstrapLimits(ByRef N As Integer, ByRef n_limit As Integer, ByRef nr As Integer, ByRef limit_type As Integer, ByRef r() As Double, ByRef B As StatisticalRecords.BootDetailType)

        ' This performs nonparametric
        ' estimation of percentile limits.
        Dim i As Integer
        Dim r1 As Double
        Dim j As Integer
        Dim s2 As Double
        Dim nm1 As Double
        Dim p As Double
        Dim Mean As Double
        Dim Count As Double

        ' One-pass running update: Mean holds the mean so far and s2 the sum of squared deviations
        ' from it. Example with 2 then 4: after the first value Count is 1 and Mean is 2. On the
        ' second, nm1 is 1, Count 2, p 2, r1 1, Mean 3 and s2 2, so B.S = sqrt(2 / 1) ≈ 1.414.
        Count = 0
        s2 = 0
        Mean = 0
        For i = 1 To N
            p = B.X(i)
            If (i > 1) Then
                nm1 = Count
                Count = Count + 1
                p = p - Mean
                r1 = p / Count
                Mean = Mean + r1
                s2 = s2 + nm1 * r1 * p
            Else
                Count = 1
                Mean = p
            End If
        Next i
        B.Mean = Mean
        ' With fewer than two values there is no degree of freedom, so S is set to 0; Math.Abs
        ' keeps the argument of Sqrt non-negative.
        If (Count >= 2) Then
            B.S = Math.Sqrt(Math.Abs(s2 / (Count - 1)))
        Else
            B.S = 0.0#
        End If

        ' Mean and S are taken before this call, so they do not depend on what it does to B.X; the
        ' quantile lookups below read B.X after it.
        Call RankUtilities.SortValues2(N, B.X)

        ' ReDim discards any earlier limits and sizes both arrays for indices 1..n_limit.
        ReDim B.LCL(n_limit)
        ReDim B.UCL(n_limit)

        ' Each level is folded onto its smaller tail, so r(j) = 0.95 and r(j) = 0.05 are handled
        ' alike: r1 = 0.05, and the quantiles taken are r1 / 2 = 0.025 and 1 - r1 / 2 = 0.975.
        For j = 1 To n_limit
            r1 = r(j)
            If (r1 > 0.5) Then
                r1 = 1 - r1
            End If

            ' Count equals N here, so a level is reported only when the sample is large enough for
            ' it. With N = 20 and r1 = 0.05, 2 / 20 = 0.1 exceeds 0.05 and both limits become
            ' missing; N = 40 is the smallest count that passes. With N = 0, 2 / 0 is positive
            ' infinity, so every level is missing.
            If (2 / Count > r1) Then
                ' If sample size too small, then return missing value.
                B.LCL(j) = -1.7E+308
                B.UCL(j) = -1.7E+308
            Else
                ' p and s2 are reused to hold the lower and upper quantiles of B.X, with nr passed
                ' through unchanged.
                p = Percentiles2.ComputeQuantileDirect(nr, r1 / 2, N, B.X)
                s2 = Percentiles2.ComputeQuantileDirect(nr, 1 - r1 / 2, N, B.X)
                If (limit_type = 0) Then
                    B.LCL(j) = p
                    B.UCL(j) = s2
                Else
                    ' Set endpoints for reflected interval.
                    B.LCL(j) = 2 * B.Value - s2
                    If (B.LCL(j) < B.Min) Then
                        B.LCL(j) = B.Min
                    End If
                    If (B.LCL(j) > B.Max) Then
                        B.LCL(j) = B.Max
                    End If

                    B.UCL(j) = 2 * B.Value - p
                    If (B.UCL(j) < B.Min) Then
                        B.UCL(j) = B.Min
                    End If
                    If (B.UCL(j) > B.Max) Then
                        B.UCL(j) = B.Max
                    End If
                End If
            End If
        Next j
    End Sub

    ''' <summary>
    ''' W is indexed by the position i in Rows, while X and Y are indexed by the row number Rows(i),
    ''' so W(1..n) must line up with Rows(1..n). Both branches take two passes: weighted means
    ''' first, then weighted sums of centred cross-products.
    ''' </summary>
    Public Sub FitRegressionCoefficients(ByRef n As Integer, ByRef Model As Integer, ByRef X() As Double, ByRef Y() As Double, ByRef W() As Double, ByRef Rows() As Integer, ByRef C As Double, ByRef Slope As Double, ByRef Quad As Double)

        ' This calculates a weighted least squares regression line
        ' (a quadratic when Model = 2), using the closed form equations.
        '
        ' Input:
        '
        ' n = number of rows used.
        ' Model = 2 for a quadratic, otherwise a straight line.
        ' X() = vector of independent variables.
        ' Y() = vector of dependent variables.
        ' W() = weights of the rows used.
        ' Rows() = indices of the rows used.
        '
        ' Output:
        '
        ' C = intercept.
        ' Slope = linear coefficient.
        ' Quad = quadratic coefficient.

        Dim i As Integer
        Dim j As Integer
        Dim wt As Double
        Dim wx As Double
        Dim xd As Double
        Dim yd As Double
        Dim qd As Double
        Dim MeanX As Double
        Dim MeanX2 As Double
        Dim MeanY As Double
        Dim SumW As Double
        Dim Sxx As Double
        Dim Sxq As Double
        Dim Sqq As Double
        Dim Sxy As Double
        Dim Sqy As Double
        Dim Denominator As Double
        Dim TOL As Double

        ' The tolerance is floored at 1e-20, so a zero or negative setting still blocks division
        ' by a vanishing total weight, determinant or Sxx.
        TOL = ReportSettings.Tolerance
        If (TOL < 1.0E-20) Then
            TOL = 1.0E-20
        End If

        ' The quadratic treats x and x squared as two regressors, each centred on its own weighted
        ' mean; MeanX2 is the weighted mean of x squared, not MeanX squared. The 2 by 2 normal
        ' equations are then solved by Cramer's rule.
        If (Model = 2) Then
            ' Fit a quadratic in x.
            MeanX = 0
            MeanX2 = 0
            MeanY = 0
            SumW = 0
            For i = 1 To n
                j = Rows(i)
                wt = W(i)
                xd = X(j)
                yd = Y(j)
                wx = wt * xd
                MeanX = MeanX + wx
                MeanX2 = MeanX2 + wx * xd
                MeanY = MeanY + wt * yd
                SumW = SumW + wt
            Next i
            ' A total weight at or below TOL, including n = 0 or all-zero weights, sets C, Slope
            ' and Quad to 0.
            If (SumW > TOL) Then
                MeanY = MeanY / SumW
                MeanX = MeanX / SumW
                MeanX2 = MeanX2 / SumW

                Sxx = 0
                Sxq = 0
                Sqq = 0
                Sxy = 0
                Sqy = 0
                For i = 1 To n
                    j = Rows(i)
                    wt = W(i)
                    xd = X(j) - MeanX
                    qd = X(j) * X(j) - MeanX2
                    yd = Y(j) - MeanY
                    Sxx = Sxx + wt * xd * xd
                    Sxq = Sxq + wt * xd * qd
                    Sqq = Sqq + wt * qd * qd
                    Sxy = Sxy + wt * xd * yd
                    Sqy = Sqy + wt * qd * yd
                Next i
                ' Denominator is the determinant of the centred 2 by 2 system. It collapses when x
                ' squared is a linear function of x over the rows used, for example when only two
                ' distinct x values carry weight.
                Denominator = Sxx * Sqq - Sxq * Sxq
                If (Denominator > TOL) Then
                    Slope = (Sqq * Sxy - Sxq * Sqy) / Denominator
                    Quad = (Sxx * Sqy - Sxq * Sxy) / Denominator
                    C = MeanY - Slope * MeanX - Quad * MeanX2
                ElseIf (Sxx > TOL) Then
                    Quad = 0
                    If (Math.Abs(Sxx) > TOL) Then
                        Slope = Sxy / Sxx
                        C = MeanY - Slope * MeanX
                    Else
                        C = MeanY
                        Slope = 0
                    End If
                Else
                    C = MeanY
                    Slope = 0
                    Quad = 0
                End If
            Else
                C = 0
                Slope = 0
                Quad = 0
            End If
        Else
            ' Straight-line branch. Example with unit weights and rows (1,1), (2,3), (3,5): MeanX
            ' 2, MeanY 3, Sxx 2 and Sxy 4, so Slope = 2 and C = 3 - 2 * 2 = -1.
            Quad = 0
            MeanX = 0
            MeanY = 0
            SumW = 0

            For i = 1 To n
                j = Rows(i)
                wt = W(i)
                xd = X(j)
                yd = Y(j)
                MeanX = MeanX + wt * xd
                MeanY = MeanY + wt * yd
                SumW = SumW + wt
            Next i
            If (SumW > TOL) Then
                MeanY = MeanY / SumW
                MeanX = MeanX / SumW
                Sxx = 0
                Sxy = 0

                For i = 1 To n
                    j = Rows(i)
                    wt = W(i)
                    xd = X(j) - MeanX
                    yd = Y(j) - MeanY
                    wx = wt * xd
                    Sxx = Sxx + wx * xd
                    Sxy = Sxy + wx * yd
                Next i
                ' With no weighted spread in x the slope cannot be formed, so the line is flat at
                ' the weighted mean of y.
                If (Sxx > TOL) Then
                    Slope = Sxy / Sxx
                    C = MeanY - Slope * MeanX
                Else
                    C = MeanY
                    Slope = 0
                End If
            Else
                C = 0
                Slope = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Computes the t test and the Fisher z limits first, then, only when SkipExact is 0, finds
    ''' exact limits by bisection. ExactLower and ExactUpper are written only by the early exits or
    ''' by those searches; with SkipExact non-zero they keep whatever the caller passed in.
    ''' </summary>
    Public Sub ComputeCorrelationConfidence(ByRef n As Double, ByRef r As Double, ByRef Alpha As Double, ByRef ExactLower As Double, ByRef ExactUpper As Double, ByRef FisherLower As Double, ByRef FisherUpper As Double, ByRef T As Double, ByRef Prob As Double, ByRef Tolerance As Double, ByRef SkipExact As Integer)

        ' This computes exact and Fisher z confidence limits for a
        ' correlation, along with the t test of zero correlation.
        Dim HalfAlpha As Double
        Dim k As Integer
        Dim Low As Double
        Dim P As Double
        Dim SE As Double
        Dim High As Double
        Dim Zr As Double
        Dim ZAlpha As Double
        Dim ZLower As Double
        Dim ZUpper As Double

        ' A missing r makes every output missing.
        If (r = -1.7E+308) Then
            ExactLower = -1.7E+308
            ExactUpper = -1.7E+308
            FisherLower = -1.7E+308
            FisherUpper = -1.7E+308
            T = -1.7E+308
            Prob = -1.7E+308
            Exit Sub
        End If
        ' A perfect correlation pins every limit at r itself and reports Prob = 0; T is missing
        ' because its denominator would be zero.
        If (r >= 1) Then
            ExactLower = 1
            ExactUpper = 1
            FisherLower = 1
            FisherUpper = 1
            T = -1.7E+308
            Prob = 0
            Exit Sub
        End If
        If (r <= -1) Then
            ExactLower = -1
            ExactUpper = -1
            FisherLower = -1
            FisherUpper = -1
            T = -1.7E+308
            Prob = 0
            Exit Sub
        End If
        ' At least four pairs are required because the Fisher standard error divides by n - 3.
        If (n <= 3) Then
            ExactLower = -1.7E+308
            ExactUpper = -1.7E+308
            FisherLower = -1.7E+308
            FisherUpper = -1.7E+308
            T = -1.7E+308
            Prob = -1.7E+308
            Exit Sub
        End If

        ' t = |r| / sqrt((1 - r^2) / (n - 2)) on n - 2 degrees of freedom, and the two-sided
        ' p-value doubles the upper tail. Example: r = 0.6 and n = 12 give sqrt(0.64 / 10) ≈
        ' 0.253, so T ≈ 2.37.
        If (n >= 3) Then
            T = Math.Sqrt(Math.Abs(1 - r * r) / (n - 2))
            If (T > 0) Then
                T = Math.Abs(r) / T
                Prob = (1 - MathHelper2.TDistributionProbability(T, n - 2)) * 2
            Else
                T = -1.7E+308
                Prob = -1.7E+308
            End If
        Else
            T = -1.7E+308
            Prob = -1.7E+308
        End If

        HalfAlpha = Alpha / 2
        ' Zr is the Fisher z of r, half the log of (1 + r) / (1 - r); for r = 0.5 it is about
        ' 0.549. With SE = 1 / sqrt(n - 3), the interval is Zr ± ZAlpha * SE, and each end is
        ' mapped back through MathHelper.TransformValue with code 3.
        Zr = Math.Log((1 + r) / (1 - r)) / 2
        SE = Math.Sqrt(1 / (n - 3))
        ' The absolute value keeps the multiplier positive whichever side of zero the quantile at
        ' Alpha / 2 falls.
        ZAlpha = Math.Abs(MathHelper2.NormalQuantile(HalfAlpha))
        ZLower = Zr - ZAlpha * SE
        ZUpper = Zr + ZAlpha * SE
        FisherLower = MathHelper.TransformValue(3, ZLower)
        FisherUpper = MathHelper.TransformValue(3, ZUpper)

        If (SkipExact <> 0) Then
            Exit Sub
        End If

        ' Search for the exact lower limit.
        High = r
        Low = -1
        ' Bisection over [-1, r]. While the upper-tail probability at a trial rho exceeds Alpha /
        ' 2, High moves down to that trial; otherwise Low moves up. The loop stops when the
        ' bracket is narrower than Tolerance or after 151 halvings, so a zero Tolerance still
        ' ends, and the last midpoint is kept.
        For k = 1 To 151
            ExactLower = (High + Low) / 2
            P = 1 - MathHelper2.CorrelationProbability(r, n, ExactLower)
            If (P > HalfAlpha) Then
                High = ExactLower
            Else
                Low = ExactLower
            End If
            If (Math.Abs(High - Low) < Tolerance) Then
                Exit For
            End If
        Next k

        ' Search for the exact upper limit.
        High = 1
        Low = r
        ' Mirror search over [r, 1] using the lower-tail probability, raising Low while the
        ' probability at the trial rho exceeds Alpha / 2.
        For k = 1 To 151
            ExactUpper = (High + Low) / 2
            P = MathHelper2.CorrelationProbability(r, n, ExactUpper)
            If (P > HalfAlpha) Then
                Low = ExactUpper
            Else
                High = ExactUpper
            End If
            If (Math.Abs(High - Low) < Tolerance) Then
                Exit For
            End If
        Next k

        ' The swap ensures ExactLower <= ExactUpper on return.
        If (ExactLower > ExactUpper) Then
            Call MathHelper.Swap(ExactLower, ExactUpper)
        End If
    End Sub

    ''' <summary>
    ''' Builds the same Fisher z interval as ComputeCorrelationConfidence, but with a standard error
    ''' that grows with |r|. At the boundaries it returns only the attainable side, -1 for r &lt;=
    ''' -1 or 1 for r &gt;= 1, and marks the other side missing.
    ''' </summary>
    Public Sub ComputeFisherInterval(ByRef n As Double, ByRef r As Double, ByRef Alpha As Double, ByRef Lower As Double, ByRef Upper As Double)

        ' This computes Fisher z confidence limits for a correlation.
        If (r = -1.7E+308) Then
            Lower = -1.7E+308
            Upper = -1.7E+308
            Exit Sub
        End If
        If (r >= 1) Then
            Lower = -1.7E+308
            Upper = 1
            Exit Sub
        End If
        If (r <= -1) Then
            Lower = -1
            Upper = -1.7E+308
            Exit Sub
        End If
        If (n <= 3) Then
            Lower = -1.7E+308
            Upper = -1.7E+308
            Exit Sub
        End If

        Dim HalfAlpha As Double = Alpha / 2
        Dim SE As Double
        Dim Zr As Double = Math.Log((1 + r) / (1 - r)) / 2
        ' Example: r = 0.5 and n = 28 give (1 + 0.125) / 25 = 0.045, so SE ≈ 0.212 against 0.2
        ' from 1 / sqrt(n - 3).
        SE = Math.Sqrt((1 + r * r / 2) / (n - 3))
        Dim ZAlpha As Double = Math.Abs(MathHelper2.NormalQuantile(HalfAlpha))
        Dim ZLower As Double = Zr - ZAlpha * SE
        Dim ZUpper As Double = Zr + ZAlpha * SE
        Lower = MathHelper.TransformValue(3, ZLower)
        Upper = MathHelper.TransformValue(3, ZUpper)
    End Sub

    ''' <summary>
    ''' Differs from ComputeFisherInterval only in its standard error, sqrt(0.437 / (n - 4)), which
    ''' does not depend on r.
    ''' </summary>
    Public Sub ComputeAdjustedFisherInterval(ByRef n As Double, ByRef r As Double, ByRef Alpha As Double, ByRef Lower As Double, ByRef Upper As Double)

        ' This computes adjusted Fisher z confidence limits for a correlation.
        If (r = -1.7E+308) Then
            Lower = -1.7E+308
            Upper = -1.7E+308
            Exit Sub
        End If
        If (r >= 1) Then
            Lower = -1.7E+308
            Upper = 1
            Exit Sub
        End If
        If (r <= -1) Then
            Lower = -1
            Upper = -1.7E+308
            Exit Sub
        End If
        If (n <= 3) Then
            Lower = -1.7E+308
            Upper = -1.7E+308
            Exit Sub
        End If

        Dim HalfAlpha As Double = Alpha / 2
        Dim SE As Double
        Dim Zr As Double = Math.Log((1 + r) / (1 - r)) / 2
        SE = Math.Sqrt(0.437 / (n - 4))
        Dim ZAlpha As Double = Math.Abs(MathHelper2.NormalQuantile(HalfAlpha))
        Dim ZLower As Double = Zr - ZAlpha * SE
        Dim ZUpper As Double = Zr + ZAlpha * SE
        Lower = MathHelper.TransformValue(3, ZLower)
        Upper = MathHelper.TransformValue(3, ZUpper)
    End Sub

    ''' <summary>
    ''' Returns the t statistic and p-value for zero correlation, with the tail chosen by TestKind.
    ''' Every boundary case, r = ±1 included, yields missing T and Prob, whereas
    ''' ComputeCorrelationConfidence reports Prob = 0 at r = ±1.
    ''' </summary>
    Public Sub ComputeCorrelationLimitsByKind(ByRef n As Double, ByRef TestKind As Integer, ByRef r As Double, ByRef T As Double, ByRef Prob As Double)

        ' This computes the t test of zero correlation.
        ' TestKind: 0 = two-sided, 1 = lower tail, otherwise upper tail.
        If (r = -1.7E+308) Then
            T = -1.7E+308
            Prob = -1.7E+308
            Exit Sub
        End If
        If (r >= 1) Then
            T = -1.7E+308
            Prob = -1.7E+308
            Exit Sub
        End If
        If (r <= -1) Then
            T = -1.7E+308
            Prob = -1.7E+308
            Exit Sub
        End If
        If (n <= 3) Then
            T = -1.7E+308
            Prob = -1.7E+308
            Exit Sub
        End If

        If (n >= 3) Then
            Dim SE As Double = Math.Sqrt(Math.Abs(1 - r * r) / (n - 2))
            If (SE > 0) Then
                ' The two-sided case uses |t| and doubles the upper tail. The one-sided cases keep
                ' the sign of r, so TestKind 1 gives the probability below t and any other value
                ' the probability above it.
                Select Case TestKind
                    Case 0
                        T = Math.Abs(r) / SE
                        Prob = (1 - MathHelper2.TDistributionProbability(T, n - 2)) * 2
                    Case 1
                        T = r / SE
                        Prob = MathHelper2.TDistributionProbability(T, n - 2)
                    Case Else
                        T = r / SE
                        Prob = 1 - MathHelper2.TDistributionProbability(T, n - 2)
                End Select
            Else
                T = -1.7E+308
                Prob = -1.7E+308
            End If
        Else
            T = -1.7E+308
            Prob = -1.7E+308
        End If
    End Sub

    ''' <summary>
    ''' Gives two p-values for the same hypothesis rho = Rho0. ZProb comes from the normal
    ''' approximation to Fisher z with SE 1 / sqrt(n - 3); ExactProb comes from
    ''' MathHelper2.CorrelationProbability evaluated at Rho0 and used as a lower-tail probability.
    ''' </summary>
    Public Sub ComputeFisherZComparison(ByRef n As Double, ByRef TestKind As Integer, ByRef r As Double, ByRef Rho0 As Double, ByRef ExactProb As Double, ByRef Z As Double, ByRef ZProb As Double, ByRef Tolerance As Double, ByRef SkipExact As Integer)

        ' This tests a correlation against a hypothesized value, using
        ' the Fisher z transformation and the exact distribution.
        ' TestKind: 0 = two-sided, 1 = lower tail, otherwise upper tail.
        If (r = -1.7E+308) Then
            ExactProb = -1.7E+308
            Z = -1.7E+308
            ZProb = -1.7E+308
            Exit Sub
        End If
        If (r >= 1) Then
            ExactProb = -1.7E+308
            Z = -1.7E+308
            ZProb = -1.7E+308
            Exit Sub
        End If
        If (r <= -1) Then
            ExactProb = -1.7E+308
            Z = -1.7E+308
            ZProb = -1.7E+308
            Exit Sub
        End If
        If (n <= 3) Then
            ExactProb = -1.7E+308
            Z = -1.7E+308
            ZProb = -1.7E+308
            Exit Sub
        End If

        Dim Diff As Double
        Dim P1 As Double
        Dim P2 As Double
        Dim SE As Double
        Dim Zr As Double = Math.Log((1 + r) / (1 - r)) / 2
        ' Z0 transforms Rho0 the same way as r, so ZStat is their distance on the z scale in
        ' standard errors. Example: r = 0.5, Rho0 = 0 and n = 28 give Zr ≈ 0.549, SE 0.2 and Z ≈
        ' 2.75.
        Dim Z0 As Double = Math.Log((1 + Rho0) / (1 - Rho0)) / 2
        SE = Math.Sqrt(1 / (n - 3))
        Dim ZStat As Double = (Zr - Z0) / SE
        Z = ZStat

        Select Case TestKind
            Case 0
                ZProb = MathHelper2.NormalProbability(-Math.Abs(ZStat)) * 2
            Case 1
                ZProb = MathHelper2.NormalProbability(ZStat)
            Case Else
                ZProb = 1 - MathHelper2.NormalProbability(ZStat)
        End Select

        Select Case TestKind
            Case 0
                ' The exact two-sided p-value adds the two tails lying Diff away from Rho0 on the
                ' r scale. Example: r = 0.3 and Rho0 = 0.5 give Diff 0.2, so it adds the tail
                ' below 0.3 and the tail above 0.7.
                Diff = Math.Abs(r - Rho0)
                P1 = MathHelper2.CorrelationProbability(Rho0 - Diff, n, Rho0)
                P2 = 1 - MathHelper2.CorrelationProbability(Rho0 + Diff, n, Rho0)
                ExactProb = P1 + P2
            Case 1
                ExactProb = MathHelper2.CorrelationProbability(r, n, Rho0)
            Case Else
                ExactProb = 1 - MathHelper2.CorrelationProbability(r, n, Rho0)
        End Select
    End Sub

    ''' <summary>
    ''' Fisher z test against Rho0 using the r-dependent standard error of ComputeFisherInterval,
    ''' with tails chosen by TestKind as in ComputeFisherZComparison.
    ''' </summary>
    Public Sub ComputeFisherZTest(ByRef n As Double, ByRef TestKind As Integer, ByRef r As Double, ByRef Rho0 As Double, ByRef Z As Double, ByRef Prob As Double)

        ' This tests a correlation against a hypothesized value, using
        ' the Fisher z transformation.
        If (r = -1.7E+308) Then
            Z = -1.7E+308
            Prob = -1.7E+308
            Exit Sub
        End If
        If (r >= 1) Then
            Z = -1.7E+308
            Prob = -1.7E+308
            Exit Sub
        End If
        If (r <= -1) Then
            Z = -1.7E+308
            Prob = -1.7E+308
            Exit Sub
        End If
        If (n <= 3) Then
            Z = -1.7E+308
            Prob = -1.7E+308
            Exit Sub
        End If

        Dim SE As Double
        Dim Zr As Double = Math.Log((1 + r) / (1 - r)) / 2
        Dim Z0 As Double = Math.Log((1 + Rho0) / (1 - Rho0)) / 2
        SE = Math.Sqrt((1 + r * r / 2) / (n - 3))
        Dim ZStat As Double = (Zr - Z0) / SE
        Z = ZStat
        Select Case TestKind
            Case 0
                Prob = MathHelper2.NormalProbability(-Math.Abs(ZStat)) * 2
            Case 1
                Prob = MathHelper2.NormalProbability(ZStat)
            Case Else
                Prob = 1 - MathHelper2.NormalProbability(ZStat)
        End Select
    End Sub

    ''' <summary>
    ''' Same test as ComputeFisherZTest, but with the standard error sqrt(0.437 / (n - 4)) used by
    ''' ComputeAdjustedFisherInterval.
    ''' </summary>
    Public Sub ComputeAdjustedFisherZTest(ByRef n As Double, ByRef TestKind As Integer, ByRef r As Double, ByRef Rho0 As Double, ByRef Z As Double, ByRef Prob As Double)

        ' This tests a correlation against a hypothesized value, using
        ' the adjusted Fisher z transformation.
        If (r = -1.7E+308) Then
            Z = -1.7E+308
            Prob = -1.7E+308
            Exit Sub
        End If
        If (r >= 1) Then
            Z = -1.7E+308
            Prob = -1.7E+308
            Exit Sub
        End If
        If (r <= -1) Then
            Z = -1.7E+308
            Prob = -1.7E+308
            Exit Sub
        End If
        If (n <= 3) Then
            Z = -1.7E+308
            Prob = -1.7E+308
            Exit Sub
        End If

        Dim SE As Double
        Dim Zr As Double = Math.Log((1 + r) / (1 - r)) / 2
        Dim Z0 As Double = Math.Log((1 + Rho0) / (1 - Rho0)) / 2
        SE = Math.Sqrt(0.437 / (n - 4))
        Dim ZStat As Double = (Zr - Z0) / SE
        Z = ZStat
        Select Case TestKind
            Case 0
                Prob = MathHelper2.NormalProbability(-Math.Abs(ZStat)) * 2
            Case 1
                Prob = MathHelper2.NormalProbability(ZStat)
            Case Else
                Prob = 1 - MathHelper2.NormalProbability(ZStat)
        End Select
    End Sub

    ''' <summary>
    ''' Tau is S divided by the geometric mean of the counts of pairs not tied in x and not tied in
    ''' y, which is tau-b. zr is S moved one unit toward zero, divided by the square root of its
    ''' tie-corrected variance.
    ''' </summary>
    Public Sub ComputeRankCorrelation(ByVal N As Integer, ByVal x() As Double, ByVal y() As Double, ByRef Tau As Double, ByRef zr As Double)

        ' This performs a Kendall rank correlation analysis of (x,y)
        ' data pairs.  The data pairs are given by (x(i), y(i)).

        Dim Variance As Double
        Dim denom As Double
        Dim Ranks() As Integer
        Dim R2X() As Integer
        Dim R2Y() As Integer
        ReDim R2X(N)
        ReDim R2Y(N)
        ReDim Ranks(N)

        ' The tie scans below count runs of equal values at consecutive positions of R2X and R2Y,
        ' so they rely on these calls placing equal values next to each other.
        Call RankUtilities.SortIndices2(N, x, R2X)
        Call RankUtilities.SortIndices2(N, y, R2Y)

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim Pairs As Double
        Dim sx As Double
        Dim sy As Double
        Dim S As Double
        Dim Ties As Double
        Dim TiePairs As Double
        Dim TX1 As Double
        Dim TX2 As Double
        Dim TX3 As Double
        Dim TY1 As Double
        Dim TY2 As Double
        Dim TY3 As Double
        Dim xv As Double
        Dim yv As Double

        Call RankUtilities.SortIndices(0, N, R2Y, Ranks)
        Call AppHelpers.Tick()

        TX1 = 0
        TX2 = 0
        TX3 = 0
        TY1 = 0
        TY2 = 0
        TY3 = 0
        ' With two or fewer pairs the variance cannot be formed, since its middle term divides by
        ' N - 2, so both results are 0; the sorts above have still run.
        If (N <= 2) Then
            Tau = 0
            zr = 0
            Exit Sub
        End If

        ' Next, we find the tie corrections for x.
        For i = 1 To N
            k = R2X(i)
            xv = x(k)
            Ties = 1
            For j = i + 1 To N
                If (x(R2X(j)) <> xv) Then
                    Exit For
                End If
                Ties = Ties + 1
                ' Advancing i inside the inner loop skips the rest of a tied run, so each run is
                ' counted once. Example: x = 1, 2, 2, 2, 5 has one run of 3, giving TiePairs 6,
                ' and TX1, TX2 and TX3 grow by 6, 6 and 66.
                i = i + 1
            Next j
            If (Ties > 1) Then
                ' TiePairs is t(t - 1) for a run of length t, twice the number of tied pairs in
                ' it, which matches Pairs = N(N - 1) below.
                TiePairs = Ties * Ties - Ties
                TX1 = TX1 + TiePairs
                TX2 = TX2 + TiePairs * (Ties - 2)
                TX3 = TX3 + TiePairs * (2 * Ties + 5)
            End If
        Next i

        ' Next, we find the tie corrections for y.
        For i = 1 To N
            k = R2Y(i)
            yv = y(k)
            Ties = 1
            For j = i + 1 To N
                If (y(R2Y(j)) <> yv) Then
                    Exit For
                End If
                Ties = Ties + 1
                i = i + 1
            Next j
            If (Ties > 1) Then
                TiePairs = Ties * Ties - Ties
                TY1 = TY1 + TiePairs
                TY2 = TY2 + TiePairs * (Ties - 2)
                TY3 = TY3 + TiePairs * (2 * Ties + 5)
            End If
        Next i

        Pairs = N * N - N
        ' Tie-corrected variance of S: the untied term N(N-1)(2N+5), minus the x-tie and y-tie
        ' sums of t(t-1)(2t+5), all over 18, plus two cross terms built from the x-tie and y-tie
        ' sums. Without ties, N = 4 gives Pairs 12 and Variance = 12 * 13 / 18 ≈ 8.67.
        Variance = (Pairs * (2 * N + 5) - TX3 - TY3) / 18
        Variance = Variance + TX2 * TY2 / (9 * Pairs * (N - 2))
        Variance = Variance + TX1 * TY1 / (2 * Pairs)

        ' Next, we count concordant and discordant pairs.
        S = 0
        ' Each unordered pair is visited once, so S is concordant minus discordant pairs; a tie in
        ' either coordinate adds 0, and the visiting order does not change the sum. The double
        ' loop makes about N^2 / 2 comparisons.
        For i = 2 To N
            k = R2X(i)
            For j = 1 To i - 1
                m = R2X(j)
                sx = 0
                If (x(k) > x(m)) Then
                    sx = 1
                ElseIf (x(k) < x(m)) Then
                    sx = -1
                End If
                sy = 0
                If (y(k) > y(m)) Then
                    sy = 1
                ElseIf (y(k) < y(m)) Then
                    sy = -1
                End If
                S = S + sx * sy
            Next j
        Next i

        ' Example: three pairs in perfect agreement with no ties give Pairs 6, S 3 and denom =
        ' sqrt(6 * 6 / 4) = 3, so Tau = 1. If every x value ties, or every y value ties, denom is
        ' 0 and Tau is 0.
        denom = Math.Sqrt(Math.Abs((Pairs - TX1) * (Pairs - TY1) / 4))
        If (denom <> 0) Then
            Tau = S / denom
        Else
            Tau = 0
        End If
        ' The correction shrinks |S| by one before dividing; for example S = 5 with Variance 9
        ' gives zr = 4 / 3.
        If (Variance <= 0) Then
            zr = 0
        ElseIf (S < 0) Then
            zr = (S + 1) / Math.Sqrt(Variance)
        Else
            zr = (S - 1) / Math.Sqrt(Variance)
        End If
    End Sub
End Module
End Namespace

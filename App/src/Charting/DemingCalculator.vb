Namespace Charting
''' <summary>
''' The estimates of a Deming regression group (DemingReportWriter): the fit with the error-variance
''' ratio Lambda = S2ey / S2ex (from the replicates when there are several Y and X variables, else 1),
''' the iterated weights of the proportional-error fit, the jackknife standard errors and the tests,
''' limits and predictions. Each works on _regression.Group(Gnum); leaveOut (1..N) drops one row.
''' </summary>
Module DemingCalculator

    ''' <summary>Unweighted Deming fit of the group (leaveOut = 0: every row).</summary>
    Public Sub ComputeGroupStats(ByVal Gnum As Integer, ByRef reg As DemingModel.DemingRegType, ByVal leaveOut As Integer)
        EstimateErrorVariances(Gnum, reg)
        FitWeighted(Gnum, reg, leaveOut)
        If leaveOut = 0 Then reg.Group(Gnum).Iters = 1
    End Sub

    ''' <summary>
    ''' Deming fit with errors proportional to the level: the weights 1 / level^2 come from the
    ''' fitted true values of the previous pass, until the slope settles or MaxIters passes are made.
    ''' </summary>
    Public Sub IterateWeights(ByVal Gnum As Integer, ByRef reg As DemingModel.DemingRegType, ByVal leaveOut As Integer)
        Dim i, iter, maxIters As Integer
        Dim lastSlope, level As Double
        EstimateErrorVariances(Gnum, reg)
        maxIters = If(reg.MaxIters > 0, reg.MaxIters, 50)
        With reg.Group(Gnum)
            For i = 1 To .N
                .Weights(i) = 1.0# / ((.XData(i) + .YData(i)) / 2.0#) ^ 2
            Next i
        End With
        lastSlope = Double.NaN
        For iter = 1 To maxIters + 1
            FitWeighted(Gnum, reg, leaveOut)
            With reg.Group(Gnum)
                If leaveOut = 0 Then .Iters = iter
                If .BetaError Then Exit Sub
                If Not Double.IsNaN(lastSlope) AndAlso Math.Abs(.Beta(1) - lastSlope) <= 0.000001 * Math.Abs(.Beta(1)) Then Exit For
                lastSlope = .Beta(1)
                For i = 1 To .N
                    level = (.Xhat(i) + .Lambda * .Yhat(i)) / (1.0# + .Lambda)
                    If level > 0 Then .Weights(i) = 1.0# / level ^ 2
                Next i
            End With
        Next iter
    End Sub

    ''' <summary>
    ''' Jackknife standard errors: the fit is repeated without each row in turn and
    ''' SE = sqrt((N-1)/N * sum (b(-i) - mean b(-i))^2). The full fit is restored afterwards.
    ''' </summary>
    Public Sub ComputeJackknife(ByVal Gnum As Integer, ByRef reg As DemingModel.DemingRegType)
        Dim n, i, k As Integer
        Dim full As DemingModel.DemingRegGroupType
        Dim b(,) As Double
        Dim mean, ss As Double
        full = CType(reg.Group(Gnum).Clone(), DemingModel.DemingRegGroupType)
        n = full.N
        ReDim b(1, n)
        For i = 1 To n
            If reg.Reg_Type = DemingModel.RegressionKind.Power Then
                IterateWeights(Gnum, reg, i)
            Else
                ComputeGroupStats(Gnum, reg, i)
            End If
            b(0, i) = reg.Group(Gnum).Beta(0)
            b(1, i) = reg.Group(Gnum).Beta(1)
            reg.Group(Gnum) = CType(full.Clone(), DemingModel.DemingRegGroupType)
        Next i
        For k = 0 To 1
            mean = 0
            For i = 1 To n
                mean = mean + b(k, i)
            Next i
            mean = mean / n
            ss = 0
            For i = 1 To n
                ss = ss + (b(k, i) - mean) ^ 2
            Next i
            reg.Group(Gnum).BetaSE(k) = Math.Sqrt((n - 1) / n * ss)
        Next k
    End Sub

    ''' <summary>
    ''' Degrees of freedom, t value, limits and tests (intercept against 0, slope against 1) and
    ''' the predictions with their limits at the data and at the X values asked for.
    ''' </summary>
    Public Sub ComputeStatistics(ByVal Gnum As Integer, ByRef reg As DemingModel.DemingRegType)
        Dim k, i As Integer
        Dim nullValue, se2 As Double
        With reg.Group(Gnum)
            If reg.Deming_DF_Type = DemingModel.DfKind.SampleSize Then
                .DF = .N
            Else
                .DF = .N - 2
            End If
            ReDim .TStat(1), .PValue(1)
            .TValue_CI = Math.Abs(MathHelper2.InverseT(1.0# - reg.Alpha_CI / 2.0#, .DF))
            For k = 0 To 1
                .BetaLCL(k) = .Beta(k) - .TValue_CI * .BetaSE(k)
                .BetaUCL(k) = .Beta(k) + .TValue_CI * .BetaSE(k)
                nullValue = If(k = 1, 1.0#, 0.0#)
                If .BetaSE(k) > 0 Then
                    .TStat(k) = (.Beta(k) - nullValue) / .BetaSE(k)
                    .PValue(k) = 2.0# * (1.0# - MathHelper2.TCdf(Math.Abs(.TStat(k)), .DF))
                End If
            Next k
            ' The prediction variance uses Var(b0) = SE1^2 * SumXX / N and Cov(b0, b1) = -XMean * SE1^2.
            For i = 1 To .N
                .YPred_Data(i) = .Beta(0) + .Beta(1) * .XData(i)
                se2 = .BetaSE(1) ^ 2 * ((.XData(i) - .XMean) ^ 2 + .SumXX / .N - .XMean ^ 2)
                .YPredSE_Data(i) = Math.Sqrt(Math.Max(se2, 0))
                .YPredLCL_Data(i) = .YPred_Data(i) - .TValue_CI * .YPredSE_Data(i)
                .YPredUCL_Data(i) = .YPred_Data(i) + .TValue_CI * .YPredSE_Data(i)
            Next i
            ReDim .YPred_X(reg.NumXPredVals), .YPredSE_X(reg.NumXPredVals), .YPredLCL_X(reg.NumXPredVals), .YPredUCL_X(reg.NumXPredVals)
            For i = 1 To reg.NumXPredVals
                .YPred_X(i) = .Beta(0) + .Beta(1) * reg.XPredVals(i)
                se2 = .BetaSE(1) ^ 2 * ((reg.XPredVals(i) - .XMean) ^ 2 + .SumXX / .N - .XMean ^ 2)
                .YPredSE_X(i) = Math.Sqrt(Math.Max(se2, 0))
                .YPredLCL_X(i) = .YPred_X(i) - .TValue_CI * .YPredSE_X(i)
                .YPredUCL_X(i) = .YPred_X(i) + .TValue_CI * .YPredSE_X(i)
            Next i
        End With
    End Sub

    ''' <summary>
    ''' S2ey and S2ex from the replicates of each row (pooled within-row variance); Lambda is their
    ''' ratio. Without replicates both are unknown and Lambda is 1 (orthogonal regression).
    ''' </summary>
    Private Sub EstimateErrorVariances(ByVal Gnum As Integer, ByRef reg As DemingModel.DemingRegType)
        With reg.Group(Gnum)
            .S2ey = PooledReplicateVariance(.Y, reg.NumYVars, .N, reg.Y_InputType)
            .S2ex = PooledReplicateVariance(.X, reg.NumXVars, .N, reg.X_InputType)
            If .S2ey > 0 And .S2ex > 0 Then
                .Lambda = .S2ey / .S2ex
            Else
                .Lambda = 1.0#
            End If
        End With
    End Sub

    Private Function PooledReplicateVariance(ByRef v(,) As Double, ByVal numVars As Integer, ByVal n As Integer, ByVal kind As DemingModel.InputKind) As Double
        Dim i, j, cnt, df As Integer
        Dim s, ss, m As Double
        If kind <> DemingModel.InputKind.MultipleVariables Or numVars < 2 Then Return 0
        For i = 1 To n
            s = 0 : cnt = 0
            For j = 1 To numVars
                If v(j, i) <> -1.7E+308 Then s = s + v(j, i) : cnt = cnt + 1
            Next j
            If cnt > 1 Then
                m = s / cnt
                For j = 1 To numVars
                    If v(j, i) <> -1.7E+308 Then ss = ss + (v(j, i) - m) ^ 2
                Next j
                df = df + cnt - 1
            End If
        Next i
        If df = 0 Then Return 0
        Return ss / df
    End Function

    ''' <summary>
    ''' The weighted Deming fit: b1 = (Syy - L*Sxx + sqrt((Syy - L*Sxx)^2 + 4*L*Sxy^2)) / (2*Sxy),
    ''' b0 = ybar - b1*xbar, the fitted true points and the residuals.
    ''' </summary>
    Private Sub FitWeighted(ByVal Gnum As Integer, ByRef reg As DemingModel.DemingRegType, ByVal leaveOut As Integer)
        Dim i As Integer
        Dim sw, xm, ym, sxx, syy, sxy, u, lam, d As Double
        With reg.Group(Gnum)
            lam = .Lambda
            For i = 1 To .N
                If i <> leaveOut Then
                    sw = sw + .Weights(i)
                    xm = xm + .Weights(i) * .XData(i)
                    ym = ym + .Weights(i) * .YData(i)
                End If
            Next i
            If sw <= 0 Then .BetaError = True : Exit Sub
            xm = xm / sw
            ym = ym / sw
            For i = 1 To .N
                If i <> leaveOut Then
                    sxx = sxx + .Weights(i) * (.XData(i) - xm) ^ 2
                    syy = syy + .Weights(i) * (.YData(i) - ym) ^ 2
                    sxy = sxy + .Weights(i) * (.XData(i) - xm) * (.YData(i) - ym)
                End If
            Next i
            If sxy = 0 Or sxx = 0 Or syy = 0 Then .BetaError = True : Exit Sub
            .BetaError = False
            u = syy - lam * sxx
            .Beta(1) = (u + Math.Sqrt(u * u + 4.0# * lam * sxy * sxy)) / (2.0# * sxy)
            .Beta(0) = ym - .Beta(1) * xm
            .Corr = sxy / Math.Sqrt(sxx * syy)
            For i = 1 To .N
                d = .YData(i) - .Beta(0) - .Beta(1) * .XData(i)
                .Xhat(i) = .XData(i) + .Beta(1) * d / (lam + .Beta(1) ^ 2)
                .Yhat(i) = .Beta(0) + .Beta(1) * .Xhat(i)
                .XResid(i) = .XData(i) - .Xhat(i)
                .YResid(i) = .YData(i) - .Yhat(i)
                .RawYResid(i) = d
                .WeightedResid(i) = Math.Sqrt(.Weights(i)) * d
            Next i
        End With
    End Sub

End Module
End Namespace

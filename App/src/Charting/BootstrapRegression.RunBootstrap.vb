' Runs a bootstrap for a weighted straight-line fit and writes the results to a report.
' RunBootstrap first prepares leverage-adjusted residuals. It then calls FitBootstrapSample once
' per replicate, retrying failed draws. Each call stores the least-squares and orthogonal-fit
' slope and intercept, R², r and residual SD in slot BT.j of the LRB arrays. RunBootstrap then
' builds fitted and prediction values at the requested x values and calls ComputeBootstrapLimits
' for every statistic. WriteStatisticRows and WriteStatisticRowsAlt print one statistic's summary
' rows and per-alpha limits.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Module BootstrapRegression

    ''' <summary>
    ''' Needs the original fit in linReg first: Beta, XXI, N, XVals, BYX, R2, Corr and RootMSE.
    ''' BT.Nb gives the replicate count. If a replicate still fails after BT.Redos draws, the sub
    ''' returns with BT.Trouble above zero and no limits are computed.
    ''' </summary>
    Public Sub RunBootstrap(ByRef xData As Double(), ByRef yData As Double(), ByRef weights As Double(), ByRef linReg As DemingModel.LinRegType, ByRef panel As BRAVATRO.PanelFrm)

        'Leverage-adjusted residuals are computed first and centered on their
        'weighted mean, so that they can be resampled by the bootstrap.

        Dim Xv() As Integer, I, j0, k, N As Integer
        Dim A, B, C, h As Double
        ' From here N is the number of replicates, while linReg.N stays the number of
        ' observations.
        N = linReg.BT.Nb
        ReDim linReg.BT.LRB.Bo0.X(N)
        ReDim linReg.BT.LRB.B0.X(N)
        ReDim linReg.BT.LRB.Bo1.X(N)
        ReDim linReg.BT.LRB.B1.X(N)
        ReDim linReg.BT.LRB.r.X(N)
        ReDim linReg.BT.LRB.R2.X(N)
        ReDim linReg.BT.LRB.S.X(N)
        If linReg.NXVals > 0 Then
            ' Sized to NXVals+1, but only slot NXVals receives replicate storage. That slot is a
            ' work slot, and the other slots are filled later by cloning it.
            ReDim linReg.BT.LRB.YCL(linReg.NXVals), linReg.BT.LRB.YPL(linReg.NXVals)
            linReg.BT.NXVals = linReg.NXVals
            ReDim linReg.BT.XVals(linReg.BT.NXVals)
            For I = 1 To linReg.NXVals
                linReg.BT.XVals(I) = linReg.XVals(I)
            Next I

            ReDim linReg.BT.LRB.YCL(linReg.NXVals).X(N), linReg.BT.LRB.YPL(linReg.NXVals).X(N)

        End If
        ' FitBootstrapSample reads N and Beta from the BT record, so both must be copied before
        ' the replicate loop starts.
        linReg.BT.N = linReg.N
        linReg.BT.Beta(0) = linReg.Beta(0)
        linReg.BT.Beta(1) = linReg.Beta(1)

        'Standardized residuals

        Dim SRbar, SR(), S0 As Double
        ReDim SR(linReg.N)
        SRbar = 0
        S0 = 0

        For I = 1 To linReg.N
            If linReg.NoInt = 0 Then
                SR(I) = yData(I) - linReg.Beta(0) - linReg.Beta(1) * xData(I)
                ' Leverage is [1 x]·XXI·[1 x]ᵀ, with the off-diagonal term doubled because XXI is
                ' symmetric.
                h = linReg.XXI(0, 0) + 2 * xData(I) * linReg.XXI(0, 1) + xData(I) * xData(I) * linReg.XXI(1, 1)
            Else
                SR(I) = yData(I) - linReg.Beta(1) * xData(I)
                h = xData(I) * xData(I) * linReg.XXI(1, 1)
            End If
            If weights(I) > 0 Then h = h * weights(I)
            ' Abs keeps the root real if rounding pushes h just above 1. Dividing by A multiplies
            ' the residual by sqrt(w/(1-h)). For example, residual 0.6 with h 0.1 and w 1 gives
            ' A≈0.949 and SR≈0.632.
            A = Math.Sqrt(Math.Abs(1 - h) / weights(I))
            ' When h is exactly 1, A is 0 and the residual is left unscaled.
            If A > 0 Then SR(I) = SR(I) / A
            SRbar = SRbar + SR(I) * weights(I)
            S0 = S0 + weights(I)
        Next I

        ' With no positive total weight the mean is undefined, so centering is skipped.
        If S0 > 0 Then
            SRbar = SRbar / S0

            For I = 1 To linReg.N
                SR(I) = SR(I) - SRbar
            Next I
        End If

        ' The loop counter is the BT.j field itself. FitBootstrapSample reads it to choose the
        ' slot it writes, so the counter is shared state.
        For linReg.BT.j = 1 To N

            ' The indices are drawn anew for each retry, so a draw that cannot be fitted is
            ' replaced by another.
            For j0 = 1 To linReg.BT.Redos
                Call AppHelpers.DrawResampleIndices(linReg.BT.N, Xv)
                ' BT is passed ByRef, so Trouble and the stored replicate values come back to this
                ' loop.
                FitBootstrapSample(xData, yData, weights, SR, Xv, linReg.BT)
                If linReg.BT.Trouble = 0 Then
                    Exit For
                End If
            Next j0
            ' Trouble still nonzero means every retry failed. The sub stops here, leaving every
            ' statistic without limits.
            If linReg.BT.Trouble > 0 Then
                Exit Sub
            End If
            ' Posts a progress note and calls Tick every 100 replicates.
            If (linReg.BT.j Mod 100) = 0 Then
                RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(834732) & linReg.BT.j)
                Call AppHelpers.Tick()
            End If
        Next linReg.BT.j

        ' Each x value is processed in the work slot YCL/YPL(NXVals), which holds one value per
        ' replicate. The result is then copied into slot I.
        For I = 1 To linReg.BT.NXVals

            ' ±1.7E+308 spans almost the whole Double range. The same value is what the report
            ' writers treat as missing.
            linReg.BT.LRB.YCL(linReg.BT.NXVals).Min = -1.7E+308
            linReg.BT.LRB.YCL(linReg.BT.NXVals).Max = Math.Abs(-1.7E+308)
            linReg.BT.LRB.YPL(linReg.BT.NXVals).Min = -1.7E+308
            linReg.BT.LRB.YPL(linReg.BT.NXVals).Max = Math.Abs(-1.7E+308)

            If linReg.NoInt = 0 Then
                ' Value is the original line at x, and each replicate's X entry is that
                ' replicate's line at the same x.
                linReg.BT.LRB.YCL(linReg.BT.NXVals).Value = linReg.Beta(0) + linReg.Beta(1) * linReg.BT.XVals(I)
                linReg.BT.LRB.YPL(linReg.BT.NXVals).Value = linReg.BT.LRB.YCL(linReg.BT.NXVals).Value

                For j0 = 1 To N
                    linReg.BT.LRB.YCL(linReg.BT.NXVals).X(j0) = linReg.BT.LRB.B0.X(j0) + linReg.BT.LRB.B1.X(j0) * linReg.BT.XVals(I)
                    B = RandomSource.NextDouble()
                    ' NextDouble lies in [0,1), so k runs from 1 to linReg.N. For example, N=10
                    ' and B=0.97 give k=10.
                    k = Int((linReg.N * B) + 1)
                    C = linReg.BT.XVals(I) * (linReg.BT.LRB.B1.X(j0) - linReg.Beta(1)) - SR(k)
                    ' YPL works out to B0_j + Beta(1)·x + SR(k). The replicate intercept is kept,
                    ' the slope is reset to the original, and a random centered residual is added.
                    linReg.BT.LRB.YPL(linReg.BT.NXVals).X(j0) = linReg.BT.LRB.YCL(linReg.BT.NXVals).X(j0) - C
                Next j0
            Else
                linReg.BT.LRB.YCL(linReg.BT.NXVals).Value = linReg.Beta(1) * linReg.BT.XVals(I)
                linReg.BT.LRB.YPL(linReg.BT.NXVals).Value = linReg.BT.LRB.YCL(linReg.BT.NXVals).Value
                For j0 = 1 To N
                    linReg.BT.LRB.YCL(linReg.BT.NXVals).X(j0) = linReg.BT.LRB.B1.X(j0) * linReg.BT.XVals(I)
                    B = RandomSource.NextDouble()
                    k = Int((linReg.N * B) + 1)
                    C = linReg.BT.XVals(I) * (linReg.BT.LRB.B1.X(j0) - linReg.Beta(1)) - SR(k)
                    linReg.BT.LRB.YPL(linReg.BT.NXVals).X(j0) = linReg.BT.LRB.YCL(linReg.BT.NXVals).X(j0) - C
                Next j0
            End If
            Call ComputeBootstrapLimits(N, linReg.BT.NAlphas, linReg.BT.Percentiles, linReg.BT.CL_Type, linReg.BT.Alpha, linReg.BT.LRB.YCL(linReg.BT.NXVals))
            Call ComputeBootstrapLimits(N, linReg.BT.NAlphas, linReg.BT.Percentiles, linReg.BT.CL_Type, linReg.BT.Alpha, linReg.BT.LRB.YPL(linReg.BT.NXVals))

            ' Cloning happens after the limits are computed. For the last x the work slot already
            ' is slot I, so no clone is needed.
            If I < linReg.BT.NXVals Then
                linReg.BT.LRB.YCL(I) = linReg.BT.LRB.YCL(linReg.BT.NXVals).Clone
                linReg.BT.LRB.YPL(I) = linReg.BT.LRB.YPL(linReg.BT.NXVals).Clone
            End If
            ReDim linReg.BT.LRB.YCL(I).X(1), linReg.BT.LRB.YPL(I).X(1)
        Next I
        ' Intercept statistics B0 and Bo0 exist only when the model has an intercept.
        If linReg.NoInt = 0 Then
            linReg.BT.LRB.B0.Value = linReg.Beta(0)
            linReg.BT.LRB.B0.Min = -1.7E+308
            linReg.BT.LRB.B0.Max = Math.Abs(-1.7E+308)
            Call ComputeBootstrapLimits(N, linReg.BT.NAlphas, linReg.BT.Percentiles, linReg.BT.CL_Type, linReg.BT.Alpha, linReg.BT.LRB.B0)
        End If
        linReg.BT.LRB.B1.Value = linReg.Beta(1)
        linReg.BT.LRB.B1.Min = -1.7E+308
        linReg.BT.LRB.B1.Max = Math.Abs(-1.7E+308)
        Call ComputeBootstrapLimits(N, linReg.BT.NAlphas, linReg.BT.Percentiles, linReg.BT.CL_Type, linReg.BT.Alpha, linReg.BT.LRB.B1)
        If linReg.NoInt = 0 Then
            ' Bo0 and Bo1 take their point values from BYX, matching the orthogonal slope computed
            ' per replicate.
            linReg.BT.LRB.Bo0.Value = linReg.BYX(0)
            linReg.BT.LRB.Bo0.Min = -1.7E+308
            linReg.BT.LRB.Bo0.Max = Math.Abs(-1.7E+308)
            Call ComputeBootstrapLimits(N, linReg.BT.NAlphas, linReg.BT.Percentiles, linReg.BT.CL_Type, linReg.BT.Alpha, linReg.BT.LRB.Bo0)
        End If
        linReg.BT.LRB.Bo1.Value = linReg.BYX(1)
        linReg.BT.LRB.Bo1.Min = -1.7E+308
        linReg.BT.LRB.Bo1.Max = Math.Abs(-1.7E+308)
        Call ComputeBootstrapLimits(N, linReg.BT.NAlphas, linReg.BT.Percentiles, linReg.BT.CL_Type, linReg.BT.Alpha, linReg.BT.LRB.Bo1)
        linReg.BT.LRB.R2.Value = linReg.R2
        ' R² is bounded to [0,1], r to [-1,1], and S to non-negative values.
        linReg.BT.LRB.R2.Min = 0
        linReg.BT.LRB.R2.Max = 1
        Call ComputeBootstrapLimits(N, linReg.BT.NAlphas, linReg.BT.Percentiles, linReg.BT.CL_Type, linReg.BT.Alpha, linReg.BT.LRB.R2)
        linReg.BT.LRB.r.Value = linReg.Corr
        linReg.BT.LRB.r.Min = -1
        linReg.BT.LRB.r.Max = 1
        Call ComputeBootstrapLimits(N, linReg.BT.NAlphas, linReg.BT.Percentiles, linReg.BT.CL_Type, linReg.BT.Alpha, linReg.BT.LRB.r)
        linReg.BT.LRB.S.Value = linReg.RootMSE
        linReg.BT.LRB.S.Min = 0
        linReg.BT.LRB.S.Max = Math.Abs(-1.7E+308)
        Call ComputeBootstrapLimits(N, linReg.BT.NAlphas, linReg.BT.Percentiles, linReg.BT.CL_Type, linReg.BT.Alpha, linReg.BT.LRB.S)

    End Sub

    ''' <summary>
    ''' Prints max(nAlphas,5) rows. The first five give value, mean, bias, bias-corrected value and
    ''' S. Rows 1 to nAlphas also carry the alpha and its lower and upper limits.
    ''' </summary>
    Public Sub WriteStatisticRows(ByRef label As String, ByRef valueFormat As String, ByRef unusedFormat As String, ByRef alphaFormat As String, ByRef detail As StatisticalRecords.BootDetailType, ByRef nAlphas As Integer, _
          ByRef alphas() As Double, ByRef width As Integer, ByRef report As PlotData.HeType)

        'This writes the bootstrap results of one statistic to the output file,
        'with labels as specified

        Dim L, h As Integer, s() As Object, A As Double
        Call ReportPrinter.SetPosition(report, 1, 1)
        Call ReportPrinter.WriteTitle(label, 0, report) 'statistic name
        Call ReportPrinter.SetPosition(report, 0, 0)
        If nAlphas > 5 Then
            h = nAlphas
        Else
            h = 5
        End If

        For L = 1 To h
            ' Re-dimensioning clears the row, so rows past 5 leave the first two cells empty and
            ' rows past nAlphas leave the limit cells empty.
            ReDim s(5)
            Select Case L
                Case 1
                    s(1) = StringTable2.GetText(977246)
                    s(2) = FormatHelpers.FormatNumber(detail.Value, valueFormat)
                Case 2
                    s(1) = StringTable2.GetText(977275)
                    s(2) = FormatHelpers.FormatNumber(detail.Mean, valueFormat)
                Case 3
                    s(1) = StringTable2.GetText(977304)
                    ' If either value or mean is the missing marker, the bias is reported as
                    ' missing too.
                    If detail.Value <> -1.7E+308 And detail.Mean <> -1.7E+308 Then
                        A = detail.Mean - detail.Value
                    Else
                        A = -1.7E+308
                    End If
                    s(2) = FormatHelpers.FormatNumber(A, valueFormat)
                Case 4
                    If detail.Value <> -1.7E+308 And detail.Mean <> -1.7E+308 Then
                        ' The bias-corrected value is 2·Value − Mean. For example, value 2 and
                        ' mean 2.3 give a bias of 0.3 and a corrected value of 1.7.
                        A = detail.Value - (detail.Mean - detail.Value)
                    Else
                        A = -1.7E+308
                    End If
                    s(1) = StringTable2.GetText(977333)
                    s(2) = FormatHelpers.FormatNumber(A, valueFormat)
                Case 5
                    s(1) = StringTable2.GetText(472351)
                    s(2) = FormatHelpers.FormatNumber(detail.S, valueFormat)
            End Select
            If L <= nAlphas Then
                s(3) = StringTable2.GetText(843703) & FormatHelpers.FormatNumber(alphas(L), alphaFormat)
                s(4) = FormatHelpers.FormatNumber(detail.LCL(L), valueFormat)
                s(5) = FormatHelpers.FormatNumber(detail.UCL(L), valueFormat)
            End If
            Call ReportPrinter.WriteCell(s(1), 0, s(2), width, s(3), width, s(4), width, s(5), width, report)
        Next L

    End Sub

    ''' <summary>
    ''' Prints exactly the same rows as WriteStatisticRows from the same detail record and alpha
    ''' list; only the parameter list differs.
    ''' </summary>
    Public Sub WriteStatisticRowsAlt(ByRef label As String, ByRef valueFormat As String, ByRef alphaFormat As String, ByRef detail As StatisticalRecords.BootDetailType, ByRef nAlphas As Integer, ByRef alphas As Double(), _
                  ByRef width As Integer, ByRef report As PlotData.HeType)

        Dim L, h As Integer, s() As Object, A As Double

        'Write the bootstrap value, mean, bias, and CL for one parameter

        Call ReportPrinter.SetPosition(report, 1, 1)
        Call ReportPrinter.WriteTitle(label, 0, report) 'statistic name
        Call ReportPrinter.SetPosition(report, 0, 0)
        If nAlphas > 5 Then
            h = nAlphas
        Else
            h = 5
        End If

        For L = 1 To h
            ReDim s(5)
            Select Case L
                Case 1
                    s(1) = StringTable2.GetText(977246)
                    s(2) = FormatHelpers.FormatNumber(detail.Value, valueFormat)
                Case 2
                    s(1) = StringTable2.GetText(977275)
                    s(2) = FormatHelpers.FormatNumber(detail.Mean, valueFormat)
                Case 3
                    s(1) = StringTable2.GetText(977304)
                    If detail.Value <> -1.7E+308 And detail.Mean <> -1.7E+308 Then
                        A = detail.Mean - detail.Value
                    Else
                        A = -1.7E+308
                    End If
                    s(2) = FormatHelpers.FormatNumber(A, valueFormat)
                Case 4
                    If detail.Value <> -1.7E+308 And detail.Mean <> -1.7E+308 Then
                        A = detail.Value - (detail.Mean - detail.Value)
                    Else
                        A = -1.7E+308
                    End If
                    s(1) = StringTable2.GetText(977333)
                    s(2) = FormatHelpers.FormatNumber(A, valueFormat)
                Case 5
                    s(1) = StringTable2.GetText(472351)
                    s(2) = FormatHelpers.FormatNumber(detail.S, valueFormat)
            End Select
            If L <= nAlphas Then
                s(3) = StringTable2.GetText(843703) & FormatHelpers.FormatNumber(alphas(L), alphaFormat)
                s(4) = FormatHelpers.FormatNumber(detail.LCL(L), valueFormat)
                s(5) = FormatHelpers.FormatNumber(detail.UCL(L), valueFormat)
            End If
            Call ReportPrinter.WriteCell(s(1), 0, s(2), width, s(3), width, s(4), width, s(5), width, report)
        Next L

    End Sub

    ''' <summary>
    ''' Fits one bootstrap replicate and stores it in slot boot.j. Trouble 1 means zero total
    ''' weight. Trouble 2 means a degenerate x or y spread. RunBootstrap retries with new indices
    ''' whenever Trouble is nonzero.
    ''' </summary>
    Public Sub FitBootstrapSample(ByRef xData() As Double, ByRef yData() As Double, ByRef weights() As Double, ByRef residuals() As Double, ByRef indices() As Integer, ByRef boot As Network.BootType)

        'Program to do regression portion of BootStrap for either no-intercept or
        'intercept case.
        'No confidence limits are obtained here.
        Dim W As Double, J0, I, K As Integer
        Dim Xw, J, G0, G1, R0, R1, M0, M1, D0, D1, D2 As Double
        ' J0 is the replicate slot, set by RunBootstrap's loop over boot.j.
        J0 = boot.j
        boot.Trouble = 0
        G0 = 0
        D0 = 0
        D1 = 0
        D2 = 0
        If boot.NoInt = 0 Then
            For I = 1 To boot.N
                K = indices(I)
                ' Method 0 resamples whole (x, y, weight) cases. Otherwise x and weight stay in
                ' place and y is the original fitted value plus a resampled residual.
                If boot.Method = 0 Then
                    Xw = weights(K)
                    R0 = xData(K)
                    R1 = yData(K)
                Else
                    Xw = weights(I)
                    R0 = xData(I)
                    R1 = boot.Beta(0) + (boot.Beta(1) * R0) + residuals(K)
                End If
                ' Weighted running update: the means move by w/G toward each new point, and the
                ' centered sums grow by w·Gold/G·dx·dy. For (0,0), (1,2), (2,4) with unit weights
                ' this ends with Sxx=2, Sxy=4, Syy=8 and means 1 and 2.
                If I > 1 Then
                    G1 = G0
                    G0 = G0 + Xw
                    J = Xw / G0
                    R0 = R0 - M0
                    R1 = R1 - M1
                    M0 = M0 + R0 * J
                    M1 = M1 + R1 * J

                    J = G1 * J
                    D2 = D2 + J * R1 * R1
                    J = J * R0
                    D0 = D0 + J * R0
                    D1 = D1 + J * R1

                Else
                    ' The first point only initializes the weight total and the means.
                    G0 = Xw
                    M0 = R0
                    M1 = R1
                End If

            Next I
        Else
            ' Without an intercept the sums are raw weighted moments about zero, not centered.
            For I = 1 To boot.N
                K = indices(I)
                If boot.Method = 0 Then
                    Xw = weights(K)
                    R0 = xData(K)
                    R1 = yData(K)
                Else
                    Xw = weights(I)
                    R0 = xData(I)
                    R1 = (boot.Beta(1) * R0) + residuals(K)
                End If
                G0 = G0 + Xw
                J = Xw * R1
                D2 = D2 + J * R1
                D1 = D1 + J * R0
                D0 = D0 + Xw * R0 * R0
            Next I
        End If
        ' Catches a sample whose weights sum to zero before any division.
        If G0 < boot.Azero Then
            boot.Trouble = 1 'divide by zero
            Exit Sub
        End If
        If boot.NoInt = 0 Then
            If D0 > boot.Azero Then
                boot.LRB.B1.X(J0) = D1 / D0
                ' Intercept from the weighted means. In the example above, slope 4/2=2 gives
                ' intercept 2−2·1=0.
                boot.LRB.B0.X(J0) = M1 - (boot.LRB.B1.X(J0) * M0)
                If Math.Abs(D1) > boot.Azero Then
                    ' Orthogonal-regression slope ((Syy−Sxx)+sqrt((Syy−Sxx)²+4Sxy²))/(2Sxy). In
                    ' the example, (6+10)/8 = 2.
                    W = (D2 - D0) + Math.Sqrt(Math.Abs((D2 - D0) ^ 2 + 4 * D1 ^ 2))
                    W = W / (2 * D1)
                    boot.LRB.Bo1.X(J0) = W
                    boot.LRB.Bo0.X(J0) = M1 - (W * M0)
                Else
                    ' With Sxy near zero, the orthogonal slope is set to 0 to avoid dividing by
                    ' zero.
                    boot.LRB.Bo1.X(J0) = 0
                    boot.LRB.Bo0.X(J0) = M1
                End If
                If D2 > boot.Azero Then
                    ' R² = Sxy²/(Sxx·Syy), and r takes the sign of the slope.
                    boot.LRB.R2.X(J0) = boot.LRB.B1.X(J0) * D1 / D2
                    boot.LRB.r.X(J0) = Math.Sign(boot.LRB.B1.X(J0)) * Math.Sqrt(Math.Abs(boot.LRB.R2.X(J0)))
                    ' The residual SD uses N−2 degrees of freedom with an intercept and N−1
                    ' without. Abs guards against a tiny negative from rounding.
                    boot.LRB.S.X(J0) = Math.Sqrt(Math.Abs(D2 * (1 - boot.LRB.R2.X(J0))) / (boot.N - 2.0))
                Else
                    ' On failure the slope fields may already be written. A retry overwrites the
                    ' same slot.
                    boot.Trouble = 2
                End If
            Else
                boot.Trouble = 2
            End If
        ElseIf D0 > boot.Azero Then
            boot.LRB.B1.X(J0) = D1 / D0
            If Math.Abs(D1) > boot.Azero Then
                W = (D2 - D0) + Math.Sqrt(Math.Abs((D2 - D0) ^ 2 + 4 * D1 ^ 2))
                boot.LRB.Bo1.X(J0) = W / (2 * D1)
            Else
                boot.LRB.Bo1.X(J0) = 0
            End If

            If D2 > boot.Azero Then
                boot.LRB.R2.X(J0) = boot.LRB.B1.X(J0) * D1 / D2
                boot.LRB.r.X(J0) = Math.Sign(boot.LRB.B1.X(J0)) * Math.Sqrt(Math.Abs(boot.LRB.R2.X(J0)))
                boot.LRB.S.X(J0) = Math.Sqrt(Math.Abs(D2 * (1 - boot.LRB.R2.X(J0))) / (boot.N - 1.0))
            Else
                boot.Trouble = 2
            End If
        Else
            boot.Trouble = 2
        End If

    End Sub

End Module
End Namespace

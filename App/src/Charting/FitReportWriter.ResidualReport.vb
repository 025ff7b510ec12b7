' Fits one observation against the curve model and reports on the residuals of the whole fit.
' ComputePredictionBand moves the observation's X into scratch row 0 and calls
' ComputePredictionStdError, which calls ComputeFittedValue once unperturbed and once per varied
' parameter to get a prediction standard error. ComputeSumsOfSquares steps d.Row through the
' observations for the error and corrected total sums. The two writers build report sections from
' per-row fits, using the shared _document, _headerWritten and _rowValues state. The value
' -1.7E+308 marks a missing value, and it is carried through every computation and printed as
' missing.
Namespace Charting
Partial Friend NotInheritable Class FitReportWriter

    '-----------------------------------------------------------------------------------
    Friend Shared Sub ComputePredictionBand(ByRef d As CurveFit.CFitType)

        Dim i As Integer
        Dim dd As Double
        Dim Q As Double

        '---------------------------------------------------------------

        Q = CurveFitMath.InverseTransform(d.FPT.YTransNo, d.YTran(d.Row1))

        ' When the transformed X of Row1 is missing, no fit is attempted, and the band, residual
        ' and prediction are all set to missing.
        If d.XTran(d.Row1) = -1.7E+308 Then

            d.UCL = -1.7E+308
            d.LCL = -1.7E+308
            d.ResidSng = -1.7E+308
            d.YYHat = -1.7E+308

            Exit Sub

        End If

        ' Row 0 is a scratch slot, and the fit routines read d.Row. Copying Row1's X there makes
        ' them evaluate the model at that X.
        d.Row = 0
        d.XTran(0) = d.XTran(d.Row1)

        '    one row for plotting, and T-test

        dd = d.XTran(d.Row)

        ' Builds powers 2..MaxPower of X in column 0, starting from dd = X. For example, X = 2 and
        ' MaxPower = 3 gives XPwr(2,0) = 4 and XPwr(3,0) = 8.
        For i = 2 To d.FPT.MaxPower
            dd = dd * d.XTran(d.Row)
            d.XPwr(i, d.Row) = dd
        Next

        '------------------------------------------------------------------------------------------
        ' SdErrYhat computed here is used below.
        '------------------------------------------------------------------------------------------
        ComputePredictionStdError(d)

        ' Yhat0 is the unperturbed prediction in the transformed scale, left behind by
        ' ComputePredictionStdError.
        d.YYHat = d.Yhat0

        If d.YYHat <> -1.7E+308 Then

            ' The band is built in the transformed scale with half-width TV*SdErrYhat, and then
            ' each end is back-transformed. For example, Yhat 10, TV 2 and SdErrYhat 1.5 give 7 to
            ' 13 before the inverse transform.
            dd = d.FPT.TV * d.SdErrYhat
            d.UCL = d.YYHat + dd
            d.LCL = d.YYHat - dd

            d.YYHat = CurveFitMath.InverseTransform(d.FPT.YTransNo, d.YYHat)

            d.LCL = CurveFitMath.InverseTransform(d.FPT.YTransNo, d.LCL)
            d.UCL = CurveFitMath.InverseTransform(d.FPT.YTransNo, d.UCL)

            ' If the inverse transform reverses order, the ends come back swapped. This swap keeps
            ' LCL no greater than UCL.
            If d.UCL < d.LCL Then
                MathHelper.Swap(d.UCL, d.LCL)
            End If
                '     if diff = missing, put in missing
            If Q <> -1.7E+308 And d.YYHat <> -1.7E+308 Then
                ' The residual is in the raw scale: the back-transformed observed Y of Row1 minus
                ' the back-transformed prediction.
                d.ResidSng = Q - d.YYHat
            Else
                d.ResidSng = -1.7E+308
            End If

        Else

            d.ResidSng = -1.7E+308
            d.UCL = -1.7E+308
            d.LCL = -1.7E+308

        End If

        '---------------------------------------------------------------

    End Sub
    '==================================================================================
    ' Computes SdErrYhat = Sqrt[MSE*(1 + X'(X'X)^-1X) ].
    '==================================================================================
    Friend Shared Sub ComputePredictionStdError(ByRef d As CurveFit.CFitType)

        Dim i As Integer
        Dim p As Integer

        Dim dd As Double
        Dim dStep As Double
        Dim AlphaM As Double


        ' Fills d.YYHat with the model's prediction at d.Row.
        ComputeFittedValue(d)

        ' This is the unperturbed prediction that each forward difference is measured from.
        ' Every perturbed parameter is restored before the next, so it holds for all of them.
        d.Yhat0 = d.YYHat

        ' With no parameters there is no gradient term, so the standard error is just SdErr.
        If d.FPT.NumParms > 0 Then

            For p = 1 To d.FPT.NumParms

                ' The gradient starts at zero. A parameter with a zero FixedBound, or one whose
                ' perturbed prediction is missing, therefore adds nothing to the variance sum.
                d.FPT.Gradient(p) = 0.0R

                If d.FPT.FixedBound(p) <> 0.0R Then

                    If d.Yhat0 <> -1.7E+308 Then

                        AlphaM = d.FPT.Beta(p)

                        ' The step grows with the parameter's size, and the added DerivStep keeps
                        ' it nonzero when Beta is 0. For example, DerivStep 1e-4 and Beta 3 give a
                        ' step of 1e-4*3.0001.
                        dStep = d.FPT.DerivStep * (Math.Abs(AlphaM) + d.FPT.DerivStep)
                        d.FPT.Beta(p) = d.FPT.Beta(p) + dStep

                        ComputeFittedValue(d)

                        If d.YYHat <> -1.7E+308 Then
                            ' A forward difference that approximates the derivative of the
                            ' prediction with respect to Beta(p).
                            d.FPT.Gradient(p) = (d.YYHat - d.Yhat0) / dStep
                        End If
                        ' Restoring Beta before the next parameter means every difference is taken
                        ' from the original parameter set.
                        d.FPT.Beta(p) = AlphaM

                    End If

                End If

            Next

            ' dd starts at 1 for the new-observation term and then adds g'·CorrInv·g. With one
            ' parameter, gradient 2 and CorrInv 0.25, dd = 1 + 1 = 2, so SdErrYhat =
            ' SdErr*Sqrt(2).
            dd = 1.0#

            For i = 1 To d.FPT.NumParms
                For p = 1 To d.FPT.NumParms

                    dd = dd + d.FPT.Gradient(p) * d.FPT.Gradient(i) * d.FPT.CorrInv(i, p)

                Next p
            Next i

            d.SdErrYhat = d.FPT.SdErr * Math.Sqrt(dd)

        Else

            d.SdErrYhat = d.FPT.SdErr

        End If

    End Sub
    '----------------------------------------------------------------------------------
    Private Sub ComputeSumsOfSquares(ByRef d As CurveFit.CFitType)

        Dim TermRes As Double

        ' The accumulators are reset, so each call recomputes the sums from scratch.
        d.FPT.SSError = 0.0R
        d.FPT.CantCompute = 0
        d.FPT.NumNmObs = 0
        d.TotalSS = 0.0R

        Dim SumY As Double = 0.0R

        ' StorePred is raised only while the residual loop runs and is cleared right after it.
        d.StorePred = 1

        '---------------------------------------------------------------

        For d.Row = 1 To d.FPT.NumObs

            '-------------------------------------------
            '   display rows used for screen display
            '-------------------------------------------

            If d.Row Mod 50 = 0 Then
                ' Calls the application tick once every 50 rows during long loops.
                AppHelpers.Tick()
            End If

            '----------------------------

            ComputeResidual(d)

            ' Rows with a missing residual are left out of every sum, so NumNmObs counts only the
            ' rows actually used.
            If d.ResidVal <> -1.7E+308 Then

                d.FPT.NumNmObs = d.FPT.NumNmObs + 1

                TermRes = d.ResidVal * d.ResidVal
                d.FPT.SSError = d.FPT.SSError + TermRes

                '     corrected regression sums of squares for R Square
                '     Note: The program computes TotSS because it may have missing
                '     observations.

                SumY = SumY + d.YTran(d.Row)
                ' TotalSS first holds the uncorrected sum of squared transformed Y over the rows
                ' used.
                d.TotalSS = d.TotalSS + d.YTran(d.Row) * d.YTran(d.Row)

            End If

        Next

        d.StorePred = 0

        ' Guards against division by zero when every row is missing. CtotalSS then keeps whatever
        ' value it held before.
        If d.FPT.NumNmObs > 0 Then
            ' Corrected total is sum(y²) − (sum y)²/n. For example, Y = 1, 2, 3 gives 14 − 36/3 =
            ' 2.
            d.FPT.CtotalSS = d.TotalSS - SumY * SumY / d.FPT.NumNmObs
        End If

        '-----------------------------------------------------------------

    End Sub

    '   --------------------------------------------------------------

    Private Sub WriteNormalityTest(ByRef d As CurveFit.CFitType, ByRef e As CurveFit.CFitType)

        ' The section is written only when the normality test is switched on.
        If d.ShowNormalityTest = 0 Then
            Exit Sub
        End If

        Dim sr As Double
        Dim sre As Double
        Dim nsum As String
        Dim cnt As Integer
        Dim FoundN As Integer
        Dim S() As Double
        Dim Buf1 As String
        Dim Y() As Double
        Dim resid As Double
        Dim sdErr As Double
        Dim yHatRaw As Double
        Dim yHatTran As Double

        '--------------------------------------------------------------------------
        ReDim S(d.FPT.NumObs)

        '-------------------------------------------------------------------------
        '   copy residual values so can sort

        cnt = 0
        ' The loop walks d.Row1 itself, so the shared row index is left past the last observation
        ' afterwards.
        For d.Row1 = 1 To d.FPT.NumObs

            ComputeTransformedFit(d.XRaw(d.Row1), 50.0R, d, yHatRaw, yHatTran, sdErr)
            resid = -1.7E+308

            ' Only rows with an observed transformed Y, a fitted value and a positive standard
            ' error are standardized. S is filled densely from index 1 with cnt entries, and the
            ' slots after cnt stay zero.
            If d.YTran(d.Row1) <> -1.7E+308 And yHatTran <> -1.7E+308 And sdErr > 0.0R Then

                resid = d.YTran(d.Row1) - yHatTran

                cnt = cnt + 1
                S(cnt) = resid / sdErr

            End If

        Next

        ' Both statistics start as missing, so they print as missing unless the test routine
        ' assigns them.
        sr = -1.7E+308
        sre = -1.7E+308

        FoundN = 0
        ShapiroWilkHelper.ComputeShapiroWilk(cnt, S, sr, sre, FoundN)

        '------------------------------------------------------------------------------------

        ReportPrinter.AddSection(144, 15, d.SectionCount, d.SectionList)

        ' The flags tell the printer that this section has a title and that its header is written.
        _document.FirstSectionTitle = 1

        _headerWritten = 1

        ReportSettings.LayoutSettings.ReportStyle = 12

        Dim xRuler As PlotData.RulerType
        '-----------------------------------
        ' Use column ruler for first title line in
        '   Section II because positions in title differ 
        '   widely between title line 1 and remaining lines
        '   in this section. Otherwise things could look ugly
        '   if we don't do this.
        '-----------------------------------
        ReportPrinter.SetTabStops(xRuler, 2, 0.5R, 1.75R, 0.0R, 0.0R, 0.0R, 0.0R, 0.0R, 0, 0, 0, 0, 0, 0, 0)

        _document.TitleRuler = xRuler

        ReportPrinter.PrintReport(_document)

        ReportPrinter.ApplyTabsToSelection(xRuler, _document)

        ReportPrinter.SetPosition(_document, 1, 1)

        Buf1 = StringTable2.GetText(1133096)

        nsum = ReportSettings.ColumnLabels(d.YVar)

        '-----------------------------------
        ' Use column ruler for first title line in
        '   Section II because positions in title differ 
        '   widely between title line 1 and remaining lines
        '   in this section. Otherwise things could look ugly
        '   if we don't do this.
        '-----------------------------------

        ReportPrinter.WriteTitle(Buf1, 0, _document)

        '--------------------------------------------------

        ReportPrinter.Commit(_document)

        ReportPrinter.SetPosition(_document, 0, 0)

        Dim ruler As PlotData.RulerType
        Y = New Double() {0.0R, 0.5R, 1.7R, 1.0R, 1.3R, 0.8R, 0.8R, 0.8R, 0.8R, 0.8R}

        ReportPrinter.ApplyPresetTabs(0, Y, ruler)

        ReportPrinter.ApplyTabsToSelection(ruler, _document)
        ReportPrinter.SetPosition(_document, 1, 1)

        ' Three header rows of four columns that label the result row written below.
        ReportPrinter.WriteCell(StringTable2.GetText(529827), 0, StringTable2.GetText(803010), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(1133175), 0, _document)

        ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, StringTable2.GetText(1085613), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(1133198), 0, _document)

        ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(1133221), 0, _document)
        ReportPrinter.SetPosition(_document, 0, 0)

        ReDim _rowValues(5)

        _rowValues(1) = StringTable2.GetText(813313)
        ' The statistic and its probability are formatted with the test-statistic and probability
        ' formats of the fit.
        _rowValues(2) = FormatHelpers.FormatNumber(sr, d.FmtTS)
        _rowValues(3) = FormatHelpers.FormatNumber(sre, d.FmtPr)

        ' The verdict cell stays blank when the probability is missing. Otherwise it picks one of
        ' two labels, split at 0.05.
        If sre = -1.7E+308 Then
            _rowValues(4) = ""
        ElseIf sre < 0.05R Then
            _rowValues(4) = StringTable2.GetText(275725)
        Else
            _rowValues(4) = StringTable2.GetText(275732)
        End If

        ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _document)

        ReportPrinter.Commit(_document)

        '-----------------------------------------------------------------------------------

        ReportPrinter.Commit(_document)

    End Sub
    '=========================================================================================
    Private Sub WriteResidualReport(ByRef d As CurveFit.CFitType, ByRef e As CurveFit.CFitType)

        Dim t As Double
        Dim Q As Double
        Dim sig As Double
        Dim YHat As Double
        Dim YHatTran As Double
        Dim prob As Double
        Dim tStat As Double
        Dim Buf3 As String
        Dim ty() As Double
        Dim xRuler As PlotData.RulerType
        Dim Buf1 As String
        Dim xx As PlotData.RulerType
        Dim Buf2 As String
        Dim s As String
        Dim Buf4 As String

        '===========================================

        If d.ShowResid = 0 Then

            ' No residual table is written when ShowResid is 0.
            Exit Sub

        End If


        ReportPrinter.AddSection(144, 15, d.SectionCount, d.SectionList)
        _document.FirstSectionTitle = 1

        ' Clearing the flag forces the header block to be emitted before the first row.
        _headerWritten = 0

        For d.Row1 = 1 To d.FPT.NumObs

            ' The header block is written at the start and again after each page fills.
            If _headerWritten = 0 Then

                _headerWritten = 1

                ReportSettings.LayoutSettings.ReportStyle = 12 + d.FPT.NumObs

                '-----------------------------------
                ' Use column ruler for first title line in
                '   Section II because positions in title differ 
                '   widely between title line 1 and remaining lines
                '   in this section. Otherwise things could look ugly
                '   if we don't do this.
                '-----------------------------------
                ReportPrinter.SetTabStops(xx, 2, 0.5R, 1.75R, 0.0R, 0.0R, 0.0R, 0.0R, 0.0R, 0, 0, 0, 0, 0, 0, 0)

                '-----------------------------------

                _document.TitleRuler = xx


                ReportPrinter.PrintReport(_document)

                ReportPrinter.ApplyTabsToSelection(xx, _document)

                ReportPrinter.SetPosition(_document, 1, 1)

                Buf1 = StringTable2.GetText(1133246)

                s = ReportSettings.ColumnLabels(d.YVar)

                ReportPrinter.WriteTitle(Buf1, 0, _document)

                '-----------------------------------

                ReportPrinter.SetPosition(_document, 0, 0)

                '-----------------------------------------------------------------------------------

                ReportPrinter.WriteCell(StringTable2.GetText(1132764) & _modelLabel & StringTable2.GetText(519221) & d.FPT.Mdl0, 0, _document)

                ReportPrinter.Commit(_document)

                '-----------------------------------------------------------------------------------

                ty = New Double() {0.0R, 0.5R, 1.3R, 0.8R, 0.8R, 0.8R, 0.8R, 0.8R, 0.8R, 0.8R}

                ReportPrinter.ApplyPresetTabs(0, ty, xRuler)

                ReportPrinter.ApplyTabsToSelection(xRuler, _document)
                ReportPrinter.SetPosition(_document, 1, 1)

                ' The confidence label is derived from Alpha. For example, Alpha 0.05 gives 100*(1
                ' − 0.05) = 95 before the format is applied.
                Buf3 = Format(100.0R * (1.0R - d.FPT.Alpha), StringTable2.GetText(824254)) & StringTable2.GetText(29083)

                Buf2 = ReportSettings.ColumnLabels(d.XVar)

                Buf4 = StringTable2.GetText(1133329) & _modelLabel

                ReportPrinter.WriteRecord(StringTable2.GetText(271949), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(803010), 0, StringTable2.GetText(530369), 0, StringTable2.GetText(1133336), 0, StringTable2.GetText(804287), 0, StringTable2.GetText(1133353), 0, StringTable2.GetText(1133353), 0, _document)

                ReportPrinter.WriteRecord(StringTable2.GetText(505454), 0, Buf2, 0, s, 0, StringTable2.GetText(529163), 0, StringTable2.GetText(57005), 0, StringTable2.GetText(57005), 0, StringTable2.GetText(527431), 0, StringTable2.GetText(1005464), 0, StringTable2.GetText(1071172), 0, _document)

                ReportPrinter.WriteRecord(StringTable2.GetText(528569), 0, StringTable2.GetText(1133368), 0, StringTable2.GetText(1133379), 0, StringTable2.GetText(1133390), 0, StringTable2.GetText(1133409), 0, Buf4, 0, Buf4, 0, Buf4, 0, Buf4, 0, _document)

                ReportPrinter.SetPosition(_document, 0, 0)
            End If

            ' Gets the raw and transformed predictions and their standard error at this row's raw
            ' X.
            ComputeTransformedFit(d.XRaw(d.Row1), 50.0R, d, YHat, YHatTran, sig)

            ' ReDim clears the row buffer, so the residual cells stay empty on rows where either
            ' side is missing.
            ReDim _rowValues(9)

            _rowValues(1) = d.Row1.ToString()

            _rowValues(2) = FormatHelpers.FormatNumber(d.XRaw(d.Row1), d.FmtX)

            _rowValues(3) = FormatHelpers.FormatNumber(d.YRaw(d.Row1), d.FmtY)

            _rowValues(4) = FormatHelpers.FormatNumber(YHat, d.FmtY)

            t = -1.7E+308
            Q = -1.7E+308

            ' The raw residual is the observed raw Y minus the back-transformed prediction.
            If d.YRaw(d.Row1) <> -1.7E+308 And YHat <> -1.7E+308 Then

                t = d.YRaw(d.Row1) - YHat

                _rowValues(5) = FormatHelpers.FormatNumber(t, d.FmtY)

            End If

            ' The transformed residual is multiplied by ScaleFactor for display only. The t
            ' statistic below uses the unscaled Q.
            If d.YTran(d.Row1) <> -1.7E+308 And YHatTran <> -1.7E+308 Then

                Q = d.YTran(d.Row1) - YHatTran
                _rowValues(6) = FormatHelpers.FormatNumber(Q * d.ScaleFactor, d.FmtY)

            End If

            _rowValues(7) = FormatHelpers.FormatNumber(sig, d.FmtY)

            tStat = -1.7E+308

            ' The standardized residual is Q/sig, computed only when sig is positive. For example,
            ' Q 0.6 and sig 0.3 give 2.
            If Q <> -1.7E+308 And sig > 0.0R Then

                tStat = Q / sig

            End If


            _rowValues(8) = FormatHelpers.FormatNumber(tStat, d.FmtTS)
            prob = -1.7E+308

            If tStat <> -1.7E+308 Then

                ' Converts the standardized residual to a probability through the normal
                ' distribution, not the t distribution.
                prob = MathHelper2.NormalProbability(tStat)
            End If

            _rowValues(9) = FormatHelpers.FormatNumber(prob, d.FmtPr)

            ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _rowValues(8), 0, _rowValues(9), 0, _document)

            ' Once the page line count reaches its maximum, clearing the flag makes the next row
            ' start with a fresh header.
            If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then

                ' restart title for second page

                _headerWritten = 0

            End If

        Next

        ' Flushes the table's remaining rows to the document.
        ReportPrinter.Commit(_document)

        '-----------------------------------------------------------------------------------

        ReportPrinter.Commit(_document)

    End Sub
End Class
End Namespace

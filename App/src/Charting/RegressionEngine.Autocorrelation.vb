' Runs one pass of a regression on quasi-differenced data and then re-estimates Rho from the
' residuals. Every slot in the active index, the response included, is replaced by its value on
' the current row minus Rho times its value on the previous row. The pass builds weighted means
' and centered cross products in one streaming loop, checks each diagonal against the tolerance,
' and moves the sums into AMatrix. It then solves for the coefficients by forward elimination and
' back-substitution, and records their percent change against the previous pass. All state lives
' in the regression record: CO.iter selects the first-pass behaviour, CO.Rho carries the
' autocorrelation from one call to the next, and the index i and the IR/IC tables must already be
' set up, as InitializeDesign does.
Namespace Charting
Partial Module RegressionEngine
    Public Sub FitAutocorrelated(ByRef regression As Network.MRType, ByRef panel As BRAVATRO.PanelFrm)
        Dim RR, C, K, XR, XC, j, pivot As Integer
        Dim rowPos, colPos, rowB, colB, rowD, colD, rowY, colY As Integer
        Dim blockRow, blockCol As Integer
        Dim firstRow, curRow, prevRow, iteration As Integer
        Dim D As Double
        Dim F, _Xd As Double
        Dim newA As Double
        Dim WT As Double
        Dim D1, change As Double
        Dim obs_temp1, obs_temp2 As StatisticalRecords.MLObsType
        ' BuiltFlag stays 0 unless the loop below accumulates at least one row and a positive
        ' total weight.
        regression.BuiltFlag = 0
        regression.Warning = ""
        ' ReDim without Preserve zeroes every result array, so the running sums in AX start from
        ' zero on each pass and no coefficient or statistic from an earlier pass survives.
        ReDim regression.Mat.AX(regression.MaxRIndex, regression.MaxCIndex)
        ReDim regression.Mat.AMatrix(regression.MaxRIndex, regression.MaxCIndex)
        ReDim regression.Mat.Mean(regression.MC)
        ReDim regression.Mat.C(regression.MaxRIndex, regression.MaxCIndex) 'sweep elements
        ReDim regression.Mat.XX(regression.MaxRIndex, regression.MaxCIndex)
        ReDim regression.Mat.Beta(regression.MC)
        ReDim regression.Mat.Iss(regression.MC)
        ReDim regression.Mat.MinHold(regression.MC)
        ReDim regression.Mat.MaxHold(regression.MC)
        ReDim regression.Mat.SeBeta(regression.MC)
        ReDim regression.Mat.StdBeta(regression.MC)
        ReDim regression.Mat.TvBeta(regression.MC)
        ReDim regression.Mat.TpBeta(regression.MC)
        ReDim regression.Mat.Sqr2(regression.MC)
        ReDim regression.Mat.Smpr2(regression.MC)
        ReDim regression.Mat.InvDiag(regression.MC)
        ReDim regression.Mat.SimpleCorr(regression.MC)
        ReDim regression.Mat.PartialCorr(regression.MC)
        ReDim regression.Mat.IncSeqSS(regression.MC)
        ReDim regression.Mat.LastSS(regression.MC)
        ReDim regression.Mat.VarianceInflation(regression.MC)
        Dim XY As Double 'current autocorrelation
        ' The Rho left by the previous call drives the transform for the whole pass; the new
        ' estimate is written back to CO.Rho only after all rows have been used.
        XY = regression.CO.Rho
        'initialize X means and adjusted cross-products
        regression.N = 0
        regression.SumWeights = 0
        regression.CO.MaxWeight = 0.0#
        ' Every row gets weight 1 in this fit, so SumWeights ends equal to N and MaxWeight ends at
        ' 1.
        D1 = 1.0#
        ' The first pass uses row 1 as well; later passes start at row 2 so that each transformed
        ' row is paired with the row before it.
        If regression.CO.iter = 0 Then
            firstRow = 1
        Else
            firstRow = 2
        End If
        For j = firstRow To regression.NumRows.Used
            prevRow = regression.A.Row(j - 1)
            ' When the index entry before j is 0, data row 1 stands in as the previous
            ' observation.
            If prevRow = 0 Then prevRow = 1 'first row of the data
            curRow = regression.A.Row(j)
            If j Mod 500 = 0 Then RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(curRow))

            ' The previous row goes into obs_temp2 and the current row into obs_temp1; every
            ' transformed value below reads both.
            ObservationLoader.LoadObservation(prevRow, regression, obs_temp2)
            ObservationLoader.LoadObservation(curRow, regression, obs_temp1)
            If D1 > regression.CO.MaxWeight Then regression.CO.MaxWeight = D1
            regression.N = regression.N + 1
            WT = regression.SumWeights
            regression.SumWeights = regression.SumWeights + D1
            ' Compute the means of the transformed regressor variables
            For RR = 1 To regression.NAX1
                XR = regression.i(RR)
                ' For example, with Rho 0.5, a current value of 10 and a previous value of 6, the
                ' transformed value is 10 - 0.5*6 = 7.
                _Xd = obs_temp1.Xd(XR) - (XY * obs_temp2.Xd(XR))
                ' Only the first pass records the range of the transformed values, into CO.Min and
                ' CO.Max, which must already hold starting values.
                If regression.CO.iter = 0 Then
                    If _Xd < regression.CO.Min(RR) Then
                        regression.CO.Min(RR) = _Xd
                    End If
                    If _Xd > regression.CO.Max(RR) Then
                        regression.CO.Max(RR) = _Xd
                    End If
                End If
                newA = 0.0#
                ' The first row only sets the means; from the second row on, the means and the
                ' centered cross-product sums are updated together in one step.
                If regression.N > 1 Then
                    'Calculate the new mean, newA(XR)
                    If regression.SumWeights > 0 Then
                        newA = ((D1 * (_Xd - regression.Mat.Mean(XR))) / regression.SumWeights)
                    End If
                    ' newA is the weighted shift of the mean and Si is the old total weight times
                    ' newA, so Si*(x_c - old mean_c) adds w*Wold/Wnew*(x_r - m_r)(x_c - m_c). For
                    ' the values 2 then 4 with weight 1, the second row gives newA 1 and Si 1, and
                    ' it adds 1*(4-2) = 2, which is the sum of squared deviations about 3.
                    regression.Si = WT * newA
                    'Build the cross products
                    For C = RR To regression.NAX1
                        ' Only the triangle with C at or after RR is filled. Mean(XC) is still the
                        ' old mean here, because each mean is updated only after its own inner
                        ' loop; moving that update earlier would skew the sums.
                        XC = regression.i(C)
                        rowPos = regression.IR(XC, XR)
                        colPos = regression.IC(XC, XR)
                        ' The transformed value of column XC is recomputed from the same pair of
                        ' rows.
                        F = obs_temp1.Xd(XC) - (XY * obs_temp2.Xd(XC))
                        regression.Mat.AX(rowPos, colPos) = regression.Mat.AX(rowPos, colPos) + (regression.Si * (F - regression.Mat.Mean(XC)))
                    Next C
                ElseIf regression.SumWeights > 0 Then
                    'Calculate the new mean, newA(XR)
                    newA = (D1 * (_Xd - regression.Mat.Mean(XR))) / regression.SumWeights
                End If
                ' The mean of XR is updated only after its cross products have used the old mean.
                regression.Mat.Mean(XR) = regression.Mat.Mean(XR) + newA
            Next RR

        Next j

        ' On the first pass the means and the diagonal centered sums of squares, which are not
        ' square-rooted, are kept per slot in CO.Mean and CO.SD.
        If regression.CO.iter = 0 Then
            For RR = 1 To regression.NAX1
                XC = regression.i(RR)
                rowPos = regression.IR(XC, XC)
                colPos = regression.IC(XC, XC)
                regression.CO.Mean(RR) = regression.Mat.Mean(regression.i(RR))
                regression.CO.SD(RR) = regression.Mat.AX(rowPos, colPos)
            Next RR
        End If
        If regression.N > 0 And regression.SumWeights > 0 Then
            regression.BuiltFlag = 1
        End If
        ' With 20 rows, two regressors and an intercept (NoInt 0, NAX1 3), DFe is 20 + 0 - 3 = 17.
        regression.DFe = regression.N + regression.Mdl.NoInt - regression.NAX1
        regression.ErrorSpec = 0
        For RR = 1 To regression.NAX1
            XR = regression.i(RR)
            rowPos = regression.IR(XR, XR)
            colPos = regression.IC(XR, XR)
            ' A diagonal below tolerance means a slot, the response included, is nearly constant
            ' after the transform; ErrorSpec 1 ends the pass before any coefficient or Rho is
            ' computed.
            If regression.Mat.AX(rowPos, colPos) < ReportSettings.Tolerance Then
                regression.ErrorSpec = 1
                Exit Sub
            End If
        Next RR
        AppHelpers.Tick()
        'move the cross-products matrix into the augmented inverse & convert into a regression matrix
        If regression.Mdl.NoInt = 0 Then
            ' With an intercept, the centered sums are copied into AMatrix unchanged.
            MatrixPrinter.ComputeBlockPosition(regression.MC, regression.MC, blockRow, blockCol)
            MatrixPrinter.CopySubmatrix(1, blockRow, 1, blockCol, regression.Mat.AX, regression.Mat.AMatrix, 0)
        Else
            ' Without an intercept, SumWeights*mean_c*mean_r is added back to give raw weighted
            ' cross products; for the values 2 and 4 this is 2 + 2*3*3 = 20 = 2*2 + 4*4.
            For RR = 1 To regression.NAX1
                XR = regression.i(RR)
                For C = 1 To regression.NAX1
                    XC = regression.i(C)
                    rowPos = regression.IR(XC, XR)
                    colPos = regression.IC(XC, XR)
                    regression.Mat.AMatrix(rowPos, colPos) = regression.Mat.AX(rowPos, colPos) + (regression.SumWeights * regression.Mat.Mean(XC) * regression.Mat.Mean(XR))
                Next C
            Next RR
        End If
        AppHelpers.Tick()
        ' NNr and NNc hold the storage position of the diagonal of the last slot.
        regression.NNr = regression.IR(regression.MC, regression.MC)
        regression.NNc = regression.IC(regression.MC, regression.MC)
        'regress X on Y, perform a WLS regression
        ReDim regression.Mat.Beta(regression.MC)
        If regression.ErrorSpec = 0 Then
            regression.Warning = ""
            ' With fewer rows than regressors plus one, Beta stays all zero from the ReDim above
            ' and a message is shown.
            If regression.N < regression.NAX + 1 Then
                MsgBox(ReportSettings.Messages(447))
            Else
                ' Forward elimination runs on the lower triangle in index order: for each later
                ' slot C, every earlier pivot K subtracts D times its column from column C in rows
                ' C onward. Because the response is the last slot, its row is reduced together
                ' with the regressors.
                AppHelpers.Tick()
                'SWEEP OUT EACH VARIABLE
                For C = 2 To regression.NAX1
                    XC = regression.i(C)
                    For K = 1 To C - 1
                        pivot = regression.i(K)
                        rowD = regression.IR(pivot, pivot)
                        colD = regression.IC(pivot, pivot)
                        'GET DIVISOR
                        If regression.Mat.AMatrix(rowD, colD) <= ReportSettings.Tolerance Then
                            'divisor is zero
                            regression.Mat.AMatrix(rowD, colD) = 0.0#
                            regression.Warning = StringTable2.GetText(1061265) & regression.Mdl.XLab(pivot) & StringTable2.GetText(1061302)
                            ' A zeroed pivot sets D to 0, so the update loop below leaves column C
                            ' unchanged for that pivot, and Warning names the variable.
                            D = 0.0#
                        Else
                            'get divisor from pivot row
                            rowB = regression.IR(XC, pivot)
                            colB = regression.IC(XC, pivot)
                            D = regression.Mat.AMatrix(rowB, colB) / regression.Mat.AMatrix(rowD, colD)
                        End If
                        For RR = C To regression.NAX1
                            XR = regression.i(RR)
                            rowPos = regression.IR(XR, XC)
                            colPos = regression.IC(XR, XC)
                            rowB = regression.IR(XR, pivot)
                            colB = regression.IC(XR, pivot)
                            regression.Mat.AMatrix(rowPos, colPos) = regression.Mat.AMatrix(rowPos, colPos) - (regression.Mat.AMatrix(rowB, colB) * D)
                        Next RR
                    Next K
                Next C
                ' Back-substitution runs from the last regressor up. Each coefficient is its
                ' reduced response cross product divided by the pivot, minus the later
                ' coefficients that are already solved, weighted by their reduced entries. With
                ' one regressor, Sxx 2 and Sxy 4, Beta is 4/2 = 2. A pivot below tolerance leaves
                ' its coefficient at 0.
                AppHelpers.Tick()
                'MOVE PARTIAL DERIVS TO BETA ARRAY AND FIND REGRESSION COEFFS.
                For RR = regression.NAX To 1 Step -1
                    XR = regression.i(RR)
                    rowD = regression.IR(XR, XR)
                    colD = regression.IC(XR, XR)
                    regression.Mat.Beta(XR) = 0.0#
                    If regression.Mat.AMatrix(rowD, colD) <= ReportSettings.Tolerance Then
                        regression.Mat.AMatrix(rowD, colD) = 0.0#
                    Else
                        '---SET COEF = PARTIAL DERIV/DIVISOR (DIAG ELEMENT)
                        rowY = regression.IR(regression.MCY, XR)
                        colY = regression.IC(regression.MCY, XR)
                        regression.Mat.Beta(XR) = regression.Mat.AMatrix(rowY, colY) / regression.Mat.AMatrix(rowD, colD)
                        If RR <> regression.NAX Then
                            ' --- CORRECT REMAINING PARTIAL DERIVATIVES FOR EFFECT OF NEW COEFFICIENT
                            For C = RR + 1 To regression.NAX
                                XC = regression.i(C)
                                rowPos = regression.IR(XC, XR)
                                colPos = regression.IC(XC, XR)
                                regression.Mat.Beta(XR) = regression.Mat.Beta(XR) - regression.Mat.Beta(XC) * regression.Mat.AMatrix(rowPos, colPos) / regression.Mat.AMatrix(rowD, colD)
                            Next C
                        End If
                    End If
                Next RR
                AppHelpers.Tick()
                'ADJUST INTERCEPT IF NEEDED
                regression.Mat.Beta(0) = regression.Mat.Mean(regression.MCY)
                ' The intercept is mean(y) minus the sum of mean(x)*Beta over the slots. With mean
                ' y 7, mean x 3 and Beta 2 it comes to 1. It is forced to 0 when there is no
                ' intercept or when it falls below tolerance.
                For RR = 1 To regression.NAX
                    XR = regression.i(RR)
                    If Math.Abs(regression.Mat.Beta(XR)) < ReportSettings.Tolerance Then regression.Mat.Beta(XR) = 0.0#
                    regression.Mat.Beta(0) = regression.Mat.Beta(0) - (regression.Mat.Mean(XR) * regression.Mat.Beta(XR))
                Next RR
                If regression.Mdl.NoInt = 1 Or Math.Abs(regression.Mat.Beta(0)) < ReportSettings.Tolerance Then regression.Mat.Beta(0) = 0.0#
                'Calculate changes in the Parameter estimates in order to assess whether convergence has occured
                regression.CO.MaxChange(regression.CO.iter) = 0.0#
                ' Slot 0 reads i(0), the intercept position. The change is a percentage of the
                ' previous coefficient, so a move from 2 to 2.1 gives 5. A coefficient that grows
                ' from about zero counts as 1, and the largest change over all slots is kept.
                If regression.CO.iter > 0 Then
                    For RR = 0 To regression.NAX
                        XR = regression.i(RR)
                        If Math.Abs(regression.CO.LastBeta(XR)) > ReportSettings.Tolerance Then
                            change = 100.0# * Math.Abs((regression.Mat.Beta(XR) - regression.CO.LastBeta(XR)) / regression.CO.LastBeta(XR))
                        ElseIf Math.Abs(regression.Mat.Beta(XR)) > ReportSettings.Tolerance Then
                            change = 1.0#
                        Else
                            change = 0.0#
                        End If
                        If regression.CO.MaxChange(regression.CO.iter) < change Then regression.CO.MaxChange(regression.CO.iter) = change
                    Next RR
                Else
                    ' The first pass has no earlier estimate to compare with, so its change is set
                    ' to 100.
                    regression.CO.MaxChange(regression.CO.iter) = 100.0#
                End If
                ' The coefficients of this pass are kept as LastBeta for the next comparison and
                ' also in the per-iteration table CO.Beta.
                For RR = 0 To regression.NAX
                    XR = regression.i(RR)
                    regression.CO.LastBeta(XR) = regression.Mat.Beta(XR)
                    regression.CO.Beta(regression.CO.iter, XR) = regression.Mat.Beta(XR)
                Next RR
            End If
            'CALCULATE ESTIMATED VALUES AND RESIDUALS FOR ALL OBSERVATIONS
            Dim Yfit1(regression.NumRows.Used), Yfit2(regression.NumRows.Used) As Double
            Dim XB1, XB2, XK1, XK2, XK3, XK4, XK5, XK7 As Double
            iteration = regression.CO.iter
            ' Residuals come from ComputeTransformedResidual for each used row, and CO.LastRow and
            ' CO.LastResid end up holding the values of the final row.
            For j = firstRow To regression.NumRows.Used
                Yfit1(j) = RegressionCalculations.ComputeTransformedResidual(0, j, iteration, regression, obs_temp1, obs_temp2)
                regression.CO.LastRow = regression.A.Row(j)
                regression.CO.LastResid = Yfit1(j)
                ' Yfit2 pairs each residual with the one before it. When the loop starts at row 2,
                ' Yfit1(1) is still 0, so the first lagged value is 0.
                Yfit2(j) = Yfit1(j - 1)
            Next j
            ' The first pass keeps its residuals in Resid0. Later passes fill Resid1 from row 2
            ' using mode 1 of the same function, and Resid1 keeps the size it was given on the
            ' first pass.
            If regression.CO.iter = 0 Then
                ReDim regression.CO.Resid0(regression.NumRows.Used)
                ReDim regression.CO.Resid1(regression.NumRows.Used)
                For j = 1 To regression.NumRows.Used
                    regression.CO.Resid0(j) = Yfit1(j)
                Next j
            Else
                For j = 2 To regression.NumRows.Used
                    regression.CO.Resid1(j) = RegressionCalculations.ComputeTransformedResidual(1, j, iteration, regression, obs_temp1, obs_temp2)
                Next j
            End If
            'means of the residuals and the lagged residuals
            XB1 = 0.0#
            XB2 = 0.0#
            XK4 = 0.0#
            For j = 2 To regression.NumRows.Used
                XK4 = XK4 + 1.0#
                XB1 = XB1 + Yfit1(j)
                XB2 = XB2 + Yfit2(j)
            Next j
            XB1 = XB1 / XK4
            XB2 = XB2 / XK4
            XK5 = 0.0#
            XK3 = 0.0#
            XK7 = 0.0#
            ' The new Rho is the lag-one slope of each residual on the previous residual over rows
            ' 2 onward: the cross products divided by the lagged sum of squares. For the residuals
            ' 1, 0.5 and 0.25 it is (0.5 + 0.125)/(1 + 0.25) = 0.5.
            For j = 2 To regression.NumRows.Used
                XK1 = Yfit1(j)
                XK2 = Yfit2(j)
                XK5 = XK5 + (XK1 * XK1)
                XK3 = XK3 + (XK2 * XK2)  'get sum of squares for res-1
                XK7 = XK7 + (XK1 * XK2) ' get cross-products
            Next j
            ' ρ is 0 when all lagged residuals are zero.
            If Math.Abs(XK3) > 0.0# Then
                XY = XK7 / XK3
            Else
                XY = 0.0#
            End If
            ' Storing Rho here makes the next call transform the data with the new estimate.
            regression.CO.Rho = XY 'the autocorrelation
        End If
    End Sub

End Module
End Namespace

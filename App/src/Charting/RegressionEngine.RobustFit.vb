' Runs one pass of iteratively reweighted least squares. Each used row is weighted by its case
' weight times a robust weight taken from its residual under the previous pass's coefficients.
' Weighted means and centered cross products are built in a single streaming loop, and the
' coefficients are solved by forward elimination and back-substitution. Pass 0 gives every row a
' robust weight of 1. A later pass reads Rob.Beta, Rob.MAD and Rob.RobustLimit at iter-1, so
' ComputeRobustScale must have run for that pass first. The results go to Mat.Beta, Rob.LastBeta
' and Rob.Beta at the current iter, with the largest percent change in Rob.MaxChange.
Imports BRAVATRO

Namespace Charting
Partial Module RegressionEngine
    Public Sub FitRobustWeighted(ByRef regression As Network.MRType, ByRef panel As PanelFrm)
        Dim RR, C, K, XR, XC, j, jx, pivot As Integer
        Dim rowPos, colPos, rowB, colB, rowD, colD, rowY, colY As Integer
        Dim blockRow, blockCol As Integer
        Dim _Xd As Double

        Dim obs_temp1 As StatisticalRecords.MLObsType
        Dim F, D1, D As Double
        Dim newA As Double
        Dim WT As Double
        regression.BuiltFlag = 0
        regression.Warning = ""
        ' Only AX, AMatrix and Mean are reallocated and zeroed here, so the running sums start
        ' fresh; the other result arrays keep what they held.
        ReDim regression.Mat.AX(regression.MaxRIndex, regression.MaxCIndex)
        ReDim regression.Mat.AMatrix(regression.MaxRIndex, regression.MaxCIndex)
        ReDim regression.Mat.Mean(regression.MC)
        'initialize X means and adjusted cross-products
        regression.N = 0
        regression.SumWeights = 0
        regression.Rob.MaxWeight = 0.0#
        For j = 1 To regression.NumRows.Used
            jx = regression.A.Row(j)
            If j Mod 500 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(jx))
            End If
            ' On later passes ComputeResidual both uses the previous pass's coefficients and loads
            ' the row into obs_temp1, which then supplies Weight and Xd below. A missing residual
            ' gives the row weight 0, but the row still counts in N.
            If regression.Rob.iter > 0 Then
                F = ComputeResidual(jx, regression.Rob.iter - 1, regression, obs_temp1) 'Calculate the current residual; F
                If F <> -1.7E+308 Then
                    D1 = ComputeRobustWeight(F, regression.Rob.iter - 1, regression) 'calculate weight (d(i))
                Else
                    D1 = 0.0#
                End If
            Else
                ObservationLoader.LoadObservation(jx, regression, obs_temp1) 'Get the data on the 'jx' row
                D1 = 1.0#
                'note: D should be one if no robust estimates generated yet
            End If
            'reset maxweight since robust estimation changes it.
            If D1 > regression.Rob.MaxWeight Then regression.Rob.MaxWeight = D1
            ' MaxWeight above tracks the largest robust weight before the case weight is applied.
            D = D1
            ' The final weight is the product of the two, so a case weight of 2 with a robust
            ' weight of 0.5 gives 1.
            D1 = obs_temp1.Weight * D1 'reweight the observation by d(i)
            regression.N = regression.N + 1
            WT = regression.SumWeights
            regression.SumWeights = regression.SumWeights + D1
            ' Compute the means of the regressor variables
            For RR = 1 To regression.NAX1
                XR = regression.i(RR)
                _Xd = obs_temp1.Xd(XR)
                newA = 0.0#
                ' From the second row on, the mean and the cross products are updated together
                ' using the old means. For x = 0 with weight 1 and then x = 3 with weight 2,
                ' SumWeights is 3, newA is 2*(3-0)/3 = 2, Si is 1*2 = 2, and AX gains 2*3 = 6.
                ' That matches 1*(0-2)^2 + 2*(3-2)^2 about the mean of 2.
                If regression.N > 1 Then
                    'Calculate the new mean, newA(XR)
                    If regression.SumWeights > 0 Then
                        newA = (D1 * (_Xd - regression.Mat.Mean(XR))) / regression.SumWeights
                    End If
                    regression.Si = WT * newA
                    'Build the cross products
                    For C = RR To regression.NAX1
                        XC = regression.i(C)
                        rowPos = regression.IR(XC, XR)
                        colPos = regression.IC(XC, XR)
                        ' Mean(XC) is still the old mean here, because each mean is updated only
                        ' after its own inner loop; this order keeps the update exact.
                        regression.Mat.AX(rowPos, colPos) = regression.Mat.AX(rowPos, colPos) + (regression.Si * (obs_temp1.Xd(XC) - regression.Mat.Mean(XC)))
                    Next C
                ElseIf regression.SumWeights > 0 Then
                    'Calculate the new mean, newA(XR)
                    newA = (D1 * (_Xd - regression.Mat.Mean(XR))) / regression.SumWeights
                End If
                regression.Mat.Mean(XR) = regression.Mat.Mean(XR) + newA 'Add in the change to get the mean
            Next RR
        Next j
        If regression.N > 0 And regression.SumWeights > 0 Then regression.BuiltFlag = 1
        ' The error degrees of freedom are the row count plus NoInt minus the active slots,
        ' response included.
        regression.DFe = regression.N + regression.Mdl.NoInt - regression.NAX1
        regression.ErrorSpec = 0
        For RR = 1 To regression.NAX1
            XR = regression.i(RR)
            rowPos = regression.IR(XR, XR)
            colPos = regression.IC(XR, XR)
            ' A diagonal below tolerance means a slot has almost no weighted spread. The message
            ' appears only when BT.Active is 0, and the exit happens before Mat.Beta is reset, so
            ' Beta keeps its earlier values.
            If regression.Mat.AX(rowPos, colPos) < ReportSettings.Tolerance Then
                If regression.BT.Active = 0 Then MsgBox(StringTable2.GetText(1062202) & regression.Mdl.df(XR).Label & StringTable2.GetText(1062211))
                regression.ErrorSpec = 1
                Exit Sub
            End If
        Next RR
        AppHelpers.Tick()
        'move the cross-products matrix into the augmented inverse & convert into a regression matrix
        If regression.Mdl.NoInt = 0 Then
            ' With an intercept the centered sums are copied as they are.
            MatrixPrinter.ComputeBlockPosition(regression.MC, regression.MC, blockRow, blockCol)
            MatrixPrinter.CopySubmatrix(1, blockRow, 1, blockCol, regression.Mat.AX, regression.Mat.AMatrix, 0)
        Else
            ' Without an intercept, SumWeights*mean_c*mean_r turns each centered sum back into a
            ' raw weighted cross product.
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
        regression.NNr = regression.IR(regression.MC, regression.MC)
        regression.NNc = regression.IC(regression.MC, regression.MC)

        'regress X on Y, perform a WLS regression
        ReDim regression.Mat.Beta(regression.MC)
        If regression.ErrorSpec = 0 Then
            regression.Warning = ""
            If regression.N < regression.NAX + 1 Then
                MsgBox(ReportSettings.Messages(447))
            Else
                ' Forward elimination runs over the lower triangle in index order, with the
                ' response as the last slot. A pivot below tolerance is zeroed, its multiplier D
                ' becomes 0, and Warning names the variable.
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
                ' Back-substitution runs from the last regressor up: each coefficient is the
                ' reduced response cross product over the pivot, minus the later solved
                ' coefficients times their reduced entries. A zeroed pivot leaves 0.
                AppHelpers.Tick()
                'MOVE PARTIAL DERIVS TO BETA ARRAY AND FIND REGRESSION COEFFS.
                For RR = regression.NAX To 1 Step -1
                    XR = regression.i(RR)
                    rowD = regression.IR(XR, XR)
                    colD = regression.IC(XR, XR)
                    regression.Mat.Beta(XR) = 0.0#
                    If regression.Mat.AMatrix(rowD, colD) <= ReportSettings.Tolerance Then
                        'singularity detected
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
                ' The intercept is mean(y) minus the sum of mean(x)*Beta. Coefficients below
                ' tolerance are set to 0 first, so they do not shift the intercept.
                For RR = 1 To regression.NAX
                    XR = regression.i(RR)
                    If Math.Abs(regression.Mat.Beta(XR)) < ReportSettings.Tolerance Then regression.Mat.Beta(XR) = 0.0#
                    regression.Mat.Beta(0) = regression.Mat.Beta(0) - (regression.Mat.Mean(XR) * regression.Mat.Beta(XR))
                Next RR
                If regression.Mdl.NoInt = 1 Or Math.Abs(regression.Mat.Beta(0)) < ReportSettings.Tolerance Then regression.Mat.Beta(0) = 0.0#
                'Calculate changes in the Parameter estimates in order to assess whether convergence has occured
                regression.Rob.MaxChange(regression.Rob.iter) = 0.0#
                ' newA is reused here for the percent change against LastBeta, where slot 0 is the
                ' intercept. A coefficient that starts from about zero counts as 1.
                If regression.Rob.iter > 0 Then
                    For RR = 0 To regression.NAX
                        XR = regression.i(RR)
                        If Math.Abs(regression.Rob.LastBeta(XR)) > ReportSettings.Tolerance Then
                            newA = 100.0# * Math.Abs((regression.Mat.Beta(XR) - regression.Rob.LastBeta(XR)) / regression.Rob.LastBeta(XR))
                        ElseIf Math.Abs(regression.Mat.Beta(XR)) > ReportSettings.Tolerance Then
                            newA = 1.0#
                        Else
                            newA = 0.0#
                        End If
                        If regression.Rob.MaxChange(regression.Rob.iter) < newA Then regression.Rob.MaxChange(regression.Rob.iter) = newA
                    Next RR
                Else
                    ' Pass 0 has no earlier coefficients, so its change holds the missing code.
                    regression.Rob.MaxChange(regression.Rob.iter) = -1.7E+308
                End If
                ' The coefficients of this pass become the base for the next comparison and are
                ' also kept per iteration in Rob.Beta.
                For RR = 0 To regression.NAX
                    XR = regression.i(RR)
                    regression.Rob.LastBeta(XR) = regression.Mat.Beta(XR)
                    regression.Rob.Beta(regression.Rob.iter, XR) = regression.Mat.Beta(XR)
                Next RR
            End If
        End If
    End Sub

End Module
End Namespace

Namespace Charting

Module RegressionCalculations


    Public Sub ComputePredictionLimits(ByRef rowNum As Integer, ByRef pred As StatisticalRecords.PredictionResult, ByRef mr As Network.MRType)
        'Purpose - Store result of most recent prediction in pred
        'Variable declarations
        Dim varPos2 As Integer      'Counter
        Dim varIdx As Integer       'Variable index
        Dim varPos As Integer       'Counter

        Dim varIdx2 As Integer      'Variable index
        Dim centered As Double      'Centered value
        Dim term As Double          'Hat term

        ' Row 1 has no predecessor, so the previous row is clamped to 1; the hat and interval
        ' terms below are skipped for that row anyway. Abs lets a negative rowNum count as the
        ' same position.
        Dim prevRow As Integer = Math.Abs(rowNum) - 1
        If prevRow <= 0 Then prevRow = 1
        Dim prevObs As StatisticalRecords.MLObsType

        ObservationLoader.LoadObservation(prevRow, mr, prevObs)
        ObservationLoader.LoadObservation(rowNum, mr, pred.Obs)
        pred.Obs.Weight = 1.0#
        pred.ActualY = pred.Obs.Xd(mr.MCY)
        pred.Stats.Yhat = mr.Mat.Beta(0)
        pred.Stats.Hat = 0.0#

        'Check the previous and current rows for missing values
        Dim missing As Integer = 0
        For varPos = 1 To mr.NAX
            varIdx = mr.i(varPos)
            ' Both the previous and the current row are checked for the missing marker. If any of
            ' their X values is missing, every output is set to the marker.
            If prevObs.Xd(varIdx) = -1.7E+308 Or pred.Obs.Xd(varIdx) = -1.7E+308 Then missing = 1
        Next
        If missing = 0 Then
            For varPos = 1 To mr.NAX
                varIdx = mr.i(varPos)
                pred.Stats.Yhat = _
                pred.Stats.Yhat + _
                    pred.Obs.Xd(varIdx) * mr.Mat.Beta(varIdx)

                If Math.Abs(rowNum) > 1 Then
                    ' Hat is the quadratic form d'Cd. Here d is the rho-transformed, mean-centred
                    ' X row, and C is read through the IR/IC coded positions.
                    centered = pred.Obs.Xd(varIdx) - mr.CO.Rho * prevObs.Xd(varIdx) - mr.Mat.Mean(varIdx)
                    For varPos2 = 1 To mr.NAX
                        varIdx2 = mr.i(varPos2)
                        term = (pred.Obs.Xd(varIdx2) - mr.CO.Rho * prevObs.Xd(varIdx2) - mr.Mat.Mean(varIdx2)) * mr.Mat.C(mr.IR(varIdx, varIdx2), mr.IC(varIdx, varIdx2))
                        pred.Stats.Hat = _
                        pred.Stats.Hat + centered * term
                    Next varPos2
                End If
            Next

            'Adjust for CO
            If Math.Abs(rowNum) > mr.CO.LastRow Then pred.Stats.Yhat = _
            pred.Stats.Yhat + _
           (mr.CO.Rho ^ (Math.Abs(rowNum) - mr.CO.LastRow)) * mr.CO.LastResid


            'Store 'C-I' data
            pred.Stats.ConfLimit.Value = pred.Stats.Yhat
            ' Both limits are centred on Yhat after the CO term added above. For rows past
            ' CO.LastRow that term is Rho^k * LastResid, with k rows beyond LastRow. For
            ' example, Rho 0.5 two rows past gives 0.25 * LastResid.
            pred.Stats.PredLimit.Value = pred.Stats.Yhat
            If Math.Abs(rowNum) > 1 Then
                ' With an intercept, 1/SumWeights is the intercept's share of the leverage; 20
                ' rows add 0.05.
                If mr.Mdl.NoInt = 0 Then pred.Stats.Hat = _
                pred.Stats.Hat + (1.0# / mr.SumWeights)

                ' Weight was set to 1 at the top, so as written this leaves Hat unchanged.
                If pred.Obs.Weight > 0.0# Then
                    pred.Stats.Hat = _
                        pred.Stats.Hat * pred.Obs.Weight
                End If

                'Confidence and Prediction Intervals
                ' SE of point estimate = Sqrt(MSE * Hat)
                ' SE of any single prediction = Sqrt(MSE * (1 + Hat))
                ' 'TTValue * SE(Point Est)' = half width of the confidence interval
                ' 'TTValue * SE(Prediction)' = half width of the prediction interval

                pred.Stats.ConfLimit.SE = _
                    Math.Sqrt(mr.MSE * pred.Stats.Hat)
                ' The prediction SE adds one MSE for a new observation's own error. MSE 4 and Hat
                ' 0.25 give a confidence SE of 1 and a prediction SE of sqrt(5), about 2.24. With
                ' TTValue 2 the half widths are 2 and about 4.47.
                pred.Stats.PredLimit.SE = _
                    Math.Sqrt(mr.MSE * (pred.Stats.Hat + 1.0#))

                pred.Stats.PredLimit.Upper = _
                    pred.Stats.Yhat + _
                    mr.TTValue * pred.Stats.PredLimit.SE
                pred.Stats.PredLimit.Lower = _
                    pred.Stats.Yhat - _
                    mr.TTValue * pred.Stats.PredLimit.SE
                pred.Stats.ConfLimit.Upper = _
                    pred.Stats.Yhat + _
                    mr.TTValue * pred.Stats.ConfLimit.SE
                pred.Stats.ConfLimit.Lower = _
                    pred.Stats.Yhat - _
                    mr.TTValue * pred.Stats.ConfLimit.SE

                If pred.ActualY <> -1.7E+308 Then
                    pred.Stats.Residual = _
                     pred.ActualY - pred.Stats.Yhat
                Else
                    pred.Stats.Residual = -1.7E+308
                End If
            Else
                ' Row 1 gets a point value but no limits, because it has no previous row for the
                ' hat term.
                pred.Stats.PredLimit.Upper = -1.7E+308
                pred.Stats.PredLimit.Lower = -1.7E+308
                pred.Stats.ConfLimit.Upper = -1.7E+308
                pred.Stats.ConfLimit.Lower = -1.7E+308
                pred.Stats.ConfLimit.SE = -1.7E+308
                pred.Stats.PredLimit.SE = -1.7E+308
            End If
        Else
            pred.Stats.Yhat = -1.7E+308
            pred.Stats.Residual = -1.7E+308
            pred.Stats.ConfLimit.Value = -1.7E+308
            pred.Stats.PredLimit.Value = -1.7E+308
            pred.Stats.PredLimit.Upper = -1.7E+308
            pred.Stats.PredLimit.Lower = -1.7E+308
            pred.Stats.ConfLimit.Upper = -1.7E+308
            pred.Stats.ConfLimit.Lower = -1.7E+308
            pred.Stats.ConfLimit.SE = -1.7E+308
            pred.Stats.PredLimit.SE = -1.7E+308
        End If

    End Sub

    ''' <summary>
    ''' Fills Corr from AX, rebuilds raw cross-products in Axx and copies them to XX, then
    ''' overwrites Axx with correlations. Only pairs with col &gt;= row are visited.
    ''' </summary>
    Public Sub ComputeCorrelationMatrix(ByRef mr As Network.MRType, ByRef panel As BRAVATRO.PanelFrm)
        'Purpose - Compute Correlation Matrix from the corrected sums
        '  Corr = correlation, Axx = corrected sums, SST = total sum of squares for y
        '  Corr = Z/sqrt(x*y)
        'Sets ZWarn if a variance or covariance is below the tolerance
        mr.Mat.Corr = New Double(mr.MaxRIndex, mr.MaxCIndex) {}
        mr.Mat.Axx = New Double(mr.MaxRIndex, mr.MaxCIndex) {}

        Dim denom As Double
        Dim diagC, diagR, col, cellR, cellC, colDiagC, lastR, lastC, colDiagR, row As Integer
        Dim rowSS, colSS, crossSS As Double
        With mr
            If (.FrmFlag = 0) Then RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(527370))

            'Initialize Axx to Xt[i]*X[i] in "XtX" coded form
            For row = 1 To .MC
                diagR = .IR(row, row)
                diagC = .IC(row, row)
                If (row Mod 50) = 0 Then AppHelpers.Tick()
                'Modify rowSS, if necessary
                rowSS = .Mat.AX(diagR, diagC)
                ' Sums of squares below the tolerance are treated as zero and flagged through
                ' ZWarn.
                If (rowSS < ReportSettings.Tolerance) Then
                    rowSS = 0.0#
                    .ZWarn = 1
                End If
                lastR = .IR(row, .MC)
                lastC = .IC(row, .MC)
                If (row < .MC) Then
                    ' Column MC of Axx holds SumWeights times each mean, and cell (MC, MC) holds
                    ' SumWeights itself. For example, 5 rows with mean 2 store 10.
                    .Mat.Axx(lastR, lastC) = .SumWeights * .Mat.Mean(row)
                Else
                    .Mat.Axx(lastR, lastC) = .SumWeights
                End If
                'Construct the corrected sum matrix ("XtX" form) and store in Axx
                For col = row To .MC
                    cellR = .IR(row, col)       'determine code for RowNum of subarray
                    cellC = .IC(row, col)       'determine code for ColNum of subarray
                    colDiagR = .IR(col, col)    'determine code for RowNum of subarray
                    colDiagC = .IC(col, col)    'determine code for ColNum of subarray
                    If (row = .MC And col = .MC) Then
                        .SST = .Mat.AX(cellR, cellC)
                    End If
                    'Modify colSS, if necessary
                    colSS = .Mat.AX(colDiagR, colDiagC)
                    If (colSS < ReportSettings.Tolerance) Then
                        colSS = 0.0#
                        .ZWarn = 1
                    End If
                    'Determine rowSS*colSS
                    denom = rowSS * colSS
                    If (denom < ReportSettings.Tolerance) Then
                        denom = 0.0#
                        .ZWarn = 1
                    Else
                        denom = Math.Sqrt(denom)
                    End If
                    'Store the value in the upper part of correlation matrix
                    crossSS = .Mat.AX(cellR, cellC)
                    If (row < .MC And col < .MC) Then
                        ' Adding the mean product back turns a corrected cross-product into a raw
                        ' one. AX 10 with SumWeights 5 and means 2 and 3 gives 10 + 5*2*3 = 40.
                        ' Row MC and column MC are left out of this step.
                        .Mat.Axx(cellR, cellC) = crossSS + (.SumWeights * .Mat.Mean(row) * .Mat.Mean(col))
                    End If
                    ' Only positive cross-products below the tolerance are zeroed here.
                    If (crossSS > 0.0#) Then
                        If (Math.Abs(crossSS) < ReportSettings.Tolerance) Then
                            crossSS = 0.0#
                            .ZWarn = 1
                        End If
                    End If
                    ' When the denominator was zeroed, Corr keeps the 0 from its fresh allocation.
                    If (denom > 0.0#) Then .Mat.Corr(cellR, cellC) = crossSS / denom
                Next
            Next
            AppHelpers.Tick()

            'Copy corrected sums (without means) to XX
            For row = 1 To .MC
                For col = row To .MC
                    cellR = .IR(row, col)       'determine code for RowNum of subarray
                    cellC = .IC(row, col)       'determine code for ColNum of subarray
                    .Mat.XX(cellR, cellC) = .Mat.Axx(cellR, cellC)
                Next
            Next
            'Compute correlation matrix and store studentized corrected sum of squares (and crossproducts) in upper right corner Axx
            For row = 1 To .MC
                If (row Mod 50) = 0 Then AppHelpers.Tick()
                diagR = .IR(row, row)       'determine code for RowNum of subarray
                diagC = .IC(row, row)       'determine code for ColNum of subarray
                rowSS = .Mat.Axx(diagR, diagC)       'XtX[RowNum,ColNum]
                'Modify rowSS, if necessary
                If (rowSS < ReportSettings.Tolerance) Then
                    rowSS = 0.0#
                    .ZWarn = 1
                End If
                For col = row + 1 To .MC
                    cellR = .IR(row, col)       'determine code for RowNum of subarray
                    cellC = .IC(row, col)       'determine code for ColNum of subarray
                    colDiagR = .IR(col, col)    'determine code for RowNum of subarray
                    colDiagC = .IC(col, col)    'determine code for ColNum of subarray
                    colSS = .Mat.Axx(colDiagR, colDiagC)       'XtX[RowNum,ColNum]
                    'Modify colSS, if necessary
                    If (colSS < ReportSettings.Tolerance) Then
                        colSS = 0.0#
                        .ZWarn = 1
                    End If
                    denom = rowSS * colSS     'Determine sqrt[PRODUCT(xx*yy)]
                    If (denom < ReportSettings.Tolerance) Then
                        denom = 0.0#
                        .ZWarn = 1
                    Else
                        denom = Math.Sqrt(denom)
                    End If
                    crossSS = .Mat.Axx(cellR, cellC)       'xy[RowNum,ColNum]
                    If (crossSS > 0.0#) Then
                        If (Math.Abs(crossSS) < ReportSettings.Tolerance) Then
                            crossSS = 0.0#
                            .ZWarn = 1
                        End If
                    End If
                    If (denom > 0.0#) Then
                        ' For example, a cross-product of 3 with sums of squares 4 and 9 gives 3 /
                        ' sqrt(36) = 0.5.
                        .Mat.Axx(cellR, cellC) = crossSS / denom     'studentized
                    Else
                        .Mat.Axx(cellR, cellC) = 0
                    End If
                Next
                ' Each diagonal is set to 1 only after its own row is done. Later columns still
                ' hold their sums of squares when they are read as colSS, so this pass must keep
                ' running in ascending order.
                .Mat.Axx(diagR, diagC) = 1.0#         'r[x,x]=1
            Next

            AppHelpers.Tick()
        End With
    End Sub

    ''' <summary>
    ''' Every matrix and statistics array in mr.Mat is reallocated, so earlier results are lost.
    ''' Each value entered is the rho-transformed x - Rho * previous x.
    ''' </summary>
    Public Sub BuildCrossProducts(ByRef mr As Network.MRType, ByRef panel As BRAVATRO.PanelFrm)
        'Calls ComputeCorrelationMatrix

        Dim meanInc As Double
        Dim varIdx2, varPos, varIdx, varPos2, cellR, cellC As Integer
        Dim curObs, prevObs As StatisticalRecords.MLObsType
        Dim weight, oldSum, adjX, adjX2 As Double

        'Row positions
        Dim startRow, rowPos, curRow, prevRow As Integer

        With mr
            ' Cleared first so that BuiltFlag is 1 only when the loop below took at least one row.
            .BuiltFlag = 0
            .Warning = ""
            .Mat.AX = New Double(.MaxRIndex, .MaxCIndex) {}
            .Mat.AMatrix = New Double(.MaxRIndex, .MaxCIndex) {} 'array for original matrix 
            .Mat.C = New Double(.MaxRIndex, .MaxCIndex) {}
            .Mat.XX = New Double(.MaxRIndex, .MaxCIndex) {} 'corrected sums matrix

            'Initialize variables
            .Mat.Mean = New Double(.MC) {}
            .Mat.Beta = New Double(.MC) {}
            .Mat.Iss = New Integer(.MC) {}
            .Mat.MinHold = New Double(.MC) {}
            .Mat.MaxHold = New Double(.MC) {}

            'Statistics
            .Mat.SeBeta = New Double(.MC) {}
            .Mat.StdBeta = New Double(.MC) {}
            .Mat.TvBeta = New Double(.MC) {}
            .Mat.TpBeta = New Double(.MC) {}

            .Mat.Sqr2 = New Double(.MC) {}         'Sum of squared 
            .Mat.Smpr2 = New Double(.MC) {}         'Simple Corr 
            .Mat.InvDiag = New Double(.MC) {}
            .Mat.SimpleCorr = New Double(.MC) {} 'Simple Corr
            .Mat.PartialCorr = New Double(.MC) {} 'Partial Corr

            'Seq SS values
            .Mat.IncSeqSS = New Double(.MC) {}
            .Mat.LastSS = New Double(.MC) {}

            .Mat.VarianceInflation = New Double(.MC) {}

            .N = 0
            .SumWeights = 0.0#

            For varIdx = 1 To .MC
                ' The extremes start at opposite ends of the Double range, so the first value
                ' replaces both.
                .Mat.MinHold(varIdx) = 1.7E+308
                .Mat.MaxHold(varIdx) = -1.7E+308
            Next


            'Only reset 'C-I' values if start of modeling
            If .CO.iter = 0 Then
                ' After the first CO iteration, row 1 is skipped because the rho transform needs a
                ' previous row.
                startRow = 1
            Else
                startRow = 2
            End If


            'Loop through all of the data rows	 
            For rowPos = startRow To .NumRows.Used
                'Matrix Initialization
                curRow = .A.Row(rowPos)
                ' On the first pass, rowPos 1 reads A.Row(0) as its previous row. That row drops
                ' out of the transform only while Rho is 0, which FitCochraneOrcutt sets before
                ' its first fit.
                prevRow = .A.Row(rowPos - 1)
                If (rowPos Mod 500) = 0 Then AppHelpers.Tick() : RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(268331) & curRow)
                ObservationLoader.LoadObservation(prevRow, mr, prevObs)
                ObservationLoader.LoadObservation(curRow, mr, curObs)
                ' Every row carries weight 1, so SumWeights always ends equal to N.
                weight = 1.0#
                .N = .N + 1
                oldSum = .SumWeights
                .SumWeights = .SumWeights + weight
                'Sweep matrices for one data row	

                For varPos = 1 To .NAX1
                    varIdx = .i(varPos)
                    adjX = curObs.Xd(varIdx) - (.CO.Rho * prevObs.Xd(varIdx)) ' C-I Adjustment

                    'Min and Max data
                    If (adjX < .Mat.MinHold(varIdx)) Then .Mat.MinHold(varIdx) = adjX
                    If (adjX > .Mat.MaxHold(varIdx)) Then .Mat.MaxHold(varIdx) = adjX

                    'Sweep main matrix
                    meanInc = 0.0#
                    If (.N > 1) Then
                        ' This is a running update of the corrected sums: AX gains (n-1)/n times
                        ' the product of the deviations from the old means. For values 2 then 4,
                        ' the mean is 2 after row 1. Row 2 gives meanInc = (4-2)/2 = 1, Si = 1 and
                        ' AX += 1*(4-2) = 2, and the mean becomes 3. That matches (2-3)^2 +
                        ' (4-3)^2 = 2.
                        If (.SumWeights > 0.0#) Then meanInc = weight * (adjX - .Mat.Mean(varIdx)) / .SumWeights

                        .Si = oldSum * meanInc
                        For varPos2 = varPos To .NAX1
                            varIdx2 = .i(varPos2)
                            cellR = .IR(varIdx2, varIdx)
                            cellC = .IC(varIdx2, varIdx)
                            adjX2 = curObs.Xd(varIdx2) - (.CO.Rho * prevObs.Xd(varIdx2))
                            .Mat.AX(cellR, cellC) = .Mat.AX(cellR, cellC) + .Si * (adjX2 - .Mat.Mean(varIdx2))         'Increase matrix
                        Next varPos2
                    Else
                        ' On the first row the mean becomes the value itself, since Mean starts at
                        ' 0 and SumWeights is 1. No cross-product is added for that row.
                        If (.SumWeights > 0.0#) Then meanInc = weight * (adjX - .Mat.Mean(varIdx)) / .SumWeights
                    End If
                    ' Mean(varIdx) is updated only after its whole row of AX has been added to.
                    ' Variables run in ascending varPos, so the inner loop always sees the
                    ' previous row's means for varIdx and for every later variable. The update
                    ' formula needs those old means; moving this line up would skew every
                    ' cross-product.
                    .Mat.Mean(varIdx) = .Mat.Mean(varIdx) + meanInc

                Next varPos

            Next rowPos

            'Make sure there are enough data
            If ((.N > 0) And (.SumWeights > 0.0#)) Then .BuiltFlag = 1
            ' For example, 20 rows, an intercept (NoInt 0) and MC 4 give DFe = 16.
            .DFe = .N + .Mdl.NoInt - .MC

        End With
    End Sub

    ''' <summary>
    ''' The betas are bootstrapped by resampling rows, and the predictions by adding a resampled,
    ''' leverage-scaled residual.
    ''' </summary>
    Public Sub RunBootstrap(ByRef mr As Network.MRType, ByRef panel As BRAVATRO.PanelFrm)
        'Purpose - Bootstrap the regression estimates, R2, and the predicted values
        ' mr.BT.Beta() = Hold original estimates of beta
        ' mr.BT.MRB = Contains bootstrapped estimates
        'Variable declarations
        Dim betaVal As Double           'Bootstrapped beta value
        Dim savedDfBetas As Integer     'Saved DfBetas flag
        Dim adjust As Double            'Adjustment to the predicted value
        Dim scale As Double             'Residual scale
        Dim varIdx As Integer           'Variable index
        Dim varPos As Integer           'Counter
        Dim sampleRows() As Integer     'Random Number Values
        Dim resIdx As Integer           'Random residual position
        Dim sampleNum As Integer        'Bootstrap sample counter
        Dim rowPos As Integer           'Row counter
        Dim models(1) As Network.MRType
        'Run time variables
        Dim obs As StatisticalRecords.MLObsType
        Dim resid() As Double
        Dim randomValue As Double
        Dim dataRow As Integer
        Dim redo As Integer
        Dim meanResid As Double
        Dim xValue, actualY, predY As Double

        'Random Number generator Seed
        Dim tempSeed As Single = 0

        'random number generator starts with a random value
        Call RandomSource.SetSeed(tempSeed)

        'Initialize variables
        Dim Nb As Integer = mr.BT.Nb
        Dim N As Integer = mr.NumRows.Used
        ReDim mr.BT.Beta(mr.NX)
        ReDim mr.BT.MRB.B(mr.NX)
        ' The loop starts at position 0, so slot i(0) is saved and sized along with the others.
        For varPos = 0 To mr.NAX
            varIdx = mr.i(varPos)
            ReDim mr.BT.MRB.B(varIdx).X(Nb)
            mr.BT.Beta(varIdx) = mr.Mat.Beta(varIdx)
        Next
        ReDim mr.BT.MRB.R2.X(Nb)
        ' Only rows counted by NumRows.YMissing get bootstrapped prediction limits. resid is
        ' filled only when there are such rows, and it is read only in the loop over them.
        mr.BT.NXVals = mr.NumRows.YMissing

        If mr.BT.NXVals > 0 Then
            ReDim resid(N)
            ' DfBetasFlag is switched off while the original predictions are taken, and it is
            ' restored before the samples are fitted.
            savedDfBetas = mr.DfBetasFlag
            mr.DfBetasFlag = 0
            meanResid = 0.0#
            For rowPos = 1 To N
                dataRow = mr.A.RowNM(rowPos)
                ObservationLoader.LoadObservation(dataRow, mr, obs)       're-creates y,x matrix for each row
                actualY = obs.Xd(mr.MCY)       'dependent variable

                ObservationLoader.PredictObservation(dataRow, mr, obs)
                predY = mr.Row.Yhat       'predicted y value

                ' Residuals are divided by sqrt(|1 - Hat| / weight) to even out their spread. Hat
                ' 0.2 with weight 1 gives a scale of about 0.894, so a raw residual of 2 becomes
                ' about 2.24. A zero scale (Hat of 1) keeps the raw residual instead of dividing
                ' by zero.
                scale = Math.Sqrt(Math.Abs(1.0# - mr.Row.Hat) / obs.Weight)

                If scale > 0 Then
                    resid(rowPos) = ((actualY - predY) / scale)     'difference of dependent variable and predicted dependent variable divided by scale

                Else
                    resid(rowPos) = (actualY - predY)       'difference in dependent variable - predicted dependent variable
                End If

                meanResid = meanResid + resid(rowPos)     'summation of residual values

            Next

            'Middle of residuals
            meanResid = (meanResid / N)       'average residual
            For rowPos = 1 To N
                ' Centring makes the drawn residuals average zero, so adding them does not shift
                ' the predictions. For example, residuals 1, 2, 3 become -1, 0, 1.
                resid(rowPos) = resid(rowPos) - meanResid     'make Residual values average of 0
            Next

            'Bootstrap
            ReDim mr.BT.MRB.YCL(mr.BT.NXVals)
            ReDim mr.BT.MRB.YPL(mr.BT.NXVals)
            For rowPos = 1 To mr.BT.NXVals
                ReDim mr.BT.MRB.YCL(rowPos).X(Nb)
                ReDim mr.BT.MRB.YPL(rowPos).X(Nb)
                dataRow = mr.A.RowNY(rowPos)                   're-creates y,x matrix for each row
                ObservationLoader.LoadObservation(dataRow, mr, obs)
                ObservationLoader.PredictObservation(dataRow, mr, obs)
                mr.BT.MRB.YCL(rowPos).Value = mr.Row.Yhat      'predicted dependent value
                mr.BT.MRB.YPL(rowPos).Value = mr.Row.Yhat      'predicted dependent value
            Next
            mr.DfBetasFlag = savedDfBetas
        End If

        mr.BT.N = N

        'MAIN BOOTSTRAP PROCESS
        models(1) = mr.Clone
        With models(1).BT


            'Loop for the bootstrap samples
            For .j = 1 To Nb
                If (.j Mod 20) = 0 Then RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(834732) & .j)
                If (.j Mod 100) = 0 Then AppHelpers.Tick()

                'Set sample row numbers to be analyzed
                Call AppHelpers.ResampleRows(.N, sampleRows)
                For rowPos = 1 To N
                    models(1).A.Row(rowPos) = models(1).A.RowUsed(sampleRows(rowPos))
                Next

                'Generate the bootstrapped estimates for current iterations
                For redo = 1 To .Redos
                    ' Every retry refits the same resampled rows; no new sample is drawn between
                    ' tries.
                    Call FitRobustRegression(models(1), panel)
                    If models(1).BT.Trouble = 0 Then Exit For
                Next redo

                ' On failure the sub returns before mr.BT is copied back. mr.BT then keeps only
                ' what was set above, and no limits are computed.
                If models(1).BT.Trouble > 0 Then
                    Exit Sub
                ElseIf (.j Mod 100) = 0 Then
                    RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(834732) & .j)
                    AppHelpers.Tick()
                End If
            Next


            ' Only the BT part of the copy comes back, holding the per-sample betas written by
            ' FitRobustRegression. The copy's resampled row order is dropped.
            mr.BT = .Clone
            'Bootstrap the predicted values
            For rowPos = 1 To mr.NumRows.YMissing
                ' Predictions and betas get the full Double range as Min and Max, while R2 below
                ' gets 0 and 1.
                mr.BT.MRB.YCL(rowPos).Min = -1.7E+308
                mr.BT.MRB.YCL(rowPos).Max = Math.Abs(-1.7E+308)
                mr.BT.MRB.YPL(rowPos).Min = -1.7E+308
                mr.BT.MRB.YPL(rowPos).Max = Math.Abs(-1.7E+308)
                dataRow = mr.A.RowNY(rowPos)                   're-creates y,x matrix for each row
                ObservationLoader.LoadObservation(dataRow, mr, obs)
                For sampleNum = 1 To Nb

                    'first get 'bootstrap' regression estimates
                    If mr.Mdl.NoInt = 0 Then
                        predY = mr.BT.MRB.B(0).X(sampleNum)
                    Else
                        predY = 0.0#
                    End If

                    'Then get the predicted values
                    adjust = 0.0#
                    For varPos = 1 To mr.NAX
                        varIdx = mr.i(varPos)
                        betaVal = mr.BT.MRB.B(varIdx).X(sampleNum)
                        xValue = obs.Xd(varIdx)
                        predY = predY + (betaVal * xValue)
                        adjust = adjust + (xValue * (betaVal - mr.Mat.Beta(varIdx)))


                    Next

                    'Add a randomly selected residual
                    randomValue = RandomSource.NextDouble()
                    ' For a value u in [0, 1) this gives an index from 1 to N. N 10 with u 0.37
                    ' gives Int(4.7) = 4.
                    resIdx = CInt(Int(N * randomValue + 1))
                    adjust = adjust - resid(resIdx)
                    'Store the predicted values
                    mr.BT.MRB.YCL(rowPos).X(sampleNum) = predY
                    ' Since adjust = sum of x*(b* - b) minus the drawn residual, YPL stores predY
                    ' - sum of x*(b* - b) + residual. YCL keeps predY without the residual.
                    mr.BT.MRB.YPL(rowPos).X(sampleNum) = predY - adjust

                Next

                Call ComputeBootstrapLimits(Nb, _
                                            mr.BT.NAlphas, _
                                            mr.BT.Percentiles, _
                                            mr.BT.CL_Type, _
                                            mr.BT.Alpha, _
                                            mr.BT.MRB.YCL(rowPos))

                Call ComputeBootstrapLimits(Nb, _
                                            mr.BT.NAlphas, _
                                            mr.BT.Percentiles, _
                                            mr.BT.CL_Type, _
                                            mr.BT.Alpha, _
                                            mr.BT.MRB.YPL(rowPos))

            Next

            'Compute and store the confidence intervals for each beta estimate
            If mr.Mdl.NoInt = 0 Then
                mr.BT.MRB.B(0).Value = mr.Mat.Beta(0)
                mr.BT.MRB.B(0).Min = -1.7E+308
                mr.BT.MRB.B(0).Max = Math.Abs(-1.7E+308)

                Call ComputeBootstrapLimits(Nb, _
                                            mr.BT.NAlphas, _
                                            mr.BT.Percentiles, _
                                            mr.BT.CL_Type, _
                                            mr.BT.Alpha, _
                                            mr.BT.MRB.B(0))


            End If

            For varPos = 1 To mr.NAX
                varIdx = mr.i(varPos)
                mr.BT.MRB.B(varIdx).Value = mr.Mat.Beta(varIdx)
                mr.BT.MRB.B(varIdx).Min = -1.7E+308
                mr.BT.MRB.B(varIdx).Max = Math.Abs(-1.7E+308)
                Call ComputeBootstrapLimits(Nb, _
                                            mr.BT.NAlphas, _
                                            mr.BT.Percentiles, _
                                            mr.BT.CL_Type, _
                                            mr.BT.Alpha, _
                                            mr.BT.MRB.B(varIdx))

                mr.BT.MRB.R2.Value = mr.R2
                mr.BT.MRB.R2.Min = 0
                mr.BT.MRB.R2.Max = 1


                Call ComputeBootstrapLimits(Nb, _
                                            mr.BT.NAlphas, _
                                            mr.BT.Percentiles, _
                                            mr.BT.CL_Type, _
                                            mr.BT.Alpha, _
                                            mr.BT.MRB.R2)

            Next

        End With

    End Sub

    Public Sub FitRobustRegression(ByRef mr As Network.MRType, ByRef panel As BRAVATRO.PanelFrm)
        'Purpose - Compute a Robust result
        'Variable declarations
        Dim varIdx As Integer       'Variable index
        Dim varPos As Integer       'Counter

        ' Without the robust option a single weighted fit is done, with the iteration arrays sized
        ' for one pass at index 0.
        If (mr.Rob.Active = False) Then
            'Bootstrap estimates
            ReDim mr.Rob.Beta(0, mr.NX) 'array to store values for an iteration which is compared to the previous one
            ReDim mr.Rob.LastBeta(mr.NX)
            ReDim mr.Rob.MaxChange(0)
            mr.Rob.iter = 0                  'no iterations

            Call RegressionEngine.FitRobustWeighted(mr, panel)
            'Store the estimates for this bootstrap sample
            For varPos = 0 To mr.NAX
                varIdx = mr.i(varPos)
                ' BT.j must hold the current sample number, and B(...).X must already be sized for
                ' it; RunBootstrap does both before calling.
                mr.BT.MRB.B(varIdx).X(mr.BT.j) = mr.Rob.Beta(0, varIdx)
            Next
        Else

            ReDim mr.Rob.MAD(mr.Rob.MaxIters)
            ReDim mr.Rob.R25(mr.Rob.MaxIters)
            ReDim mr.Rob.R50(mr.Rob.MaxIters)
            ReDim mr.Rob.R75(mr.Rob.MaxIters)
            ReDim mr.Rob.R100(mr.Rob.MaxIters)
            ReDim mr.Rob.RobustLimit(mr.Rob.MaxIters)


            ReDim mr.Rob.MaxChange(mr.Rob.MaxIters)
            ReDim mr.Rob.Beta(mr.Rob.MaxIters, mr.NX) 'array to store values for an iteration which is compared to the previous one
            ReDim mr.Rob.LastBeta(mr.NX)

            For mr.Rob.iter = 0 To mr.Rob.MaxIters

                'MAD regular betas
                Call RegressionEngine.FitRobustWeighted(mr, panel)
                Call RegressionEngine.ComputeRobustScale(mr, panel)

                ' Convergence is tested only from the second pass on. MaxChange(iter) has to be
                ' filled for this pass by the two calls above.
                If (mr.Rob.MaxChange(mr.Rob.iter) < mr.Rob.MinBetaChng And mr.Rob.iter > 0) Then
                    mr.Rob.iter = mr.Rob.iter + 1
                    Exit For
                End If
            Next

            'Bootstrap estimates
            For varPos = 0 To mr.NAX
                varIdx = mr.i(varPos)
                ' Rob.iter - 1 is always the last completed iteration. On convergence iter was
                ' bumped before Exit For, and when the loop runs out the For leaves iter at
                ' MaxIters + 1. For example, MaxIters 10 with convergence at pass 3 leaves iter at
                ' 4, so row 3 is read.
                mr.BT.MRB.B(varIdx).X(mr.BT.j) = mr.Rob.Beta(mr.Rob.iter - 1, varIdx)
            Next
        End If
    End Sub

    Public Sub FitCochraneOrcutt(ByRef mr As Network.MRType, ByRef panel As BRAVATRO.PanelFrm)
        'Purpose - Cochrane-Orcutt Procedure for an autocorrelated residual term
        ' mr.CO.Beta() = Regression Beta estimates from the CO procedure
        ' mr.CO.LastBeta() = Est . from the previous iteration
        ' yxMatrix(,) = Y,X Matrix
        Dim varPos As Integer       'iteration counter
        Dim lastRho As Double       'CO values
        Dim yxMatrix(,) As Double

        'Autocorrelation may not be tested if there are an insufficient number of data points to fit the model with an additional 1 df.
        ReDim yxMatrix(mr.NAX1, mr.NumRows.Used)
        ' At least NAX1 + 3 rows are needed, e.g. 6 rows for NAX1 = 3. On this early exit Rho and
        ' the CO arrays keep whatever values they had.
        If mr.NumRows.Used <= mr.NAX1 + 2 Then Exit Sub

        ReDim mr.CO.Mean(mr.NAX1)       'means - Used in Centering
        ReDim mr.CO.SD(mr.NAX1)         'standard deviations - Used in Scaling
        ReDim mr.CO.Min(mr.NAX1)          'minimum data rows
        ReDim mr.CO.Max(mr.NAX1)          'maximum data rows

        For varPos = 1 To mr.NAX1
            mr.CO.Max(varPos) = -1.7E+308
            mr.CO.Min(varPos) = 1.7E+308
        Next


        ReDim mr.CO.MaxChange(mr.CO.MaxIters)
        ReDim mr.CO.Beta(mr.CO.MaxIters, mr.NAX1)
        ReDim mr.CO.LastBeta(mr.NAX1)
        ' Starting from Rho 0 makes the first fit use the untransformed data. BuildCrossProducts
        ' keeps row 1 only while CO.iter is 0.
        mr.CO.Rho = 0.0#
        For mr.CO.iter = 0 To mr.CO.MaxIters
            lastRho = mr.CO.Rho        'store last iterations rho
            'Cochrane-Orcutt Procedure
            Call RegressionEngine.FitAutocorrelated(mr, panel)

            If (Math.Abs(lastRho - mr.CO.Rho) < mr.CO.MinBetaChange And mr.CO.iter > 0) Then
                ' CO.iter is bumped before leaving so that it counts completed fits, as it does
                ' after a full loop (MaxIters + 1).
                mr.CO.iter = mr.CO.iter + 1
                Exit For
            End If
        Next
        ' Rho is set back to the value the last fit started from, not the one that fit produced.
        ' On convergence the two differ by less than MinBetaChange; when MaxIters runs out first
        ' they can differ by more.
        mr.CO.Rho = lastRho
    End Sub
    ''' <summary>
    ''' Writes the title and column headings of one report table. reportType values other than 1, 5,
    ''' 6, 10, 11, 12, 13, 14 and 16 write nothing, and rulers must reach index 23 and labels index
    ''' 169.
    ''' </summary>
    Public Sub WriteReportSection(ByRef reportType As Integer, ByRef subType As Integer, ByRef he As PlotData.HeType, ByRef rulers() As PlotData.RulerType, ByRef labels() As String, ByRef mr As Network.MRType)
        AppHelpers.Tick()

        Select Case reportType
            Case 1
                he.TitleRuler = rulers(6).Clone
                Call ReportPrinter.PrintReport(he)

                'Apply the title ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(1), he)

                'Initialize RTF
                Call ReportPrinter.SetPosition(he, 1, 1)

                'Write the title
                Select Case subType
                    Case 1
                        Call ReportPrinter.WriteTitledLine((labels(95)), 0, he)
                    Case 2
                        Call ReportPrinter.WriteTitledLine((labels(96)), 0, he)
                    Case 3
                        Call ReportPrinter.WriteTitledLine((labels(103)), 0, he)
                End Select


                'Apply the table ruler
                Select Case subType
                    ' subType 4 and 5 get a table ruler but no title and no heading rows.
                    Case 1, 2, 3, 5
                        Call ReportPrinter.ApplyTabsToSelection(rulers(9), he)
                    Case 4
                        Call ReportPrinter.ApplyTabsToSelection(rulers(2), he)
                End Select

                'Begin table
                Call ReportPrinter.SetPosition(he, 1, 0)

                Select Case subType
                    Case 1
                        Call ReportPrinter.WriteRecord(" ", 0, " ", 0, " ", 0, StringTable2.GetText(127550), 0, mr.ConfLevelStr & StringTable2.GetText(811933), 0, mr.ConfLevelStr & StringTable2.GetText(811948), 0, he)
                        Call ReportPrinter.WriteRecord(" ", 0, StringTable2.GetText(529150), 0, StringTable2.GetText(529163), 0, StringTable2.GetText(835295), 0, StringTable2.GetText(759378), 0, StringTable2.GetText(759378), 0, he)
                        Call ReportPrinter.WriteRecord(StringTable2.GetText(505454), 0, mr.Mdl.VLab(mr.YPos), 0, mr.Mdl.VLab(mr.YPos), 0, StringTable2.GetText(529163), 0, StringTable2.GetText(711544), 0, StringTable2.GetText(711544), 0, he)


                    Case 2
                        Call ReportPrinter.WriteRecord(" ", 0, " ", 0, " ", 0, StringTable2.GetText(127550), 0, mr.ConfLevelStr & StringTable2.GetText(811933), 0, mr.ConfLevelStr & StringTable2.GetText(811948), 0, he)
                        Call ReportPrinter.WriteRecord(" ", 0, StringTable2.GetText(529150), 0, StringTable2.GetText(529163), 0, StringTable2.GetText(835295), 0, StringTable2.GetText(962739), 0, StringTable2.GetText(962739), 0, he)

                        Call ReportPrinter.WriteRecord(StringTable2.GetText(505454), 0, mr.Mdl.VLab(mr.YPos), 0, mr.Mdl.VLab(mr.YPos), 0, StringTable2.GetText(529163), 0, StringTable2.GetText(774234), 0, StringTable2.GetText(774234), 0, he)

                    Case 3
                        Call ReportPrinter.WriteRecord(" ", 0, " ", 0, " ", 0, " ", 0, StringTable2.GetText(100709), 0, " ", 0, he)
                        Call ReportPrinter.WriteRecord(" ", 0, StringTable2.GetText(529150), 0, StringTable2.GetText(529163), 0, " ", 0, StringTable2.GetText(528616), 0, " ", 0, he)

                        Call ReportPrinter.WriteRecord(StringTable2.GetText(505454), 0, mr.Mdl.VLab(mr.YPos), 0, mr.Mdl.VLab(mr.YPos), 0, StringTable2.GetText(57005), 0, StringTable2.GetText(267634), 0, " ", 0, he)
                End Select

                'End table
                Call ReportPrinter.SetPosition(he, 0, 0)


            Case 5
                he.TitleRuler = rulers(6).Clone
                Call ReportPrinter.PrintReport(he)

                'Apply the title ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(1), he)

                'Initialize RTF
                Call ReportPrinter.SetPosition(he, 1, 1)

                'Write the title
                Call ReportPrinter.WriteTitledLine((labels(13)), 0, he)

                'Apply the table ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(15), he)

                'Write the table headings
                Call ReportPrinter.WriteRecord(" ", 0, StringTable2.GetText(336614), 0, StringTable2.GetText(127550), 0, StringTable2.GetText(527469), 0, " ", 0, StringTable2.GetText(713949), 0, " ", 0, he)
                Call ReportPrinter.WriteRecord(StringTable2.GetText(527171), 0, StringTable2.GetText(527849), 0, StringTable2.GetText(267634), 0, StringTable2.GetText(1062588), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(1057602), 0, " ", 0, he)
                Call ReportPrinter.WriteRecord(StringTable2.GetText(403011), 0, StringTable2.GetText(1002445), 0, StringTable2.GetText(1002454), 0, StringTable2.GetText(1062605), 0, StringTable2.GetText(527484), 0, mr.AlphaTestsStr & StringTable2.GetText(1057634), 0, " ", 0, he)
                'End table
                Call ReportPrinter.SetPosition(he, 0, 0)

            Case 6
                he.TitleRuler = rulers(6).Clone
                Call ReportPrinter.PrintReport(he)

                'Apply the title ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(1), he)

                'Initialize RTF
                Call ReportPrinter.SetPosition(he, 1, 1)

                'Write the title
                Call ReportPrinter.WriteTitledLine((labels(3)), 0, he)

                'Apply the table ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(7), he)

                'Begin table
                Call ReportPrinter.SetPosition(he, 1, 0)

                Call ReportPrinter.WriteRecord(StringTable2.GetText(527171), 0, StringTable2.GetText(336614), 0, StringTable2.GetText(127550), 0, labels(44), 0, labels(45), 0, labels(47), 0, he)
                'Begin table
                Call ReportPrinter.SetPosition(he, 1, 1)

                Call ReportPrinter.WriteRecord(StringTable2.GetText(403011), 0, StringTable2.GetText(527849), 0, StringTable2.GetText(267634), 0, (mr.ConfLevelStr & StringTable2.GetText(809012) & labels(46)), 0, (mr.ConfLevelStr & StringTable2.GetText(809012) & labels(46)), 0, StringTable2.GetText(527849), 0, he)

                'End table
                Call ReportPrinter.SetPosition(he, 0, 0)

            Case 10
                he.TitleRuler = rulers(6).Clone
                Call ReportPrinter.PrintReport(he)

                'Apply the title ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(1), he)

                'Initialize RTF
                Call ReportPrinter.SetPosition(he, 1, 1)

                'Write the title
                Call ReportPrinter.WriteTitledLine((labels(6)), 0, he)

                'Apply the table ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(23), he)

                'Write the table headings
                Call ReportPrinter.WriteRecord(" ", 0, " ", 0, " ", 0, StringTable2.GetText(127550), 0, he)
                Call ReportPrinter.WriteRecord(StringTable2.GetText(403011), 0, labels(9), 0, labels(18), 0, labels(20), 0, labels(168), 0, labels(169), 0, he)

                'End table
                Call ReportPrinter.SetPosition(he, 0, 0)

            Case 11
                he.TitleRuler = rulers(6).Clone
                Call ReportPrinter.PrintReport(he)

                'Apply the title ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(1), he)

                'Initialize RTF
                Call ReportPrinter.SetPosition(he, 1, 1)

                'Write the title
                Call ReportPrinter.WriteTitledLine((StringTable2.GetText(526762)), 0, he)

                'Apply the table ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(19), he)

                'Write the table headings
                Call ReportPrinter.WriteRecord(" ", 0, " ", 0, " ", 0, StringTable2.GetText(529542), 0, StringTable2.GetText(339307), 0, " ", 0, StringTable2.GetText(529533), 0, " ", 0, he)
                Call ReportPrinter.WriteRecord(StringTable2.GetText(527158), 0, StringTable2.GetText(527415), 0, StringTable2.GetText(748708), 0, StringTable2.GetText(529555), 0, StringTable2.GetText(529570), 0, StringTable2.GetText(527570), 0, StringTable2.GetText(527484), 0, " ", 0, he)

                'End table
                Call ReportPrinter.SetPosition(he, 0, 0)

            Case 12
                he.TitleRuler = rulers(6).Clone
                Call ReportPrinter.PrintReport(he)

                'Initialize RTF
                Call ReportPrinter.SetPosition(he, 1, 1)

                'Write the title
                Call ReportPrinter.WriteTitledLine((StringTable2.GetText(1062624)), 0, he)

                'Apply the table ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(10), he)

                'Write the table headings
                Call ReportPrinter.WriteRecord(" ", 0, StringTable2.GetText(849646), 0, " ", 0, StringTable2.GetText(849646), 0, " ", 0, StringTable2.GetText(849646), 0, he)
                Call ReportPrinter.WriteRecord(StringTable2.GetText(735588), 0, StringTable2.GetText(423529), 0, StringTable2.GetText(735588), 0, StringTable2.GetText(423529), 0, StringTable2.GetText(735588), 0, StringTable2.GetText(423529), 0, he)

                'End table
                Call ReportPrinter.SetPosition(he, 0, 0)

            Case 13
                he.TitleRuler = rulers(6).Clone
                Call ReportPrinter.PrintReport(he)

                'Initialize RTF
                Call ReportPrinter.SetPosition(he, 1, 1)

                'Write the title
                Call ReportPrinter.WriteTitledLine((StringTable2.GetText(1062729)), 0, he)

                'Apply the table ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(10), he)

                'Write the table headings
                Call ReportPrinter.WriteRecord(" ", 0, StringTable2.GetText(849646), 0, " ", 0, StringTable2.GetText(849646), 0, " ", 0, StringTable2.GetText(849646), 0, he)
                Call ReportPrinter.WriteRecord(StringTable2.GetText(735588), 0, StringTable2.GetText(423529), 0, StringTable2.GetText(735588), 0, StringTable2.GetText(423529), 0, StringTable2.GetText(735588), 0, StringTable2.GetText(423529), 0, he)

                'End table
                Call ReportPrinter.SetPosition(he, 0, 0)

            Case 14
                he.TitleRuler = rulers(13).Clone
                Call ReportPrinter.PrintReport(he)

                'Apply the title ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(1), he)

                'Initialize RTF
                Call ReportPrinter.SetPosition(he, 1, 1)

                'Write the title
                Call ReportPrinter.WriteTitledLine((StringTable2.GetText(767677)), 0, he)

                'Apply the table ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(11), he)

                'Write the table headings
                Call ReportPrinter.WriteRecord(StringTable2.GetText(710065), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(710065), 0, StringTable2.GetText(318728), 0, he)

                'End table
                Call ReportPrinter.SetPosition(he, 0, 0)

            Case 16
                he.TitleRuler = rulers(1).Clone
                Call ReportPrinter.PrintReport(he)

                'Apply the title ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(1), he)

                'Initialize RTF
                Call ReportPrinter.SetPosition(he, 1, 1)

                'Write the title
                Call ReportPrinter.WriteTitledLine((StringTable2.GetText(768867)), 0, he)

                'Apply the table ruler
                Call ReportPrinter.ApplyTabsToSelection(rulers(5), he)

                'Write the table headings
                Call ReportPrinter.WriteRecord(StringTable2.GetText(805774), 0, StringTable2.GetText(323056), 0, StringTable2.GetText(265197), 0, he)
                Call ReportPrinter.WriteRecord(StringTable2.GetText(288716), 0, StringTable2.GetText(403011), 0, StringTable2.GetText(403011), 0, he)

                'End table
                Call ReportPrinter.SetPosition(he, 0, 0)

        End Select
    End Sub

    ''' <summary>
    ''' iteration selects a row of CO.Beta, so it must lie between 0 and CO.MaxIters.
    ''' </summary>
    Public Function ComputeTransformedResidual(ByRef mode As Integer, ByRef rowPos As Integer, ByRef iteration As Integer, ByRef mr As Network.MRType, ByRef obs As StatisticalRecords.MLObsType, ByRef prevObs As StatisticalRecords.MLObsType) As Double
        'Purpose - Compute the residual of a row for the Cochrane-Orcutt model
        ' mode = 0 - residual of the untransformed data
        ' mode <> 0 - residual of the transformed data (current row minus rho times the previous row)
        'A value of -1.7E+308 is returned when the residual cannot be computed
        'Variable declarations
        Dim varIdx As Integer     'Variable index
        Dim varPos As Integer     'Counter
        Dim result As Double      'Prediction variable
        Dim curRow As Integer
        Dim prevRow As Integer
        Dim yValue, yhat, xValue As Double

        'No Predicted and Residual values for first row when CO is selected
        If mode = 0 Then
            If rowPos > 0 Then
                curRow = mr.A.Row(rowPos)
                ObservationLoader.LoadObservation(curRow, mr, obs)
                yValue = obs.Xd(mr.MCY)        'detect if Y is missing
                If yValue <> -1.7E+308 Then
                    ' The intercept of the transformed model is divided by (1 - Rho) to bring it
                    ' back to the original scale. Beta 2 with Rho 0.5 gives 4. A Rho of exactly 1
                    ' makes this divisor zero.
                    yhat = mr.CO.Beta(iteration, 0) / (1.0# - mr.CO.Rho)
                    For varPos = 1 To mr.NAX
                        varIdx = mr.i(varPos)
                        yhat = yhat + obs.Xd(varIdx) * mr.CO.Beta(iteration, varIdx)
                    Next
                    result = yValue - yhat

                Else
                    result = -1.7E+308
                End If
            Else
                result = -1.7E+308
            End If
        ElseIf rowPos > 1 Then
            ' A transformed residual needs a previous row, so row 1 and below return the missing
            ' marker. obs and prevObs are passed ByRef and hold the loaded rows on return.
            prevRow = mr.A.Row(rowPos - 1)
            curRow = mr.A.Row(rowPos)
            ObservationLoader.LoadObservation(prevRow, mr, prevObs)
            ObservationLoader.LoadObservation(curRow, mr, obs)
            yValue = obs.Xd(mr.MCY) - mr.CO.Rho * prevObs.Xd(mr.MCY)
            If obs.Xd(mr.MCY) <> -1.7E+308 And prevObs.Xd(mr.MCY) <> -1.7E+308 Then
                yhat = mr.CO.Beta(iteration, 0)
                For varPos = 1 To mr.NAX
                    varIdx = mr.i(varPos)
                    xValue = obs.Xd(varIdx) - mr.CO.Rho * prevObs.Xd(varIdx)
                    yhat = yhat + xValue * mr.CO.Beta(iteration, varIdx)
                Next
                result = yValue - yhat
            Else
                result = -1.7E+308
            End If
        Else
            result = -1.7E+308
        End If

        'Return the value

        ComputeTransformedResidual = result
        Exit Function
    End Function

    ''' <summary>
    ''' Copies the model's part of XX into XXI in model order and inverts it with Gauss-Jordan
    ''' elimination.
    ''' </summary>
    Public Sub BuildInverseMatrix(ByRef mr As Network.MRType)
        Dim tol As Double
        Dim det As Double
        Dim varIdx, pos, dest, cellR, cellC, varIdx2, pos2, dest2, size As Integer
        With mr


            If (.Mdl.NoInt = 0) Then

                size = .NAX + 1
                .Mat.XXI = New Double(size, size) {} 'inverse matrix file
                ' With an intercept, the variable at position NAX + 1 is moved to row and column
                ' 1, and positions 1..NAX shift to 2..NAX+1. For NAX 2, i(1), i(2) and i(3) land
                ' at 2, 3 and 1. Row and column 0 stay unused.
                For pos = 1 To size
                    varIdx = .i(pos)
                    If (pos <= .NAX) Then
                        dest = pos + 1
                    Else
                        dest = 1
                    End If
                    For pos2 = 1 To size
                        varIdx2 = .i(pos2)
                        If (pos2 <= .NAX) Then
                            dest2 = pos2 + 1
                        Else
                            dest2 = 1
                        End If
                        ' IR and IC are looked up for both orders of each pair, so the full square
                        ' is filled, not just one triangle.
                        cellR = .IR(varIdx, varIdx2)
                        cellC = .IC(varIdx, varIdx2)
                        .Mat.XXI(dest, dest2) = .Mat.XX(cellR, cellC)
                    Next
                Next pos
            Else
                size = .NAX
                .Mat.XXI = New Double(size, size) {}     'inverse matrix file
                For pos = 1 To size
                    varIdx = .i(pos)
                    For pos2 = 1 To size
                        varIdx2 = .i(pos2)
                        cellR = .IR(varIdx, varIdx2)
                        cellC = .IC(varIdx, varIdx2)
                        .Mat.XXI(pos, pos2) = .Mat.XX(cellR, cellC)
                    Next
                Next pos
            End If

            'Get the inverse
            tol = ReportSettings.Tolerance
            ' XX must already have been filled by ComputeCorrelationMatrix, since
            ' BuildCrossProducts only allocates it empty. The determinant comes back in det but is
            ' not used here.
            Call MatrixPrinter.InvertGaussJordan(.Mat.XXI, size, det, tol)

        End With

    End Sub

End Module


End Namespace

' Builds residual diagnostic charts for a curve fit, computes its per-row predictions and
' residuals, and prepares a second fit whose response is the absolute transformed residual. The
' three scatter routines follow one pattern: fill an SpInParmsType from _settingCells and the fit,
' copy usable rows into a 1-based PlotArrayType array, shrink NumRows to the copied count, then
' call ChartHelpers.ShowScatterPlot between two AppHelpers.Tick calls. The probability routine
' instead gathers standardized residuals, sorts them and hands them to PlotDialogs.
' ComputeResidual relies on ComputePredictedValue for the row in fit.Row. Throughout, -1.7E+308
' marks a missing value.
Imports Charting.ChartStructures
Imports Charting.PlotData

Namespace Charting
Partial Friend NotInheritable Class FitReportWriter2


    ''' <summary>
    ''' Plots raw residuals against raw X. residType 0 builds the Y label from resource 526401 and
    ''' the fit's LabY; residType 1 uses resource 1132906 with the caller's yLabel and adds a
    ''' subtitle. Any other residType leaves the Y, T and M labels unset.
    ''' </summary>
    Private Sub ShowResidualPlotRaw(ByVal residType As Integer, ByVal settingIndex As Integer, ByVal editIndex As Integer, ByRef fit As CurveFit.CFitType, ByVal yLabel As String)
        Dim row As Integer
        Dim spParms As SpInParmsType
        Dim count As Integer
        Dim plotData() As PlotArrayType

        ' The plot is only built when the fit's ShowResidPlotRaw flag is nonzero; otherwise the
        ' method does nothing.
        If fit.ShowResidPlotRaw <> 0 Then
            spParms.EditInteractive = _settingCells(editIndex).Values(0)
            spParms.VariableLabels = fit.VariableNames
            spParms.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
            spParms.Overlay = 0
            spParms.PlotSubType = _settingCells(settingIndex).PlotSubType
            spParms.ShowRadiusPct = _settingCells(settingIndex).ShowRadiusPct
            spParms.ShowNoInt = _settingCells(settingIndex).ShowNoInt
            spParms.ShowAlpha = _settingCells(settingIndex).ShowAlpha
            '  ReDim to the number of groups
            spParms.NumGroups = 1
            ' ReDim takes an upper bound, so this gives indices 0 to 1; only index 1 is filled,
            ' matching the 1-based group number given to every point.
            ReDim spParms.GroupName(spParms.NumGroups)

            ' NumRows starts at the full observation count only so plotData can be sized; it is
            ' reduced to the rows actually copied after the loop.
            spParms.NumRows = fit.FPT.NumObs
            spParms.DontChangeModel = 1

            spParms.Labels.X = fit.FPT.LabX

            Select Case residType
                Case 0
                    spParms.Labels.Y = ResourceStrings.GetString(526401) & fit.FPT.LabY
                    spParms.Labels.T = spParms.Labels.Y & " vs " & spParms.Labels.X
                    spParms.Labels.M = "Model=" & Me._modelName & " and " & fit.FPT.Mdl0

                    spParms.Labels.T1 = ""
                    spParms.Labels.T2 = ""
                Case 1
                    spParms.Labels.Y = ResourceStrings.GetString(1132906) & yLabel
                    spParms.Labels.T = spParms.Labels.Y & " vs " & spParms.Labels.X
                    spParms.Labels.M = "Data for " & fit.FPT.Mdl0

                    spParms.Labels.T1 = ""
                    spParms.Labels.T2 = "Residuals on Yraw"
            End Select


            spParms.Labels.XVar = spParms.Labels.X
            spParms.Labels.YVar = spParms.Labels.Y
            spParms.Labels.G = ""
            spParms.Labels.GV = ""

            spParms.GroupName(1) = ""

            spParms.Labels.XVarDataType = ExportHelpers.GetVarType(fit.XVar)
            spParms.Labels.YVarDataType = ValueModule.DataKind.Ascending2


            '  Transfer the data
            ReDim plotData(spParms.NumRows)
            ' Index 0 of plotData is never filled because count is incremented before each store.
            count = 0
            For row = 1 To fit.FPT.NumObs
                ' A row is copied only when both raw X and raw residual are present. With 5
                ' observations and row 3 missing, plotData(1..4) hold rows 1, 2, 4 and 5, and .Row
                ' keeps the original row number so each point maps back to its observation.
                If fit.XRaw(row) <> -1.7E+308 _
                   AndAlso fit.ResidRaw(row) <> -1.7E+308 Then
                    count = count + 1
                    With plotData(count)
                        .X = fit.XRaw(row)
                        ' ComputeResidual stores ResidRaw as back-transformed prediction minus
                        ' back-transformed observation, so negating it plots observed minus
                        ' predicted.
                        .Y = -fit.ResidRaw(row)
                        .Group = 1 '  Group column
                        .F = 1 '  Freq column
                        .W = 1 '  Wgt column
                        .Row = row
                        .Text = row.ToString()
                    End With
                End If
            Next row

            ' The chart must read only the filled entries; any slots beyond count stay at their
            ' default values.
            spParms.NumRows = count


            spParms.OutMsg = "Plot of Raw Residuals vs Raw X"
            AppHelpers.Tick()

            ' The target window comes from the setting cell's first value, and the fit's NumPlots
            ' and WmfName are passed through unchanged.
            Call ChartHelpers.ShowScatterPlot(spParms, plotData, fit.FPT.NumPlots, fit.WmfName, _settingCells(settingIndex).Values(0), _panelForm)

            AppHelpers.Tick()

        End If


    End Sub


    ''' <summary>
    ''' Plots standardized residuals against raw X. Unlike the other scatter plots, it is gated by
    ''' setting cell 90 rather than a flag on the fit. Each point's Y is (YTran - predicted) /
    ''' stdDev; for example YTran 10, predicted 8 and stdDev 0.5 give 4.
    ''' </summary>
    Private Sub ShowResidualPlotScaled(ByVal settingIndex As Integer, ByVal editIndex As Integer, ByRef fit As CurveFit.CFitType)
        Dim count As Integer
        Dim spParms As SpInParmsType
        Dim row As Integer
        Dim resid As Double
        Dim stdResid As Double
        Dim fitX As Double
        Dim predicted As Double
        Dim stdDev As Double

        ' When setting cell 90 holds zero, no plot is built and nothing is changed.
        If _settingCells(90).Values(0) <> 0 Then
            spParms.EditInteractive = _settingCells(editIndex).Values(0)
            spParms.VariableLabels = fit.VariableNames
            spParms.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
            spParms.Overlay = 0
            spParms.PlotSubType = _settingCells(settingIndex).PlotSubType
            spParms.ShowRadiusPct = _settingCells(settingIndex).ShowRadiusPct
            spParms.ShowNoInt = _settingCells(settingIndex).ShowNoInt
            spParms.ShowAlpha = _settingCells(settingIndex).ShowAlpha
            '  ReDim to the number of groups
            spParms.NumGroups = 1
            ReDim spParms.GroupName(spParms.NumGroups)


            spParms.NumRows = fit.FPT.NumObs
            spParms.DontChangeModel = 1

            spParms.Labels.X = fit.FPT.LabX

            spParms.Labels.Y = ResourceStrings.GetString(1132953) & fit.FPT.LabTranY
            spParms.Labels.T = spParms.Labels.Y & " vs " & spParms.Labels.X
            spParms.Labels.M = "Model=" & Me._modelName & " and " & fit.FPT.Mdl0

            spParms.Labels.T1 = ""
            spParms.Labels.T2 = ""
            spParms.Labels.XVar = spParms.Labels.X
            spParms.Labels.YVar = spParms.Labels.Y
            spParms.Labels.G = ""
            spParms.Labels.GV = ""

            spParms.GroupName(1) = ""

            spParms.Labels.XVarDataType = ExportHelpers.GetVarType(fit.XVar)
            spParms.Labels.YVarDataType = ValueModule.DataKind.Ascending2


            '  Transfer the data
            Dim plotData() As PlotArrayType
            ReDim plotData(spParms.NumRows)
            count = 0
            For row = 1 To fit.FPT.NumObs
                If fit.XRaw(row) <> -1.7E+308 _
                   AndAlso fit.ResidRaw(row) <> -1.7E+308 Then
                    ' The predicted and stdDev values tested below come from this call, made with
                    ' the row's raw X and the constant 50.
                    FitReportWriter.ComputeTransformedFit(fit.XRaw(row), 50, fit, fitX, predicted, stdDev)
                    '  Residual/std deviation
                    resid = -1.7E+308
                    ' Both values start as missing, so any failed check below leaves the point's Y
                    ' at the missing marker.
                    stdResid = -1.7E+308
                    If Not (fit.YTran(row) = -1.7E+308) And Not (predicted = -1.7E+308) Then
                        resid = fit.YTran(row) - predicted
                        ' The stdDev > 0 test prevents a division by zero; a zero or negative
                        ' deviation leaves stdResid missing.
                        If Not (resid = -1.7E+308) And stdDev > 0 Then
                            stdResid = resid / stdDev
                        End If
                    End If
                    ' The point is counted even when stdResid stayed missing, so it is passed to
                    ' the chart with the missing marker as Y.
                    count = count + 1
                    With plotData(count)
                        ' X stays on the raw scale while Y is a residual on the transformed scale.
                        .X = fit.XRaw(row)
                        .Y = stdResid
                        .Group = 1 '  Group column
                        .F = 1 '  Freq column
                        .W = 1 '  Wgt column
                        .Row = row
                        .Text = row.ToString()
                    End With
                End If
            Next row

            spParms.NumRows = count


            spParms.OutMsg = "Standardized Resids vs Sum Pwr X"
            AppHelpers.Tick()

            Call ChartHelpers.ShowScatterPlot(spParms, plotData, fit.FPT.NumPlots, fit.WmfName, _settingCells(settingIndex).Values(0), _panelForm)


            AppHelpers.Tick()

        End If


    End Sub


    ''' <summary>
    ''' Plots transformed residuals against transformed X when the fit's ShowResidPlotTrans flag is
    ''' nonzero. The row filter still tests raw X and raw residual. ComputeResidual marks ResidRaw
    ''' missing whenever XTran or ResidTran is missing, so rows it has processed pass the filter
    ''' only with usable transformed values.
    ''' </summary>
    Private Sub ShowResidualPlotTransformed(ByVal settingIndex As Integer, ByVal editIndex As Integer, ByRef fit As CurveFit.CFitType)
        Dim spParms As SpInParmsType
        Dim row As Integer

        '  Residual on Transformed Scale
        If fit.ShowResidPlotTrans <> 0 Then
            spParms.EditInteractive = _settingCells(editIndex).Values(0)
            spParms.VariableLabels = fit.VariableNames
            spParms.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
            spParms.Overlay = 0
            spParms.PlotSubType = _settingCells(settingIndex).PlotSubType
            spParms.ShowRadiusPct = _settingCells(settingIndex).ShowRadiusPct
            spParms.ShowNoInt = _settingCells(settingIndex).ShowNoInt
            spParms.ShowAlpha = _settingCells(settingIndex).ShowAlpha
            '  ReDim to the number of groups
            spParms.NumGroups = 1
            ReDim spParms.GroupName(spParms.NumGroups)

            spParms.NumRows = fit.FPT.NumObs
            spParms.DontChangeModel = 1

            spParms.Labels.X = fit.FPT.LabTranX
            spParms.Labels.Y = ResourceStrings.GetString(526401) & fit.FPT.LabTranY

            spParms.Labels.XVar = spParms.Labels.X
            spParms.Labels.YVar = spParms.Labels.Y
            spParms.Labels.M = "Model=" & Me._modelName & " and " & fit.FPT.Mdl0

            spParms.Labels.T1 = ""
            spParms.Labels.T2 = ""
            spParms.Labels.G = ""
            spParms.Labels.GV = ""

            spParms.GroupName(1) = ""
            spParms.Labels.T = spParms.Labels.Y & " vs " & spParms.Labels.X
            ' The X data type comes from the X variable's type only when XTransNo is 6; for any
            ' other transform it is 0.
            spParms.Labels.XVarDataType = CType(If(fit.FPT.XTransNo = 6, CInt(ExportHelpers.GetVarType(fit.XVar)), 0), ValueModule.DataKind)
            spParms.Labels.YVarDataType = ValueModule.DataKind.Ascending2


            '  Transfer the data
            Dim count As Integer
            Dim plotData() As PlotArrayType
            ReDim plotData(spParms.NumRows)
            count = 0
            For row = 1 To fit.FPT.NumObs
                If fit.XRaw(row) <> -1.7E+308 _
                   AndAlso fit.ResidRaw(row) <> -1.7E+308 Then
                    count = count + 1
                    With plotData(count)
                        .X = fit.XTran(row)
                        .Y = fit.ResidTran(row)
                        .Group = 1 '  Group column
                        .F = 1 '  Freq column
                        .W = 1 '  Wgt column
                        .Row = row
                        .Text = row.ToString()
                    End With
                End If
            Next row

            spParms.NumRows = count


            spParms.OutMsg = "Resids_XForm vs X_XForm"
            AppHelpers.Tick()

            Call ChartHelpers.ShowScatterPlot(spParms, plotData, fit.FPT.NumPlots, fit.WmfName, _settingCells(settingIndex).Values(0), _panelForm)


            AppHelpers.Tick()

        End If


    End Sub

    ''' <summary>
    ''' Builds a normal probability plot of standardized residuals, gated by setting cell 91. Unlike
    ''' the scaled scatter plot, a row is kept only when its standardized residual could actually be
    ''' computed, so count can be smaller than the number of usable rows. FPT.DataType and
    ''' FPT.InSp.Offset stay changed after the call, while FPT.YVar is swapped to fit.YVar for the
    ''' plot and put back afterwards.
    ''' </summary>
    Private Sub ShowNormalProbabilityPlot(ByVal settingIndex As Integer, ByVal editIndex As Integer, ByRef fit As CurveFit.CFitType)
        Dim row As Integer
        Dim savedYVar As Integer
        Dim resid As Double
        Dim stdResid As Double
        Dim fitX As Double
        Dim predicted As Double
        Dim stdDev As Double


        If _settingCells(91).Values(0) <> 0 Then
            fit.FPT.DataType = 1

            fit.FPT.InSp.Offset = 60
            Dim count As Integer
            Dim values() As Double
            ' values is 1-based like the plot arrays, so index 0 stays unused.
            ReDim values(fit.FPT.NumObs)
            count = 0
            For row = 1 To fit.FPT.NumObs
                If fit.XRaw(row) <> -1.7E+308 AndAlso fit.ResidRaw(row) <> -1.7E+308 Then
                    ' Same standardized-residual computation as the scaled scatter plot, with the
                    ' same constant 50.
                    FitReportWriter.ComputeTransformedFit(fit.XRaw(row), 50, fit, fitX, predicted, stdDev)
                    resid = -1.7E+308
                    stdResid = -1.7E+308
                    If Not (fit.YTran(row) = -1.7E+308) And Not (predicted = -1.7E+308) Then
                        resid = fit.YTran(row) - predicted
                        If Not (resid = -1.7E+308) And stdDev > 0 Then
                            stdResid = resid / stdDev
                            ' count only advances when a finite standardized residual exists, so
                            ' values(1..count) holds no missing markers.
                            count = count + 1
                            values(count) = stdResid
                        End If
                    End If
                End If
            Next row
            ' FPT.YVar is saved here and restored after the plot, so callers see it unchanged
            ' whether or not a plot was shown.
            savedYVar = fit.FPT.YVar
            fit.FPT.YVar = fit.YVar
            ' Only the first count entries are passed to the sort, leaving any later slots out of
            ' the plot.
            RankUtilities.SortValues2(count, values)


            AppHelpers.Tick()

            ' With no usable residuals the dialog is skipped, but the ticks and the YVar restore
            ' still run.
            If count > 0 Then
                With fit
                    Call PlotDialogs.ShowProbabilityPlot(_settingCells(settingIndex), _settingCells(editIndex), .VariableNames, .FPT.NumPlots, .WmfName, count, values, ResourceStrings.GetString(1132953) & .FPT.LabTranY, _panelForm, 1, 0)

                End With
            End If

            AppHelpers.Tick()
            '  Restore
            fit.FPT.YVar = savedYVar


        End If

    End Sub

    ''' <summary>
    ''' Resets the output document and fills the page heading with the column labels of the fit's Y
    ''' and X variables. PageIndex is set to -1 on the shared page layout, and FirstSectionTitle is
    ''' set to 1.
    ''' </summary>
    Private Sub SetPlotTitles(ByRef fit As CurveFit.CFitType)

        '  Set the printing heading.
        ReportPrinter.ResetOutputForm(_document)
        Tolerances.PageLayout.PageIndex = -1
        _document.PageTitle.Title = "Residual Diagnostic Plots"
        _document.PageTitle.Line1a = "Response Y: "
        _document.PageTitle.Line1b = ReportSettings.ColumnLabels(fit.YVar)
        _document.PageTitle.Line2a = "Predictor X: "
        _document.PageTitle.Line2b = ReportSettings.ColumnLabels(fit.XVar)

        _document.FirstSectionTitle = 1

    End Sub

    ''' <summary>
    ''' Fills target as a new fit whose X is copied from source and whose Y is the absolute
    ''' transformed residual of source times ScaleFactor. Target's arrays are sized from its own
    ''' NumObs before NumObs is copied from source, so target must already hold at least source's
    ''' count. status stays 0 on success; 49, 50 or 51 reports a failure, and the first failing
    ''' check wins.
    ''' </summary>
    Private Sub PrepareTransformedData(ByRef source As CurveFit.CFitType, ByRef target As CurveFit.CFitType, ByRef status As Integer)
        '  Initialize the warning flag

        status = 0
        '  Set up columns for powers of X
        If target.FPT.MaxPower > 1 Then
            ' XPwr(power, row) holds XTran raised to each power from 2 up to MaxPower; row 0 and
            ' power 1 are never filled by the loop below.
            ReDim target.XPwr(target.FPT.MaxPower, target.FPT.NumObs)
        Else
            ' Without higher powers a minimal array is still allocated so XPwr is never left
            ' unallocated.
            ReDim target.XPwr(1, 0)
        End If
        ReDim target.ResidTran(target.FPT.NumObs)
        ReDim target.PredVal(target.FPT.NumObs)
        ReDim target.ResidRaw(target.FPT.NumObs)
        ReDim target.XTran(target.FPT.NumObs)
        ReDim target.YTran(target.FPT.NumObs)
        ReDim target.XRaw(target.FPT.NumObs)
        ReDim target.YRaw(target.FPT.NumObs)

        ' Minimums start at the largest value and maximums at the smallest, so the first valid row
        ' replaces both.
        target.FPT.YRawMin = 1.7E+308
        target.FPT.YRawMax = -1.7E+308
        target.FPT.XRawMin = 1.7E+308
        target.FPT.XRawMax = -1.7E+308

        target.FPT.YTranMin = 1.7E+308
        target.FPT.YTranMax = -1.7E+308
        target.FPT.XTranMin = 1.7E+308
        target.FPT.XTranMax = -1.7E+308

        Dim row As Integer
        Dim validCount As Integer
        Dim powerValue As Double
        Dim power As Integer

        '  Initialize the valid count so that an error can be generated if
        '  there are no valid records to work with.
        validCount = 0

        target.FPT.NumObs = source.FPT.NumObs

        For row = 1 To target.FPT.NumObs

            '  Set this observation to missing if the row is not used.
            If ConditionChecker.TryAdvance(row) Then
                target.XRaw(row) = source.XRaw(row)
                target.XTran(row) = source.XTran(row)
                ' Powers are built by repeated multiplication: XTran 3 with MaxPower 3 gives
                ' XPwr(2) = 9 and XPwr(3) = 27. Rows with missing XTran keep XPwr at its default.
                If target.XTran(row) <> -1.7E+308 Then
                    If target.FPT.MaxPower > 1 Then
                        powerValue = target.XTran(row)
                        For power = 2 To target.FPT.MaxPower
                            powerValue = powerValue * target.XTran(row)
                            target.XPwr(power, row) = powerValue
                        Next power
                    End If
                End If
                If source.ResidTran(row) = -1.7E+308 Then
                    target.YRaw(row) = -1.7E+308
                    target.YTran(row) = -1.7E+308
                Else
                    ' Raw and transformed Y get the same value; a source residual of -2 with
                    ' ScaleFactor 1.5 gives 3 on both scales.
                    target.YRaw(row) = Math.Abs(source.ResidTran(row)) * source.ScaleFactor
                    target.YTran(row) = Math.Abs(source.ResidTran(row)) * source.ScaleFactor
                End If
                ' Only rows with both transformed Y and transformed X present are counted and used
                ' for the ranges.
                If target.YTran(row) <> -1.7E+308 Then
                    If target.XTran(row) <> -1.7E+308 Then
                        validCount = validCount + 1
                        '  Calculate the mins and maxes
                        '  Raw
                        If target.YRaw(row) < target.FPT.YRawMin Then target.FPT.YRawMin = target.YRaw(row)
                        If target.YRaw(row) > target.FPT.YRawMax Then target.FPT.YRawMax = target.YRaw(row)
                        If target.XRaw(row) < target.FPT.XRawMin Then target.FPT.XRawMin = target.XRaw(row)
                        If target.XRaw(row) > target.FPT.XRawMax Then target.FPT.XRawMax = target.XRaw(row)

                        '  Tran
                        If target.YTran(row) < target.FPT.YTranMin Then target.FPT.YTranMin = target.YTran(row)
                        If target.YTran(row) > target.FPT.YTranMax Then target.FPT.YTranMax = target.YTran(row)
                        If target.XTran(row) < target.FPT.XTranMin Then target.FPT.XTranMin = target.XTran(row)
                        If target.XTran(row) > target.FPT.XTranMax Then target.FPT.XTranMax = target.XTran(row)
                    End If
                End If
            Else
                target.YRaw(row) = -1.7E+308
                target.YTran(row) = -1.7E+308
                target.XRaw(row) = -1.7E+308
                target.XTran(row) = -1.7E+308
            End If

        Next row

        AppHelpers.Tick()

        ' With exactly one valid row the minimum equals the maximum, so status 49 is returned.
        ' With no valid rows both bounds keep their starting values, which differ, so the checks
        ' fall through to status 51.
        If target.FPT.XTranMax = target.FPT.XTranMin Then
            status = 49
            Exit Sub
        End If

        If target.FPT.YTranMax = target.FPT.YTranMin Then
            status = 50
            Exit Sub
        End If

        '  Make sure at least one observation qualifies.
        If validCount = 0 Then
            status = 51
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Computes the prediction and residuals for the row in fit.Row. ResidTran is YTran minus YYHat
    ''' on the transformed scale; for example YTran 5 and YYHat 4.2 give 0.8. ResidRaw is the
    ''' back-transformed prediction minus the back-transformed observation, so 20 and 22 give -2.
    ''' When XTran is missing the method exits before the StorePred step, so PredVal for that row is
    ''' left untouched.
    ''' </summary>
    Private Sub ComputeResidual(ByRef fit As CurveFit.CFitType)
        '  Routine to calculate predicted values one observation at a time.

        Dim missingFlag As Integer

        '  Check validity of input value
        missingFlag = 0

        ' Only the transformed X is checked here; a missing transformed Y is handled after the
        ' prediction is computed.
        If fit.XTran(fit.Row) = -1.7E+308 Then
            '  At least one missing
            missingFlag = 1
        End If
        If missingFlag = 1 Then
            fit.YYHat = -1.7E+308
            fit.ResidVal = -1.7E+308
            fit.ResidTran(fit.Row) = -1.7E+308
            fit.ResidRaw(fit.Row) = -1.7E+308
            fit.YRaw(fit.Row) = -1.7E+308
            Exit Sub

        End If
        ' Fills fit.YYHat for fit.Row, which the residual steps below read.
        ComputePredictedValue(fit)

        Dim backValue As Double

        '  If observed Y or Yhat is missing for this variable, set residual to
        '  missing. Then calculate raw residual (if possible).
        If fit.YTran(fit.Row) = -1.7E+308 Or fit.YYHat = -1.7E+308 Then
            fit.ResidVal = -1.7E+308
            fit.ResidRaw(fit.Row) = -1.7E+308
            fit.ResidTran(fit.Row) = -1.7E+308
            backValue = -1.7E+308
        Else

            fit.ResidVal = fit.YTran(fit.Row) - fit.YYHat
            fit.ResidTran(fit.Row) = fit.ResidVal

            '  Back transform the yhat
            backValue = CurveFitMath.InverseTransform(fit.FPT.YTransNo, fit.YYHat)

            ' ResidRaw stays missing unless the predicted value can be back-transformed.
            fit.ResidRaw(fit.Row) = -1.7E+308
            If Not (backValue = -1.7E+308) Then
                fit.ResidRaw(fit.Row) = backValue
                '  Back transform the tran Y, situation may occur in repeats where transformed
                '  y is non-missing, but y itself out of range.
                Dim backObserved As Double = CurveFitMath.InverseTransform(fit.FPT.YTransNo, fit.YTran(fit.Row))
                ' Both back transforms must succeed; if only the predicted one does, the raw
                ' residual is reset to missing rather than left as the bare prediction.
                If backObserved <> -1.7E+308 Then
                    fit.ResidRaw(fit.Row) = fit.ResidRaw(fit.Row) - backObserved
                Else
                    fit.ResidRaw(fit.Row) = -1.7E+308
                End If
            End If

        End If


        '  Store the predicted Y
        If fit.StorePred = 1 Then fit.PredVal(fit.Row) = backValue


    End Sub


    ''' <summary>
    ''' Evaluates the fitted model at fit.Row as a ratio: Beta(1) starts the numerator and the
    ''' denominator starts at 1. Each term 2..NumParms selects its basis index through Model1(term -
    ''' 1); indices up to InnNumerLimit add to the numerator and larger ones to the denominator.
    ''' With Beta (1, 2, 0.5) and basis values 3 (numerator) and 4 (denominator), YYHat is (1 + 2*3)
    ''' / (1 + 0.5*4) = 7/3.
    ''' </summary>
    Private Sub ComputePredictedValue(ByRef fit As CurveFit.CFitType)
        Dim term As Integer
        Dim missingFlag As Integer
        Dim denominator As Double

        '  First, calculate constant term
        ' fit.FPT.Beta(1) applies to the numerator bc the first power term on the models screen
        '  has parms(1) as the constant term.
        Dim numerator As Double = fit.FPT.Beta(1)

        '  Now, calculate linear and higher order terms
        denominator = 1
        missingFlag = 0
        ' The loop keeps running after a missing basis; the missing flag is only acted on once all
        ' terms are summed.
        For term = 2 To fit.FPT.NumParms
            Dim modelTerm As Integer
            modelTerm = fit.FPT.Model1(term - 1)
            Dim basis As Double

            basis = BootstrapModule.ComputeBasis(fit.FPT.Inn(modelTerm), fit.XTran(fit.Row), fit.FPT.Add(modelTerm), fit.FPT.Mult(modelTerm))
            If basis = -1.7E+308 Then
                '  A value is missing
                missingFlag = 1
            ElseIf modelTerm <= fit.FPT.InnNumerLimit Then
                '  Numerator term for this equation type.
                numerator = numerator + basis * fit.FPT.Beta(term)

            Else
                '  Denominator terms
                denominator = denominator + basis * fit.FPT.Beta(term)

            End If

        Next term

        If missingFlag = 1 Then
            fit.YYHat = -1.7E+308
        Else
            ' A denominator of exactly zero gives a missing prediction instead of a division by
            ' zero.
            If Math.Abs(denominator) > 0 Then
                fit.YYHat = numerator / denominator
            Else
                fit.YYHat = -1.7E+308
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes per-row outputs when any Store column is requested. Each Store field is used as a
    ''' column index, with 0 meaning not requested. fit.Row1 serves as the loop counter, so
    ''' ComputePredictionBand is called with the fit positioned on each row in turn, and ResidSng,
    ''' YYHat, LCL and UCL are read from the fit after it returns.
    ''' </summary>
    Private Sub StoreResults(ByRef fit As CurveFit.CFitType)
        '  Store UCL and LCL, ResidSng and YYHat if requested.
        '  Only want to calculate and store these values if requested.
        '  Thus, set StoreCheck to True if we need them.
        fit.StoreCheck = 0
        ' StoreCheck is set to 1 only when at least one output column is requested; otherwise it
        ' stays 0 and no rows are processed.
        If fit.StoreResid > 0 Or fit.StoreYhat > 0 Or fit.StoreUCL > 0 Or fit.StoreLCL > 0 Then
            fit.StoreCheck = 1
            '  Loop through the rows to fill ResidSng for each.
            For fit.Row1 = 1 To fit.FPT.NumObs
                ' This call runs for every row before any value is written, so each stored value
                ' reflects the row in fit.Row1.
                FitReportWriter.ComputePredictionBand(fit)

                If fit.StoreResid > 0 Then
                    '  Update the output matrix with ResidSng
                    ExportHelpers.SetCellValue(fit.ResidSng, fit.Row1, fit.StoreResid)
                End If
                If fit.StoreYhat > 0 Then
                    '  Update the output matrix with YYHat
                    ExportHelpers.SetCellValue(fit.YYHat, fit.Row1, fit.StoreYhat)
                End If
                '  Check to see if PI or CI has been requested.

                If fit.StoreLCL > 0 Or fit.StoreUCL > 0 Then
                    '  Store LCL or UCL
                    If fit.StoreLCL > 0 Then
                        ' LCL and UCL are checked separately, so either limit can be stored
                        ' without the other.
                        ExportHelpers.SetCellValue(fit.LCL, fit.Row1, fit.StoreLCL)
                    End If
                    If fit.StoreUCL > 0 Then _
                        ExportHelpers.SetCellValue(fit.UCL, fit.Row1, fit.StoreUCL)
                End If

            Next fit.Row1
        End If

    End Sub

End Class
End Namespace

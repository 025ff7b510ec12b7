' Builds the residual diagnostics for a curve fit: scatter plots of residuals against X on the raw
' scale, on the transformed scale and as studentized values, plus a normal probability plot of the
' studentized residuals. Each plot method fills a SpInParmsType with labels and with settings from
' the Cells entries at settingsIndex and editIndex. It then gathers one point for each observation
' that has both a raw X and a raw residual, and passes the points to the chart helpers. The plots
' read the ResidRaw and ResidTran arrays, which ComputeResidual fills one row at a time using
' ComputeFittedValue. CopyFitData builds a second fit whose Y is the scaled absolute residual of
' the first, and StoreResults writes per-row results back to the sheet; throughout, -1.7E+308
' marks a missing value.
Namespace Charting
Partial Friend NotInheritable Class FitReportWriter

#Region "Private Fields"


#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Draws residuals on the original Y scale against raw X, and returns at once when
    ''' ShowResidPlotRaw is 0. residualType picks the label set: 0 labels by the raw Y name, and 1
    ''' labels by transformedLabel and adds a note that raw data can't be transformed. Any other
    ''' value leaves the Y, T and M labels unset.
    ''' </summary>
    Private Sub PlotRawResiduals(ByVal residualType As Integer, ByVal settingsIndex As Integer, ByVal editIndex As Integer, ByRef fit As CurveFit.CFitType, ByVal transformedLabel As String)
        Dim count As Integer
        Dim plotParms As ChartStructures.SpInParmsType

        If fit.ShowResidPlotRaw = 0 Then Return
        plotParms.EditInteractive = CInt(Cells(editIndex).Values(0))
        plotParms.VariableLabels = fit.VariableNames
        plotParms.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
        plotParms.Overlay = 0
        plotParms.PlotSubType = Cells(settingsIndex).PlotSubType
        plotParms.ShowRadiusPct = Cells(settingsIndex).ShowRadiusPct
        plotParms.ShowNoInt = Cells(settingsIndex).ShowNoInt
        plotParms.ShowAlpha = Cells(settingsIndex).ShowAlpha
        plotParms.NumGroups = 1
        ' GroupName is sized 0..NumGroups so that index 1, the only group, can be blanked below;
        ' index 0 is not used.
        ReDim plotParms.GroupName(plotParms.NumGroups)
        ' NumRows starts at the observation count only to size the points array. After the loop it
        ' is overwritten with the number of filled points.
        plotParms.NumRows = fit.FPT.NumObs
        plotParms.DontChangeModel = 1
        plotParms.Labels.X = fit.FPT.LabX
        Select Case residualType 'Update labels for residual plot based on transform type
            Case 0
                plotParms.Labels.Y = "Residuals of " + fit.FPT.LabY
                plotParms.Labels.T = plotParms.Labels.Y + " versus " + plotParms.Labels.X
                plotParms.Labels.M = "Residual Plot" + _modelLabel + " of " + fit.FPT.Mdl0
                plotParms.Labels.T1 = ""
                plotParms.Labels.T2 = ""
            Case 1
                plotParms.Labels.Y = "Residual of " + transformedLabel
                plotParms.Labels.T = plotParms.Labels.Y + " versus " + plotParms.Labels.X
                plotParms.Labels.M = "Residual Plot of " + fit.FPT.Mdl0
                plotParms.Labels.T1 = ""
                plotParms.Labels.T2 = "(Can't transform raw data)"
        End Select
        plotParms.Labels.XVar = plotParms.Labels.X
        plotParms.Labels.YVar = plotParms.Labels.Y
        plotParms.Labels.G = ""
        plotParms.Labels.GV = ""
        plotParms.GroupName(1) = ""
        plotParms.Labels.XVarDataType = ExportHelpers.GetVarType(fit.XVar)
        plotParms.Labels.YVarDataType = ValueModule.DataKind.Ascending2

        ' Points are filled from index 1, so NumObs+1 entries hold one point for every observation
        ' in the worst case.
        Dim points(plotParms.NumRows) As ChartStructures.PlotArrayType
        count = 0

        For row As Integer = 1 To fit.FPT.NumObs
            ' A row is plotted only when both its raw X and its raw residual are present, so count
            ' can end below NumObs.
            If fit.XRaw(row) <> -1.7E+308 Then
                If fit.ResidRaw(row) <> -1.7E+308 Then
                    count = count + 1
                    points(count).X = fit.XRaw(row)
                    ' ResidRaw is the back-transformed fit minus the back-transformed observation
                    ' (see ComputeResidual). Negating it plots observed minus predicted: a
                    ' prediction of 10 and an observation of 12 give ResidRaw -2 and a plotted Y
                    ' of 2.
                    points(count).Y = -fit.ResidRaw(row) 'To offset the change of scores of predicted minus observed
                    points(count).Group = 1
                    points(count).F = 1.0#
                    points(count).W = 1.0#
                    points(count).Row = row
                    points(count).Text = row.ToString
                End If
            End If
        Next
        plotParms.NumRows = count

        'Review all plots added from setup
        plotParms.OutMsg = "Residual Plot Parameters"
        AppHelpers.Tick()
        ChartHelpers.ShowScatterPlot(plotParms, points, fit.FPT.NumPlots, fit.WmfName, Cells(settingsIndex).Values(0), _panelForm)
        AppHelpers.Tick()
    End Sub

    ''' <summary>
    ''' Plots studentized residuals on the transformed Y scale against raw X, switched by the first
    ''' value of Cells(90) rather than by a flag on the fit. Each residual is recomputed from
    ''' ComputeTransformedFit at the row's raw X instead of being read from ResidTran.
    ''' </summary>
    Private Sub PlotStandardizedResiduals(ByVal settingsIndex As Integer, ByVal editIndex As Integer, ByRef fit As CurveFit.CFitType)
        Dim count As Integer
        Dim plotParms As ChartStructures.SpInParmsType

        If (Cells(90).Values(0) = 0) Then Return
        plotParms.EditInteractive = CInt(Cells(editIndex).Values(0))
        plotParms.VariableLabels = fit.VariableNames
        plotParms.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
        plotParms.Overlay = 0
        plotParms.PlotSubType = Cells(settingsIndex).PlotSubType
        plotParms.ShowRadiusPct = Cells(settingsIndex).ShowRadiusPct
        plotParms.ShowNoInt = Cells(settingsIndex).ShowNoInt
        plotParms.ShowAlpha = Cells(settingsIndex).ShowAlpha
        plotParms.NumGroups = 1
        ReDim plotParms.GroupName(plotParms.NumGroups)
        plotParms.NumRows = fit.FPT.NumObs
        plotParms.DontChangeModel = 1
        plotParms.Labels.X = fit.FPT.LabX
        plotParms.Labels.Y = "Studentized Residuals of " + fit.FPT.LabTranY
        plotParms.Labels.T = plotParms.Labels.Y + " versus " + plotParms.Labels.X
        plotParms.Labels.M = "Residual Plot" + _modelLabel + " of " + fit.FPT.Mdl0
        plotParms.Labels.T1 = ""
        plotParms.Labels.T2 = ""
        plotParms.Labels.XVar = plotParms.Labels.X
        plotParms.Labels.YVar = plotParms.Labels.Y
        plotParms.Labels.G = ""
        plotParms.Labels.GV = ""
        plotParms.GroupName(1) = ""
        plotParms.Labels.XVarDataType = ExportHelpers.GetVarType(fit.XVar)
        plotParms.Labels.YVarDataType = ValueModule.DataKind.Ascending2

        Dim points(plotParms.NumRows) As ChartStructures.PlotArrayType
        count = 0
        Dim row As Integer
        Dim predicted, residual, standardError, xValue As Double

        For row = 1 To fit.FPT.NumObs
            ' Rows are chosen by raw X and raw residual, as in PlotRawResiduals, so both plots
            ' cover the same observations.
            If fit.XRaw(row) <> -1.7E+308 Then
                If fit.ResidRaw(row) <> -1.7E+308 Then
                    'Ok to draw
                    '---------------------------------------
                    'Calculate studentized residuals for plots
                    ComputeTransformedFit(fit.XRaw(row), 50, fit, xValue, predicted, standardError)
                    ' residual and studentized are reset to missing on each row, so a skipped step
                    ' leaves the missing marker rather than the previous row's value.
                    residual = -1.7E+308
                    Dim studentized As Double = -1.7E+308
                    If fit.YTran(row) <> -1.7E+308 And predicted <> -1.7E+308 Then
                        residual = fit.YTran(row) - predicted

                        ' Worked example: YTran 5.2 and predicted 4.8 give residual 0.4, and with
                        ' standardError 0.2 the point's Y is 2.0. A zero or negative standard
                        ' error leaves studentized missing.
                        If residual <> -1.7E+308 And standardError > 0.0# Then
                            studentized = residual / standardError
                        End If
                    End If
                    '---------------------------------------
                    count = count + 1
                    points(count).X = fit.XRaw(row)
                    points(count).Y = studentized
                    points(count).Group = 1
                    points(count).F = 1.0#
                    points(count).W = 1.0#
                    points(count).Row = row
                    points(count).Text = row.ToString()

                End If
            End If
        Next

        plotParms.NumRows = count

        'Review all plots added from setup
        plotParms.OutMsg = "Residual Plot Parameters"
        AppHelpers.Tick()
        ChartHelpers.ShowScatterPlot(plotParms, points, fit.FPT.NumPlots, fit.WmfName, Cells(settingsIndex).Values(0), _panelForm)
        AppHelpers.Tick()
    End Sub

    ''' <summary>
    ''' Plots the stored transformed residuals against transformed X, switched by
    ''' ShowResidPlotTrans. X and Y come from XTran and ResidTran, while the row filter still tests
    ''' XRaw and ResidRaw.
    ''' </summary>
    Private Sub PlotTransformedResiduals(ByVal settingsIndex As Integer, ByVal editIndex As Integer, ByRef fit As CurveFit.CFitType)
        Dim count As Integer
        Dim plotParms As ChartStructures.SpInParmsType

        If fit.ShowResidPlotTrans = 0 Then Return
        plotParms.EditInteractive = CInt(Cells(editIndex).Values(0))
        plotParms.VariableLabels = fit.VariableNames
        plotParms.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
        plotParms.Overlay = 0
        plotParms.PlotSubType = Cells(settingsIndex).PlotSubType
        plotParms.ShowRadiusPct = Cells(settingsIndex).ShowRadiusPct
        plotParms.ShowNoInt = Cells(settingsIndex).ShowNoInt
        plotParms.ShowAlpha = Cells(settingsIndex).ShowAlpha
        plotParms.NumGroups = 1
        ReDim plotParms.GroupName(plotParms.NumGroups)
        plotParms.NumRows = fit.FPT.NumObs
        plotParms.DontChangeModel = 1
        plotParms.Labels.X = fit.FPT.LabTranX
        plotParms.Labels.Y = "Residuals of " + fit.FPT.LabTranY
        plotParms.Labels.XVar = plotParms.Labels.X
        plotParms.Labels.YVar = plotParms.Labels.Y
        plotParms.Labels.M = "Residual Plot" + _modelLabel + " of " + fit.FPT.Mdl0
        plotParms.Labels.T1 = ""
        plotParms.Labels.T2 = ""
        plotParms.Labels.G = ""
        plotParms.Labels.GV = ""
        plotParms.GroupName(1) = ""
        plotParms.Labels.T = plotParms.Labels.Y + " versus " + plotParms.Labels.X
        ' The X data type follows the X variable only when XTransNo is 6; for any other transform
        ' it is 0.
        plotParms.Labels.XVarDataType = CType(If(fit.FPT.XTransNo = 6, CInt(ExportHelpers.GetVarType(fit.XVar)), 0), ValueModule.DataKind)
        plotParms.Labels.YVarDataType = ValueModule.DataKind.Ascending2

        Dim points(plotParms.NumRows) As ChartStructures.PlotArrayType
        count = 0

        For row As Integer = 1 To fit.FPT.NumObs
            If fit.XRaw(row) <> -1.7E+308 Then
                If fit.ResidRaw(row) <> -1.7E+308 Then
                    'Ok to draw
                    '---------------------------------------
                    count = count + 1
                    ' XTran and ResidTran are not checked here, so a kept row whose transformed
                    ' value is missing reaches the plot as the missing marker.
                    points(count).X = fit.XTran(row)
                    points(count).Y = fit.ResidTran(row)
                    points(count).Group = 1
                    points(count).F = 1.0#
                    points(count).W = 1.0#
                    points(count).Row = row
                    points(count).Text = row.ToString
                End If
            End If
        Next
        plotParms.NumRows = count

        'Review all plots added from setup
        plotParms.OutMsg = "Residual Plot Parameters"
        AppHelpers.Tick()
        ChartHelpers.ShowScatterPlot(plotParms, points, fit.FPT.NumPlots, fit.WmfName, Cells(settingsIndex).Values(0), _panelForm)
        AppHelpers.Tick()
    End Sub

    ''' <summary>
    ''' Builds a normal probability plot of studentized residuals, switched by the first value of
    ''' Cells(91). Unlike PlotStandardizedResiduals, only rows whose studentized value was actually
    ''' computed are collected, so scores holds exactly count values from index 1.
    ''' </summary>
    Private Sub PlotNormalScores(ByVal settingsIndex As Integer, ByVal editIndex As Integer, ByRef fit As CurveFit.CFitType)
        Dim count, savedYVar As Integer
        Dim scores() As Double
        Dim row As Integer
        Dim predicted, residual, standardError, xValue As Double

        If (Cells(91).Values(0) = 0) Then Return
        ' DataType and InSp.Offset are written to the fit passed ByRef and are not restored, so
        ' they stay set after this method returns.
        fit.FPT.DataType = 1
        fit.FPT.InSp.Offset = 60
        ReDim scores(fit.FPT.NumObs)
        count = 0

        For row = 1 To fit.FPT.NumObs
            If fit.XRaw(row) <> -1.7E+308 Then
                If fit.ResidRaw(row) <> -1.7E+308 Then
                    'Ok to draw
                    '---------------------------------------
                    'Calculate studentized residuals for plots
                    ComputeTransformedFit(fit.XRaw(row), 50, fit, xValue, predicted, standardError)
                    residual = -1.7E+308
                    Dim studentized As Double = -1.7E+308
                    If (fit.YTran(row) <> -1.7E+308 And predicted <> -1.7E+308) Then
                        residual = fit.YTran(row) - predicted

                        If residual <> -1.7E+308 And standardError > 0.0# Then
                            studentized = residual / standardError
                            ' count rises only here. A row with a missing prediction or
                            ' transformed Y, or with a non-positive standard error, adds nothing.
                            count = count + 1
                            scores(count) = studentized
                        End If
                    End If
                    '---------------------------------------
                End If
            End If
        Next

        ' FPT.YVar is swapped to the fit's own YVar around sorting and plotting, then put back, so
        ' the change does not outlast this call.
        savedYVar = fit.FPT.YVar
        fit.FPT.YVar = fit.YVar
        ' The scores pass through SortValues2 with their count before plotting. With no usable
        ' rows count is 0 and no plot is shown, though the YVar swap still happens and is undone.
        RankUtilities.SortValues2(count, scores)
        AppHelpers.Tick()
        If count > 0 Then
            PlotDialogs.ShowProbabilityPlot(Cells(settingsIndex), Cells(editIndex), fit.VariableNames, fit.FPT.NumPlots, fit.WmfName, count, scores, StringTable2.GetText(1132953) + fit.FPT.LabTranY, _panelForm, 1, 0.0#)
        End If
        AppHelpers.Tick()
        fit.FPT.YVar = savedYVar
    End Sub

    ''' <summary>
    ''' Resets the shared report document and heads it with the fit's Y column label on the first
    ''' title line and its X column label on the second.
    ''' </summary>
    Private Sub SetPlotTitles(ByRef fit As CurveFit.CFitType)
        ReportPrinter.ResetOutputForm(_document)
        ReportSettings.LayoutSettings.PageIndex = -1
        _document.PageTitle.Title = "Data"
        _document.PageTitle.Line1a = " "
        _document.PageTitle.Line1b = ReportSettings.ColumnLabels(fit.YVar)
        _document.PageTitle.Line2a = " "
        _document.PageTitle.Line2b = ReportSettings.ColumnLabels(fit.XVar)
        _document.FirstSectionTitle = 1
    End Sub

    ''' <summary>
    ''' Fills target as a fit whose X comes from source and whose Y, on both scales, is the absolute
    ''' transformed residual of source times source.ScaleFactor. Per-row arrays are reallocated,
    ''' powers of transformed X are cached, and raw and transformed minimum and maximum values are
    ''' tracked over the usable rows. errorCode returns 0 on success, or 49, 50 or 51 from the
    ''' checks at the end.
    ''' </summary>
    Private Sub CopyFitData(ByRef source As CurveFit.CFitType, ByRef target As CurveFit.CFitType, ByRef errorCode As Integer)
        Dim count, row As Integer

        errorCode = 0
        If target.FPT.MaxPower > 1 Then
            ' XPwr holds XTran raised to each power from 2 up to MaxPower for each row. With
            ' MaxPower of 1 or less it is reduced to a placeholder.
            ReDim target.XPwr(target.FPT.MaxPower, target.FPT.NumObs)
        Else
            ReDim target.XPwr(1, 0)
        End If
        ReDim target.ResidTran(target.FPT.NumObs)
        ReDim target.PredVal(target.FPT.NumObs)
        ReDim target.ResidRaw(target.FPT.NumObs)
        ReDim target.XTran(target.FPT.NumObs)
        ReDim target.YTran(target.FPT.NumObs)
        ReDim target.XRaw(target.FPT.NumObs)
        ReDim target.YRaw(target.FPT.NumObs)
        ' Each minimum starts at the largest value and each maximum at the missing marker, so the
        ' first usable row sets both.
        target.FPT.YRawMin = 1.7E+308
        target.FPT.YRawMax = -1.7E+308
        target.FPT.XRawMin = 1.7E+308
        target.FPT.XRawMax = -1.7E+308
        target.FPT.YTranMin = 1.7E+308
        target.FPT.YTranMax = -1.7E+308
        target.FPT.XTranMin = 1.7E+308
        target.FPT.XTranMax = -1.7E+308
        count = 0
        target.FPT.NumObs = source.FPT.NumObs
        For row = 1 To target.FPT.NumObs
            ' Rows that fail ConditionChecker.TryAdvance are marked missing in all four value
            ' arrays in the Else branch.
            If ConditionChecker.TryAdvance(row) Then
                target.XRaw(row) = source.XRaw(row)
                target.XTran(row) = source.XTran(row)
                If target.XTran(row) <> -1.7E+308 Then
                    If target.FPT.MaxPower > 1 Then
                        Dim power As Double
                        power = target.XTran(row)
                        Dim exponent As Integer
                        ' Worked example: XTran 3 with MaxPower 3 stores 9 at exponent 2 and 27 at
                        ' exponent 3.
                        For exponent = 2 To target.FPT.MaxPower
                            power = power * target.XTran(row)
                            target.XPwr(exponent, row) = power
                        Next
                    End If
                End If
                If source.ResidTran(row) = -1.7E+308 Then
                    target.YRaw(row) = -1.7E+308 'No missing value function for double numbers yet
                    target.YTran(row) = -1.7E+308
                Else
                    ' A residual of -0.4 with ScaleFactor 2.5 gives 1.0 on both scales.
                    target.YRaw(row) = Math.Abs(source.ResidTran(row)) * source.ScaleFactor
                    target.YTran(row) = Math.Abs(source.ResidTran(row)) * source.ScaleFactor
                End If
                ' Only rows where both transformed Y and transformed X are present count toward
                ' count and the ranges.
                If target.YTran(row) <> -1.7E+308 Then
                    If target.XTran(row) <> -1.7E+308 Then
                        count = count + 1
                        If target.YRaw(row) < target.FPT.YRawMin Then
                            target.FPT.YRawMin = target.YRaw(row)
                        End If
                        If target.YRaw(row) > target.FPT.YRawMax Then
                            target.FPT.YRawMax = target.YRaw(row)
                        End If
                        If target.XRaw(row) < target.FPT.XRawMin Then
                            target.FPT.XRawMin = target.XRaw(row)
                        End If
                        If target.XRaw(row) > target.FPT.XRawMax Then
                            target.FPT.XRawMax = target.XRaw(row)
                        End If
                        If target.YTran(row) < target.FPT.YTranMin Then
                            target.FPT.YTranMin = target.YTran(row)
                        End If
                        If target.YTran(row) > target.FPT.YTranMax Then
                            target.FPT.YTranMax = target.YTran(row)
                        End If
                        If target.XTran(row) < target.FPT.XTranMin Then
                            target.FPT.XTranMin = target.XTran(row)
                        End If
                        If target.XTran(row) > target.FPT.XTranMax Then
                            target.FPT.XTranMax = target.XTran(row)
                        End If
                    End If
                End If
            Else
                target.YRaw(row) = -1.7E+308
                target.YTran(row) = -1.7E+308
                target.XRaw(row) = -1.7E+308
                target.XTran(row) = -1.7E+308
            End If
        Next
        AppHelpers.Tick()
        'Declare an error if no observations were entered.
        If target.FPT.XTranMax = target.FPT.XTranMin Then
            ' This is reached when every usable row has the same transformed X, which includes the
            ' single-row case. With no usable rows, the extremes keep their opposite starting
            ' values, differ, and fall through to code 51.
            errorCode = 49
            Return
        End If
        If target.FPT.YTranMax = target.FPT.YTranMin Then
            ' Likewise, this is reached when all usable rows share one scaled residual size, for
            ' example when every residual is zero.
            errorCode = 50
            Return
        End If
        If count = 0 Then
            errorCode = 51
            Return
        End If
    End Sub

    ''' <summary>
    ''' Computes the residual of the observation at fit.Row, so Row must be set first. The
    ''' transformed residual is observed minus fitted. The raw residual is the back-transform of the
    ''' fit minus the back-transform of the observation, which has the opposite sign.
    ''' </summary>
    Private Sub ComputeResidual(ByRef fit As CurveFit.CFitType)
        Dim missing As Integer
        Dim rawValue As Double

        missing = 0
        ' A missing transformed X makes every output for the row missing, including YRaw, and the
        ' fit is not evaluated.
        If fit.XTran(fit.Row) = -1.7E+308 Then missing = 1
        If missing = 1 Then
            fit.YYHat = -1.7E+308
            fit.ResidVal = -1.7E+308
            fit.ResidTran(fit.Row) = -1.7E+308
            fit.ResidRaw(fit.Row) = -1.7E+308
            fit.YRaw(fit.Row) = -1.7E+308
            Return
        End If

        'Normal computation
        ComputeFittedValue(fit)
        rawValue = -1.7E+308
        If fit.YTran(fit.Row) = -1.7E+308 Or fit.YYHat = -1.7E+308 Then
            fit.ResidVal = -1.7E+308
            fit.ResidRaw(fit.Row) = -1.7E+308
            fit.ResidTran(fit.Row) = -1.7E+308
        Else
            fit.ResidVal = fit.YTran(fit.Row) - fit.YYHat
            fit.ResidTran(fit.Row) = fit.ResidVal
            ' Worked example: if the back-transform maps the fitted value to 10 and the
            ' observation to 12, ResidRaw is 10 - 12 = -2, while ResidTran keeps observed minus
            ' fitted on the transformed scale.
            rawValue = CurveFitMath.InverseTransform(fit.FPT.YTransNo, fit.YYHat)
            fit.ResidRaw(fit.Row) = -1.7E+308
            If rawValue <> -1.7E+308 Then
                fit.ResidRaw(fit.Row) = rawValue
                Dim backObserved As Double = CurveFitMath.InverseTransform(fit.FPT.YTransNo, fit.YTran(fit.Row))
                If backObserved <> -1.7E+308 Then
                    fit.ResidRaw(fit.Row) = fit.ResidRaw(fit.Row) - backObserved
                Else
                    fit.ResidRaw(fit.Row) = -1.7E+308
                End If
            End If
        End If
        ' PredVal receives the back-transformed fit, or the missing marker when the transformed
        ' residual could not be formed or the back-transform gave missing. It is written even when
        ' only the observation's back-transform was missing.
        If fit.StorePred = 1 Then fit.PredVal(fit.Row) = rawValue
    End Sub

    ''' <summary>
    ''' Evaluates the model at fit.Row's transformed X as a ratio. Terms up to InnNumerLimit add to
    ''' a numerator that starts at Beta(1), and later terms add to a denominator that starts at 1.
    ''' The method is Shared, so code outside an instance can evaluate a fit.
    ''' </summary>
    Friend Shared Sub ComputeFittedValue(ByRef fit As CurveFit.CFitType)
        Dim missing As Integer
        Dim numerator As Double
        Dim denominator As Double
        Dim term As Integer
        Dim termIndex As Integer
        Dim basis As Double
        Dim parm As Integer

        'Compute predicted value on the transformed Y.
        numerator = fit.FPT.Beta(1)
        denominator = 1.0#
        missing = 0
        For parm = 2 To fit.FPT.NumParms
            termIndex = parm - 1
            ' Model1 maps the parameter's position to a term number, which selects Inn, Add and
            ' Mult and decides numerator or denominator.
            term = fit.FPT.Model1(termIndex)
            basis = BootstrapModule.ComputeBasis(fit.FPT.Inn(term), fit.XTran(fit.Row), fit.FPT.Add(term), fit.FPT.Mult(term))
            ' One missing basis makes the whole prediction missing, though the loop still runs
            ' over the remaining parameters.
            If basis = -1.7E+308 Then
                missing = 1
            Else
                If term <= fit.FPT.InnNumerLimit Then
                    numerator = numerator + basis * fit.FPT.Beta(parm)
                Else
                    denominator = denominator + basis * fit.FPT.Beta(parm)
                End If
            End If
        Next

        If missing = 1 Then
            fit.YYHat = -1.7E+308
        Else
            ' Worked example: Beta(1)=2, a numerator term with basis 4 and Beta 3, and a
            ' denominator term with basis 2 and Beta 0.5 give (2+12)/(1+1)=7. A zero denominator
            ' yields the missing marker instead of a division.
            If Math.Abs(denominator) > 0.0# Then
                fit.YYHat = numerator / denominator
            Else
                fit.YYHat = -1.7E+308
            End If
        End If
    End Sub

''' <summary>
''' Writes residuals, fitted values and lower and upper limits for each observation to the sheet
''' columns given by StoreResid, StoreYhat, StoreLCL and StoreUCL; a value above 0 enables that
''' output. StoreCheck records whether any output was requested.
''' </summary>
Private Sub StoreResults(ByRef fit As CurveFit.CFitType)
        fit.StoreCheck = 0
        If fit.StoreResid > 0 Or fit.StoreYhat > 0 Or fit.StoreUCL > 0 Or fit.StoreLCL > 0 Then
            fit.StoreCheck = 1
            ' fit.Row1 is itself the loop counter, so ComputePredictionBand sees the current row
            ' through the fit. Each stored value is then read from the fit's fields after that
            ' call for the same row.
            For fit.Row1 = 1 To fit.FPT.NumObs
                ComputePredictionBand(fit)
                If fit.StoreResid > 0 Then
                    ExportHelpers.SetCellValue(fit.ResidSng, fit.Row1, fit.StoreResid)
                End If
                If fit.StoreYhat > 0 Then ExportHelpers.SetCellValue(fit.YYHat, fit.Row1, fit.StoreYhat)
                If fit.StoreLCL > 0 Or fit.StoreUCL > 0 Then
                    If fit.StoreLCL > 0 Then ExportHelpers.SetCellValue(fit.LCL, fit.Row1, fit.StoreLCL)
                    If fit.StoreUCL > 0 Then ExportHelpers.SetCellValue(fit.UCL, fit.Row1, fit.StoreUCL)
                End If
            Next
        End If
    End Sub

#End Region

End Class
End Namespace

Imports System.Math
Namespace Charting
NotInheritable Partial Friend Class FitReportWriter
    Private _panelForm As BRAVATRO.PanelFrm
    Private _document As PlotData.HeType
    Private Cells() As PlotData.VariableInfo
	Private _rowValues() As Object
	Private _errorMessages() As String
	Private _headerWritten As Integer
	Private _modelLabel As String
	Private _fitTitle As String

    Private Sub LoadFitTransforms(ByRef d As CurveFit.CFitType)
        Dim AVal As Object() = New Object(ReportSettings.SortColumnIndex) {}
        Dim Err As Integer
        Call CurveFitMath.PrepareFitData(d.FPT, d.Vt, AVal, d.ResidTran, d.PredVal, d.XPwr, d.ResidRaw, d.XTran, d.YTran, d.XRaw, d.YRaw, Err)
        ' An empty time entry gets the default text before parsing, and the parsed string is
        ' written back to the cell.
        If Len(Trim(Cells(67).Values(0))) = 0 Then
            Cells(67).Values(0) = StringTable2.GetText(591404)
        End If
        Dim TempStr1 As String = Cells(67).Values(0)
        Call ParserHelpers.ParseStepScale(TempStr1, d.FPT.XTranMax, d.NumTimes, d.Time)
        Cells(67).Values(0) = TempStr1
        ' Err indexes the message table and is reported only after the times have been parsed.
        If Err > 0 Then
            d.FormError = _errorMessages(Err)
        End If
    End Sub
    Private Sub InitializeFit(ByRef d As CurveFit.CFitType)
        Call ReadFormatsAndPercentiles(d)
        d.FPT.YVar = d.YVar
        d.FPT.LabY = ExportHelpers.BuildLabel(d.VariableNames, 0, 0, d.YVar)
        ' The cell holds a zero-based list index while transform numbers start at 1, so index 0
        ' gives transform 1.
        d.FPT.YTransNo = CInt(Cells(2).Values(0) + 1)
        d.FPT.LabTranY = FormatHelpers.ReplaceAllOccurrences(0, d.FuncSym(d.FPT.YTransNo), StringTable2.GetText(3920), d.FPT.LabY)
        d.FPT.XVar = d.XVar
        d.FPT.LabX = ExportHelpers.BuildLabel(d.VariableNames, 0, 0, d.XVar)
        d.FPT.XTransNo = 6
        d.FPT.LabTranX = d.FPT.LabX
        Select Case d.FPT.ModelClass
            Case 0
                d.FPT.InnLimit = 2
                d.FPT.InnNumerLimit = 2
                ' These arrays are used from index 1 to InnLimit; element 0 is left unused.
                ReDim d.FPT.Add(d.FPT.InnLimit)
                ReDim d.FPT.Inn(d.FPT.InnLimit)
                ReDim d.FPT.Mult(d.FPT.InnLimit)
                Dim i As Integer = 1
                Select Case d.iP1
                    Case 1
                        d.FPT.Inn(i) = 6
                    Case 2
                        d.FPT.Inn(i) = 5
                    Case 3
                        d.FPT.Inn(i) = 4
                    Case 4
                        d.FPT.Inn(i) = 3
                    Case 5
                        d.FPT.Inn(i) = 2
                    Case 6
                        d.FPT.Inn(i) = 7
                    Case 7
                        d.FPT.Inn(i) = 1
                    Case 8
                        d.FPT.Inn(i) = 8
                End Select
                ' A second inner term is set only when iP2 is above zero, and choosing the same
                ' option as iP1 maps to a different code set than a distinct choice.
                If d.iP2 > 0 Then
                    If d.iP2 = d.iP1 Then
                        i = 2
                        Select Case d.iP2
                            Case 1
                                d.FPT.Inn(i) = 24
                            Case 2
                                d.FPT.Inn(i) = 23
                            Case 3
                                d.FPT.Inn(i) = 22
                            Case 4
                                d.FPT.Inn(i) = 21
                            Case 5
                                d.FPT.Inn(i) = 20
                            Case 6
                                d.FPT.Inn(i) = 25
                            Case 7
                                d.FPT.Inn(i) = 19
                            Case 8
                                d.FPT.Inn(i) = 26
                        End Select
                    Else
                        i = 2
                        Select Case d.iP2
                            Case 1
                                d.FPT.Inn(i) = 6
                            Case 2
                                d.FPT.Inn(i) = 5
                            Case 3
                                d.FPT.Inn(i) = 4
                            Case 4
                                d.FPT.Inn(i) = 3
                            Case 5
                                d.FPT.Inn(i) = 2
                            Case 6
                                d.FPT.Inn(i) = 7
                            Case 7
                                d.FPT.Inn(i) = 1
                            Case 8
                                d.FPT.Inn(i) = 8
                        End Select
                    End If
                End If
            Case 1

            Case 2

        End Select

        For i As Integer = 1 To d.FPT.InnLimit
            d.FPT.Add(i) = 0
            d.FPT.Mult(i) = 1
        Next i
        d.FPT.Azero = MathHelper.ReadDouble(Cells(51).Values(0))
        If IsNumeric(Cells(71).Values(0)) Then
            d.ScaleFactor = MathHelper.ReadDouble(Cells(71).Values(0))
        Else
            ' When the cell is not numeric the default is the square root of pi/2 (Acos(-1) is
            ' pi), about 1.2533.
            d.ScaleFactor = Sqrt((Acos(-1)) * 0.5)
        End If
        d.Lambda = MathHelper.ReadDouble(Cells(46).Values(0))
        d.LambdaIncrease = MathHelper.ReadDouble(Cells(47).Values(0))
        d.LambdaDecrease = MathHelper.ReadDouble(Cells(48).Values(0))
        d.NashPhi = MathHelper.ReadDouble(Cells(49).Values(0))
        ' Each range check exits at once, so only the first failing setting is reported and
        ' everything read after it keeps its earlier value.
        If d.Lambda < 1.0E-09 Or d.Lambda > 1000 Then
            d.FormError = ReportSettings.Messages(578)
            Exit Sub
        End If
        If d.LambdaDecrease < 1.0E-09 Or d.LambdaDecrease > 1000 Then
            d.FormError = ReportSettings.Messages(579)
            Exit Sub
        End If
        If d.LambdaIncrease < 1.0E-09 Or d.LambdaIncrease > 1000 Then
            d.FormError = ReportSettings.Messages(580)
            Exit Sub
        End If
        If d.NashPhi < 0 Or d.NashPhi > 100 Then
            d.FormError = ReportSettings.Messages(581)
            Exit Sub
        End If
        d.MaxIters = CInt(MathHelper.ReadDouble(Cells(50).Values(0)))
        d.ShowPercentiles = CInt(Cells(65).Values(0))
        d.ShowNormalityTest = CInt(Cells(64).Values(0))
        d.ShowIters = CInt(Cells(56).Values(0))
        d.ShowRS = CInt(Cells(55).Values(0))
        d.ShowSearch = CInt(Cells(167).Values(0))
        d.ShowEstimation = CInt(Cells(53).Values(0))
        d.ShowHighPrecision = CInt(Cells(62).Values(0))
        d.ShowAOV = CInt(Cells(61).Values(0))
        d.ShowCorrs = CInt(Cells(57).Values(0))
        d.ShowResid = CInt(Cells(58).Values(0))
        d.FPT.Alpha = MathHelper.ReadDouble(Cells(54).Values(0))
        ' The cell holds a confidence level in percent and Alpha becomes the tail probability, so
        ' 95 gives 0.05.
        d.FPT.Alpha = (100 - d.FPT.Alpha) / 100
        d.StoreYhat = ParserHelpers.ParseVariable(0, Cells(83).Values(0))
        d.StoreResid = ParserHelpers.ParseVariable(0, Cells(84).Values(0))
        d.StoreLCL = ParserHelpers.ParseVariable(0, Cells(85).Values(0))
        d.StoreUCL = ParserHelpers.ParseVariable(0, Cells(86).Values(0))
        ' Sum of the four store flags; with 0/1 flags it is zero only when nothing is to be
        ' stored.
        d.StoreFlag = d.StoreYhat + d.StoreResid + d.StoreLCL + d.StoreUCL
        d.ShowProbPlotRaw = CInt(Cells(89).Values(0))
        d.ShowProbPlotTrans = CInt(Cells(90).Values(0))
        d.ShowFuncPlotRaw = CInt(Cells(59).Values(0))
        d.ShowFuncPlotTrans = CInt(Cells(60).Values(0))
        d.ShowResidPlotRaw = CInt(Cells(87).Values(0))
        d.ShowResidPlotTrans = CInt(Cells(88).Values(0))
        d.FPT.NumFpts = CInt(MathHelper.ReadDouble(Cells(55).Values(0)))
        ' Transform 6 is the one X always gets, with its transformed label equal to the raw one;
        ' when Y uses it too, the transformed-scale plots are switched off.
        If d.FPT.YTransNo = 6 Then
            d.ShowProbPlotTrans = 0
            d.ShowResidPlotTrans = 0
            d.ShowFuncPlotTrans = 0
        End If
        d.FPT.NumParms = 0
        ReDim d.FPT.Beta(d.MaxBetas)
        ReDim d.FBeta(d.MaxBetas)
        ReDim d.FPT.FixedBound(d.MaxBetas)
        'Read Variable Table
        d.NumVars = 2
        ReDim d.Vt(d.NumVars)
        d.Vt(1).VarNo = d.XVar
        d.Vt(2).VarNo = d.YVar
        'Calculate Number of Observations
        Dim VarNo As Integer = ExportHelpers.GetLastDataRow()
        ' The count is the last filled row of either variable, so rows where only one of them has
        ' data are still counted.
        Dim Nobs As Integer = ExportHelpers.FindLastFilledRow(d.YVar, VarNo)
        For Cnt As Integer = 1 To d.NumVars
            Dim OneCount As Integer = ExportHelpers.FindLastFilledRow(d.Vt(Cnt).VarNo, VarNo)
            If OneCount > Nobs Then Nobs = OneCount
        Next Cnt
        d.FPT.LabX = ReportSettings.ColumnLabels(d.XVar)
        d.FPT.NumObs = Nobs

        ' At least two observations are needed; exiting here leaves the iteration table
        ' unallocated.
        If d.FPT.NumObs < 2 Then
            d.FormError = StringTable2.GetText(824025)
            Exit Sub
        End If

        ' The iteration table holds at most 50 lines, indexed from 1.
        d.MaxIterLines = 50
        ReDim d.Iter(d.MaxIterLines)
        d.NumIterLines = 0
        d.Iteration = 0
    End Sub


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        Cells = Records
        _panelForm = Frm
        ' The fit record carries the settings read from the cells through the fit to the report.
        Dim fit As CurveFit.CFitType
        Dim residualFit As CurveFit.CFitType
        Dim errorCode As Integer
        InitLabels()
        ' The function symbols and the parameter arrays (MaxBetas) come first: the settings
        ' read below use them, and a custom model (class 0) relies on the slots sized here.
        InitializeFitArrays(fit)
        LoadSettings(fit)
        ' A setting that failed its range check ends the run with its message (FormError) in the notes.
        If fit.FormError <> "" Then RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, fit.FormError) : Exit Sub
        LoadFitTransforms(fit)
        If fit.FormError <> "" Then RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, fit.FormError) : Exit Sub
        BuildModelStrings(fit)
        ' The linear sweep gives the starting estimates that the bounds and the search refine.
        RunSweep(fit)
        If fit.FormError <> "" Then RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, fit.FormError) : Exit Sub
        BuildModelString(fit)
        ApplyBounds(fit)
        RunMarquardtIterations(fit)
        ' The search ends without its statistics: the standard errors, the parameter correlations and
        ' the inverse the prediction limits use come from the last cross-product matrix (Jacobian).
        CurveFitMath.ComputeStatisticsArrays(fit.FPT, fit.Corr, fit.FPT.CorrInv, fit.Jacobian, fit.StdErr, fit.FPT.FixedBound, fit.SSCP, fit.T0)
        SetPlotTitles(fit)
        StoreResults(fit)
        ' The analysis of variance and the parameter correlations, as the sibling fit's entry
        ' (FitReportWriter2) reports them.
        WriteAnovaTable(fit)
        WriteCorrelationTable(fit)
        ' The residual reports use the fit of the absolute transformed residuals, when it can be made.
        ' It starts as a copy of the fit: CopyFitData sizes its arrays from the copy's NumObs.
        residualFit = CType(fit.Clone, CurveFit.CFitType)
        CopyFitData(fit, residualFit, errorCode)
        If errorCode = 0 Then
            WriteNormalityTest(fit, residualFit)
            WriteResidualReport(fit, residualFit)
            ' The fit of the residuals' spread: the same model under the second name set (Id 1), its sweep,
            ' bounds and search as the fit's. Its parameters (with the fit's Z, Zlo and Zup, copied with it)
            ' become FPTs, from which the function plots (records 59, 60: settings 124/125, 68/69) draw
            ' their prediction limits.
            residualFit.Id = 1
            BuildModelStrings(residualFit)
            RunSweep(residualFit)
            ApplyBounds(residualFit)
            RunMarquardtIterations(residualFit)
            fit.FPTs = residualFit.FPT
            PrepareRawPlot(0, 124, 125, fit, fit.FPT.LabTranY)
            PrepareTransformedPlot(68, 69, fit)
        End If
        ' The residual plots whose switches are on (records 87, 88 and 90, 91), each from its settings
        ' record and the edit switch after it.
        PlotRawResiduals(0, 128, 129, fit, fit.FPT.LabTranY)
        PlotStandardizedResiduals(76, 77, fit)
        PlotTransformedResiduals(72, 73, fit)
        PlotNormalScores(94, 95, fit)
    End Sub
End Class
End Namespace

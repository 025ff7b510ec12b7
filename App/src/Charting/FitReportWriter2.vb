Namespace Charting
Partial Friend NotInheritable Class FitReportWriter2
#Region "COMMON"
  Private _panelForm As BRAVATRO.PanelFrm
  Private _document As PlotData.HeType
  Private _settingCells() As PlotData.VariableInfo
  Private _rowValues() As Object
  Private _errorMessages() As String
  Private _headerPending As Integer
  Private _modelName As String
  Private _title As String

#End Region
  Private Sub ReadInputs(ByRef d As CurveFit.CFitType)
    'This module sets up the options for regression
    Dim i As Integer
    Dim CY(ReportSettings.SortColumnIndex) As Object

    CurveFitMath.PrepareFitData(d.FPT, d.Vt, CY, d.ResidTran, d.PredVal, d.XPwr, d.ResidRaw, d.XTran, d.YTran, d.XRaw, d.YRaw, i)

    ' A blank limit cell gets the default text so ParseStepScale never parses an empty string.
    If Len(Trim(CStr(_settingCells(67).Values(0)))) = 0 Then _settingCells(67).Values(0) = StringTable2.GetText(591404)
    With _settingCells(67)
      Call ParserHelpers.ParseStepScale(.Values(0), d.FPT.XTranMax, d.NumTimes, d.Time)
      ' ParseStepScale has already run when a nonzero i from PrepareFitData selects the error message.
      If i > 0 Then
        d.FormError = _errorMessages(i)
        Exit Sub
      End If
    End With
  End Sub

  Private Sub PrepareFitSettings(ByRef d As CurveFit.CFitType)
    Call LoadDisplayOptions(d)
    d.FPT.YVar = d.YVar
    d.FPT.LabY = ExportHelpers.BuildLabel(d.VariableNames, 0, 0, d.YVar)
    ' The setting is zero-based and transform numbers start at 1, so setting 5 gives transform 6.
    d.FPT.YTransNo = CInt(_settingCells(2).Values(0) + 1)
    d.FPT.LabTranY = FormatHelpers.ReplaceAllOccurrences(0, d.FuncSym(d.FPT.YTransNo), StringTable2.GetText(3920), d.FPT.LabY)

    d.FPT.XVar = d.XVar
    d.FPT.LabX = ExportHelpers.BuildLabel(d.VariableNames, 0, 0, d.XVar)
    d.FPT.XTransNo = 6
    d.FPT.LabTranX = d.FPT.LabX

    'Nonlinear Regression
    Select Case d.FPT.ModelClass
      Case 0 'NonLinear
        d.FPT.InnLimit = 2
        d.FPT.InnNumerLimit = 2
        ReDim d.FPT.Add(0 To d.FPT.InnLimit)
        ReDim d.FPT.Inn(0 To d.FPT.InnLimit)
        ReDim d.FPT.Mult(0 To d.FPT.InnLimit)
        Dim j As Integer
        j = 1
        Select Case d.iP1
          Case 1
            d.FPT.Inn(j) = 6
          Case 2
            d.FPT.Inn(j) = 5
          Case 3
            d.FPT.Inn(j) = 4
          Case 4
            d.FPT.Inn(j) = 3
          Case 5
            d.FPT.Inn(j) = 2
          Case 6
            d.FPT.Inn(j) = 7
          Case 7
            d.FPT.Inn(j) = 1
          Case 8
            d.FPT.Inn(j) = 8
        End Select

        If d.iP2 > 0 Then
          ' Choosing the same term twice maps to codes 19 to 26 instead of repeating codes 1 to 8;
          ' iP2 = 0 leaves Inn(2) at 0.
          If d.iP2 = d.iP1 Then
            j = 2
            Select Case d.iP2
              Case 1
                d.FPT.Inn(j) = 24
              Case 2
                d.FPT.Inn(j) = 23
              Case 3
                d.FPT.Inn(j) = 22
              Case 4
                d.FPT.Inn(j) = 21
              Case 5
                d.FPT.Inn(j) = 20
              Case 6
                d.FPT.Inn(j) = 25
              Case 7
                d.FPT.Inn(j) = 19
              Case 8
                d.FPT.Inn(j) = 26
            End Select
          Else
            j = 2
            Select Case d.iP2
              Case 1
                d.FPT.Inn(j) = 6
              Case 2
                d.FPT.Inn(j) = 5
              Case 3
                d.FPT.Inn(j) = 4
              Case 4
                d.FPT.Inn(j) = 3
              Case 5
                d.FPT.Inn(j) = 2
              Case 6
                d.FPT.Inn(j) = 7
              Case 7
                d.FPT.Inn(j) = 1
              Case 8
                d.FPT.Inn(j) = 8
            End Select
          End If
        End If

      Case 1 'Robust

      Case 2 'Average

    End Select
    Dim i As Integer
    ' Classes 1 and 2 do not set InnLimit or resize these arrays, so they keep what d.FPT already
    ' held.
    For i = 1 To d.FPT.InnLimit
      d.FPT.Add(i) = 0
      d.FPT.Mult(i) = 1
    Next i

    'Initial Array
    d.FPT.Azero = MathHelper.ReadDouble(_settingCells(51).Values(0))
    If IsNumeric(_settingCells(71).Values(0)) Then
      d.ScaleFactor = MathHelper.ReadDouble(_settingCells(71).Values(0))
    Else
      ' When the cell is not numeric, the scale factor defaults to the square root of pi/2, about
      ' 1.2533.
      d.ScaleFactor = Math.Sqrt(1.570796326794895)
    End If
    'Nonlinear parameters
    d.Lambda = MathHelper.ReadDouble(_settingCells(46).Values(0))
    d.LambdaIncrease = MathHelper.ReadDouble(_settingCells(47).Values(0))
    d.LambdaDecrease = MathHelper.ReadDouble(_settingCells(48).Values(0))
    d.NashPhi = MathHelper.ReadDouble(_settingCells(49).Values(0))
    ' Each check stops at the first bad value, so MaxIters and the output options stay unread.
    If d.Lambda < 0.000000001 Or d.Lambda > 1000.0# Then
      d.FormError = ReportSettings.Messages(578)
      Exit Sub
    End If
    If d.LambdaDecrease < 0.000000001 Or d.LambdaDecrease > 1000.0# Then
      d.FormError = ReportSettings.Messages(579)
      Exit Sub
    End If
    If d.LambdaIncrease < 0.000000001 Or d.LambdaIncrease > 1000.0# Then
      d.FormError = ReportSettings.Messages(580)
      Exit Sub
    End If
    If d.NashPhi < 0# Or d.NashPhi > 100.0# Then
      d.FormError = ReportSettings.Messages(581)
      Exit Sub
    End If
    d.MaxIters = CInt(MathHelper.ReadDouble(_settingCells(50).Values(0)))

    'Output options
    d.ShowPercentiles = _settingCells(65).Values(0)
    d.ShowNormalityTest = _settingCells(64).Values(0)
    d.ShowIters = _settingCells(56).Values(0)
    d.ShowRS = _settingCells(55).Values(0)
    d.ShowSearch = _settingCells(167).Values(0)
    d.ShowEstimation = _settingCells(53).Values(0)
    d.ShowHighPrecision = _settingCells(62).Values(0)
    d.ShowAOV = _settingCells(61).Values(0)
    d.ShowCorrs = _settingCells(57).Values(0)
    d.ShowResid = _settingCells(58).Values(0)
    d.FPT.Alpha = MathHelper.ReadDouble(_settingCells(54).Values(0))
    ' The cell holds a confidence percent, stored as its tail fraction: 95 gives (100 - 95) / 100
    ' = 0.05.
    d.FPT.Alpha = (100.0# - d.FPT.Alpha) / 100.0#
    'Miscellaneous storage
    d.StoreYhat = ParserHelpers.ParseVariable(0, _settingCells(83).Values(0))
    d.StoreResid = ParserHelpers.ParseVariable(0, _settingCells(84).Values(0))
    d.StoreLCL = ParserHelpers.ParseVariable(0, _settingCells(85).Values(0))
    d.StoreUCL = ParserHelpers.ParseVariable(0, _settingCells(86).Values(0))
    d.StoreFlag = d.StoreYhat + d.StoreResid + d.StoreLCL + d.StoreUCL

    d.ShowProbPlotRaw = _settingCells(89).Values(0)
    d.ShowProbPlotTrans = _settingCells(90).Values(0)
    d.ShowFuncPlotRaw = _settingCells(59).Values(0)
    d.ShowFuncPlotTrans = _settingCells(60).Values(0)
    d.ShowResidPlotRaw = _settingCells(87).Values(0)
    d.ShowResidPlotTrans = _settingCells(88).Values(0)
    d.FPT.NumFpts = CInt(MathHelper.ReadDouble(_settingCells(55).Values(0)))
    ' Transform 6 is the one X always gets, with its label left as is; when Y uses it too, the
    ' transformed plots are switched off.
    If d.FPT.YTransNo = 6 Then
      d.ShowProbPlotTrans = 0
      d.ShowResidPlotTrans = 0
      d.ShowFuncPlotTrans = 0
    End If

    d.FPT.NumParms = 0
    ReDim d.FPT.Beta(0 To d.MaxBetas)
    ReDim d.FBeta(0 To d.MaxBetas)
    ReDim d.FPT.FixedBound(0 To d.MaxBetas)

    d.NumVars = 2
    ' Index 0 is unused; 1 holds X and 2 holds Y.
    ReDim d.Vt(0 To d.NumVars)
    d.Vt(1).VarNo = d.XVar
    d.Vt(2).VarNo = d.YVar
    Dim MaxR As Integer
    MaxR = ExportHelpers.GetLastDataRow()
    Dim x As Integer
    ' NumObs is the last filled row over X and Y, not a count of complete pairs: X to row 40 and Y
    ' to 37 gives 40.
    x = ExportHelpers.FindLastFilledRow(d.YVar, MaxR)
    Dim i1 As Integer
    For i1 = 1 To d.NumVars
      Dim Y As Integer
      Y = ExportHelpers.FindLastFilledRow(d.Vt(i1).VarNo, MaxR)
      If Y > x Then x = Y
    Next i1
    ' This overwrites the label built above with the column label, but LabTranX keeps the built
    ' one.
    d.FPT.LabX = ReportSettings.ColumnLabels(d.XVar)
    d.FPT.NumObs = x
    If d.FPT.NumObs < 2 Then
      d.FormError = StringTable2.GetText(824025)
      Exit Sub

    End If

    'Allocate memory for the Iterations table
    d.MaxIterLines = 50
    ReDim d.Iter(0 To d.MaxIterLines)
    d.NumIterLines = 0
    d.Iteration = 0
  End Sub


  ''' <summary>
  ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
  ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
  ''' their order (reading and set-up first).
  ''' </summary>
  Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
      _settingCells = Records
      _panelForm = Frm
      ' The fit record carries the settings read from the cells through the fit to the report.
      Dim fit As CurveFit.CFitType
      InitializeLabels()
      ' The function symbols and the parameter arrays (MaxBetas) come first: the settings read
      ' below use them, and a custom model (class 0) relies on the slots sized here.
      InitializeFitArrays(fit)
      LoadFitSettings(fit)
      ' A setting that failed its check ends the run with its message (FormError) in the notes.
      If fit.FormError <> "" Then RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, fit.FormError) : Exit Sub
      ' The data are read for the variables and rows the settings name.
      ReadInputs(fit)
      If fit.FormError <> "" Then RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, fit.FormError) : Exit Sub
      BuildModelStrings(fit)
      ' The linear regression gives the starting estimates that the bounds and the search refine.
      ComputeRegression(fit)
      If fit.FormError <> "" Then RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, fit.FormError) : Exit Sub
      BuildModelString(fit)
      ApplyParameterBounds(fit)
      RunMarquardtFit(fit)
      ' The search ends without its statistics: the standard errors, the parameter correlations and
      ' the inverse the prediction limits use come from the last cross-product matrix (Jacobian).
      CurveFitMath.ComputeStatisticsArrays(fit.FPT, fit.Corr, fit.FPT.CorrInv, fit.Jacobian, fit.StdErr, fit.FPT.FixedBound, fit.SSCP, fit.T0)
      SetPlotTitles(fit)
      StoreResults(fit)
      WriteAnovaTable(fit)
      WriteCorrelationTable(fit)
      ' The fit of the residuals' spread, when it can be made: a copy of the fit whose Y is the absolute
      ' transformed residual (PrepareTransformedData sizes its arrays from the copy's NumObs), the same
      ' model under the second name set (Id 1), its regression, bounds and search as the fit's. Its
      ' parameters (with the fit's Z, Zlo and Zup, copied with it) become FPTs, from which the function
      ' plots (records 59, 60: settings 124/125, 68/69) draw their prediction limits.
      Dim residualFit As CurveFit.CFitType = CType(fit.Clone, CurveFit.CFitType), status As Integer
      PrepareTransformedData(fit, residualFit, status)
      If status = 0 Then
        residualFit.Id = 1
        BuildModelStrings(residualFit)
        ComputeRegression(residualFit)
        ApplyParameterBounds(residualFit)
        RunMarquardtFit(residualFit)
        fit.FPTs = residualFit.FPT
        SetRawPlotLabels(0, 124, 125, fit, fit.FPT.LabTranY)
        SetTransPlotLabels(68, 69, fit)
      End If
      ' The residual plots whose switches are on (records 87, 88 and 90, 91), each from its settings
      ' record and the edit switch after it.
      ShowResidualPlotRaw(0, 128, 129, fit, fit.FPT.LabTranY)
      ShowResidualPlotScaled(76, 77, fit)
      ShowResidualPlotTransformed(72, 73, fit)
      ShowNormalProbabilityPlot(94, 95, fit)
  End Sub
End Class
End Namespace

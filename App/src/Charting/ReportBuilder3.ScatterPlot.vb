' Builds chart, cell and title output from canonical score results held in shared class state.
' BuildScatterPlot and FillGroupCells both call ComputeCanonicalScores first when CompletedFlag is
' 0, and stop if that leaves ErrorMessage non-empty. Rows of ResultMatrix are models, and only
' those with ModelFlags equal to 1 contribute. The first HalfColumnCount columns hold one score
' set and the next HalfColumnCount columns the other. BuildFactorLabels writes the page title
' lines for the factor blocks. ComputeRaoFTest turns _wilksLambda into an F statistic, its degrees
' of freedom and an upper-tail probability.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Friend NotInheritable Class ReportBuilder3

	Private Sub BuildScatterPlot()

		If CompletedFlag = 0 Then
			ComputeCanonicalScores()
			If Len(ErrorMessage) > 0 Then
				Exit Sub
			End If
		End If
		If ValidModelCount < 1 Then Exit Sub
		' _mode 0 and 1 pass through unchanged; any other mode maps to size flag 9.
		Select Case _mode
			Case 0
				Header.PictureSizeFlag = 0
			Case 1
				Header.PictureSizeFlag = 1
			Case Else
				Header.PictureSizeFlag = 9
		End Select

		Dim SP As ChartStructures.SpInParmsType
		SP.FormType = BRAVATRO.Enums._FormType.ScatPlotFrm1
		SP.VariableLabels = FactorSeed

		'Set up SPin fields:
		SP.EditInteractive = CInt(_plotSeriesArray(_editItem).Settings(0))
		SP.Overlay = 0
		SP.NumGroups = 1
		' The array is 1-based, so ReDim to NumGroups (1) gives slots 0 and 1, and only slot 1 is
		' filled.
		ReDim SP.GroupName(SP.NumGroups)
		SP.GroupName(1) = StringTable2.GetText(118774)

		' The X axis uses the second score set (Label prefix) and the Y axis the first
		' (ColumnLabelPrefix), matching the columns read at 68 and 69.
		SP.Labels.XVar = Label & Format(_xColumn, "")
		SP.Labels.YVar = ColumnLabelPrefix & Format(_yColumn, "")
		SP.DataLabelVar = 0

		SP.Labels.X = SP.Labels.XVar
		SP.Labels.Y = SP.Labels.YVar
		SP.Labels.T = StringTable2.GetText(819645) & SP.Labels.Y & StringTable2.GetText(512479) & SP.Labels.X
		SP.Labels.T1 = ""
		SP.Labels.T2 = ""
		SP.Labels.G = StringTable2.GetText(111116)
		SP.OutMsg = StringTable2.GetText(533594) & SP.Labels.Y & StringTable2.GetText(512479) & SP.Labels.X

		Dim d() As ChartStructures.PlotArrayType
		With _plotSeriesArray(_plotTextItem)
			SP.PlotSubType = .PlotSubType
			SP.ShowRadiusPct = .ShowRadiusPct
			SP.ShowAlpha = .ShowAlpha
			SP.ShowNoInt = .ShowNoInt
		End With
		' d is sized for every model so it can hold all flagged rows; NumRows is reset to the real
		' count before plotting.
		SP.NumRows = ModelCount
		ReDim d(SP.NumRows)
		_markerStyle = 0
		AppHelpers.Tick()
		' _markerStyle counts the flagged rows and packs them into d from index 1 with no gaps.
		' Each point's text is its original model number.
		For _dimensionLimit = 1 To ModelCount
			If ModelFlags(_dimensionLimit) = 1 Then
				_markerStyle = _markerStyle + 1
				With d(_markerStyle)
					.Text = _dimensionLimit.ToString()
					.W = 1.0#
					.F = 1.0#
					.Group = 1             'ONLY ONE GROUP
					' The X score is offset by HalfColumnCount to read from the second set; for
					' example, with HalfColumnCount 3 and _xColumn 1, it reads column 4.
					.X = ResultMatrix(_dimensionLimit, HalfColumnCount + _xColumn)
					.Y = ResultMatrix(_dimensionLimit, _yColumn)
				End With
			End If
		Next
		AppHelpers.Tick()

		' No plot is shown when no model is flagged.
		If _markerStyle > 0 Then
			SP.NumRows = _markerStyle
			ChartHelpers.ShowScatterPlot(SP, d, _minSeries, _groupLabels, _plotSeriesArray(_plotTextItem).Settings(0), OutputPanel)
		End If
		AppHelpers.Tick()

	End Sub

	Private Sub FillGroupCells()

		' Does nothing unless at least one of the two column counts is positive.
		If (_yStart + _zStart) > 0 Then
			If CompletedFlag = 0 Then
				ComputeCanonicalScores()
				If Len(ErrorMessage) > 0 Then
					Exit Sub
				End If
			End If
			RichTextHelper.AppendNote(OutputPanel.RichTextBox_Notes, Messages(4))
			AppHelpers.Tick()
			For ModelIndex = 1 To ModelCount
				For Index = 1 To _zStart
					' Counts above HalfColumnCount are ignored; for example, _zStart 4 with
					' HalfColumnCount 3 writes only columns 1 to 3. Unflagged models get empty
					' cells, so the cell rows stay aligned with model numbers.
					If Index <= HalfColumnCount Then
						If ModelFlags(ModelIndex) = 1 Then
							ExportHelpers.SetCellValue(ResultMatrix(ModelIndex, Index), ModelIndex, _factorBuffer(Index).Var.VarNo)
						Else
							ExportHelpers.SetCellValue("", ModelIndex, _factorBuffer(Index).Var.VarNo)
						End If
					End If
				Next
				For Index = 1 To _yStart
					If Index <= HalfColumnCount Then
						If ModelFlags(ModelIndex) = 1 Then
							ExportHelpers.SetCellValue(ResultMatrix(ModelIndex, Index + HalfColumnCount), ModelIndex, _factorSet(Index).Var.VarNo)
						Else
							ExportHelpers.SetCellValue("", ModelIndex, _factorSet(Index).Var.VarNo)
						End If
					End If
				Next
			Next
			AppHelpers.Tick()
		End If

	End Sub

	Private Sub BuildFactorLabels()

		ReportSettings.LayoutSettings.CurrentCount = 0
		Header.PageTitle.Title = Messages(1)
		Header.PageTitle.Line1a = ColumnLabelPrefix & StringTable2.GetText(819676)
		' Blocks of up to five factors list every name, with a separator between names. Larger
		' blocks show only the first and last names joined by a text.
		If OffsetRow <= 5 Then
			For ColumnIndex2 = 1 To OffsetRow
				_htmlHeader = StorageHelper.GetVariableDisplayName(Factors(ColumnIndex2), FactorSeed, 0)
				Header.PageTitle.Line1b = Header.PageTitle.Line1b & _htmlHeader
				If ColumnIndex2 < OffsetRow Then
					Header.PageTitle.Line1b = Header.PageTitle.Line1b & StringTable2.GetText(280137)
				End If
			Next
			_htmlHeader = ""
		Else
			_htmlFooter = StorageHelper.GetVariableDisplayName(Factors(1), FactorSeed, 0)
			_reportTitle = StorageHelper.GetVariableDisplayName(Factors(OffsetRow), FactorSeed, 0)
			Header.PageTitle.Line1b = _htmlFooter & StringTable2.GetText(819697) & _reportTitle
			_htmlFooter = ""
			_reportTitle = ""
		End If

		Header.PageTitle.Line2a = Label & StringTable2.GetText(819676)
		AppHelpers.Tick()
		If SecondBlockSize <= 5 Then
			' The second block occupies Factors positions OffsetRow+1 through
			' OffsetRow+SecondBlockSize. The third block, at 164, runs from there to
			' PredictorCount.
			For ColumnIndex2 = OffsetRow + 1 To OffsetRow + SecondBlockSize
				_htmlHeader = StorageHelper.GetVariableDisplayName(Factors(ColumnIndex2), FactorSeed, 0)
				Header.PageTitle.Line2b = Header.PageTitle.Line2b & _htmlHeader
				If ColumnIndex2 < OffsetRow + SecondBlockSize Then
					Header.PageTitle.Line2b = Header.PageTitle.Line2b & StringTable2.GetText(280137)
				End If
			Next
			_htmlHeader = ""
		Else
			_htmlFooter = StorageHelper.GetVariableDisplayName(Factors(OffsetRow + 1), FactorSeed, 0)
			_reportTitle = StorageHelper.GetVariableDisplayName(Factors(SecondBlockSize + OffsetRow), FactorSeed, 0)
			Header.PageTitle.Line2b = _htmlFooter & StringTable2.GetText(819697) & _reportTitle
			_htmlFooter = ""
			_reportTitle = ""
		End If

		AppHelpers.Tick()
		If MaxBlock > 0 Then
			Header.PageTitle.Line3a = StringTable2.GetText(819706)
			If MaxBlock <= 5 Then
				For ColumnIndex2 = SecondBlockSize + OffsetRow + 1 To PredictorCount
					_htmlHeader = StorageHelper.GetVariableDisplayName(Factors(ColumnIndex2), FactorSeed, 0)
					Header.PageTitle.Line3b = Header.PageTitle.Line3b & _htmlHeader
					If ColumnIndex2 < PredictorCount Then
						Header.PageTitle.Line3b = Header.PageTitle.Line3b & StringTable2.GetText(280137)
					End If
				Next
				_htmlHeader = ""
			Else
				_htmlFooter = StorageHelper.GetVariableDisplayName(Factors(SecondBlockSize + OffsetRow + 1), FactorSeed, 0)
				_reportTitle = StorageHelper.GetVariableDisplayName(Factors(PredictorCount), FactorSeed, 0)
				Header.PageTitle.Line3b = _htmlFooter & StringTable2.GetText(50052) & Messages(24) & StringTable2.GetText(50052) & _reportTitle
				_htmlFooter = ""
				_reportTitle = ""
			End If
		End If

	End Sub

	Private Sub ComputeRaoFTest()

		AppHelpers.Tick()
		_pq = _pRemaining * _qRemaining
		' OffsetRow and SecondBlockSize are compared, and the smaller one is subtracted.
		If OffsetRow < SecondBlockSize Then
			_plotWidth = CriterionLimit - MaxBlock - OffsetRow - 1
		Else
			_plotWidth = CriterionLimit - MaxBlock - SecondBlockSize - 1
		End If
		_minValueX = (Math.Abs(_pRemaining - _qRemaining) - 1) / 2
		_rangeX = (_plotWidth - _pRemaining - 1) / 2
		If _pRemaining < _qRemaining Then
			_yScale = _pRemaining
			_xScale = _qRemaining
		Else
			_yScale = _qRemaining
			_xScale = _pRemaining
		End If
		_pqTerm = (_pq - 2) / 4
		_raoM = _plotWidth - (_pRemaining - _qRemaining + 1) / 2
		_raoS = _pRemaining * _pRemaining + _qRemaining * _qRemaining - 5
		' _raoS briefly holds p² + q² - 5; when that is not positive, s falls back to 1.
		If _raoS > 0 Then
			' With p = _pRemaining and q = _qRemaining this is s = sqrt((p²q² - 4) / (p² + q² -
			' 5)); for p = 2, q = 3 it gives sqrt(32 / 8) = 2.
			_raoS = Math.Sqrt((_pq * _pq - 4) / _raoS)
		Else
			_raoS = 1
		End If
		_df1 = _pq
		' This equals m*s - (pq-2)/2. For p=2, q=3 and _plotWidth 20: m=20, s=2, df1=6, df2=38.
		' With lambda 0.5 this gives (1-0.7071)/0.7071*38/6 ≈ 2.62.
		_df2 = _raoM * _raoS - 2 * _pqTerm
		If _raoS > 0 Then
			If _wilksLambda > 0 Then
				_raoF = _wilksLambda ^ (1 / _raoS)
				' The statistic is (1 - L^(1/s)) / L^(1/s) times df2 / df1, with L =
				' _wilksLambda, df1 = pq and df2 = _raoM * s - 2 * _pqTerm.
				_raoF = (1 - _raoF) / _raoF * (_df2 / _df1)
			ElseIf _wilksLambda = 0 Then
				_raoF = 0
			Else
				' A negative lambda also gives F 0, and _separator is loaded with a message text.
				_raoF = 0
				_separator = StringTable2.GetText(819834)
			End If
		Else
			_raoF = 0
		End If
		' The statistic and both degrees of freedom are kept non-negative before the probability
		' is computed.
		If _raoF < 0 Then
			_raoF = 0
		End If
		If _df1 < 0 Then
			_df1 = 0
		End If
		If _df2 < 0 Then
			_df2 = 0
		End If
		_fDf1 = _df1
		_fDf2 = _df2
		' The p-value is the upper tail, 1 minus the cumulative F at _raoF.
		_fProbability = 1 - MathHelper2.CumulativeF(_raoF, _fDf1, _fDf2)

	End Sub

End Class
End Namespace

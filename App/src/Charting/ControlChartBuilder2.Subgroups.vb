' Groups the selected data rows into subgroups and plots a moving-average control chart.
' BuildSubgroups makes a first pass over rows First..Last. It counts subgroups into _columnCount
' and, for SubgroupType 0, sets SubgroupSize to the longest run. BuildSubgroupsWithLabels needs
' those two values to size _cellGrid, then makes a second pass that fills one grid row per
' subgroup with response values. During that pass SaveSegmentRows and RecordRowSegment re-express
' the calc and chart row segments as subgroup numbers instead of data-row numbers.
' PlotControlChart reads the per-point values in _points and hands the series to
' AxisLayoutModule.EditQCPlot.
Imports System.Math

Namespace Charting
Partial Friend NotInheritable Class ControlChartBuilder2
	
	''' <summary>
	''' A row counts only when ConditionChecker.TryAdvance and RowInUse both accept it. With
	''' SubgroupType 0 a subgroup is a run of consecutive counted rows with the same
	''' subgroup-variable value, so a value that reappears later starts a new subgroup: A,A,B,B,B,A
	''' gives _columnCount 3 and SubgroupSize 3.
	''' </summary>
	Private Sub BuildSubgroups()
		
		Dim GroupSize As Integer
		
		Dim MaxGroupSize As Integer
		
		Dim LastY As Object
		
		Dim TempY As Object
		
		Dim YCol As ValueModule.ValueType
		
		YCol.VarNo = _barParams.SubgroupVar
		YCol.InternalType = BRAVATRO.Enums._InternalType.Text
		_isFirstRow = True
		If _barParams.SubgroupType = 0 Then
			
			_barParams.SubgroupSize = 0
			
			For _decimalIndex = _barParams.First To _barParams.Last
				
				If ConditionChecker.TryAdvance(_decimalIndex) Then
					_isDirty = ControlChartHelpers.RowInUse(_decimalIndex, _barParams)
					If _isDirty Then
						' _isFirstRow stays True while the subgroup value is empty, so the next
						' counted row tries again to open the first subgroup.
						If _isFirstRow Then
							
							GroupSize = 1
							MaxGroupSize = 1
							
							YCol.Row = _decimalIndex
							TempY = ExportHelpers.GetRowValue(YCol)
							LastY = ExportHelpers.GetRowValue(YCol)
							
							If TempY <> "" Then
								_isFirstRow = False
							End If
							
							_columnCount = 1
							
						Else
							
							'if not the first row then only need to
							'see when the Y values change
							YCol.Row = _decimalIndex
							TempY = ExportHelpers.GetRowValue(YCol)
							' A row with an empty subgroup value is skipped without ending the
							' current run, and LastY keeps the earlier value.
							If TempY <> "" Then
								If TempY = LastY Then
									GroupSize = GroupSize + 1
									If GroupSize > MaxGroupSize Then
										MaxGroupSize = GroupSize
									End If
								Else ' new subgroup
									
									GroupSize = 1
									_columnCount = _columnCount + 1
								End If
								LastY = TempY
							End If
						End If
					End If
				End If
				
			Next _decimalIndex
			' With no counted non-empty rows MaxGroupSize is still 0, so SubgroupSize becomes 0.
			_barParams.SubgroupSize = MaxGroupSize
		Else
			
			' Fixed-size case: GroupSize wraps to 1 once it would pass SubgroupSize. For example,
			' 7 counted rows with SubgroupSize 3 give subgroups of 3, 3 and 1, and _columnCount 3.
			' _columnCount starts at 1 even if no row is counted.
			GroupSize = 0
			_columnCount = 1
			
			For _decimalIndex = _barParams.First To _barParams.Last
				
				If ConditionChecker.TryAdvance(_decimalIndex) Then
					_isDirty = ControlChartHelpers.RowInUse(_decimalIndex, _barParams)
					If _isDirty Then
						GroupSize = GroupSize + 1
						If GroupSize > _barParams.SubgroupSize Then
							GroupSize = 1
							_columnCount = _columnCount + 1
						End If
					End If
				End If
				
			Next _decimalIndex
			
		End If
		
	End Sub
	
	''' <summary>
	''' Must run after BuildSubgroups, whose _columnCount and SubgroupSize size _cellGrid. Columns
	''' 1..SubgroupSize hold response values, SubgroupSize+1 the label text and SubgroupSize+2 the
	''' point label, each read from the first row of its subgroup.
	''' </summary>
	Private Sub BuildSubgroupsWithLabels()
		Dim T1 As Object
		Dim ResponseCell As ValueModule.ValueType
		Dim GroupPtr, CGrpPtr As Integer
		Dim IGrp As Integer
		
		Dim LabelCol As ValueModule.ValueType
		If _barParams.LabelVar > 0 Then
			ReDim _cellGrid(_columnCount, _barParams.SubgroupSize + 1)
			LabelCol.VarNo = _barParams.LabelVar
			LabelCol.InternalType = BRAVATRO.Enums._InternalType.Text
		End If
		Dim PointLabelCol As ValueModule.ValueType
		If _barParams.PointLabelVar > 0 Then
			' When both label variables are set this ReDim replaces the previous one, and its
			' larger width still holds the label column at SubgroupSize+1.
			ReDim _cellGrid(_columnCount, _barParams.SubgroupSize + 2)
			PointLabelCol.VarNo = _barParams.PointLabelVar
			PointLabelCol.InternalType = BRAVATRO.Enums._InternalType.Text
		End If
		
		If _barParams.LabelVar <= 0 And _barParams.PointLabelVar <= 0 Then
			ReDim _cellGrid(_columnCount, _barParams.SubgroupSize)
		End If
		
		ResponseCell.VarNo = _barParams.RespVar
		ResponseCell.InternalType = BRAVATRO.Enums._InternalType.Numeric
		
		Dim LastY As Object
		Dim SubgroupCell As ValueModule.ValueType
		SubgroupCell.VarNo = _barParams.SubgroupVar
		SubgroupCell.InternalType = BRAVATRO.Enums._InternalType.Text
		
		_isFirstRow = True
		' The original segment ranges must be copied to the hold arrays and the live ones zeroed
		' before any RecordRowSegment call, since that method compares _decimalIndex with the held
		' ranges and writes into the live ones.
		Call SaveSegmentRows() ' save the calc and chart rows
		_decimals = 0
		
		If _barParams.SubgroupType = 0 Then
			For _decimalIndex = _barParams.First To _barParams.Last
				
				If ConditionChecker.TryAdvance(_decimalIndex) Then
					_isDirty = ControlChartHelpers.RowInUse(_decimalIndex, _barParams)
					If _isDirty Then
						If _isFirstRow Then
							SubgroupCell.Row = _decimalIndex
							ResponseCell.Row = _decimalIndex
							T1 = ExportHelpers.GetRowValue(SubgroupCell)
							LastY = ExportHelpers.GetRowValue(SubgroupCell)
							
							' Only a non-empty subgroup value opens subgroup 1; until then rows
							' are neither stored nor recorded.
							If T1 <> "" Then
								_isFirstRow = False
								GroupPtr = 1
								CGrpPtr = 1
								_cellGrid(GroupPtr, CGrpPtr) = ExportHelpers.GetRowValue(ResponseCell)
								Call RecordRowSegment(GroupPtr)
								If _barParams.LabelVar > 0 Then
									LabelCol.Row = _decimalIndex
									_cellGrid(GroupPtr, _barParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(LabelCol)
								End If
								If _barParams.PointLabelVar > 0 Then
									PointLabelCol.Row = _decimalIndex
									_cellGrid(GroupPtr, _barParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabelCol)
								End If
							End If
						Else
							SubgroupCell.Row = _decimalIndex
							ResponseCell.Row = _decimalIndex
							T1 = ExportHelpers.GetRowValue(SubgroupCell)
							If T1 <> "" Then
								If T1 = LastY Then
									CGrpPtr = CGrpPtr + 1
									_cellGrid(GroupPtr, CGrpPtr) = ExportHelpers.GetRowValue(ResponseCell)
									Call RecordRowSegment(GroupPtr)
								Else
									' Before moving to the next grid row, the unfilled slots of
									' the finished subgroup are set to -1.7E+308; both branches
									' then start the new subgroup at slot 1 with this row's
									' response.
									If CGrpPtr < _barParams.SubgroupSize Then
										For IGrp = CGrpPtr + 1 To _barParams.SubgroupSize
											_cellGrid(GroupPtr, IGrp) = -1.7E+308
										Next 
										CGrpPtr = 1
										GroupPtr = GroupPtr + 1
										_cellGrid(GroupPtr, CGrpPtr) = ExportHelpers.GetRowValue(ResponseCell)
										Call RecordRowSegment(GroupPtr)
									Else
										CGrpPtr = 1
										GroupPtr = GroupPtr + 1
										_cellGrid(GroupPtr, CGrpPtr) = ExportHelpers.GetRowValue(ResponseCell)
										Call RecordRowSegment(GroupPtr)
									End If
									
									' Labels are written only when a subgroup opens, so each grid
									' row keeps the label of its first row.
									If _barParams.LabelVar > 0 Then
										LabelCol.Row = _decimalIndex
										_cellGrid(GroupPtr, _barParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(LabelCol)
									End If
									If _barParams.PointLabelVar > 0 Then
										PointLabelCol.Row = _decimalIndex
										_cellGrid(GroupPtr, _barParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabelCol)
									End If
								End If
								LastY = T1
							Else
								' Rows with an empty subgroup value are still recorded against the
								' current subgroup, so segment boundaries that fall on them are
								' kept.
								Call RecordRowSegment(GroupPtr)
							End If
						End If
					End If
				Else
					' Before the first subgroup opens GroupPtr is 0, which leaves rFirst at 0 and
					' so still unset for a later row.
					Call RecordRowSegment(GroupPtr)
				End If
				
			Next _decimalIndex
			
			' The last subgroup gets the same padding, since no value change follows it.
			If CGrpPtr < _barParams.SubgroupSize Then
				For IGrp = CGrpPtr + 1 To _barParams.SubgroupSize
					_cellGrid(GroupPtr, IGrp) = -1.7E+308
				Next 
			End If
		Else
			
			' Fixed-size case: CGrpPtr counts filled slots and wraps to a new grid row once it
			' passes SubgroupSize.
			GroupPtr = 1
			CGrpPtr = 0
			
			For _decimalIndex = _barParams.First To _barParams.Last
				
				If ConditionChecker.TryAdvance(_decimalIndex) Then
					_isDirty = ControlChartHelpers.RowInUse(_decimalIndex, _barParams)
					If _isDirty Then
						CGrpPtr = CGrpPtr + 1
						' The wrap below fires only for the second and later subgroups, so the
						' first subgroup's labels are captured here.
						If GroupPtr = 1 And CGrpPtr = 1 Then ' save the first value of the label var
							If _barParams.LabelVar > 0 Then
								LabelCol.Row = _decimalIndex
								_cellGrid(GroupPtr, _barParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(LabelCol)
							End If
							If _barParams.PointLabelVar > 0 Then
								PointLabelCol.Row = _decimalIndex
								_cellGrid(GroupPtr, _barParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabelCol)
							End If
						End If
						If CGrpPtr > _barParams.SubgroupSize Then
							GroupPtr = GroupPtr + 1
							CGrpPtr = 1
							If _barParams.LabelVar > 0 Then
								LabelCol.Row = _decimalIndex
								_cellGrid(GroupPtr, _barParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(LabelCol)
							End If
							If _barParams.PointLabelVar > 0 Then
								PointLabelCol.Row = _decimalIndex
								_cellGrid(GroupPtr, _barParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabelCol)
							End If
						End If
						ResponseCell.Row = _decimalIndex
						_cellGrid(GroupPtr, CGrpPtr) = ExportHelpers.GetRowValue(ResponseCell)
						Call RecordRowSegment(GroupPtr)
					End If
				Else
					Call RecordRowSegment(GroupPtr)
				End If
				
			Next _decimalIndex
			
			' Padding slots are also recorded so the last subgroup stays inside its segment.
			If CGrpPtr < _barParams.SubgroupSize Then
				For IGrp = CGrpPtr + 1 To _barParams.SubgroupSize
					_cellGrid(GroupPtr, IGrp) = -1.7E+308
					Call RecordRowSegment(GroupPtr)
				Next 
			End If
			
		End If
		
	End Sub
	
	''' <summary>
	''' Hold and live arrays are indexed 1..NumSegments; ReDim without Preserve leaves each live
	''' entry 0, which RecordRowSegment reads as not yet set.
	''' </summary>
	Private Sub SaveSegmentRows()
		' save the present calculation rows and chart rows and zero the
		' present data ranges.
		
		Dim Seg As Integer
		
		ReDim _barParams.CalcRows.rFirstHold(_barParams.CalcRows.NumSegments)
		ReDim _barParams.CalcRows.RLastHold(_barParams.CalcRows.NumSegments)
		
		For Seg = 1 To _barParams.CalcRows.NumSegments
			_barParams.CalcRows.rFirstHold(Seg) = _barParams.CalcRows.rFirst(Seg)
			_barParams.CalcRows.RLastHold(Seg) = _barParams.CalcRows.RLast(Seg)
		Next 
		ReDim _barParams.ChartRows.rFirstHold(_barParams.ChartRows.NumSegments)
		ReDim _barParams.ChartRows.RLastHold(_barParams.ChartRows.NumSegments)
		
		For Seg = 1 To _barParams.ChartRows.NumSegments
			_barParams.ChartRows.rFirstHold(Seg) = _barParams.ChartRows.rFirst(Seg)
			_barParams.ChartRows.RLastHold(Seg) = _barParams.ChartRows.RLast(Seg)
		Next 
		
		ReDim _barParams.CalcRows.rFirst(_barParams.CalcRows.NumSegments)
		ReDim _barParams.CalcRows.RLast(_barParams.CalcRows.NumSegments)
		ReDim _barParams.ChartRows.rFirst(_barParams.ChartRows.NumSegments)
		ReDim _barParams.ChartRows.RLast(_barParams.ChartRows.NumSegments)
		
	End Sub
	
	''' <summary>
	''' For each calc and chart segment whose held data-row range contains _decimalIndex, sets
	''' rFirst to GroupPtr on the first hit and raises RLast to the largest GroupPtr seen. Because
	''' rows arrive in ascending order, a row range becomes a subgroup range: with subgroups of 4
	''' from row 1 and every row counted, held rows 5 to 12 become groups 2 to 3.
	''' </summary>
	Private Sub RecordRowSegment(ByVal GroupPtr As Integer)
		
		Dim Seg As Integer
		
		For Seg = 1 To _barParams.CalcRows.NumSegments
			
			If _decimalIndex >= _barParams.CalcRows.rFirstHold(Seg) And _decimalIndex <= _barParams.CalcRows.RLastHold(Seg) Then
				If _barParams.CalcRows.rFirst(Seg) = 0 Then
					_barParams.CalcRows.rFirst(Seg) = GroupPtr
				End If
				If GroupPtr > _barParams.CalcRows.RLast(Seg) Then
					_barParams.CalcRows.RLast(Seg) = GroupPtr
				End If
			End If
			
		Next Seg
		
		For Seg = 1 To _barParams.ChartRows.NumSegments
			
			If _decimalIndex >= _barParams.ChartRows.rFirstHold(Seg) And _decimalIndex <= _barParams.ChartRows.RLastHold(Seg) Then
				If _barParams.ChartRows.rFirst(Seg) = 0 Then
					_barParams.ChartRows.rFirst(Seg) = GroupPtr
				End If
				If GroupPtr > _barParams.ChartRows.RLast(Seg) Then
					_barParams.ChartRows.RLast(Seg) = GroupPtr
				End If
			End If
			
		Next Seg
		
	End Sub
	
	''' <summary>
	''' Fills ten plot-line buffers and passes them to EditQCPlot. Series 0 gets every raw value of
	''' each point, 1 the moving average, 2 the XCenter value of the point's segment, 4 the
	''' moving-average limits, and 9 the target and spec lines.
	''' </summary>
	Private Sub PlotControlChart()
		
		If _barParams.obscount < 1 Then
			Exit Sub
		End If
		
		Dim I, c_, SeqCol, LineCol As Integer
		
		Try
			Dim Plotvar(9) As AxisLayoutModule.QCPlotLineDataType
			For I = 0 To 9
				Call Plotvar(I).Reset(1)
			Next 
			
			SeqCol = 72
			LineCol = 73
			
			For _currentRow = 1 To _barParams.obscount
				
				For c_ = 1 To _points(_currentRow).NumRawData
					
					Call AxisLayoutModule.AddPoint(_currentRow, _points(_currentRow).RawData(c_), Plotvar(0).Groups(1))
					
				Next c_
				
				' When PrimaryFlag is 0 the fifth argument is always True; otherwise it is True
				' only when the moving average lies outside MaLimits.
				If _barParams.PrimaryFlag = 0 Then
					Call AxisLayoutModule.AddLimitLine(_currentRow, _points(_currentRow).MovingAverage, _
					-1.7E+308, -1.7E+308, True, Plotvar(1).Groups(1), _points(_currentRow).Xruns, _
					_names(_currentRow), _categories(_currentRow))
				Else
					Call AxisLayoutModule.AddLimitLine(_currentRow, _points(_currentRow).MovingAverage, _
					-1.7E+308, -1.7E+308, _
					(_points(_currentRow).MovingAverage > _points(_currentRow).MaLimits.Upper) Or (_points(_currentRow).MovingAverage < _points(_currentRow).MaLimits.Lower), _
					Plotvar(1).Groups(1), _points(_currentRow).Xruns, _
					_names(_currentRow), _categories(_currentRow))
					
				End If
				
				' The limit series is filled only when PrimaryFlag is non-zero.
				If _barParams.PrimaryFlag <> 0 Then
					Call AxisLayoutModule.AddPoint(_currentRow, _points(_currentRow).MaLimits.Lower, _
					_points(_currentRow).MaLimits.Upper, _
					Plotvar(4).Groups(1))
				End If
				
				' Segment can be negative, so its absolute value indexes XCenter.
				Call AxisLayoutModule.AddPoint(_currentRow, _barParams.XCenter(Math.Abs(_points(_currentRow).Segment)), Plotvar(2).Groups(1))
				
			Next _currentRow
			
			' Index 0 is unused; a line whose flag is off gets -1.7E+308 instead of a value.
			Dim LineValue(3) As Double
			LineValue(1) = If(_barParams.TargetFlag <> 0, _barParams.Target, -1.7E+308)
			LineValue(2) = If(_barParams.LowerSpecFlag <> 0, _barParams.LowerSpec, -1.7E+308)
			LineValue(3) = If(_barParams.UpperSpecFlag <> 0, _barParams.UpperSpec, -1.7E+308)
			
			' The same three values at x = 1 and x = obscount draw each line across the full range
			' of points.
			Call AxisLayoutModule.AddPoint(1, LineValue(1), LineValue(2), LineValue(3), False, Plotvar(9).Groups(1), 0, "")
			Call AxisLayoutModule.AddPoint(_barParams.obscount, LineValue(1), LineValue(2), LineValue(3), False, Plotvar(9).Groups(1), 0, "")
			
			Dim XVar As ChartStructures.LabelSubstitutesType
			XVar.Y = StringTable2.GetText(790236)
			' The x-axis text comes from the label column when a label variable is set, otherwise
			' from the string table.
			If _barParams.LabelVar > 0 Then
				XVar.X = _dataLabels(_anchorCol)
			Else
				XVar.X = StringTable2.GetText(83544)
			End If
			XVar.T = XVar.Y + StringTable2.GetText(358464)
			XVar.G = StringTable2.GetText(24170)
			XVar.XVarDataType = _barParams.LabelVarDataType
			
			Call AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.MovingAverageLayout, _barParams.obscount, Plotvar, XVar, SeqCol, LineCol, _dataIndices(_currentLabelIndex), _labelTexts, _histogramBins, _caption, _dataItems, _panelForm, 0)
		Catch ex As Exception
			_errorMessage = StringTable2.GetText(1006139)
		End Try
		
	End Sub
	
End Class
End Namespace

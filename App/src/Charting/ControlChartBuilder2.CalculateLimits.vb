' Fills result columns with each point's x-bar and spread, sets the page title lines, and works
' out each point's control limits. FillXbarValues and CalculateLimits both walk points 1 to
' obscount, using the class fields _loopIndex and _currentRow as counters. Every 1000 rows they
' call AppHelpers.Tick and add a progress note. CalculateLimits reads per-segment tables indexed
' by the point's segment and _columnIndex, and writes the limits back into each point. It also
' reuses _barParams.Mean as working storage.
Option Strict Off
Option Explicit On

Imports System.Math

Namespace Charting
Partial Friend NotInheritable Class ControlChartBuilder2
	
	'-------------------------------------------------------------------------------------------------------------------------------------------
	
	Private Sub FillXbarValues()
		' When _noteCount is zero nothing is stored.
		If _noteCount = 0 Then Exit Sub
		
		RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _messages(49))
		' _resultCodes(1) is set before the first StoreResultValue call, which receives the whole
		' array.
		_resultCodes(1) = 1
		For _loopIndex = 1 To _barParams.obscount
			If _loopIndex Mod 1000 = 0 Then
				AppHelpers.Tick()
				RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & _loopIndex)
			End If
			Call ExportHelpers.StoreResultValue(_points(_loopIndex).xbar, 1, 1, _points(_loopIndex).Row, _resultCodes, _pairIndices)
			' Column 2 holds Range when RangeChart is 0, otherwise StandardDeviation;
			' CalculateLimits makes the same choice.
			If _barParams.RangeChart = 0 Then
				Call ExportHelpers.StoreResultValue(_points(_loopIndex).Range, 2, 1, _points(_loopIndex).Row, _resultCodes, _pairIndices)
			Else
				Call ExportHelpers.StoreResultValue(_points(_loopIndex).StandardDeviation, 2, 1, _points(_loopIndex).Row, _resultCodes, _pairIndices)
			End If
		Next _loopIndex
	End Sub
	
	Private Sub SetTitleLines()
		_heParms.PageTitle.Title = _messages(1)
		_heParms.PageTitle.Line1a = _messages(19)
		_heParms.PageTitle.Line1b = _line1bText
		' Only a non-empty subtitle fills Line2; otherwise Line2a and Line2b keep whatever they
		' held before.
		If _barParams.ReportSubTitle > "" Then
			_heParms.PageTitle.Line2a = _messages(122)
			_heParms.PageTitle.Line2b = _barParams.ReportSubTitle
		End If
		_heParms.PageTitle.Line3a = ""
		_heParms.PageTitle.Line3b = ""
	End Sub
	
	Private Sub CalculateLimits()
		' Later steps test each flag for exactly 1; a zero sum means no limits are computed.
		If _barParams.PrimaryFlag + _barParams.SecondaryFlag = 0 Then Exit Sub
		'Initialize Primary X-bar limit control variables
		_maxXLimit = -1.7E+308
		_lowerLimit = -_maxXLimit
		'Initialize R-chart limit control variables
		_maxRangeLimit = -1.7E+308
		_maxRange = -_maxRangeLimit
		
		For _currentRow = 1 To _barParams.obscount
			If _currentRow Mod 1000 = 0 Then
				AppHelpers.Tick()
				RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & _currentRow)
			End If
			
			' The segment's sign is ignored, so negative segments share a table row with positive
			' ones; a point with segment 0 or count 0 keeps its old limits.
			_chartIndex = Abs(_points(_currentRow).Segment)
			If _points(_currentRow).Count > 0 And _chartIndex > 0 Then
				
				' Example: a table value of 2 and a count of 4 give ratio 1; with PrimaryMult 3
				' the limits are mean ± 3.
				_ratio = _sampleSizes(_chartIndex, _columnIndex) / Sqrt(_points(_currentRow).Count)
				
				' FixedMeanInt 0 takes column 1 of _centerTable, any other value takes column 0.
				If _barParams.FixedMeanInt = 0 Then
					_barParams.Mean(_chartIndex) = _centerTable(_chartIndex, 1)
				Else
					_barParams.Mean(_chartIndex) = _centerTable(_chartIndex, 0)
				End If
				
				If _barParams.PrimaryFlag = 1 Then
					'Compute Primary X-bar control limits
					_limitWidth = _barParams.PrimaryMult * _ratio
					_points(_currentRow).XPriLimits.Upper = _barParams.Mean(_chartIndex) + _limitWidth
					_points(_currentRow).XPriLimits.Lower = _barParams.Mean(_chartIndex) - _limitWidth
					
					'Adjust the X-bar limits if they are out of control
					Call MathHelper.AdjustPrimaryLimit(_points(_currentRow).XPriLimits.Upper, _lowerLimit, _maxXLimit)
					Call MathHelper.AdjustPrimaryLimit(_points(_currentRow).XPriLimits.Lower, _lowerLimit, _maxXLimit)
				End If
				
				If _barParams.SecondaryFlag = 1 Then
					'Compute Secondary X-bar control limits
					_limitWidth = _barParams.SecondaryMult * _ratio
					_points(_currentRow).XSecLimits.Upper = _barParams.Mean(_chartIndex) + _limitWidth
					_points(_currentRow).XSecLimits.Lower = _barParams.Mean(_chartIndex) - _limitWidth
					
					'Adjust the X-bar limits if they are out of control
					Call MathHelper.AdjustPrimaryLimit(_points(_currentRow).XSecLimits.Upper, _lowerLimit, _maxXLimit)
					Call MathHelper.AdjustPrimaryLimit(_points(_currentRow).XSecLimits.Lower, _lowerLimit, _maxXLimit)
				End If
				
				' From here _barParams.Mean and _ratio hold the spread chart's centre and scale,
				' overwriting the x-bar values, so both x-bar limit blocks must run first.
				If _barParams.RangeChart = 0 Then
					'b2 for Range chart
					_barParams.Mean(_chartIndex) = _centerFactors(_chartIndex, _columnIndex)
					' A full-size subgroup uses the stored constant; any other count gets its
					' factor computed from the count.
					If _points(_currentRow).Count = _barParams.MaxCount Then
						_d3Value = _barParams.ThirdMeanConstant
					Else
						_d3Value = MathHelper2.GetD3ForCount(_points(_currentRow).Count, _sampleMeans)
					End If
					' Unlike the x-bar ratio, this scale is not divided by the square root of the
					' count.
					_ratio = _d3Value * _sampleSizes(_chartIndex, _columnIndex)
				Else 'Sigma chart
					If _points(_currentRow).Count = _barParams.MaxCount Then
						_f1Value = _barParams.FirstMeanConstant
					Else
						_axisOffset = MathHelper2.ComputeOffset(_points(_currentRow).Count)
						_f1Value = MathHelper2.GetSdOfStdDevFactor(_points(_currentRow).Count, _axisOffset)
					End If
					
					_barParams.Mean(_chartIndex) = _altCenterTable(_chartIndex, _columnIndex)
					_ratio = _f1Value * _sampleSizes(_chartIndex, _columnIndex)
				End If
				
				If _barParams.PrimaryFlag = 1 Then
					_limitWidth = _barParams.PrimaryMult * _ratio
					_points(_currentRow).Rprilimits.Upper = _barParams.Mean(_chartIndex) + _limitWidth
					' A spread cannot be negative, so the lower limit is floored at 0; e.g. centre
					' 2 and width 3 give 0 instead of -1.
					If _barParams.Mean(_chartIndex) - _limitWidth < 0 Then
						_points(_currentRow).Rprilimits.Lower = 0
					Else
						_points(_currentRow).Rprilimits.Lower = _barParams.Mean(_chartIndex) - _limitWidth
					End If
					
					'Adjust the R limits
					Call MathHelper.AdjustPrimaryLimit(_points(_currentRow).Rprilimits.Upper, _maxRange, _maxRangeLimit)
					Call MathHelper.AdjustPrimaryLimit(_points(_currentRow).Rprilimits.Lower, _maxRange, _maxRangeLimit)
				End If
				
				If _barParams.SecondaryFlag = 1 Then
					_limitWidth = _barParams.SecondaryMult * _ratio
					_points(_currentRow).RSecLimits.Upper = _barParams.Mean(_chartIndex) + _limitWidth
					If _barParams.Mean(_chartIndex) - _limitWidth < 0 Then
						_points(_currentRow).RSecLimits.Lower = 0
					Else
						_points(_currentRow).RSecLimits.Lower = _barParams.Mean(_chartIndex) - _limitWidth
					End If
					
					'Adjust the R limits
					Call MathHelper.AdjustPrimaryLimit(_points(_currentRow).RSecLimits.Upper, _maxRange, _maxRangeLimit)
					Call MathHelper.AdjustPrimaryLimit(_points(_currentRow).RSecLimits.Lower, _maxRange, _maxRangeLimit)
				End If
			End If
		Next _currentRow
		' One last tick after the loop, since counts that are not multiples of 1000 get no tick at
		' the end.
		Call AppHelpers.Tick()
	End Sub
End Class
End Namespace

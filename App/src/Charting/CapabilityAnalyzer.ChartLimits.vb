' Derives per-segment control-chart centres, spreads and limits, then shows the charts that are
' switched on. ComputeChartLimits handles the range or standard-deviation chart and
' ComputeSpecLimits handles the mean chart. Each writes its results into _chartParams, widens the
' shared plot extents and fits a regression line per segment through ControlChartHelpers. The
' extents are only ever widened, never reset here, so they must hold starting values before either
' routine runs. RenderCharts then appends a note and draws each enabled chart, grouping raw
' observation values by segment for histograms.
Option Strict Off
Option Explicit On
Namespace Charting

Partial Friend NotInheritable Class CapabilityAnalyzer
	
	Private Sub ComputeChartLimits()
		
		For _segmentIndex = 1 To _segmentCount2
			' A RangeChart of 0 takes the range branch. Here the spread is ThirdMeanConstant times
			' the segment sigma, the other candidate uses the factor looked up from _sigmaFactors
			' by mincount, and the larger one becomes rsigma. For example, a constant of 2, a
			' looked-up factor of 3 and a sigma of 0.4 give 0.8 and 1.2, so rsigma is 1.2.
			If _chartParams.RangeChart = 0 Then
				_d3Constant = _chartParams.ThirdMeanConstant
				_cursorX = _cursorY
				_totalCount = MathHelper2.LookupSigmaFactor(_chartParams.mincount(_segmentIndex), _sigmaFactors)
				_tickOffset = MathHelper2.LookupValueFactor(_chartParams.mincount(_segmentIndex), _valuesArray)
				_labelOffset = MathHelper.Larger(_cursorX, _tickOffset)
				_chartCenter = _centerFactorTable(_segmentIndex, _chartType)
				_spreadSigma = _d3Constant * _segmentSigmas(_segmentIndex, _chartType)
				_dotRadius = _totalCount * _segmentSigmas(_segmentIndex, _chartType)
				_combinedSpread = MathHelper.Larger(_spreadSigma, _dotRadius)
				_spreadAxisMin = _rangePlotMin
				_spreadAxisMax = _rangePlotMax
			Else
				' Any other RangeChart value takes the standard-deviation branch. It uses
				' FirstMeanConstant and a factor scaled from ComputeF1Factor, and it reads the
				' centre from _covarianceMatrix rather than _centerFactorTable.
				_yAxisMax = _plotLeft
				_barWidth = _chartParams.FirstMeanConstant
				_plotRight = MathHelper2.ComputeF1Factor(_chartParams.mincount(_segmentIndex))
				_barHeight = MathHelper2.LookupScaledFactor(_chartParams.mincount(_segmentIndex), _plotRight)
				_countCorrection = MathHelper.Larger(_yAxisMax, _plotRight)
				_f1Factor = MathHelper.Larger(_barWidth, _barHeight)
				_chartCenter = _covarianceMatrix(_segmentIndex, _chartType)
				_spreadSigma = _barWidth * _segmentSigmas(_segmentIndex, _chartType)
				_dotRadius = _barHeight * _segmentSigmas(_segmentIndex, _chartType)
				_combinedSpread = MathHelper.Larger(_spreadSigma, _dotRadius)
				_spreadAxisMin = _sdPlotMin
				_spreadAxisMax = _sdPlotMax
			End If
			_chartParams.rcenter(_segmentIndex) = _chartCenter
			_chartParams.rsigma(_segmentIndex) = _combinedSpread
			
			If _chartParams.PrimaryMult <> 0 Then
				' Primary limits use _spreadSigma (factor times the segment spread), not
				' _combinedSpread. For example, a centre of 5, PrimaryMult 3 and _spreadSigma 1.2 give
				' limits of 8.6 and 1.4.
				_limitUpper = _chartCenter + _chartParams.PrimaryMult * _spreadSigma
				_limitLower = _chartCenter - _chartParams.PrimaryMult * _spreadSigma
				
				' Range charts store their limits in the rbar pair and other charts in the sbar
				' pair. The unused pair is set to zero, so a segment does not keep limits of the
				' other chart type.
				If _chartParams.RangeChart = 0 Then
					If _rangePlotMax < _limitUpper Then _rangePlotMax = _limitUpper
					If _rangePlotMin > _limitLower Then _rangePlotMin = _limitLower
					_chartParams.rbarLow(_segmentIndex) = _limitLower
					_chartParams.rbarUp(_segmentIndex) = _limitUpper
					_chartParams.sbarLow(_segmentIndex) = 0
					_chartParams.sbarUp(_segmentIndex) = 0
				Else
					If _sdPlotMax < _limitUpper Then _sdPlotMax = _limitUpper
					If _sdPlotMin > _limitLower Then _sdPlotMin = _limitLower
					_chartParams.rbarLow(_segmentIndex) = 0
					_chartParams.rbarUp(_segmentIndex) = 0
					_chartParams.sbarLow(_segmentIndex) = _limitLower
					_chartParams.sbarUp(_segmentIndex) = _limitUpper
				End If
			End If
			
			AppHelpers.Tick()
			
			' Secondary limits only widen the extents. They are scaled by _combinedSpread and are not
			' stored in the chart parameters.
			If _chartParams.SecondaryFlag Then
				_limitUpper = _chartCenter + _chartParams.SecondaryMult * _combinedSpread
				_limitLower = _chartCenter - _chartParams.SecondaryMult * _combinedSpread
				
				If _chartParams.RangeChart = 0 Then
					If _rangePlotMax < _limitUpper Then _rangePlotMax = _limitUpper
					If _rangePlotMin > _limitLower Then _rangePlotMin = _limitLower
				Else
					If _sdPlotMax < _limitUpper Then _sdPlotMax = _limitUpper
					If _sdPlotMin > _limitLower Then _sdPlotMin = _limitLower
				End If
			End If
			
			' The fitted coefficients go to this segment's arbar and brbar elements. The mean
			' chart uses axbar and BxBar instead.
			Call ControlChartHelpers.ComputeRegressionLine(_segmentIndex, _chartParams.obscount, _chartParams.ChartType, _chartParams.RangeChart, _observations, _chartParams.arbar(_segmentIndex), _chartParams.brbar(_segmentIndex), _panelForm)
			
			AppHelpers.Tick()
		Next 
	End Sub
	
	Private Sub ComputeSpecLimits()
		
		' Spec limits enter the mean-chart extents only when showspecs is 1. UpperSpecFlag must
		' equal -1 (True), while any nonzero LowerSpecFlag counts.
		If _chartParams.showspecs = 1 Then
			If _chartParams.UpperSpecFlag = -1 Then
				
				Call MathHelper.UpdateMinMax(_chartParams.UpperSpec, _meanPlotMin, _meanPlotMax)
			End If
			If _chartParams.LowerSpecFlag Then
				
				Call MathHelper.UpdateMinMax(_chartParams.LowerSpec, _meanPlotMin, _meanPlotMax)
			End If
		End If
		
		
		' The root of MaxCount is the same for every segment, so it is taken once before the loop.
		_sqrtMaxCount = Math.Sqrt(_chartParams.MaxCount)
		For _segmentIndex = 1 To _segmentCount2
			' A nonzero FixedMeanInt takes the centre from column 0 of _segmentCenters. Otherwise it
			' comes from column 1.
			If _chartParams.FixedMeanInt <> 0 Then
				_chartCenter = _segmentCenters(_segmentIndex, 0)
			Else
				_chartCenter = _segmentCenters(_segmentIndex, 1)
			End If
			
			_chartParams.XCenter(_segmentIndex) = _chartCenter
			_chartParams.XSigma(_segmentIndex) = _segmentSigmas(_segmentIndex, _chartType) / _sqrtMaxCount
			' The stored limits use XSigma, which is based on MaxCount, but the plot extents use
			' each segment's own mincount. A smaller mincount therefore makes the axis wider than
			' the stored limits. For example, sigma 2, MaxCount 4, mincount 1, PrimaryMult 3 and
			' centre 10 give limits of 13 and 7, but extents of at least 4 to 16.
			If _chartParams.PrimaryMult <> 0 Then
				_chartParams.xbarUp(_segmentIndex) = _chartCenter + _chartParams.PrimaryMult * _chartParams.XSigma(_segmentIndex)
				_chartParams.xbarLow(_segmentIndex) = _chartCenter - _chartParams.PrimaryMult * _chartParams.XSigma(_segmentIndex)
				
				_limitHalfWidth = _chartParams.PrimaryMult * _segmentSigmas(_segmentIndex, _chartType) / Math.Sqrt(_chartParams.mincount(_segmentIndex))
				If _meanPlotMax < _chartCenter + _limitHalfWidth Then _meanPlotMax = _chartCenter + _limitHalfWidth
				If _meanPlotMin > _chartCenter - _limitHalfWidth Then _meanPlotMin = _chartCenter - _limitHalfWidth
			End If
			
			' The secondary limits are computed into _secondaryUpper and _secondaryLower, and the
			' extents widen again by a half width based on mincount.
			If _chartParams.SecondaryFlag Then
				_secondaryUpper = _chartCenter + _chartParams.SecondaryMult * _chartParams.XSigma(_segmentIndex)
				_secondaryLower = _chartCenter - _chartParams.SecondaryMult * _chartParams.XSigma(_segmentIndex)
				_limitHalfWidth = _chartParams.SecondaryMult * _segmentSigmas(_segmentIndex, _chartType) / Math.Sqrt(_chartParams.mincount(_segmentIndex))
				If _meanPlotMax < _chartCenter + _limitHalfWidth Then _meanPlotMax = _chartCenter + _limitHalfWidth
				If _meanPlotMin > _chartCenter - _limitHalfWidth Then _meanPlotMin = _chartCenter - _limitHalfWidth
			End If
			
			' The mean chart's coefficients go to this segment's axbar and BxBar elements.
			Call ControlChartHelpers.ComputeRegressionLine(_segmentIndex, _chartParams.obscount, _chartParams.ChartType, _chartParams.RangeChart, _observations, _chartParams.axbar(_segmentIndex), _chartParams.BxBar(_segmentIndex), _panelForm)
			
		Next 
		
	End Sub
	
	Private Sub RenderCharts()
		
		Dim histogramData() As Double
		Dim valueCount As Integer
		Dim segmentData() As Double
		Dim segmentValueCount As Integer
		
		With Me._panelForm
			RichTextHelper.AppendNote(.RichTextBox_Notes, _captions(46))
			
		End With
		
		' _chartState is set to 1 before each time-series chart and to 2 before the histogram. For
		' the histogram it selects which _codeArray entry is passed to the dialog.
		If _chartParams.ShowXBARplot Then
			_chartState = 1
			BuildXbarPlot()
		End If
		If _chartParams.ShowEwmaXbar Then
			_chartState = 1
			BuildEwmaPlot()
		End If
		If _chartParams.ShowMA Then
			_chartState = 1
			BuildMovingAveragePlot()
		End If
		
		If _chartParams.showCusum Then
			_chartState = 1
			DrawXbarChart()
		End If
		If _chartParams.ShowRplot Then
			_chartState = 1
			DrawRangeChart()
		End If
		If _chartParams.ShowEwmaR Then
			_chartState = 1
			DrawEwmaChart()
		End If
		
		If _chartParams.ShowHistogram Then
			_chartState = 2
			
			' A NumSegments of 0 or 1 pools the raw values of every observation with a positive
			' Segment into one histogram. Observations with Segment 0 or below are left out.
			Select Case _chartParams.CalcRows.NumSegments
				Case 0, 1
					' The buffer is sized for NumVars values per observation and filled from index
					' 1, so element 0 stays unused. The fill assumes there are no more than
					' NumVars times obscount raw values in all.
					ReDim histogramData(_chartParams.NumVars * _chartParams.obscount)
					valueCount = 0
					For _obsIndex = 1 To _chartParams.obscount
						If _observations(_obsIndex).Segment > 0 Then
							For _colorIndex = 1 To _observations(_obsIndex).NumRawData
								valueCount = valueCount + 1
								histogramData(valueCount) = _observations(_obsIndex).RawData(_colorIndex)
							Next 
						End If
					Next 
					
					' Trimming keeps only the filled slots. For example, two qualifying
					' observations of two values each shrink a six-slot buffer to four.
					ReDim Preserve histogramData(valueCount)
					
					Call PlotDialogs.ShowHistogram("", _chartRecords(20).Values(0), CInt(_chartRecords(21).Values(0)), _chartRecords(20).ValueCount, _codeArray(_chartState), _axisLabels, valueCount, histogramData, StringTable2.GetText(39110), StringTable2.GetText(173078), _panelForm)
				Case Else
					' With several segments, each segment gets its own histogram of only its own
					' observations. The title names the row range for InputType 1, the segment
					' number for StageType 1, and otherwise uses the caption alone.
					For _segmentIndex = 1 To _chartParams.CalcRows.NumSegments
						' The buffer is re-created for each segment, so values from the previous
						' segment never carry over.
						ReDim segmentData(_chartParams.NumVars * _chartParams.obscount)
						If _chartParams.InputType = 1 Then
							_currentLabel = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(_segmentIndex) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(_segmentIndex) & _captionText
						ElseIf _chartParams.StageType = 1 Then 
							_currentLabel = _captionText & StringTable2.GetText(820110) & _segmentIndex
						Else
							_currentLabel = _captionText
						End If
						
						segmentValueCount = 0
						For _obsIndex = 1 To _chartParams.obscount
							If _observations(_obsIndex).Segment = _segmentIndex Then
								For _colorIndex = 1 To _observations(_obsIndex).NumRawData
									segmentValueCount = segmentValueCount + 1
									segmentData(segmentValueCount) = _observations(_obsIndex).RawData(_colorIndex)
								Next 
							End If
						Next 
						
						ReDim Preserve segmentData(segmentValueCount)
						
						Call PlotDialogs.ShowHistogram("", _chartRecords(20).Values(0), CInt(_chartRecords(21).Values(0)), _chartRecords(20).ValueCount, _codeArray(_chartState), _axisLabels, segmentValueCount, segmentData, StringTable2.GetText(39110) & _currentLabel, StringTable2.GetText(173078), _panelForm)
					Next 
			End Select
			
			
		End If
	End Sub
End Class
End Namespace

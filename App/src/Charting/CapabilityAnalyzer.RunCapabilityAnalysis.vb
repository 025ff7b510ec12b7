' Computes process-capability statistics for each segment of a chart and stores them in
' `_chartParams`. For each segment it first sets the mean, sigma and limit lines. It then scans
' all observations, keeps the valid values that belong to the segment, counts those outside the
' spec limits and tallies each value into one of seven sigma-band buckets. It next runs normality
' tests on the sorted values and builds histogram bins from the bucket counts. Finally it derives
' z-scores, Cpk and Cp with confidence intervals, using the shared `_alpha`.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Namespace Charting
Partial Friend NotInheritable Class CapabilityAnalyzer
	
	
	Private Sub RunCapabilityAnalysis()
		
		Dim lp As Boolean
		' Step size by which the shared `_baselineValues` buffer grows when a segment has more
		' values than `_capacity`.
		Const maxalloc As Short = 100
		
		RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captions(135))
		
		For _segmentIndex = 1 To _segmentCount2
			
			' A nonzero `FixedMeanInt` takes the center from column 0 of `_segmentCenters`;
			' otherwise column 1 is used.
			If _chartParams.FixedMeanInt <> 0 Then
				_chartParams.Mean(_segmentIndex) = _segmentCenters(_segmentIndex, 0)
			Else
				_chartParams.Mean(_segmentIndex) = _segmentCenters(_segmentIndex, 1)
			End If
			_chartParams.Sigma(_segmentIndex) = _segmentSigmas(_segmentIndex, _chartType)
			_chartParams.PrcntUs(_segmentIndex) = 0
			_chartParams.PrcntLs(_segmentIndex) = 0
			
			' The 3-sigma limits are set only for a positive sigma. The 4-sigma limits below are
			' always set and collapse onto the mean when sigma is zero.
			If _chartParams.Sigma(_segmentIndex) > 0 Then
				
				_chartParams.cl3Lower(_segmentIndex) = _chartParams.Mean(_segmentIndex) - 3 * _chartParams.Sigma(_segmentIndex)
				_chartParams.cl3upper(_segmentIndex) = _chartParams.Mean(_segmentIndex) + 3 * _chartParams.Sigma(_segmentIndex)
				
			End If
			
			_chartParams.cl4lower(_segmentIndex) = _chartParams.Mean(_segmentIndex) - 4 * _chartParams.Sigma(_segmentIndex)
			_chartParams.cl4upper(_segmentIndex) = _chartParams.Mean(_segmentIndex) + 4 * _chartParams.Sigma(_segmentIndex)
			_chartParams.capcount(_segmentIndex) = 0
			' `_cycleCount` restarts for each segment, but `_baselineValues` and `_capacity` carry
			' over, so the buffer only grows.
			_cycleCount = 0
			
			For _obsIndex = 1 To _chartParams.obscount
				
				' Every 1000th observation calls `Tick` and appends a progress note showing the
				' index.
				If _obsIndex Mod 1000 = 0 Then
					AppHelpers.Tick()
					RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & _obsIndex)
				End If
				
				If _observations(_obsIndex).Segment = _segmentIndex Then
					
					If _chartParams.UseRuns = 0 Then
						_histogramCount = 0
					Else
						_histogramCount = _observations(_obsIndex).Xruns
						If _histogramCount = 0 Then _histogramCount = _observations(_obsIndex).Rruns
					End If
					
					If _observations(_obsIndex).Count > 0 And _histogramCount = 0 Then
						
						' `InputType` 0 reads `SubgroupSize` values plus per-value missing flags;
						' other types read `NumVars` values through `_valueItems`.
						If _chartParams.InputType = 0 Then
							ReDim _flagArray(_chartParams.SubgroupSize)
							ExportHelpers.CollectMissingFlags(_observations(_obsIndex).Row, _chartParams.SubgroupSize, _cells, _flagArray, _rawValues, _pageWidth)
						Else
							ExportHelpers.ApplyRowValues(_observations(_obsIndex).Row, _chartParams.NumVars, _valueItems, _rawValues, _pageWidth)
						End If
						
						For _colorIndex = 1 To _chartParams.NumVars
							If _chartParams.InputType = 0 Then
								_baselineValue = _rawValues(_colorIndex)
								lp = _flagArray(_colorIndex)
							Else
								_baselineValue = _rawValues(_valueItems(_colorIndex).VarNo)
								' For the other input types, a value at or below -1.7E+308 marks a
								' missing reading.
								If _baselineValue > -1.7E+308 Then
									lp = False
								Else
									lp = True
								End If
							End If
							
							If Not lp Then
								
								' An upper-spec breach is counted only when `UpperSpecFlag` is
								' exactly -1, while any nonzero `LowerSpecFlag` enables the lower
								' check.
								If _chartParams.UpperSpecFlag = -1 Then
									If _baselineValue > _chartParams.UpperSpec Then _chartParams.PrcntUs(_segmentIndex) = _chartParams.PrcntUs(_segmentIndex) + 1
								End If
								
								If _chartParams.LowerSpecFlag <> 0 Then
									If _baselineValue < _chartParams.LowerSpec Then _chartParams.PrcntLs(_segmentIndex) = _chartParams.PrcntLs(_segmentIndex) + 1
								End If
								
								_cycleCount = _cycleCount + 1
								
								' Example: once the buffer holds 100 values, the 101st raises
								' `_capacity` to 200 and `ReDim Preserve` keeps the earlier
								' values.
								If _cycleCount > _capacity Then
									
									_capacity = _capacity + maxalloc
									ReDim Preserve _baselineValues(_capacity)
									
								End If
								
								_baselineValues(_cycleCount) = _baselineValue
								_chartParams.capcount(_segmentIndex) = _chartParams.capcount(_segmentIndex) + 1
								
								' Standardizes the value against the segment; with zero sigma
								' every value gets z = 0 and lands in bucket 5.
								If _chartParams.Sigma(_segmentIndex) > 0 Then
									_observedValue = (_baselineValue - _chartParams.Mean(_segmentIndex)) / _chartParams.Sigma(_segmentIndex)
								Else
									_observedValue = 0
								End If
								
								' Bucket k holds z in [k-5.5, k-4.5). For example, z = 0.5 gives
								' `Int(600) \ 100 = 6`, and z = -0.51 gives `Int(499) \ 100 = 4`.
								_bucket = Int(_observedValue * 100 + 550) \ 100
								
								' Clamping folds the tails together, so bucket 2 collects every z
								' below -2.5 and bucket 8 every z of 2.5 or more.
								If _bucket < 2 Then
									_bucket = 2
								ElseIf _bucket > 8 Then 
									_bucket = 8
								End If
								
								_chartParams.Freq(_segmentIndex, _bucket) = _chartParams.Freq(_segmentIndex, _bucket) + 1
								
							End If
							
						Next _colorIndex
					End If
				End If
			Next _obsIndex
			
			' ComputeShapiroWilk is given sorted values and runs only with more than two of them.
			If _cycleCount > 2 Then
				RankUtilities.SortValues2((_cycleCount), _baselineValues)
				ShapiroWilkHelper.ComputeShapiroWilk(_cycleCount, _baselineValues, _shapiroW, _shapiroProb, _fontIndex)
			End If
			
			' The skewness test runs only with at least 8 values and reuses the array sorted
			' above, with option 2.
			If _cycleCount >= 8 Then ShapiroWilkHelper.ComputeSkewnessTest(_cycleCount, _baselineValues, 2, _tailTestZ, _tailTestProb, _fontIndex)
			
			Call AppHelpers.Tick()
			
			If _chartParams.capcount(_segmentIndex) > 0 Then
				
				' Turns the breach counts into percentages of the segment's kept values, for
				' example 3 of 60 gives 5.
				_chartParams.PrcntUs(_segmentIndex) = (_chartParams.PrcntUs(_segmentIndex) / _chartParams.capcount(_segmentIndex)) * 100
				_chartParams.PrcntLs(_segmentIndex) = (_chartParams.PrcntLs(_segmentIndex) / _chartParams.capcount(_segmentIndex)) * 100
				_centerValue = 0
				
				' Buckets 2 to 8 map to bins 1 to 7. The outer bins get only their inner edge at
				' ±2.5 sigma; the middle bins take their edges from `_deviationArray`.
				For _bucket = 2 To 8
					
					_binIndex = _bucket - 1
					
					If _bucket = 2 Then
						
						_binBoundary = -2.5 * _chartParams.Sigma(_segmentIndex) + _chartParams.Mean(_segmentIndex)
						_chartParams.bin(_segmentIndex, _binIndex).Lower = _binBoundary
						
					ElseIf _bucket = 8 Then 
						
						_binBoundary = 2.5 * _chartParams.Sigma(_segmentIndex) + _chartParams.Mean(_segmentIndex)
						_chartParams.bin(_segmentIndex, _binIndex).Upper = _binBoundary
						
					Else
						
						_lowerZ = _deviationArray(_bucket - 1)
						_upperZ = _deviationArray(_bucket)
						_binBoundary = _lowerZ * _chartParams.Sigma(_segmentIndex) + _chartParams.Mean(_segmentIndex)
						_binUpperBoundary = _upperZ * _chartParams.Sigma(_segmentIndex) + _chartParams.Mean(_segmentIndex)
						_chartParams.bin(_segmentIndex, _binIndex).Lower = _binBoundary
						_chartParams.bin(_segmentIndex, _binIndex).Upper = _binUpperBoundary
						
					End If
					
					' `_centerValue` ends as the total count across all seven buckets.
					_centerValue = _centerValue + _chartParams.Freq(_segmentIndex, _bucket)
					
					_chartParams.bincount(_segmentIndex, _binIndex) = _chartParams.Freq(_segmentIndex, _bucket)
					
				Next _bucket
				
				' Closes the outer bins by copying the facing edges of their neighbors, so bins 1
				' and 7 end up with both bounds.
				_chartParams.bin(_segmentIndex, 1).Upper = _chartParams.bin(_segmentIndex, 2).Lower
				_chartParams.bin(_segmentIndex, 7).Lower = _chartParams.bin(_segmentIndex, 6).Upper
				
			End If
			
			Call AppHelpers.Tick()
			
			If _chartParams.Sigma(_segmentIndex) > 0 Then
				
				If _chartParams.LowerSpecFlag <> 0 Then
					' `cpk1` is (mean − LSL)/(3σ). For example, mean 10, σ 1 and LSL 7 give zlower
					' = -3 and `cpk1` = 1.
					_chartParams.zlower(_segmentIndex) = (_chartParams.LowerSpec - _chartParams.Mean(_segmentIndex)) / _chartParams.Sigma(_segmentIndex)
					_chartParams.cpk1(_segmentIndex) = (-_chartParams.zlower(_segmentIndex)) / 3
				End If
				
				If _chartParams.UpperSpecFlag <> 0 Then
					_chartParams.zupper(_segmentIndex) = (_chartParams.UpperSpec - _chartParams.Mean(_segmentIndex)) / _chartParams.Sigma(_segmentIndex)
					_chartParams.cpk2(_segmentIndex) = _chartParams.zupper(_segmentIndex) / 3
				End If
				
				If _chartParams.TargetFlag <> 0 Then _chartParams.ztarget(_segmentIndex) = (_chartParams.Target - _chartParams.Mean(_segmentIndex)) / _chartParams.Sigma(_segmentIndex)
				
				' `Cpk` is the smaller of the two one-sided values when both flags are -1,
				' otherwise the single one present. With USL 14 in the example, `cpk2` = 1.333, so
				' `Cpk` = 1.
				If _chartParams.LowerSpecFlag = -1 Or _chartParams.UpperSpecFlag = -1 Then
					
					If _chartParams.LowerSpecFlag = -1 Then
						
						If _chartParams.UpperSpecFlag = -1 Then
							
							If _chartParams.cpk1(_segmentIndex) < _chartParams.cpk2(_segmentIndex) Then
								_chartParams.cpk(_segmentIndex) = _chartParams.cpk1(_segmentIndex)
							Else
								_chartParams.cpk(_segmentIndex) = _chartParams.cpk2(_segmentIndex)
							End If
							
						Else
							_chartParams.cpk(_segmentIndex) = _chartParams.cpk1(_segmentIndex)
						End If
						
					Else
						_chartParams.cpk(_segmentIndex) = _chartParams.cpk2(_segmentIndex)
					End If
					
					' The variance uses df = n − 1 and divides by df − 2, so n = 3 divides by
					' zero. For n = 2 the variance is negative, and `Abs` keeps the square root
					' real.
					If _chartParams.capcount(_segmentIndex) > 1 Then
						_degreesOfFreedom = _chartParams.capcount(_segmentIndex) - 1
						_cpkVariance = ((_chartParams.cpk(_segmentIndex) * _chartParams.cpk(_segmentIndex)) / (2 * (_degreesOfFreedom - 2))) * (1 + (6 / _degreesOfFreedom))
						_cpkVariance = _cpkVariance + _degreesOfFreedom / (9 * (_degreesOfFreedom - 2)) / _chartParams.capcount(_segmentIndex)
						_sigmaValue = MathHelper2.NormalQuantile(_alpha / 2)
						' The half-width is added for `cpkLower` and subtracted for `cpkUpper`, so
						' the labels match only when the quantile at `_alpha`/2 is negative, as a
						' lower-tail normal quantile is for `_alpha` below 1.
						_cpkVariance = _sigmaValue * System.Math.Sqrt(System.Math.Abs(_cpkVariance))
						_chartParams.cpkLower(_segmentIndex) = _chartParams.cpk(_segmentIndex) + _cpkVariance
						_chartParams.cpkUpper(_segmentIndex) = _chartParams.cpk(_segmentIndex) - _cpkVariance
					End If
				End If
				
				If _chartParams.LowerSpecFlag = -1 And _chartParams.UpperSpecFlag = -1 Then
					' `Cp` = (USL − LSL)/(6σ). For example, zupper 4 and zlower -3 give 7/6 ≈
					' 1.167.
					_chartParams.CpValues(_segmentIndex) = (_chartParams.zupper(_segmentIndex) - _chartParams.zlower(_segmentIndex)) / 6
					If _chartParams.capcount(_segmentIndex) > 1 Then
						_degreesOfFreedom = _chartParams.capcount(_segmentIndex) - 1
						' The `Cp` bounds scale `Cp` by the square root of the chi-square quantile
						' over df, at `_alpha`/2 and 1 − `_alpha`/2, with n − 1 degrees of
						' freedom.
						_lowerQuantile = MathHelper2.InverseChiSquare(_alpha / 2, _chartParams.capcount(_segmentIndex) - 1)
						_lineWidth = MathHelper2.InverseChiSquare(1 - _alpha / 2, _chartParams.capcount(_segmentIndex) - 1)
						_chartParams.cpLower(_segmentIndex) = _chartParams.CpValues(_segmentIndex) * System.Math.Sqrt(System.Math.Abs(_lowerQuantile / _degreesOfFreedom))
						_chartParams.cpUpper(_segmentIndex) = _chartParams.CpValues(_segmentIndex) * System.Math.Sqrt(System.Math.Abs(_lineWidth / _degreesOfFreedom))
					End If
				End If
				
			End If
			
			Call AppHelpers.Tick()
			
		Next _segmentIndex
	End Sub
End Class
End Namespace

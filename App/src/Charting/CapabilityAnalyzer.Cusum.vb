' Builds the per-subgroup values a capability chart draws: tabular cusum sums per segment, the
' exported subgroup mean and dispersion values, the report header text, and the X and range or
' standard-deviation control limits. The methods share class fields rather than passing arguments.
' Chief among these are the _observations array, indexed 1 to obscount, and _chartParams, whose
' per-segment Mean entries ComputeControlLimits reuses as scratch. A subgroup belongs to a segment
' when the absolute value of its Segment matches, so a negative segment number still counts. Long
' loops append a progress note and call AppHelpers.Tick every 1000 observations.
Namespace Charting
Partial Friend NotInheritable Class CapabilityAnalyzer

#Region " Private Global Variables "

#End Region


	''' <summary>
	''' Runs a separate two-sided cusum for each segment. The sums restart at zero, or at the head
	''' start, and only subgroups of that segment feed them.
	''' </summary>
	Private Sub ComputeCusumStatistics()
		Dim firstPoint As Boolean

		' The plotting bounds are seeded at -H and +H, so they cover at least the decision
		' interval before any cusum value is passed in.
		_cusumHLimit = _chartParams.CusumH
		_negativeCusumHLimit = -_chartParams.CusumH

		For _segmentIndex = 1 To _segmentCount2 Step 1

			' A segment whose sigma is zero or below is skipped, which also keeps the division in
			' the z step from dividing by zero.
			If _chartParams.showCusum = 1 And _chartParams.XSigma(_segmentIndex) > 0 Then
				RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captions(120))
				_upperCusum = 0
				_lowerCusum = 0
				firstPoint = True

				' First find which subgroups are in the selected segment.
				For _obsIndex = 1 To _chartParams.obscount Step 1

					If _obsIndex Mod 1000 = 0 Then
						Call AppHelpers.Tick()
						RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_obsIndex))
					End If

					If (System.Math.Abs(_observations(_obsIndex).Segment) = _segmentIndex) Then

						If (_observations(_obsIndex).Count = 0) Then

							' If a subgroup has a zero count, the cusum is set as missing.
							_observations(_obsIndex).Cusum.Upper = -1.7E+308
							_observations(_obsIndex).Cusum.Lower = -1.7E+308
						Else
							' Start cusum
							If firstPoint Then
								' The head start of H/2 (for example 2.5 when H is 5) is applied
								' once per segment, at its first non-empty subgroup.
								If _chartParams.CuSumStart <> 0 Then
									_upperCusum = _chartParams.CusumH / 2
									_lowerCusum = _chartParams.CusumH / 2
								End If
								firstPoint = False
							End If

							' Standardises the subgroup mean against its segment's center and
							' sigma.
							_zValue = (_observations(_obsIndex).xbar - _chartParams.XCenter(_segmentIndex)) / _chartParams.XSigma(_segmentIndex)

							' With K 0.5, a head start of 2.5 and z 1.2, the upper sum is max(0,
							' 1.2-0.5+2.5) = 3.2 and the lower is max(0, -1.2-0.5+2.5) = 0.8.
							_upperCusum = MathHelper.Larger(0, (_zValue - _chartParams.CuSumK + _upperCusum))
							_lowerCusum = MathHelper.Larger(0, (-_zValue - _chartParams.CuSumK + _lowerCusum))


							' Values are stored before the restart below, so a point that crosses
							' H still shows its crossing value. The lower sum is stored negated so
							' it plots below zero, and 0.8 becomes -0.8.
							_observations(_obsIndex).Cusum.Upper = _upperCusum
							_observations(_obsIndex).Cusum.Lower = (-_lowerCusum)


							' Collect the maximum cusum values.
							MathHelper.UpdateMinMax(_upperCusum, _negativeCusumHLimit, _cusumHLimit)
							MathHelper.UpdateMinMax((-_lowerCusum), _negativeCusumHLimit, _cusumHLimit)


							' After a crossing, restart mode 0 resets the sum to zero and mode 1
							' resets it to H/2. Any other mode leaves it accumulating.
							If (_upperCusum > _chartParams.CusumH) Then
								If (_chartParams.CuSumRestart = 0) Then
									_upperCusum = 0
								ElseIf (_chartParams.CuSumRestart = 1) Then
									_upperCusum = _chartParams.CusumH / 2
								End If
							End If

							If (_lowerCusum > _chartParams.CusumH) Then
								If (_chartParams.CuSumRestart = 0) Then
									_lowerCusum = 0
								ElseIf (_chartParams.CuSumRestart = 1) Then
									_lowerCusum = _chartParams.CusumH / 2
								End If
							End If
						End If
					End If
				Next

				Call AppHelpers.Tick()
			End If
		Next

	End Sub

	''' <summary>
	''' Writes each subgroup's mean as value 1 and its dispersion as value 2 through
	''' ExportHelpers.StoreResultValue, keyed by the subgroup's Row. It does nothing when no cells
	''' are selected.
	''' </summary>
	Private Sub RecalculateXbarAndRange()

		If _cellIndexCount = 0 Then Exit Sub
		RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captions(49))

		_pairOrder(1) = 1
		For _columnIndex = 1 To _chartParams.obscount Step 1

			If _columnIndex Mod 1000 = 0 Then
				Call AppHelpers.Tick()
				RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_columnIndex))
			End If

			ExportHelpers.StoreResultValue(_observations(_columnIndex).xbar, 1, 1, _observations(_columnIndex).Row, _pairOrder, _cellIndices)
			' RangeChart 0 exports the range; any other value exports the standard deviation. This
			' matches the branch choice in ComputeControlLimits.
			If (_chartParams.RangeChart = 0) Then
				ExportHelpers.StoreResultValue(_observations(_columnIndex).Range, 2, 1, _observations(_columnIndex).Row, _pairOrder, _cellIndices)
			Else
				ExportHelpers.StoreResultValue(_observations(_columnIndex).StandardDeviation, 2, 1, _observations(_columnIndex).Row, _pairOrder, _cellIndices)
			End If
		Next
	End Sub

	Private Sub FillReportHeader()

		_heType.PageTitle.Title = _captions(1)
		_heType.PageTitle.Line1a = _captions(19)
		_heType.PageTitle.Line1b = _exportPath
		' String comparison against an empty string is true for any non-empty subtitle, so the
		' second line is set only when a subtitle exists.
		If (_chartParams.ReportSubTitle > "") Then
			_heType.PageTitle.Line2a = _captions(122)
			_heType.PageTitle.Line2b = _chartParams.ReportSubTitle
		End If

		_heType.PageTitle.Line3a = ""
		_heType.PageTitle.Line3b = ""

	End Sub

	''' <summary>
	''' Computes per-subgroup primary and secondary limits for the mean chart and for the dispersion
	''' chart. It tracks the overall low and high of each chart's limits for scaling.
	''' </summary>
	Private Sub ComputeControlLimits()

		' Returns when neither limit set is requested.
		If (_chartParams.PrimaryFlag + _chartParams.SecondaryFlag = 0) Then Exit Sub

		' Each pair is seeded with opposite extremes, so the first real limit replaces them.
		' _limitsMin and _gammaValue start at the largest value.
		_limitsMax = -1.7E+308
		_limitsMin = -_limitsMax
		_maxRangeLimit = -1.7E+308
		_gammaValue = -_maxRangeLimit

		For _obsIndex = 1 To _chartParams.obscount Step 1

			If _obsIndex Mod 1000 = 0 Then
				Call AppHelpers.Tick()
				RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_obsIndex))
			End If
			_segmentIndex = System.Math.Abs(_observations(_obsIndex).Segment)

			' Empty subgroups and those with segment 0 get no limits.
			If (_observations(_obsIndex).Count > 0) And (_segmentIndex > 0) Then
				' The segment sigma is scaled to the subgroup size. With a sigma of 2 and a count
				' of 4 this gives 1, and a PrimaryMult of 3 then puts the limits at mean plus or
				' minus 3.
				_sigmaEstimate = _segmentSigmas(_segmentIndex, _chartType) / System.Math.Sqrt(_observations(_obsIndex).Count)


				' FixedMeanInt 0 takes center column 1; any other value takes column 0.
				If (_chartParams.FixedMeanInt = 0) Then
					_chartParams.Mean(_segmentIndex) = _segmentCenters(_segmentIndex, 1)
				Else
					_chartParams.Mean(_segmentIndex) = _segmentCenters(_segmentIndex, 0)
				End If

				If (_chartParams.PrimaryFlag = 1) Then


					_limitWidth = _chartParams.PrimaryMult * _sigmaEstimate
					_observations(_obsIndex).XPriLimits.Upper = _chartParams.Mean(_segmentIndex) + _limitWidth
					_observations(_obsIndex).XPriLimits.Lower = _chartParams.Mean(_segmentIndex) - _limitWidth

					MathHelper.UpdateMinMax(_observations(_obsIndex).XPriLimits.Upper, _limitsMin, _
								_limitsMax)

					MathHelper.UpdateMinMax(_observations(_obsIndex).XPriLimits.Lower, _limitsMin, _
								_limitsMax)
				End If

				If (_chartParams.SecondaryFlag = 1) Then


					_limitWidth = _chartParams.SecondaryMult * _sigmaEstimate
					_observations(_obsIndex).XSecLimits.Upper = _chartParams.Mean(_segmentIndex) + _limitWidth
					_observations(_obsIndex).XSecLimits.Lower = _chartParams.Mean(_segmentIndex) - _limitWidth

					MathHelper.UpdateMinMax(_observations(_obsIndex).XSecLimits.Upper, _limitsMin, _
								_limitsMax)


					MathHelper.UpdateMinMax(_observations(_obsIndex).XSecLimits.Lower, _limitsMin, _
								_limitsMax)
				End If


				' Mean is overwritten here with the dispersion chart's center. After the loop,
				' each segment's Mean therefore holds that center, not the X center.
				If (_chartParams.RangeChart = 0) Then

					_chartParams.Mean(_segmentIndex) = _centerFactorTable(_segmentIndex, _chartType)
					' Full-size subgroups use the stored constant, while smaller ones compute
					' their factor from the count.
					If (_observations(_obsIndex).Count = _chartParams.MaxCount) Then
						_d3Factor = _chartParams.ThirdMeanConstant
					Else
						_d3Factor = MathHelper2.ComputeD3(_observations(_obsIndex).Count, _sigmaFactors)
					End If

					_sigmaEstimate = _d3Factor * _segmentSigmas(_segmentIndex, _chartType)

				Else

					If (_observations(_obsIndex).Count = _chartParams.MaxCount) Then
						_f1Factor = _chartParams.FirstMeanConstant
					Else
						_countCorrection = MathHelper2.ComputeBias(_observations(_obsIndex).Count)
						_f1Factor = MathHelper2.ComputeDenominator(_observations(_obsIndex).Count, _countCorrection)

					End If

					_chartParams.Mean(_segmentIndex) = _covarianceMatrix(_segmentIndex, _chartType)
					_sigmaEstimate = _f1Factor * _segmentSigmas(_segmentIndex, _chartType)
				End If
				If (_chartParams.PrimaryFlag = 1) Then
					_limitWidth = _chartParams.PrimaryMult * _sigmaEstimate
					_observations(_obsIndex).Rprilimits.Upper = _chartParams.Mean(_segmentIndex) + _limitWidth
					' Ranges and standard deviations cannot be negative, so a negative lower limit
					' is clamped to 0. A center of 4 with a width of 5 gives limits of 0 and 9.
					If ((_chartParams.Mean(_segmentIndex) - _limitWidth) < 0) Then
						_observations(_obsIndex).Rprilimits.Lower = 0
					Else
						_observations(_obsIndex).Rprilimits.Lower = _chartParams.Mean(_segmentIndex) - _limitWidth
					End If

					' Dispersion limits update their own pair of bounds, kept apart from the
					' X-chart pair _limitsMin and _limitsMax.
					MathHelper.UpdateMinMax(_observations(_obsIndex).Rprilimits.Upper, _gammaValue, _
								_maxRangeLimit)

					MathHelper.UpdateMinMax(_observations(_obsIndex).Rprilimits.Lower, _gammaValue, _
								_maxRangeLimit)
				End If

				If (_chartParams.SecondaryFlag = 1) Then
					_limitWidth = _chartParams.SecondaryMult * _sigmaEstimate
					_observations(_obsIndex).RSecLimits.Upper = _chartParams.Mean(_segmentIndex) + _limitWidth

					If ((_chartParams.Mean(_segmentIndex) - _limitWidth) < 0) Then
						_observations(_obsIndex).RSecLimits.Lower = 0
					Else
						_observations(_obsIndex).RSecLimits.Lower = _chartParams.Mean(_segmentIndex) - _limitWidth
					End If


					MathHelper.UpdateMinMax(_observations(_obsIndex).RSecLimits.Upper, _gammaValue, _
								_maxRangeLimit)

					MathHelper.UpdateMinMax(_observations(_obsIndex).RSecLimits.Lower, _gammaValue, _
								_maxRangeLimit)
				End If
			End If
		Next

		Call AppHelpers.Tick()

	End Sub


End Class
End Namespace

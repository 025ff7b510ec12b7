' Runs the run rules on each observation, segment by segment, stores the first flagged rule slot
' as its X or R run code, and counts the observations that carry one.
Namespace Charting
Partial Friend NotInheritable Class CapabilityAnalyzer


	Private Sub EvaluateRunExceptions()
		With _panelForm
            RichTextHelper.AppendNote(.RichTextBox_Notes, _captions(136))
		End With

		_chartParams.NumExceptions = 0



		' With UseRuns at zero only rule slot 1 is checked; otherwise slots 1 through 7 are.
		If _chartParams.UseRuns = 0 Then
			_rulerIndex = 1
		Else
			_rulerIndex = 7
		End If

		For _segmentIndex = 1 To _segmentCount2
			' EWMA and moving-average state starts over for each segment.
			_chartParams.EwmaFirstFlag = 0
			_chartParams.Newma = 0
			_chartParams.NewmaR = 0
			_chartParams.Nma = 0

			For _obsIndex = 1 To _chartParams.obscount
				If _obsIndex Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_obsIndex))
				End If

				' Segment numbers are matched by absolute value, so a negative segment still
				' belongs to its segment.
				If _segmentIndex = Math.Abs(_observations(_obsIndex).Segment) Then

                    ControlChartHelpers.EvaluateRunRules(_segmentIndex, _obsIndex, _chartType, _chartParams, _segmentCenters, _segmentSigmas, _centerFactorTable, _covarianceMatrix, _observations, _offsetIndices, _panelForm)


					' The lowest nonzero slot wins: if slots 3 and 5 are set, the run code is 3.
					For _colorIndex = 1 To _rulerIndex
						If _offsetIndices(_colorIndex) <> 0 Then
							If (_chartParams.ChartType = 1) Then
								_observations(_obsIndex).Xruns = _colorIndex
							Else
								_observations(_obsIndex).Rruns = _colorIndex
							End If

							Exit For
						End If
					Next


					If _observations(_obsIndex).Xruns <> 0 Or _observations(_obsIndex).Rruns <> 0 Then
						_chartParams.NumExceptions = _chartParams.NumExceptions + 1
					End If
				End If
			Next
            AppHelpers.Tick()
		Next

	End Sub

End Class
End Namespace

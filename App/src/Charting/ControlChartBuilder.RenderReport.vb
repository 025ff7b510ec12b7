' Produces the control-chart report by writing notes and charts to the panel in a fixed order. The
' page index is reset first. In Version 2, each enabled plot builder runs in turn, then histograms
' of raw data, and then the first section block. A loop over phases 1 to EndColumn then writes
' each phase's title-dependent output for either version. Section names are built once at the end.
' The methods share StartColumn, TitleFontName, AxisFormat and Header flags rather than taking
' arguments, so each value must be set before the builder that reads it.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Friend NotInheritable Class ControlChartBuilder

	Private Sub RenderReport()

		' Reset before any chart or section is produced, so later output counts pages from zero.
		ReportSettings.LayoutSettings.PageIndex = 0

		RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(33))

		RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(46))

		' Each enabled plot is built in this fixed order, with StartColumn set to 1 just before
		' every builder.
		If Version = 2 Then
			If _parameters.ShowXBARplot <> 0 Then

				StartColumn = 1
				BuildXbarPlot()
			End If

			If _parameters.ShowEwmaXbar <> 0 Then
				StartColumn = 1
				BuildEwmaPlot()
			End If

			If _parameters.ShowMA <> 0 Then
				StartColumn = 1
				BuildMovingAveragePlot()
			End If

			If _parameters.showCusum <> 0 Then
				StartColumn = 1
				BuildCusumChart()
			End If

			If _parameters.ShowRplot <> 0 Then
				StartColumn = 1
				BuildRangeChart()
			End If

			If _parameters.ShowEwmaR <> 0 Then
				StartColumn = 1
				BuildEwmaChart()
			End If

			If _parameters.ShowHistogram <> 0 Then
				StartColumn = 2
				Dim rstr As String = ""
				' The spec and target values are added to the label only when
				' ItemRecords(203).Values(0) is nonzero, each one behind its own flag and prefixed
				' with the same string-table text.
				If ItemRecords(203).Values(0) <> 0 Then
					If _parameters.LowerSpecFlag <> 0 Then rstr += StringTable2.GetText(50052) + _parameters.LowerSpec.ToString
					If _parameters.TargetFlag <> 0 Then rstr += StringTable2.GetText(50052) + _parameters.Target.ToString
					If _parameters.UpperSpecFlag <> 0 Then rstr += StringTable2.GetText(50052) + _parameters.UpperSpec.ToString
				End If

				Dim Y() As Double

				' With zero or one segment, points in every segment above 0 go into one histogram.
				' With more segments, each segment gets its own histogram.
				Select Case _parameters.CalcRows.NumSegments
					Case 0, 1

						' NumVars times obscount is only an upper bound. Filling starts at index
						' 1, so element 0 is unused.
						ReDim Y(_parameters.NumVars * _parameters.obscount)
						Dim Ytemp As Integer

						Ytemp = 0

						For _pointIndex = 1 To _parameters.obscount

							If _points(_pointIndex).Segment > 0 Then
								For LineIndex = 1 To _points(_pointIndex).NumRawData
									Ytemp = Ytemp + 1

									Y(Ytemp) = _points(_pointIndex).RawData(LineIndex)

								Next LineIndex

							End If


						Next _pointIndex

						' Trims the array to the count actually filled. For example, points
						' holding 2, 0 and 4 raw values give Ytemp = 6, and Y keeps elements 0 to
						' 6.
						ReDim Preserve Y(Ytemp)


						PlotDialogs.ShowHistogram(rstr, ItemRecords(20).Values(0), ItemRecords(21).Values(0), ItemRecords(20).Kind, SectionIndices(2), Aliases, Ytemp, Y, StringTable2.GetText(39110), StringTable2.GetText(173078), _panel)

					Case Else

						For Phase = 1 To _parameters.CalcRows.NumSegments
							ReDim Y(_parameters.NumVars * _parameters.obscount)

							'See if this data is by stage
							If _parameters.InputType = 1 Then
								If _parameters.CalcRows.RowKeepMethod = 0 Then
									' The title shows the row range for this phase, and
									' Description is appended only when RowKeepMethod is nonzero.
									TitleFontName = StringTable2.GetText(874177) & _parameters.CalcRows.rFirst(Phase) & StringTable2.GetText(819697) & _parameters.CalcRows.RLast(Phase)
								Else
									TitleFontName = StringTable2.GetText(874177) & _parameters.CalcRows.rFirst(Phase) & StringTable2.GetText(819697) & _parameters.CalcRows.RLast(Phase) & Description
								End If
							Else
								If _parameters.StageType = 1 Then
									TitleFontName = Description & StringTable2.GetText(820110) & Phase
								Else
									TitleFontName = Description
								End If
							End If

							Dim Ytemp As Integer

							Ytemp = 0

							For _pointIndex = 1 To _parameters.obscount


								' Only raw values from points whose Segment equals the current
								' phase are collected.
								If _points(_pointIndex).Segment = Phase Then
									For LineIndex = 1 To _points(_pointIndex).NumRawData
										Ytemp = Ytemp + 1
										Y(Ytemp) = _points(_pointIndex).RawData(LineIndex)

									Next LineIndex
								End If

							Next _pointIndex

							ReDim Preserve Y(Ytemp)
							PlotDialogs.ShowHistogram(rstr, ItemRecords(20).Values(0), ItemRecords(21).Values(0), ItemRecords(20).Kind, SectionIndices(2), Aliases, Ytemp, Y, StringTable2.GetText(39110) & TitleFontName, StringTable2.GetText(173078), _panel)
						Next Phase

				End Select
			End If

			' Restored to 1 after the histograms, which used column 2.
			StartColumn = 1
			If SectionIndices(1) > 0 Then
				RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(138))
				Header.PictureSizeFlag = 1 'size the next pictures
				If _parameters.InputType = 1 Then
					If _parameters.CalcRows.RowKeepMethod = 0 Then
						' AxisFormat uses the overall ChartRows range instead of the per-phase
						' CalcRows range.
						AxisFormat = StringTable2.GetText(874177) & _parameters.ChartRows.First & StringTable2.GetText(819697) & _parameters.ChartRows.Last
					Else
						AxisFormat = StringTable2.GetText(874177) & _parameters.ChartRows.First & StringTable2.GetText(819697) & _parameters.ChartRows.Last & Description
					End If
				Else
					AxisFormat = Description
				End If
				Header.FirstSectionTitle = 1 ' Repeats info at top of page

				ReportPrinter.WriteSections(SectionIndices(1), _messages(129) & AxisFormat, 129, 130, 7, Keywords, SectionCount, _messages, _rulers, SectionList, Header)

			End If
		End If

		' Both versions rebuild TitleFontName per phase with the same rules used for the segment
		' histograms.
		For Phase = 1 To EndColumn

			If Version = 1 Then

				If _parameters.InputType = 1 Then
					If _parameters.CalcRows.RowKeepMethod = 0 Then
						TitleFontName = StringTable2.GetText(874177) & _parameters.CalcRows.rFirst(Phase) & StringTable2.GetText(819697) & _parameters.CalcRows.RLast(Phase)
					Else
						TitleFontName = StringTable2.GetText(874177) & _parameters.CalcRows.rFirst(Phase) & StringTable2.GetText(819697) & _parameters.CalcRows.RLast(Phase) & Description
					End If
				Else
					If _parameters.StageType = 1 Then
						TitleFontName = Description & StringTable2.GetText(820110) & Phase
					Else
						TitleFontName = Description
					End If
				End If

				' Version 1 draws the header only when Layer is nonzero and writes the notes
				' report only when showCap is set.
				If Layer <> 0 Then
					DrawChartHeader()
				End If

				If _parameters.showCap <> 0 Then
					BuildNotesReport()
				End If

			End If

			' Set to 2 on every phase, whichever version is active.
			StartColumn = 2
			If Version = 2 Then

				If _parameters.InputType = 1 Then
					If _parameters.CalcRows.RowKeepMethod = 0 Then
						TitleFontName = StringTable2.GetText(874177) & _parameters.CalcRows.rFirst(Phase) & StringTable2.GetText(819697) & _parameters.CalcRows.RLast(Phase)
					Else
						TitleFontName = StringTable2.GetText(874177) & _parameters.CalcRows.rFirst(Phase) & StringTable2.GetText(819697) & _parameters.CalcRows.RLast(Phase) & Description
					End If
				Else
					If _parameters.StageType = 1 Then
						TitleFontName = Description & StringTable2.GetText(820110) & Phase
					Else
						TitleFontName = Description
					End If
				End If

				If SectionIndices(2) > 0 Then

					RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(138))
					Header.PictureSizeFlag = 1 'size the next pictures

					' A one-entry array, used from index 1, that passes only this phase's alias to
					' WriteSections. Phases above SectionIndices(2) skip this section.
					Dim AA(1) As String
					If SectionIndices(2) >= Phase Then
						AA(1) = Aliases(Phase)

						Header.FirstSectionTitle = 1 'Repeats the info at the top of the page

						ReportPrinter.WriteSections(1, _messages(131) & TitleFontName, 131, 132, 7, AA, SectionCount, _messages, _rulers, SectionList, Header)

					End If
				End If

				' The tolerance report is added per phase, only when Slot is nonzero.
				If Slot <> 0 Then
					BuildToleranceReport()
				End If
			End If

		Next Phase
		' Runs once, after every phase's sections have been written.
		ReportPrinter.BuildSectionNames(Counter, SectionCount, SectionList, _messages)

	End Sub
End Class
End Namespace

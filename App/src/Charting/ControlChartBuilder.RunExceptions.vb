' Scans the observations phase by phase, applies the run rules to each point and counts the points
' that break one, then writes one phase's chart header into the report. Both routines share
' class-level state: Phase, _parameters, _points and the per-phase tables MeanTable, Matrix,
' Heatmap and CorrelationMatrix. DrawChartHeader reads Phase without setting it, so Phase must
' hold the wanted phase before it is called. CountRunExceptions leaves Phase past EndColumn when
' its loop ends.
Namespace Charting
    Partial Friend NotInheritable Class ControlChartBuilder

        ''' <summary>
        ''' Each point records the number of the first rule whose code is nonzero, not the code
        ''' value itself. For example, with GridStep 7, Codes(1) and Codes(2) zero and Codes(3)
        ''' nonzero, a point gets Xruns = 3 when ChartType is 1. NumExceptions ends as the number of
        ''' evaluated points with Xruns or Rruns nonzero.
        ''' </summary>
        Private Sub CountRunExceptions()
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(136))

            _parameters.NumExceptions = 0
            ' A UseRuns of 0 checks only rule 1; any other value checks rules 1 through 7.
            If _parameters.UseRuns = 0 Then
                GridStep = 1
            Else
                GridStep = 7
            End If

            ' Now Analyze The Data
            For Phase = 1 To EndColumn
                ' These counters are cleared at the start of each phase, so no running state from
                ' the previous phase reaches EvaluateRunRules.
                _parameters.EwmaFirstFlag = 0
                _parameters.Newma = 0
                _parameters.NewmaR = 0
                _parameters.Nma = 0

                ' For each observation in the run
                For _pointIndex = 1 To _parameters.obscount

                    ' Update On Screen Counter Every 1000 Obs.
                    If _pointIndex Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & _pointIndex)
                    End If

                    ' Check that the Run number is correct
                    If Phase = System.Math.Abs(_points(_pointIndex).Segment) Then
                        ' This fills Codes with one entry per rule for the current point. The loop
                        ' below reads only entries 1 through GridStep.
                        Call ControlChartHelpers.EvaluateRunRules(Phase, _pointIndex, Mode, _parameters, MeanTable, CorrelationMatrix, Matrix, Heatmap, _points, Codes, _panel)

                        ' Cycle Through the Rules
                        For LineIndex = 1 To GridStep
                            If Codes(LineIndex) <> 0 Then
                                ' ChartType 1 stores the rule in Xruns; any other chart type
                                ' stores it in Rruns. In both cases Exit For keeps only the
                                ' lowest-numbered rule that fired.
                                If _parameters.ChartType = 1 Then
                                    _points(_pointIndex).Xruns = LineIndex
                                    Exit For
                                End If
                                _points(_pointIndex).Rruns = LineIndex
                                Exit For
                            End If
                        Next LineIndex

                        ' A point is counted once, even when both fields are nonzero.
                        If _points(_pointIndex).Xruns <> 0 Or _points(_pointIndex).Rruns <> 0 Then
                            _parameters.NumExceptions = _parameters.NumExceptions + 1
                        End If
                    End If
                Next _pointIndex
                ' Show some results while we are working.
                AppHelpers.Tick()
            Next Phase

        End Sub

        ''' <summary>
        ''' Writes the header for the current Phase in this order: a titled section, the filtered
        ''' count, the mean, a second titled section, then a correlation block. The layout of that
        ''' block depends on Ordinal and Mode.
        ''' </summary>
        Private Sub DrawChartHeader()
            If _parameters.RangeChart = 0 Then
                Caption = StringTable2.GetText(179036)
                Baseline = _parameters.rbarLow(Phase)
                AxisOffset = _parameters.rbarUp(Phase)
            Else
                Caption = StringTable2.GetText(413402)
                Baseline = _parameters.sbarLow(Phase)
                AxisOffset = _parameters.sbarUp(Phase)
            End If
            ' A negative lower limit is clamped to zero; for example, -0.4 becomes 0.
            If Baseline < 0 Then Baseline = 0
            ReportSettings.LayoutSettings.ReportStyle = 25
            ' Update Screen
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(20))

            ' Each block first applies its tab ruler. Label cells follow SetPosition(Header, 1, 1)
            ' and value cells follow SetPosition(Header, 0, 0), and the block ends with Commit.
            Header.TitleRuler = _rulers(6)
            Call ReportPrinter.PrintReport(Header)
            Call ReportPrinter.ApplyTabsToSelection(_rulers(1), Header)
            AppHelpers.Tick()
            Call ReportPrinter.SetPosition(Header, 1, 1)
            Header.FirstSectionTitle = 1
            Call ReportPrinter.WriteLabel(StringTable2.GetText(874817) & TitleFontName, StringTable2.GetText(874817) & TitleFontName, 0, Header)
            ' The section is registered in SectionList, and SectionCount is passed along with it.
            Call ReportPrinter.AddSection(124, 20, SectionCount, SectionList)

            Call ReportPrinter.ApplyTabsToSelection(_rulers(2), Header)
            Call ReportPrinter.SetPosition(Header, 0, 0)
            Call ReportPrinter.WriteCell(StringTable2.GetText(874858), 0, FilteredIndices(Phase), SampleSize, Header)
            Call ReportPrinter.Commit(Header)

            Call ReportPrinter.ApplyTabsToSelection(_rulers(10), Header)
            Call ReportPrinter.SetPosition(Header, 1, 1)
            Call ReportPrinter.WriteCell(StringTable2.GetText(874897), 0, StringTable2.GetText(318728), 0, Header)
            Call ReportPrinter.SetPosition(Header, 0, 0)
            ' A nonzero FixedMeanInt shows the target mean from column 0, as the limits take it;
            ' otherwise the mean from column 1 is shown.
            If _parameters.FixedMeanInt <> 0 Then
                Call ReportPrinter.WriteCell(StringTable2.GetText(874950), 0, MeanTable(Phase, 0), SampleSize, Header)
            Else
                Call ReportPrinter.WriteCell(StringTable2.GetText(875005), 0, MeanTable(Phase, 1), SampleSize, Header)
            End If
            Call ReportPrinter.Commit(Header)

            Call ReportPrinter.ApplyTabsToSelection(_rulers(11), Header)
            Call ReportPrinter.SetPosition(Header, 1, 1)
            Header.FirstSectionTitle = 1
            Call ReportPrinter.WriteLabel(StringTable2.GetText(875074) & TitleFontName, StringTable2.GetText(875074) & TitleFontName, 0, Header)
            Call ReportPrinter.AddSection(125, 25, SectionCount, SectionList)
            Call ReportPrinter.Commit(Header)
            ' Underline is set before the correlation block, so it applies to the cells written
            ' after it.
            Header.Underline = -1
            ' Ordinal 2 or 3 shows only column 0 of CorrelationMatrix. Otherwise Mode picks the
            ' column and pairs Matrix or Heatmap with the same column of CorrelationMatrix. A Mode
            ' outside 1 to 3 writes only the heading row.
            If Ordinal = 2 Or Ordinal = 3 Then
                Call ReportPrinter.SetPosition(Header, 1, 1)
                Call ReportPrinter.WriteCell(StringTable2.GetText(755524), 0, StringTable2.GetText(823101), 0, Header)
                Call ReportPrinter.WriteCell(StringTable2.GetText(820914), 0, StringTable2.GetText(875129), 0, Header)
                Call ReportPrinter.SetPosition(Header, 0, 0)
                Call ReportPrinter.WriteCell(StringTable2.GetText(823101), 0, CorrelationMatrix(Phase, 0), SampleSize, Header)
            Else
                Call ReportPrinter.WriteCell(StringTable2.GetText(875152), 0, " ", 0, StringTable2.GetText(756746), 0, Header)
                Select Case Mode
                    Case 2
                        Call ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(875185), 0, StringTable2.GetText(755524), 0, Header)
                        Call ReportPrinter.SetPosition(Header, 0, 0)
                        Call ReportPrinter.WriteCell(StringTable2.GetText(820417), 0, Matrix(Phase, 2), SampleSize, CorrelationMatrix(Phase, 2), SampleSize, Header)
                    Case 3
                        Call ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(875196), 0, StringTable2.GetText(755524), 0, Header)
                        Call ReportPrinter.SetPosition(Header, 0, 0)
                        Call ReportPrinter.WriteCell(StringTable2.GetText(820446), 0, Heatmap(Phase, 3), SampleSize, CorrelationMatrix(Phase, 3), SampleSize, Header)
                    Case 1
                        Call ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(875196), 0, StringTable2.GetText(755524), 0, Header)
                        Call ReportPrinter.SetPosition(Header, 0, 0)
                        Call ReportPrinter.WriteCell(StringTable2.GetText(820501), 0, Heatmap(Phase, 1), SampleSize, CorrelationMatrix(Phase, 1), SampleSize, Header)
                End Select
            End If
            ' Closes the correlation block written by either branch.
            Call ReportPrinter.Commit(Header)
            Call ReportPrinter.Commit(Header)
        End Sub

    End Class
End Namespace

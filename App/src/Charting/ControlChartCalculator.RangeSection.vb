' Builds one segment's range-chart part of a report, choosing between Rbar and Sbar limits by the
' chart parameters' RangeChart flag. BuildRangeSection relies on shared fields that must already
' be filled, such as SegmentIndex, the coefficient and sigma tables, rulers, labels, Category and
' ColumnIndex. It drives ReportPrinter in a fixed order: a header, then three captioned sections,
' each set up with SetPosition, FirstSectionTitle, WriteLabel and AddSection before its heading
' and value rows are written and committed. EstimatorKind is passed to every printer call, and its
' TitleRuler, FirstSectionTitle and Underline properties are assigned just before the calls that
' receive it.
Namespace Charting
    Friend NotInheritable Partial Class ControlChartCalculator
        ''' <summary>
        ''' Holds the suffix (text 181313) for whichever of the three value rows matches
        ''' ColumnIndex. It is overwritten for each row, so after the third row it reflects only the
        ''' ColumnIndex = 1 check, and the Category 2 and 3 headings append that leftover value.
        ''' </summary>
        Private Title As String
        ''' <summary>
        ''' Passed as the companion argument after every numeric value written in this section.
        ''' </summary>
        Private Iterations As Integer
        Private _panelForm As BRAVATRO.PanelFrm
        Private EstimatorKind As PlotData.HeType
        ''' <summary>
        ''' Set at the top of BuildRangeSection and read only by the limits row.
        ''' </summary>
        Private RangeLimitsLabel As String
        Private RangeLowerLimit As Double
        Private RangeUpperLimit As Double
        ''' <summary>
        ''' Slots and Tags are one-dimensional per-segment arrays, and only their SegmentIndex entry
        ''' is read.
        ''' </summary>
        Private Slots() As Integer
        Private _chartParams As ChartDataModule.QCXbarParmsType
        ''' <summary>
        ''' Read as CoefficientTable(SegmentIndex, c) with c from 0 to 2. SecondaryCoefficients uses
        ''' columns 0, 1 and 3, and SegmentSigmas uses columns 0 to 3, so each table needs at least
        ''' that many columns.
        ''' </summary>
        Private CoefficientTable(,) As Double
        Private Label As String
        Private _labels() As String
        ''' <summary>
        ''' Ruler entries 1, 2, 6, 9, 10 and 11 are read, so the array must reach index 11.
        ''' </summary>
        Private _rulers() As PlotData.RulerType
        Private SecondaryCoefficients(,) As Double
        Private Generation As Integer
        Private _sectionLists() As PlotData.SectionListType
        Private SegmentIndex As Integer
        Private SegmentSigmas(,) As Double
        Private Tags() As Integer
        Private ColumnIndex As Integer
        Private Category As Integer

        ''' <summary>
        ''' Writes the Rbar or Sbar section for the segment SegmentIndex. Every lookup below
        ''' indexes by SegmentIndex, so SegmentIndex must be valid for Slots, Tags, SegmentSigmas, both coefficient
        ''' tables and the rbar/sbar limit arrays.
        ''' </summary>
        Private Sub BuildRangeSection()
            '
            'Set up labels for Rbar or Sbar
            '
            If (_chartParams.RangeChart = 0) Then
                ' A RangeChart of 0 selects the Rbar label and limits, and any other value, not
                ' just 1, selects Sbar.
                RangeLimitsLabel = StringTable2.GetText(179036)
                ' These carry the lower and upper control limits and that row's label into the
                ' limits row written further down.
                RangeLowerLimit = _chartParams.rbarLow(SegmentIndex)
                RangeUpperLimit = _chartParams.rbarUp(SegmentIndex)
            Else
                RangeLimitsLabel = StringTable2.GetText(413402)
                RangeLowerLimit = _chartParams.sbarLow(SegmentIndex)
                RangeUpperLimit = _chartParams.sbarUp(SegmentIndex)
            End If
            ' Only the lower limit is clamped. For example, an rbarLow of -0.4 is written as 0,
            ' while the upper limit passes through unchanged.
            If (RangeLowerLimit < 0) Then RangeLowerLimit = 0
            '
            'Set the notes
            '
            ReportSettings.LayoutSettings.ReportStyle = 25
            ' The report style is set to 25 just before the note from label entry 20 is appended
            ' to the panel's notes box.
            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _labels(20))
            '
            EstimatorKind.TitleRuler = _rulers(6)
            ReportPrinter.PrintReport(EstimatorKind)
            ReportPrinter.ApplyTabsToSelection(_rulers(1), EstimatorKind)
            ' Tick is called twice, once after the header and once after the limits row.
            AppHelpers.Tick()
            '
            ' --------------------------
            '   Short caption bar
            ' --------------------------
            '
            ReportPrinter.SetPosition(EstimatorKind, 1, 1)
            ' Each of the three captions repeats the same setup: position 1,1, FirstSectionTitle =
            ' 1, the label, then AddSection.
            EstimatorKind.FirstSectionTitle = 1
            ' The caption text joined with Label is passed twice in identical form.
            ReportPrinter.WriteLabel(StringTable2.GetText(972129) & Label, StringTable2.GetText(972129) & Label, 0, EstimatorKind)
            '
            ReportPrinter.AddSection(124, 20, Generation, _sectionLists)
            ' The first two captions register sections with arguments 124 and 20, and the third
            ' uses 125 and 25, all against the shared Generation and _sectionLists.
            ReportPrinter.ApplyTabsToSelection(_rulers(2), EstimatorKind)
            ReportPrinter.SetPosition(EstimatorKind, 0, 0)
            ' Writes the SegmentIndex entry of Slots as a single labelled value.
            ReportPrinter.WriteCell(StringTable2.GetText(874858), 0, Slots(SegmentIndex), Iterations, EstimatorKind)
            ReportPrinter.Commit(EstimatorKind)
            '
            ' ----------------------
            '      Column Heading
            ' ----------------------
            '
            ReportPrinter.ApplyTabsToSelection(_rulers(10), EstimatorKind)
            ReportPrinter.SetPosition(EstimatorKind, 1, 1)
            ReportPrinter.WriteCell(StringTable2.GetText(972213), 0, StringTable2.GetText(725179), 0, EstimatorKind)
            '
            ' ----------------------
            '       Values
            ' ----------------------
            '
            ReportPrinter.SetPosition(EstimatorKind, 0, 0)
            ' Category 0 picks the value by ColumnIndex, and Category 1 picks it by chart type.
            ' Any other Category writes the SegmentSigmas value, then the matching column-0 coefficient
            ' for the chart type.
            Select Case Category
                Case 0
                    ' With Category 0, a ColumnIndex of 2 writes CoefficientTable column 1. Any
                    ' other ColumnIndex, including 1 or 3, writes SecondaryCoefficients column 3.
                    If (ColumnIndex = 2) Then
                        ReportPrinter.WriteCell(StringTable2.GetText(875185), 0, CoefficientTable(SegmentIndex, 1), Iterations, EstimatorKind)
                    Else
                        ReportPrinter.WriteCell(StringTable2.GetText(875196), 0, SecondaryCoefficients(SegmentIndex, 3), Iterations, EstimatorKind)
                    End If
                Case 1
                    ' The text 875185 and CoefficientTable column 1 here match the Category 0,
                    ' ColumnIndex 2 row, so both paths can print the same line.
                    If (_chartParams.RangeChart = 0) Then
                        ReportPrinter.WriteCell(StringTable2.GetText(875185), 0, CoefficientTable(SegmentIndex, 1), Iterations, EstimatorKind)
                    Else
                        ReportPrinter.WriteCell(StringTable2.GetText(972236), 0, SecondaryCoefficients(SegmentIndex, 1), Iterations, EstimatorKind)
                    End If
                Case Else
                    ' Category 2, 3 or any value other than 0 and 1 lands here and writes two rows
                    ' instead of one.
                    ReportPrinter.WriteCell(StringTable2.GetText(972283), 0, SegmentSigmas(SegmentIndex, 0), Iterations, EstimatorKind)
                    If (_chartParams.RangeChart = 0) Then
                        ReportPrinter.WriteCell(StringTable2.GetText(972342), 0, CoefficientTable(SegmentIndex, 0), Iterations, EstimatorKind)
                    Else
                        ReportPrinter.WriteCell(StringTable2.GetText(972381), 0, SecondaryCoefficients(SegmentIndex, 0), Iterations, EstimatorKind)
                    End If
            End Select
            '
            ReportPrinter.Commit(EstimatorKind)
            '
            ' --------------------------
            '   Short caption bar
            ' --------------------------
            '
            ReportPrinter.SetPosition(EstimatorKind, 1, 1)
            EstimatorKind.FirstSectionTitle = 1
            ReportPrinter.WriteLabel(StringTable2.GetText(972420) & Label, StringTable2.GetText(972420) & Label, 0, EstimatorKind)
            '
            ReportPrinter.AddSection(124, 20, Generation, _sectionLists)
            ReportPrinter.ApplyTabsToSelection(_rulers(9), EstimatorKind)
            ReportPrinter.SetPosition(EstimatorKind, 0, 0)
            ' The segment's Tags entry is converted with CStr and placed between two text pieces
            ' in one cell.
            ReportPrinter.WriteCell(StringTable2.GetText(1132165) & CStr(Tags(SegmentIndex)) & StringTable2.GetText(172067), 0, EstimatorKind)
            ReportPrinter.SetPosition(EstimatorKind, 1, 1)
            ReportPrinter.Commit(EstimatorKind)
            '
            ' ----------------------
            '      Column Heading
            ' ----------------------
            '
            EstimatorKind.Underline = True
            ' Underline is switched on before the two heading rows, and the first row starts with
            ' an empty cell.
            ReportPrinter.WriteCell("", 0, StringTable2.GetText(972479), 0, EstimatorKind)
            ReportPrinter.WriteCell(StringTable2.GetText(972530), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, EstimatorKind)
            '
            ' ===================================
            ' Low and Up Limits
            ' ===================================
            '
            ReportPrinter.SetPosition(EstimatorKind, 0, 0)
            ' The limits row uses the values chosen at the top, with the lower limit already
            ' clamped at zero.
            ReportPrinter.WriteCell(RangeLimitsLabel, 0, RangeLowerLimit, Iterations, RangeUpperLimit, Iterations, EstimatorKind)
            ReportPrinter.Commit(EstimatorKind)
            AppHelpers.Tick()
            '
            ' --------------------------
            '   Short caption bar
            ' --------------------------
            '
            ReportPrinter.ApplyTabsToSelection(_rulers(11), EstimatorKind)
            ReportPrinter.SetPosition(EstimatorKind, 1, 1)
            EstimatorKind.FirstSectionTitle = 1
            ReportPrinter.WriteLabel(StringTable2.GetText(820368) & Label, StringTable2.GetText(820368) & Label, 0, EstimatorKind)
            '
            ReportPrinter.AddSection(125, 25, Generation, _sectionLists)
            ReportPrinter.Commit(EstimatorKind)
            '
            ' ----------------------
            '      Column Heading
            ' ----------------------
            '
            EstimatorKind.Underline = True
            ReportPrinter.WriteCell(StringTable2.GetText(11506), 0, StringTable2.GetText(756746), 0, StringTable2.GetText(756746), 0, EstimatorKind)
            ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(755524), 0, EstimatorKind)
            '
            ' ----------------------
            '       Values
            ' ----------------------
            '
            ReportPrinter.SetPosition(EstimatorKind, 0, 0)
            ' For example, with ColumnIndex 3 only the second row below gets the 181313 suffix.
            ' ColumnIndex values outside 1 to 3 mark none of the rows.
            If (ColumnIndex = 2) Then
                Title = StringTable2.GetText(181313)
            Else
                Title = ""
            End If
            ' Each row pairs a calculated value with the SegmentSigmas entry from the same column. For
            ' example, CoefficientTable column 2 is paired with SegmentSigmas column 2.
            ReportPrinter.WriteCell(StringTable2.GetText(820417) & Title, 0, CoefficientTable(SegmentIndex, 2), Iterations, SegmentSigmas(SegmentIndex, 2), Iterations, EstimatorKind)
            '
            If (ColumnIndex = 3) Then
                Title = StringTable2.GetText(181313)
            Else
                Title = ""
            End If
            ReportPrinter.WriteCell(StringTable2.GetText(820446) & Title, 0, SecondaryCoefficients(SegmentIndex, 3), Iterations, SegmentSigmas(SegmentIndex, 3), Iterations, EstimatorKind)
            '
            If (ColumnIndex = 1) Then
                Title = StringTable2.GetText(181313)
            Else
                Title = ""
            End If
            ReportPrinter.WriteCell(StringTable2.GetText(820501) & Title, 0, SecondaryCoefficients(SegmentIndex, 1), Iterations, SegmentSigmas(SegmentIndex, 1), Iterations, EstimatorKind)
            '
            ReportPrinter.Commit(EstimatorKind)
            '
            If Category = 2 Or Category = 3 Then
                '
                ' ----------------------
                '      Column Heading
                ' ----------------------
                '
                ReportPrinter.SetPosition(EstimatorKind, 1, 1)
                ' Only Category 2 or 3 adds this extra table, although any Category other than 0
                ' and 1 took the Case Else path above.
                ReportPrinter.WriteCell(StringTable2.GetText(823101), 0, StringTable2.GetText(820887), 0, StringTable2.GetText(820887), 0, EstimatorKind)
                ' Title here is left over from the ColumnIndex = 1 check, so both headings carry
                ' the suffix only when ColumnIndex is 1.
                ReportPrinter.WriteCell(StringTable2.GetText(972594), 0, StringTable2.GetText(875185) & Title, 0, StringTable2.GetText(875196) & Title, 0, EstimatorKind)
                '
                ' ----------------------
                '      Values
                ' ----------------------
                '
                ReportPrinter.SetPosition(EstimatorKind, 0, 0)
                ' The column order here (SegmentSigmas, CoefficientTable, SecondaryCoefficients) must stay
                ' in step with the three headings written just above.
                ReportPrinter.WriteCell(SegmentSigmas(SegmentIndex, 0), Iterations, CoefficientTable(SegmentIndex, 0), Iterations, SecondaryCoefficients(SegmentIndex, 0), Iterations, EstimatorKind)
                ReportPrinter.Commit(EstimatorKind)
            End If
            '
            ReportPrinter.WriteCell(StringTable2.GetText(820583), 0, EstimatorKind)
            ReportPrinter.Commit(EstimatorKind)
            '
            ' Close the table
            ReportPrinter.Commit(EstimatorKind)

        End Sub
        '
    End Class
End Namespace

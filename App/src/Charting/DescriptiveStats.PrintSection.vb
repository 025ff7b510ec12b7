' Writes one phase's section of a statistics report. It returns early for a phase whose item is
' not included, sets the report style, opens the report with the title ruler, and writes a title
' picked by the current item's compute mode and the phase. It then writes either a single notice
' line when the total count is over a limit, or a three-line column header followed by three data
' rows. The three rows share the count, degrees-of-freedom, deviation and Z cells but differ in
' which probability and decision pair they show. _heType is passed to every printer call, and the
' method closes it with EndReport.
Imports System.Math

Namespace Charting
Partial Friend NotInheritable Class DescriptiveStats

    ''' <summary>
    ''' The phase selects both the statistics entry in _items and the table layout: which ruler is
    ''' used, which headers are written and which cells go in each row.
    ''' </summary>
    Private Sub PrintSection(ByVal phase As ProbabilityCalculator.NodePhase)
        Dim clevel As String
        Dim firstRowLabel, secondRowLabel, thirdRowLabel As String

        ' Exiting here skips PrintReport as well as EndReport, so an excluded phase leaves the
        ' printer untouched.
        With _items(phase)
            If .Include = False Then Exit Sub
        End With
        ' The base style is 15. Mean and MeanWithInterval raise it by 3 to 18 only when there are
        ' more than two groups, which are the same cases that get the extra group lines further
        ' down. The other phases keep 15.
        ReportSettings.LayoutSettings.ReportStyle = 15

        Select Case phase
            Case ProbabilityCalculator.NodePhase.Mean, ProbabilityCalculator.NodePhase.MeanWithInterval
                If _items(phase).GroupCount > 2 Then
                    ReportSettings.LayoutSettings.ReportStyle += 3
                End If
            Case ProbabilityCalculator.NodePhase.StandardDeviation
            Case ProbabilityCalculator.NodePhase.StandardError
            Case ProbabilityCalculator.NodePhase.Median
        End Select
        ' The title ruler is set before PrintReport, and the tab stops of ruler 1 are applied
        ' before the title is written, so the title is laid out on ruler 1.
        _heType.TitleRuler = _rulers(1)
        ReportPrinter.PrintReport(_heType)
        ReportPrinter.SetPosition(_heType, 1, 1)
        ReportPrinter.ApplyTabsToSelection(_rulers(1), _heType)
        _heType.FirstSectionTitle = 1

        ' The title text depends on the mode and the phase. In Labelled mode the Count and Mean
        ' titles include the item name. In Detailed or Ratios mode only Count, Mean and
        ' MeanWithInterval have a case, so for the other phases clevel is still Nothing and the
        ' title comes from _codeSuffix alone.
        Select Case _currentItem.Mode

            Case ProbabilityCalculator.ComputeMode.Labelled
                Select Case phase
                    Case ProbabilityCalculator.NodePhase.Count
                        clevel = (StringTable2.GetText(1178009) & _currentItem.ItemName)
                    Case ProbabilityCalculator.NodePhase.Mean
                        clevel = (StringTable2.GetText(1178088) & _currentItem.ItemName)
                    Case ProbabilityCalculator.NodePhase.MeanWithInterval
                        clevel = (StringTable2.GetText(1178088) & _currentItem.ItemName & StringTable2.GetText(1178181))
                    Case ProbabilityCalculator.NodePhase.StandardDeviation
                        clevel = (StringTable2.GetText(1178236))
                    Case ProbabilityCalculator.NodePhase.StandardError
                        clevel = (StringTable2.GetText(1178301))
                    Case ProbabilityCalculator.NodePhase.Median
                        clevel = (StringTable2.GetText(1178380))
                End Select
            Case ProbabilityCalculator.ComputeMode.Detailed, ProbabilityCalculator.ComputeMode.Ratios
                Select Case phase
                    Case ProbabilityCalculator.NodePhase.Count
                        clevel = (StringTable2.GetText(1178514))
                    Case ProbabilityCalculator.NodePhase.Mean
                        clevel = (StringTable2.GetText(1178579))
                    Case ProbabilityCalculator.NodePhase.MeanWithInterval
                        clevel = (StringTable2.GetText(1178658))
                End Select
        End Select

        ' The title is written at level 0, and the position is then reset to 0, 0 before the
        ' notice or table that follows.
        ReportPrinter.WriteTitle(clevel + _codeSuffix, 0, _heType)

        ReportPrinter.SetPosition(_heType, 0, 0)

        ' StandardDeviation with more than 25 observations always gets this fixed notice instead
        ' of a table, and this test comes before the _maxValue test.
        If (phase = ProbabilityCalculator.NodePhase.StandardDeviation) And _items(phase).TotalCount > 25 Then
            ReportPrinter.Commit(_heType)
            ReportPrinter.WriteCell(StringTable2.GetText(1178792), 0, _heType)
        ElseIf ((phase = ProbabilityCalculator.NodePhase.Count) Or (phase = ProbabilityCalculator.NodePhase.StandardDeviation)) And _items(phase).TotalCount > _maxValue Then
            ' Because the branch above already took StandardDeviation counts over 25,
            ' StandardDeviation only gets here when _maxValue < TotalCount <= 25. For example,
            ' with _maxValue 20 and TotalCount 22 it shows this notice, which includes the limit.
            ' Count gets here whenever TotalCount > _maxValue.
            ReportPrinter.Commit(_heType)
            ReportPrinter.WriteCell(StringTable2.GetText(1178911) & _maxValue & StringTable2.GetText(1179022), 0, _heType)
        Else
            ' The table branch starts with two lead lines; the second shows Runs formatted with
            ' _defaultText. Commit and the reposition to 1, 1 follow before the header rows.
            ReportPrinter.WriteCell(StringTable2.GetText(1179109), 0, _heType)
            ReportPrinter.WriteCell(StringTable2.GetText(1179164) & FormatHelpers.FormatNumber(_items(phase).Runs, _defaultText), 0, _heType)
            ReportPrinter.Commit(_heType)
            ReportPrinter.SetPosition(_heType, 1, 1)

            ' ReDim with no Preserve clears every value from an earlier call. Slots 1 to 13 are
            ' used and slot 0 is not. Slots 2 and 3 are filled only for the Count and Mean
            ' layouts, the only ones that write them.
            ReDim _cellValues(13)
            ' Each layout has its own ruler and three header lines with a matching column count: 7
            ' for Count, 9 for the Mean phases, 5 for StandardDeviation, and 7 for StandardError
            ' and Median. The last header cell of each includes _minValue, the cutoff that the
            ' decision cells compare against.
            Select Case phase
                Case ProbabilityCalculator.NodePhase.Count
                    ReportPrinter.ApplyTabsToSelection(_rulers(2), _heType)
                    ReportPrinter.WriteRecord(StringTable2.GetText(403633), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(50052), 0, StringTable2.GetText(505461), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(803010), 0, _heType)
                    ReportPrinter.WriteRecord(StringTable2.GetText(711300), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(50052), 0, StringTable2.GetText(1179227), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(710204), 0, _heType)
                    ReportPrinter.WriteRecord(StringTable2.GetText(1179238), 0, StringTable2.GetText(1179261), 0, StringTable2.GetText(1179266), 0, StringTable2.GetText(694227), 0, StringTable2.GetText(1179271), 0, StringTable2.GetText(527484), 0, (StringTable2.GetText(813061) & _minValue & StringTable2.GetText(269294)), 0, _heType)
                    ' Counts(1) and Counts(2) are the first two group sizes. Groups from 3 upward
                    ' appear only in the extra lines under the Mean phases.
                    _cellValues(2) = FormatHelpers.FormatNumber(_items(phase).Counts(1), 0)
                    _cellValues(3) = FormatHelpers.FormatNumber(_items(phase).Counts(2), 0)
                Case ProbabilityCalculator.NodePhase.Mean, ProbabilityCalculator.NodePhase.MeanWithInterval
                    ReportPrinter.ApplyTabsToSelection(_rulers(3), _heType)
                    ReportPrinter.WriteRecord(StringTable2.GetText(403633), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(50052), 0, StringTable2.GetText(505461), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(50052), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(803010), 0, _heType)
                    ReportPrinter.WriteRecord(StringTable2.GetText(711300), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(50052), 0, StringTable2.GetText(1179227), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(50052), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(710204), 0, _heType)
                    ReportPrinter.WriteRecord(StringTable2.GetText(1179238), 0, StringTable2.GetText(1179261), 0, StringTable2.GetText(1179266), 0, StringTable2.GetText(694227), 0, StringTable2.GetText(1179271), 0, StringTable2.GetText(400239), 0, StringTable2.GetText(447634), 0, StringTable2.GetText(527484), 0, (StringTable2.GetText(813061) & _minValue & StringTable2.GetText(269294)), 0, _heType)
                    _cellValues(2) = FormatHelpers.FormatNumber(_items(phase).Counts(1), 0)
                    _cellValues(3) = FormatHelpers.FormatNumber(_items(phase).Counts(2), 0)
                Case ProbabilityCalculator.NodePhase.StandardDeviation
                    ReportPrinter.ApplyTabsToSelection(_rulers(4), _heType)
                    ReportPrinter.WriteCell(StringTable2.GetText(403633), 0, StringTable2.GetText(271949), 0, StringTable2.GetText(505461), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(803010), 0, _heType)
                    ReportPrinter.WriteCell(StringTable2.GetText(711300), 0, StringTable2.GetText(271949), 0, StringTable2.GetText(1179227), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(710204), 0, _heType)
                    ReportPrinter.WriteCell(StringTable2.GetText(1179238), 0, StringTable2.GetText(1179282), 0, StringTable2.GetText(1179289), 0, StringTable2.GetText(527484), 0, (StringTable2.GetText(813061) & _minValue & StringTable2.GetText(269294)), 0, _heType)
                Case ProbabilityCalculator.NodePhase.StandardError, ProbabilityCalculator.NodePhase.Median
                    ReportPrinter.ApplyTabsToSelection(_rulers(5), _heType)
                    ReportPrinter.WriteRecord(StringTable2.GetText(403633), 0, StringTable2.GetText(271949), 0, StringTable2.GetText(505461), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(50052), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(803010), 0, _heType)
                    ReportPrinter.WriteRecord(StringTable2.GetText(711300), 0, StringTable2.GetText(271949), 0, StringTable2.GetText(1179227), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(50052), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(710204), 0, _heType)
                    ReportPrinter.WriteRecord(StringTable2.GetText(1179238), 0, StringTable2.GetText(1179282), 0, StringTable2.GetText(1179289), 0, StringTable2.GetText(400239), 0, StringTable2.GetText(447634), 0, StringTable2.GetText(527484), 0, (StringTable2.GetText(813061) & _minValue & StringTable2.GetText(269294)), 0, _heType)
            End Select

            ' The cells below are the same for every layout. Each layout then writes only the
            ' subset its header declares.
            ReportPrinter.SetPosition(_heType, 0, 0)
            _cellValues(4) = FormatHelpers.FormatNumber(_items(phase).TotalCount, 0)
            _cellValues(5) = FormatHelpers.FormatNumber(_items(phase).DegreesOfFreedom, 0)
            ' The standard deviation, Z and the three probabilities each use their own format
            ' argument (_bodyText, _footerText, _captionText). The counts use 0.
            _cellValues(6) = FormatHelpers.FormatNumber(_items(phase).StdDev, _bodyText)
            _cellValues(7) = FormatHelpers.FormatNumber(_items(phase).Z, _footerText)
            _cellValues(8) = FormatHelpers.FormatNumber(_items(phase).ProbLower, _captionText)
            ' The value -1.7E+308 in ProbLower is a sentinel. When it is present, this
            ' decision cell and the two below are left blank, because all three checks test
            ' ProbLower. A probability strictly below _minValue takes the first text, and
            ' one equal to _minValue takes the second.
            If _items(phase).ProbLower <> -1.7E+308 Then
                _cellValues(9) = If(_items(phase).ProbLower < _minValue, StringTable2.GetText(275725), StringTable2.GetText(275732))
            Else
                _cellValues(9) = ""
            End If
            _cellValues(10) = FormatHelpers.FormatNumber(_items(phase).ProbUpper, _captionText)
            ' This tests ProbLower, not ProbUpper, so all three decision cells
            ' blank together.
            If _items(phase).ProbLower <> -1.7E+308 Then
                _cellValues(11) = If(_items(phase).ProbUpper < _minValue, StringTable2.GetText(275725), StringTable2.GetText(275732))
            Else
                _cellValues(11) = ""
            End If
            _cellValues(12) = FormatHelpers.FormatNumber(_items(phase).ProbTwoSided, _captionText)
            ' This also tests ProbLower, for the same reason.
            If _items(phase).ProbLower <> -1.7E+308 Then
                _cellValues(13) = If(_items(phase).ProbTwoSided < _minValue, StringTable2.GetText(275725), StringTable2.GetText(275732))
            Else
                _cellValues(13) = ""
            End If
            ' The three row labels go one to a row. Row one pairs with cells 8 and 9, row two with
            ' cells 10 and 11, and row three with cells 12 and 13.
            firstRowLabel = StringTable2.GetText(1179300)
            secondRowLabel = StringTable2.GetText(1179335)
            thirdRowLabel = StringTable2.GetText(1179368)

            Select Case phase
                Case ProbabilityCalculator.NodePhase.Count
                    ' Slot 1 is overwritten before each row, so only the label and the probability
                    ' pair change between the three records.
                    _cellValues(1) = firstRowLabel
                    ReportPrinter.WriteRecord(_cellValues(1), 0, _cellValues(2), 0, _cellValues(3), 0, _cellValues(4), 0, _cellValues(5), 0, _cellValues(8), 0, _cellValues(9), 0, _heType)
                    _cellValues(1) = secondRowLabel
                    ReportPrinter.WriteRecord(_cellValues(1), 0, _cellValues(2), 0, _cellValues(3), 0, _cellValues(4), 0, _cellValues(5), 0, _cellValues(10), 0, _cellValues(11), 0, _heType)
                    _cellValues(1) = thirdRowLabel
                    ReportPrinter.WriteRecord(_cellValues(1), 0, _cellValues(2), 0, _cellValues(3), 0, _cellValues(4), 0, _cellValues(5), 0, _cellValues(12), 0, _cellValues(13), 0, _heType)
                Case ProbabilityCalculator.NodePhase.Mean, ProbabilityCalculator.NodePhase.MeanWithInterval
                    _cellValues(1) = firstRowLabel
                    ReportPrinter.WriteRecord(_cellValues(1), 0, _cellValues(2), 0, _cellValues(3), 0, _cellValues(4), 0, _cellValues(5), 0, _cellValues(6), 0, _cellValues(7), 0, _cellValues(8), 0, _cellValues(9), 0, _heType)
                    _cellValues(1) = secondRowLabel
                    ReportPrinter.WriteRecord(_cellValues(1), 0, _cellValues(2), 0, _cellValues(3), 0, _cellValues(4), 0, _cellValues(5), 0, _cellValues(6), 0, _cellValues(7), 0, _cellValues(10), 0, _cellValues(11), 0, _heType)
                    _cellValues(1) = thirdRowLabel
                    ReportPrinter.WriteRecord(_cellValues(1), 0, _cellValues(2), 0, _cellValues(3), 0, _cellValues(4), 0, _cellValues(5), 0, _cellValues(6), 0, _cellValues(7), 0, _cellValues(12), 0, _cellValues(13), 0, _heType)
                    ' When there are more than two groups, the sizes of groups 3 and up are listed
                    ' after the table. Groups 3 to 10 go on the first line and groups 11 to 20 on
                    ' the second. A trailing text marks that there are more than 20 groups.
                    If _items(phase).GroupCount > 2 Then
                        Dim firstLine, secondLine As String
                        Dim maxk2, maxkp2, kk2 As Integer
                        firstLine = (StringTable2.GetText(1179395))
                        secondLine = ""
                        ' Example: with GroupCount 4, maxk2 and maxkp2 are both 4. The first loop
                        ' lists groups 3 and 4, the second loop does not run, and secondLine stays
                        ' empty. With GroupCount 25, maxk2 is 10 and maxkp2 is 20, and the suffix
                        ' is added.
                        maxk2 = Min(_items(phase).GroupCount, 10)
                        maxkp2 = Min(_items(phase).GroupCount, 20)
                        For kk2 = 3 To maxk2
                            ' A separator follows every group except the last one on the line.
                            ' Group 10 also gets one when maxk2 < maxkp2, because the list carries
                            ' on in secondLine.
                            firstLine &= (StringTable2.GetText(513502) & kk2 & StringTable2.GetText(180058) & _items(phase).Counts(kk2)) & If(kk2 < maxk2 Or maxk2 < maxkp2, StringTable2.GetText(280137), "")
                        Next kk2
                        For kk2 = 11 To maxkp2
                            secondLine &= (StringTable2.GetText(513502) & kk2 & StringTable2.GetText(180058) & _items(phase).Counts(kk2)) & If(kk2 < maxkp2, StringTable2.GetText(280137), "")
                        Next kk2
                        ' Counts is read up to index maxkp2, so it must hold at least
                        ' Min(GroupCount, 20) entries.
                        If _items(phase).GroupCount > maxkp2 Then
                            secondLine &= (StringTable2.GetText(1179450))
                        End If
                        ' Commit ends the table before the group lines. The second line is written
                        ' only when groups 11 and up exist.
                        ReportPrinter.Commit(_heType)
                        ReportPrinter.WriteCell(firstLine, 0, _heType)
                        If secondLine <> "" Then
                            ReportPrinter.WriteCell(secondLine, 0, _heType)
                        End If
                    End If
                Case ProbabilityCalculator.NodePhase.StandardDeviation
                    _cellValues(1) = firstRowLabel
                    ' The StandardDeviation rows leave out the group sizes, the deviation and Z.
                    ' Each row gives the label, total count, degrees of freedom and one
                    ' probability pair.
                    ReportPrinter.WriteCell(_cellValues(1), 0, _cellValues(4), 0, _cellValues(5), 0, _cellValues(8), 0, _cellValues(9), 0, _heType)
                    _cellValues(1) = secondRowLabel
                    ReportPrinter.WriteCell(_cellValues(1), 0, _cellValues(4), 0, _cellValues(5), 0, _cellValues(10), 0, _cellValues(11), 0, _heType)
                    _cellValues(1) = thirdRowLabel
                    ReportPrinter.WriteCell(_cellValues(1), 0, _cellValues(4), 0, _cellValues(5), 0, _cellValues(12), 0, _cellValues(13), 0, _heType)
                Case ProbabilityCalculator.NodePhase.StandardError, ProbabilityCalculator.NodePhase.Median
                    _cellValues(1) = firstRowLabel
                    ' StandardError and Median rows keep the deviation and Z cells but leave out
                    ' the group sizes.
                    ReportPrinter.WriteRecord(_cellValues(1), 0, _cellValues(4), 0, _cellValues(5), 0, _cellValues(6), 0, _cellValues(7), 0, _cellValues(8), 0, _cellValues(9), 0, _heType)
                    _cellValues(1) = secondRowLabel
                    ReportPrinter.WriteRecord(_cellValues(1), 0, _cellValues(4), 0, _cellValues(5), 0, _cellValues(6), 0, _cellValues(7), 0, _cellValues(10), 0, _cellValues(11), 0, _heType)
                    _cellValues(1) = thirdRowLabel
                    ReportPrinter.WriteRecord(_cellValues(1), 0, _cellValues(4), 0, _cellValues(5), 0, _cellValues(6), 0, _cellValues(7), 0, _cellValues(12), 0, _cellValues(13), 0, _heType)
            End Select
        End If
        ' Every path after the inclusion check reaches EndReport, whether it wrote a notice or a
        ' full table.
        ReportPrinter.EndReport(_heType)
    End Sub

End Class
End Namespace

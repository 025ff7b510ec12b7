' Writes a summary page for one chart segment into Report: a note and title, then tables of the
' segment's count, sigma and mean, its specification limits and z values, counts and percentages
' below, above, outside and inside the limits beside figures derived from NormalProbability,
' capability indexes, and limit pairs around the mean. Values come from the _chartParams arrays
' indexed by _segmentNumber and from class fields such as _sortKeys, _sortOrders, _alpha, _cpm,
' _cpkm and the five- and six-sigma limits, so all of these must be filled before BuildReport
' runs. Tables share one sequence: SetPosition(1, 1) before heading rows, SetPosition(0, 0) before
' data rows, one WriteCell per row, then Commit, with ApplyTabsToSelection switching among the
' _rulers entries between tables. Row values are staged in the shared arrays _cells and
' _rawParams, and PrintReport is called three times, each after a new
' Tolerances.PageLayout.ColumnCount is set.
Namespace Charting
    Partial Friend NotInheritable Class ReportBuilder13
        ''' <summary>
        ''' Produces no return value; its only effects are the calls on Report, the notes box, the
        ''' page layout and the shared arrays. A segment whose _chartParams entries are absent makes
        ''' the first array read throw, so _segmentNumber must be a valid index into every array
        ''' read here.
        ''' </summary>
        Private Sub BuildReport()
            Dim outCount As Integer
            Dim outPercent, expectedOutPercent As Double
            Dim inCount As Integer
            Dim inPercent, expectedInPercent, specRange As Double

            ' The same resource string is used for the note and both arguments of the WriteLabel
            ' call below.
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, ResourceStrings.GetString(662724))
            Report.TitleRuler = _rulers(6)
            ReportPrinter.ApplyTabsToSelection(_rulers(1), Report)
            ' ColumnCount is set just before each PrintReport call: 32 here, then 12 and 8 for the
            ' later pages.
            Tolerances.PageLayout.ColumnCount = 32
            ReportPrinter.PrintReport(Report)
            AppHelpers.Tick()

            ReportPrinter.SetPosition(Report, 1, 1)
            ' SetPosition(1, 1) and FirstSectionTitle = 1 come before the label is written and the
            ' section is added, so the title and section follow this setup.
            Report.FirstSectionTitle = 1
            ReportPrinter.WriteLabel(ResourceStrings.GetString(662724), ResourceStrings.GetString(662724), 0, Report)
            ReportPrinter.AddSection(126, 139, _sectionIndex, _sections)
            ReportPrinter.ApplyTabsToSelection(_rulers(13), Report)
            ReportPrinter.Commit(Report)

            ' First table: one heading cell, then data rows of the form label, value, decimals,
            ' where 0 is passed for text cells and _decimalPlaces2 for numeric cells.
            ReportPrinter.WriteCell(ResourceStrings.GetString(599381), 0, Report)
            ReportPrinter.SetPosition(Report, 0, 0)
            ReportPrinter.WriteCell(ResourceStrings.GetString(404765), 0, _chartParams.capcount(_segmentNumber), 0, Report)

            ' Picks one of two labels for the same Sigma value: display modes 2 and 3 get one
            ' wording, every other mode the other. VB's Or evaluates both comparisons, which is
            ' harmless here.
            If _displayMode = 2 Or _displayMode = 3 Then
                ReportPrinter.WriteCell(ResourceStrings.GetString(820688), 0, _chartParams.Sigma(_segmentNumber), _decimalPlaces2, Report)
            Else
                ReportPrinter.WriteCell(ResourceStrings.GetString(820733), 0, _chartParams.Sigma(_segmentNumber), _decimalPlaces2, Report)
            End If

            ' Any nonzero FixedMeanInt selects the alternate label for the mean; the printed Mean
            ' value is the same in both branches.
            If _chartParams.FixedMeanInt <> 0 Then
                ReportPrinter.WriteCell(ResourceStrings.GetString(820768), 0, _chartParams.Mean(_segmentNumber), _decimalPlaces2, Report)
            Else
                ReportPrinter.WriteCell(ResourceStrings.GetString(820811), 0, _chartParams.Mean(_segmentNumber), _decimalPlaces2, Report)
            End If

            ReportPrinter.Commit(Report)

            'Specification limit information
            ReportPrinter.SetPosition(Report, 1, 1)
            ' This heading is written before ruler 14 is applied, so it is laid out under ruler 13
            ' from the previous table.
            ReportPrinter.WriteCell(ResourceStrings.GetString(820844), 0, Report)
            ReportPrinter.ApplyTabsToSelection(_rulers(14), Report)

            ' The first heading row has two empty cells so its single label sits over the third
            ' column; the second row names all three columns.
            ReportPrinter.WriteCell("", 0, "", 0, ResourceStrings.GetString(820887), 0, Report)
            ReportPrinter.WriteCell(ResourceStrings.GetString(820914), 0, ResourceStrings.GetString(318728), 0, ResourceStrings.GetString(710797), 0, Report)
            ReportPrinter.SetPosition(Report, 0, 0)

            ' ReDim without Preserve discards earlier contents; indexes 1 to 6 are filled and
            ' index 0 is not used. Slots 1 to 3 hold limits or target, slots 4 to 6 their z
            ' values.
            ReDim _cells(6)

            ' A flag equal to -1, the integer value of True in Visual Basic, means the limit is
            ' supplied; any other value writes a text cell in its place. The same test governs
            ' every later table.
            If _chartParams.LowerSpecFlag = -1 Then
                _cells(1) = _chartParams.LowerSpec
            Else
                _cells(1) = ResourceStrings.GetString(820941)
            End If
            If _chartParams.UpperSpecFlag = -1 Then
                _cells(2) = _chartParams.UpperSpec
            Else
                _cells(2) = ResourceStrings.GetString(820941)
            End If

            If _chartParams.TargetFlag = -1 Then
                _cells(3) = _chartParams.Target
            Else
                _cells(3) = ResourceStrings.GetString(820941)
            End If

            ' z values are checked for Nothing rather than by flag, so a supplied limit with no
            ' computed z still prints the placeholder used for unavailable values.
            If _chartParams.zlower(_segmentNumber) IsNot Nothing Then
                ' Format 802553 is the one used throughout for z values and capability indexes.
                _cells(4) = FormatHelpers.FormatNumber(_chartParams.zlower(_segmentNumber), ResourceStrings.GetString(802553))
            Else
                _cells(4) = ResourceStrings.GetString(820968)
            End If

            If _chartParams.zupper(_segmentNumber) IsNot Nothing Then
                _cells(5) = FormatHelpers.FormatNumber(_chartParams.zupper(_segmentNumber), ResourceStrings.GetString(802553))
            Else
                _cells(5) = ResourceStrings.GetString(820968)
            End If

            If _chartParams.ztarget(_segmentNumber) IsNot Nothing Then
                _cells(6) = FormatHelpers.FormatNumber(_chartParams.ztarget(_segmentNumber), ResourceStrings.GetString(802553))
            Else
                _cells(6) = ResourceStrings.GetString(820968)
            End If

            ' Each row is label, limit or target, then its z value, so _cells(1) pairs with
            ' _cells(4), _cells(2) with _cells(5) and _cells(3) with _cells(6).
            ReportPrinter.WriteCell(ResourceStrings.GetString(8853), 0, _cells(1), _decimalPlaces2, _cells(4), _decimalPlaces2, Report)             'Lower spec.

            ReportPrinter.WriteCell(ResourceStrings.GetString(8746), 0, _cells(2), _decimalPlaces2, _cells(5), _decimalPlaces2, Report)        'Upper spec

            ReportPrinter.WriteCell(ResourceStrings.GetString(820975), 0, _cells(3), _decimalPlaces2, _cells(6), _decimalPlaces2, Report)      'Target value

            ReportPrinter.Commit(Report)

            ' The missing-limit text written into _cells(1) and _cells(2) for the table above is
            ' swapped for the placeholder 820968, which the later tables use for every unavailable
            ' value; _cells(1) and _cells(2) are reused as the limit column below.
            If _chartParams.LowerSpecFlag <> -1 Then _cells(1) = ResourceStrings.GetString(820968)
            If _chartParams.UpperSpecFlag <> -1 Then _cells(2) = ResourceStrings.GetString(820968)

            ReportPrinter.SetPosition(Report, 1, 1)
            ReportPrinter.WriteCell(ResourceStrings.GetString(821000), 0, Report)
            ReportPrinter.Commit(Report)

            ReportPrinter.ApplyTabsToSelection(_rulers(15), Report)
            ' Heading rows of five and seven cells sit over seven-cell data rows: label, limit,
            ' count, percent, scaled percent, and two values from NormalProbability.
            ReportPrinter.WriteCell("", 0, ResourceStrings.GetString(821039), 0, ResourceStrings.GetString(821044), 0, ResourceStrings.GetString(821117), 0, "", 0, Report)
            ReportPrinter.WriteCell(ResourceStrings.GetString(820914), 0, ResourceStrings.GetString(318728), 0, ResourceStrings.GetString(821188), 0, ResourceStrings.GetString(821201), 0, ResourceStrings.GetString(821214), 0, ResourceStrings.GetString(821201), 0, ResourceStrings.GetString(821214), 0, Report)
            ReportPrinter.SetPosition(Report, 0, 0)

            ' Re-dimensioned before each table so no value carries over; every slot the next
            ' WriteCell reads is assigned in both branches.
            ReDim _rawParams(6)

            If _chartParams.LowerSpecFlag = -1 Then
                ' Count column: the _sortKeys count, a separator string, then capcount. The same
                ' _sortKeys figure is added into the outside count and subtracted for the inside
                ' count further down, so it must stay the lower-limit tally.
                _rawParams(1) = _sortKeys(_segmentNumber).ToString() & ResourceStrings.GetString(175667) & _chartParams.capcount(_segmentNumber).ToString()
                ' Percent cells get format 804723 plus suffix string 29083; the scaled cells
                ' multiply a percentage by 10000 and use format 804256. For PrcntLs = 0.5 the row
                ' shows 0.5 with the suffix and 5000.
                _rawParams(2) = FormatHelpers.FormatNumber(_chartParams.PrcntLs(_segmentNumber), ResourceStrings.GetString(804723)) & ResourceStrings.GetString(29083)
                _rawParams(3) = FormatHelpers.FormatNumber(_chartParams.PrcntLs(_segmentNumber) * 10000, ResourceStrings.GetString(804256))
                ' The NormalProbability value for zlower times 100 gives a percentage, times
                ' 1,000,000 the scaled figure: a return of 0.00135 prints 0.135 and 1350.
                _rawParams(4) = FormatHelpers.FormatNumber(100 * MathHelper2.NormalProbability(_chartParams.zlower(_segmentNumber)), ResourceStrings.GetString(804723)) & ResourceStrings.GetString(29083)
                _rawParams(5) = FormatHelpers.FormatNumber(1000000 * MathHelper2.NormalProbability(_chartParams.zlower(_segmentNumber)), ResourceStrings.GetString(804256))
            Else
                _rawParams(1) = ResourceStrings.GetString(820968)
                _rawParams(2) = ResourceStrings.GetString(820968)
                _rawParams(3) = ResourceStrings.GetString(820968)
                _rawParams(4) = ResourceStrings.GetString(820968)
                _rawParams(5) = ResourceStrings.GetString(820968)
            End If

            ReportPrinter.WriteCell(ResourceStrings.GetString(821231), 0, _cells(1), _decimalPlaces2, _rawParams(1), _decimalPlaces2, _rawParams(2), _decimalPlaces2, _rawParams(3), _decimalPlaces2, _rawParams(4), _decimalPlaces2, _rawParams(5), _decimalPlaces2, Report)
            ReportPrinter.Commit(Report)

            ReportPrinter.SetPosition(Report, 1, 1)
            ' Same layout as the lower-limit table, with ruler 15 still in force.
            ReportPrinter.WriteCell("", 0, ResourceStrings.GetString(821264), 0, ResourceStrings.GetString(821044), 0, ResourceStrings.GetString(821117), 0, "", 0, Report)
            ReportPrinter.WriteCell(ResourceStrings.GetString(820914), 0, ResourceStrings.GetString(318728), 0, ResourceStrings.GetString(821269), 0, ResourceStrings.GetString(821282), 0, ResourceStrings.GetString(821295), 0, ResourceStrings.GetString(821282), 0, ResourceStrings.GetString(821295), 0, Report)
            ReportPrinter.SetPosition(Report, 0, 0)

            ReDim _rawParams(6)

            If _chartParams.UpperSpecFlag = -1 Then
                ' Mirrors the lower-limit row using _sortOrders and PrcntUs.
                _rawParams(1) = _sortOrders(_segmentNumber).ToString() & ResourceStrings.GetString(175667) & _chartParams.capcount(_segmentNumber).ToString()
                _rawParams(2) = FormatHelpers.FormatNumber(_chartParams.PrcntUs(_segmentNumber), ResourceStrings.GetString(804723)) & ResourceStrings.GetString(29083)
                _rawParams(3) = FormatHelpers.FormatNumber(_chartParams.PrcntUs(_segmentNumber) * 10000, ResourceStrings.GetString(804256))
                ' Uses 1 minus the NormalProbability value for zupper: a return of 0.998 gives 0.2
                ' percent and 2000 for the scaled cell.
                _rawParams(4) = FormatHelpers.FormatNumber(100 * (1 - MathHelper2.NormalProbability(_chartParams.zupper(_segmentNumber))), ResourceStrings.GetString(804723)) & ResourceStrings.GetString(29083)
                _rawParams(5) = FormatHelpers.FormatNumber(1000000 * (1 - MathHelper2.NormalProbability(_chartParams.zupper(_segmentNumber))), ResourceStrings.GetString(804256))
            Else
                _rawParams(1) = ResourceStrings.GetString(820968)
                _rawParams(2) = ResourceStrings.GetString(820968)
                _rawParams(3) = ResourceStrings.GetString(820968)
                _rawParams(4) = ResourceStrings.GetString(820968)
                _rawParams(5) = ResourceStrings.GetString(820968)
            End If

            ReportPrinter.WriteCell(ResourceStrings.GetString(821312), 0, _cells(2), _decimalPlaces2, _rawParams(1), _decimalPlaces2, _rawParams(2), _decimalPlaces2, _rawParams(3), _decimalPlaces2, _rawParams(4), _decimalPlaces2, _rawParams(5), _decimalPlaces2, Report)
            ReportPrinter.Commit(Report)

            ReportPrinter.ApplyTabsToSelection(_rulers(17), Report)
            ReportPrinter.SetPosition(Report, 1, 1)
            ' Heading rows of four and six cells match the six-cell data row: label, count,
            ' percent, scaled percent, and two derived values. This table has no limit column.
            ReportPrinter.WriteCell("", 0, ResourceStrings.GetString(821345), 0, ResourceStrings.GetString(821117), 0, "", 0, Report)
            ReportPrinter.WriteCell(ResourceStrings.GetString(820914), 0, ResourceStrings.GetString(821434), 0, ResourceStrings.GetString(821453), 0, ResourceStrings.GetString(821472), 0, ResourceStrings.GetString(821453), 0, ResourceStrings.GetString(821472), 0, Report)
            ReportPrinter.SetPosition(Report, 0, 0)

            ReDim _rawParams(6)

            ' Needs both limits; VB's And evaluates both flag tests.
            If _chartParams.LowerSpecFlag = -1 And _chartParams.UpperSpecFlag = -1 Then
                ' The outside count is the upper and lower tallies added, shown over capcount in
                ' the same format as the rows above.
                outCount = _sortOrders(_segmentNumber) + _sortKeys(_segmentNumber)
                outPercent = _chartParams.PrcntLs(_segmentNumber) + _chartParams.PrcntUs(_segmentNumber)
                expectedOutPercent = 100 * MathHelper2.NormalProbability(_chartParams.zlower(_segmentNumber)) + 100 * (1 - MathHelper2.NormalProbability(_chartParams.zupper(_segmentNumber)))

                _rawParams(1) = outCount.ToString() & ResourceStrings.GetString(175667) & _chartParams.capcount(_segmentNumber).ToString()
                _rawParams(2) = FormatHelpers.FormatNumber(outPercent, ResourceStrings.GetString(804723)) & ResourceStrings.GetString(29083)
                _rawParams(3) = FormatHelpers.FormatNumber(outPercent * 10000, ResourceStrings.GetString(804256))
                _rawParams(4) = FormatHelpers.FormatNumber(expectedOutPercent, ResourceStrings.GetString(804723)) & ResourceStrings.GetString(29083)
                _rawParams(5) = FormatHelpers.FormatNumber(10000 * expectedOutPercent, ResourceStrings.GetString(804256))
            Else
                _rawParams(1) = ResourceStrings.GetString(820968)
                _rawParams(2) = ResourceStrings.GetString(820968)
                _rawParams(3) = ResourceStrings.GetString(820968)
                _rawParams(4) = ResourceStrings.GetString(820968)
                _rawParams(5) = ResourceStrings.GetString(820968)
            End If

            ReportPrinter.WriteCell(ResourceStrings.GetString(821495), 0, _rawParams(1), _decimalPlaces2, _rawParams(2), _decimalPlaces2, _rawParams(3), _decimalPlaces2, _rawParams(4), _decimalPlaces2, _rawParams(5), _decimalPlaces2, Report)
            ReportPrinter.Commit(Report)

            ReportPrinter.ApplyTabsToSelection(_rulers(16), Report)
            ReportPrinter.SetPosition(Report, 1, 1)
            ' Ruler 16 gives this table one column more than the previous one, for the range cell
            ' in _rawParams(0).
            ReportPrinter.WriteCell("", 0, ResourceStrings.GetString(179036), 0, ResourceStrings.GetString(821534), 0, ResourceStrings.GetString(821117), 0, "", 0, Report)
            ReportPrinter.WriteCell(ResourceStrings.GetString(820914), 0, ResourceStrings.GetString(821627), 0, ResourceStrings.GetString(821646), 0, ResourceStrings.GetString(821669), 0, ResourceStrings.GetString(821692), 0, ResourceStrings.GetString(821669), 0, ResourceStrings.GetString(821692), 0, Report)
            ReportPrinter.SetPosition(Report, 0, 0)

            ' Only this table fills index 0, written with the range as the second cell of the row.
            ReDim _rawParams(6)

            If _chartParams.LowerSpecFlag = -1 And _chartParams.UpperSpecFlag = -1 Then
                ' For limits 9.5 and 10.5 the range is 1.0; it is stored as a number and printed
                ' with _decimalPlaces2.
                specRange = _chartParams.UpperSpec - _chartParams.LowerSpec
                ' CInt rounds a fractional result to the nearest integer and throws
                ' OverflowException outside the Integer range.
                inCount = CInt(_chartParams.capcount(_segmentNumber) - _sortOrders(_segmentNumber) - _sortKeys(_segmentNumber))
                ' The complement of the two recorded percentages: PrcntLs 0.5 and PrcntUs 1.5 give
                ' 98.
                inPercent = 100 - _chartParams.PrcntLs(_segmentNumber) - _chartParams.PrcntUs(_segmentNumber)
                expectedInPercent = 100 - 100 * MathHelper2.NormalProbability(_chartParams.zlower(_segmentNumber)) - 100 * (1 - MathHelper2.NormalProbability(_chartParams.zupper(_segmentNumber)))

                _rawParams(0) = specRange
                _rawParams(1) = inCount.ToString() & ResourceStrings.GetString(175667) & _chartParams.capcount(_segmentNumber).ToString()
                _rawParams(2) = FormatHelpers.FormatNumber(inPercent, ResourceStrings.GetString(804723)) & ResourceStrings.GetString(29083)
                _rawParams(3) = FormatHelpers.FormatNumber(inPercent * 10000, ResourceStrings.GetString(804256))
                _rawParams(4) = FormatHelpers.FormatNumber(expectedInPercent, ResourceStrings.GetString(804723)) & ResourceStrings.GetString(29083)
                _rawParams(5) = FormatHelpers.FormatNumber(10000 * expectedInPercent, ResourceStrings.GetString(804256))
            Else
                _rawParams(0) = ResourceStrings.GetString(820968)
                _rawParams(1) = ResourceStrings.GetString(820968)
                _rawParams(2) = ResourceStrings.GetString(820968)
                _rawParams(3) = ResourceStrings.GetString(820968)
                _rawParams(4) = ResourceStrings.GetString(820968)
                _rawParams(5) = ResourceStrings.GetString(820968)
            End If

            ReportPrinter.WriteCell(ResourceStrings.GetString(821719), 0, _rawParams(0), _decimalPlaces2, _rawParams(1), _decimalPlaces2, _rawParams(2), _decimalPlaces2, _rawParams(3), _decimalPlaces2, _rawParams(4), _decimalPlaces2, _rawParams(5), _decimalPlaces2, Report)
            ReportPrinter.Commit(Report)

            ' Starts the next page at 12 columns.
            Tolerances.PageLayout.ColumnCount = 12
            ReportPrinter.PrintReport(Report)

            ReportPrinter.SetPosition(Report, 1, 1)
            ReportPrinter.WriteCell(ResourceStrings.GetString(821748), 0, Report)
            ReportPrinter.SetPosition(Report, 0, 0)
            ' The confidence level is 100 × (1 − _alpha) with the percent suffix: _alpha = 0.05
            ' prints 95.
            ReportPrinter.WriteCell(ResourceStrings.GetString(821799) & FormatHelpers.FormatNumber(100 * (1 - _alpha), ResourceStrings.GetString(804256)) & ResourceStrings.GetString(29083), 0, Report)
            ReportPrinter.Commit(Report)

            ReportPrinter.ApplyTabsToSelection(_rulers(18), Report)
            ReportPrinter.SetPosition(Report, 1, 1)
            ' Heading rows of three and four cells sit over four-cell data rows; the last four
            ' rows below use only two cells.
            ReportPrinter.WriteCell(ResourceStrings.GetString(790265), 0, "", 0, ResourceStrings.GetString(821836), 0, Report)
            ReportPrinter.WriteCell(ResourceStrings.GetString(737164), 0, ResourceStrings.GetString(318728), 0, ResourceStrings.GetString(8853), 0, ResourceStrings.GetString(8746), 0, Report)
            ReportPrinter.SetPosition(Report, 0, 0)

            ' Indexes 1 to 10 are filled; slots 1 to 3 feed the first row, 4 to 6 the second, and
            ' 7 to 10 one single-value row each.
            ReDim _rawParams(10)

            ' Cp and its lower and upper parts need both limits. The row driven by
            ' _cpm also needs both limits.
            If _chartParams.LowerSpecFlag = -1 And _chartParams.UpperSpecFlag = -1 Then
                _rawParams(1) = FormatHelpers.FormatNumber(_chartParams.CpValues(_segmentNumber), ResourceStrings.GetString(802553))
                _rawParams(2) = FormatHelpers.FormatNumber(_chartParams.cpLower(_segmentNumber), ResourceStrings.GetString(802553))
                _rawParams(3) = FormatHelpers.FormatNumber(_chartParams.cpUpper(_segmentNumber), ResourceStrings.GetString(802553))
                _rawParams(5) = FormatHelpers.FormatNumber(_chartParams.cpkLower(_segmentNumber), ResourceStrings.GetString(802553))
                _rawParams(6) = FormatHelpers.FormatNumber(_chartParams.cpkUpper(_segmentNumber), ResourceStrings.GetString(802553))

                If _chartParams.TargetFlag = -1 Then
                    ' Printed only with both limits and a target; without a target a separate
                    ' text, 821895, replaces it rather than the general placeholder.
                    _rawParams(9) = FormatHelpers.FormatNumber(_cpm, ResourceStrings.GetString(802553))
                Else
                    _rawParams(9) = ResourceStrings.GetString(821895)
                End If
            Else
                _rawParams(1) = ResourceStrings.GetString(820968)
                _rawParams(2) = ResourceStrings.GetString(820968)
                _rawParams(3) = ResourceStrings.GetString(820968)
                _rawParams(5) = ResourceStrings.GetString(820968)
                _rawParams(6) = ResourceStrings.GetString(820968)
                _rawParams(9) = ResourceStrings.GetString(820968)
            End If

            ' Cpk needs at least one limit. The row driven by _cpkm follows the same
            ' rule.
            If _chartParams.LowerSpecFlag = -1 Or _chartParams.UpperSpecFlag = -1 Then
                _rawParams(4) = FormatHelpers.FormatNumber(_chartParams.Cpk(_segmentNumber), ResourceStrings.GetString(802553))
                If _chartParams.TargetFlag = -1 Then
                    ' _cpkm gets the same target check as _cpm, but under the at-least-one-limit
                    ' rule.
                    _rawParams(10) = FormatHelpers.FormatNumber(_cpkm, ResourceStrings.GetString(802553))
                Else
                    _rawParams(10) = ResourceStrings.GetString(821895)
                End If
            Else
                _rawParams(4) = ResourceStrings.GetString(820968)
                _rawParams(10) = ResourceStrings.GetString(820968)
            End If

            ' Each one-sided index depends only on its own limit's flag.
            If _chartParams.LowerSpecFlag = -1 Then
                _rawParams(7) = FormatHelpers.FormatNumber(_chartParams.Cpk1(_segmentNumber), ResourceStrings.GetString(802553))
            Else
                _rawParams(7) = ResourceStrings.GetString(820968)
            End If

            If _chartParams.UpperSpecFlag = -1 Then
                _rawParams(8) = FormatHelpers.FormatNumber(_chartParams.Cpk2(_segmentNumber), ResourceStrings.GetString(802553))
            Else
                _rawParams(8) = ResourceStrings.GetString(820968)
            End If

            ReportPrinter.WriteCell(ResourceStrings.GetString(821958), 0, _rawParams(1), _decimalPlaces2, _rawParams(2), _decimalPlaces2, _rawParams(3), _decimalPlaces2, Report)

            ReportPrinter.WriteCell(ResourceStrings.GetString(821987), 0, _rawParams(4), _decimalPlaces2, _rawParams(5), _decimalPlaces2, _rawParams(6), _decimalPlaces2, Report)

            ReportPrinter.WriteCell(ResourceStrings.GetString(822018), 0, _rawParams(7), _decimalPlaces2, Report)                'cpk(l)

            ReportPrinter.WriteCell(ResourceStrings.GetString(822025), 0, _rawParams(8), _decimalPlaces2, Report)          'cpk(U)

            ReportPrinter.WriteCell(ResourceStrings.GetString(822032), 0, _rawParams(9), _decimalPlaces2, Report)

            ReportPrinter.WriteCell(ResourceStrings.GetString(822039), 0, _rawParams(10), _decimalPlaces2, Report)

            ReportPrinter.Commit(Report)

            ' Last page, set to 8 columns.
            Tolerances.PageLayout.ColumnCount = 8
            ReportPrinter.PrintReport(Report)

            ReportPrinter.SetPosition(Report, 1, 1)
            ReportPrinter.WriteCell(ResourceStrings.GetString(822048), 0, Report)
            ReportPrinter.Commit(Report)

            ReportPrinter.ApplyTabsToSelection(_rulers(19), Report)
            ReportPrinter.SetPosition(Report, 1, 1)
            ' Ruler 19 lays out four columns; the first heading row has one label and three empty
            ' cells.
            ReportPrinter.WriteCell(ResourceStrings.GetString(735577), 0, "", 0, "", 0, "", 0, Report)
            ReportPrinter.WriteCell(ResourceStrings.GetString(290665), 0, ResourceStrings.GetString(339307), 0, ResourceStrings.GetString(8853), 0, ResourceStrings.GetString(8746), 0, Report)
            ReportPrinter.SetPosition(Report, 0, 0)

            ' Slot 1 holds the mean and slots 2 to 9 four lower/upper pairs, so every row below
            ' repeats the mean beside one pair.
            ReDim _rawParams(9)

            _rawParams(1) = _chartParams.Mean(_segmentNumber)
            _rawParams(2) = _chartParams.cl3Lower(_segmentNumber)
            _rawParams(3) = _chartParams.cl3upper(_segmentNumber)
            _rawParams(4) = _chartParams.cl4lower(_segmentNumber)
            _rawParams(5) = _chartParams.cl4upper(_segmentNumber)
            ' The five- and six-sigma limits come from class fields, not from _chartParams, so
            ' they must be set before this method runs.
            _rawParams(6) = _lowerFiveSigma
            _rawParams(7) = _upperFiveSigma
            _rawParams(8) = _lowerSixSigma
            _rawParams(9) = _upperSixSigma

            ' Row order matches the pair order: cl3, cl4, five-sigma, six-sigma.
            ReportPrinter.WriteCell(ResourceStrings.GetString(434693), 0, _rawParams(1), _decimalPlaces2, _rawParams(2), _decimalPlaces2, _rawParams(3), _decimalPlaces2, Report)
            ReportPrinter.WriteCell(ResourceStrings.GetString(789634), 0, _rawParams(1), _decimalPlaces2, _rawParams(4), _decimalPlaces2, _rawParams(5), _decimalPlaces2, Report)
            ReportPrinter.WriteCell(ResourceStrings.GetString(822089), 0, _rawParams(1), _decimalPlaces2, _rawParams(6), _decimalPlaces2, _rawParams(7), _decimalPlaces2, Report)
            ReportPrinter.WriteCell(ResourceStrings.GetString(822118), 0, _rawParams(1), _decimalPlaces2, _rawParams(8), _decimalPlaces2, _rawParams(9), _decimalPlaces2, Report)
            ReportPrinter.Commit(Report)

            ' Commit is called twice in a row at the end of the method.
            ReportPrinter.Commit(Report)
        End Sub

    End Class
End Namespace

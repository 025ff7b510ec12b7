' Builds a second results section in the shared _report when ColumnOptions.ExpectedCount is
' nonzero. It prints the report, then writes a title and a caption built from the first range's
' bounds. Next come three header rows and one row of test results. SetPosition(_report, 1, 1)
' comes before title and header blocks and SetPosition(_report, 0, 0) before body cells. Commit
' closes each block.
Imports Charting.StringTable2
Imports Charting.ReportPrinter
Imports Charting.Context
Imports Charting.PlotData
Imports Charting.FormatHelpers
Imports Charting.Statistics

Namespace BRAVATRO
Partial Public NotInheritable Class Props2corr2014

	Private Sub BuildReport2()
		' With a zero ExpectedCount the method returns before printing, so nothing of this section
		' appears.
		If ColumnOptions.ExpectedCount = 0 Then
			Exit Sub
		End If

		_report.TitleRuler = _rulers(2)
		PrintReport(_report)

		' Footnote and Caption are class-level values set here and then joined into the caption
		' cell below.
		Footnote = GetText(1086687) & ColumnOptions.FirstRange.LowBound & GetText(1086708) & ColumnOptions.FirstRange.UpBound
		Caption = GetText(856468)

		ApplyTabsToSelection(_rulers(1), _report)
		SetPosition(_report, 1, 1)
		_report.FirstSectionTitle = 1
		WriteTitle(GetText(1086737), 0, _report)
		SetPosition(_report, 0, 0)

		WriteCell(GetText(1086826) & Footnote & GetText(1086835) & Caption, 0, _report)

		Commit(_report)

		SetPosition(_report, 1, 1)

		' The ten tab widths go into ruler 12, which the eight-cell header and data rows then use.
		ApplyPresetTabs(4, New Double() {0, 0.5, 1.7, 0.9, 0.9, 0.9, 0.9, 0.9, 0.3, 0.8}, _rulers(12))
		ApplyTabsToSelection(_rulers(12), _report)
		WriteCell(GetText(529827), 0, GetText(815035), 0, GetText(847491), 0, GetText(83975), 0, GetText(847510), 0, GetText(84038), 0, GetText(1086854), 0, GetText(713949), 0, _report)
		WriteCell(GetText(256984), 0, GetText(530911), 0, GetText(1085613), 0, GetText(803040), 0, GetText(1085613), 0, GetText(803040), 0, GetText(803040), 0, GetText(1057602), 0, _report)

		WriteCell(GetText(185100), 0, GetText(1086865), 0, GetText(402948), 0, GetText(527484), 0, GetText(402948), 0, GetText(527484), 0, GetText(527484), 0, GetText(843270) & Totals.Alpha & GetText(269294), 0, _report)

		SetPosition(_report, 0, 0)

		' ReDim gives indices 0 through 8. Index 0 stays unused, and 1 through 8 map to the eight
		' columns.
		ReDim _rowValues(8)
		_rowValues(1) = GetText(1085676)
		_rowValues(2) = FormatHelpers.FormatNumber(ColumnOptions.FirstRange.CI.Value, ColumnOptions.DifferenceFormat)
		_rowValues(3) = FormatHelpers.FormatNumber(ColumnOptions.FirstTest.Statistic, ColumnOptions.StatisticFormat)
		_rowValues(4) = FormatHelpers.FormatNumber(ColumnOptions.FirstTest.Probability, ColumnOptions.ProbabilityFormat)
		_rowValues(5) = FormatHelpers.FormatNumber(ColumnOptions.SecondTest.Statistic, ColumnOptions.StatisticFormat)
		_rowValues(6) = FormatHelpers.FormatNumber(ColumnOptions.SecondTest.Probability, ColumnOptions.ProbabilityFormat)
		_rowValues(7) = FormatHelpers.FormatNumber(ColumnOptions.FirstRange.PValue, ColumnOptions.ProbabilityFormat)
		_rowValues(8) = ColumnOptions.FirstRange.Decision

		WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _rowValues(8), 0, _report)
		Commit(_report)

        WriteCell(GetText(1085737), 0, _report)
		Commit(_report)


		Commit(_report)

	End Sub

End Class
End Namespace

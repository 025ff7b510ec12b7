' Builds a text report for a two-group comparison, and only when the fourth weight option is
' nonzero. It prints a title ruler and then a heading that carries the second range's bounds. Next
' come a three-line column header and one data row with formatted estimates, tolerances, a p-value
' and a decision. Every ReportPrinter call works on the shared _report object, so the position,
' tab and commit calls must keep the order shown.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class Props2corr2014

#Region "Var"

#End Region

#Region "Cls"

	Private Sub BuildReport()

		' When FourthWeight is zero nothing is written at all, not even the title.
		If ColumnOptions.FourthWeight <> 0 Then

			_report.TitleRuler = _rulers(2)
			ReportPrinter.PrintReport(_report)
			' Footnote and Caption are class members that are overwritten here. They are joined
			' into the heading record further down.
			Footnote = StringTable2.GetText(1088245) & CStr(ColumnOptions.SecondRange.LowBound) & StringTable2.GetText(1088262) & CStr(ColumnOptions.SecondRange.UpBound)
			Caption = StringTable2.GetText(856468)

			ReportPrinter.ApplyTabsToSelection(_rulers(1), _report)
			ReportPrinter.SetPosition(_report, 1, 1)
			_report.FirstSectionTitle = 1
			ReportPrinter.WriteTitledLine(StringTable2.GetText(1088287), 0, _report)
			ReportPrinter.SetPosition(_report, 0, 0)
			ReportPrinter.WriteRecord(StringTable2.GetText(1086826) + Footnote + StringTable2.GetText(1086835) + Caption, 0, _report)

			ReportPrinter.Commit(_report)
			ReportPrinter.SetPosition(_report, 1, 1)

			' Index 0 stays zero and indexes 1 to 9 hold the column widths. With the preset count
			' 4, these fill ruler 15, which is then applied so that the eight-column records below
			' line up.
			Dim ArybVar(9) As Double
			ArybVar(0) = 0
			ArybVar(1) = 0.5
			ArybVar(2) = 1.7
			ArybVar(3) = 0.9
			ArybVar(4) = 0.9
			ArybVar(5) = 0.9
			ArybVar(6) = 0.9
			ArybVar(7) = 0.9
			ArybVar(8) = 0.3
			ArybVar(9) = 0.8

			ReportPrinter.ApplyPresetTabs(4, ArybVar, _rulers(15))
			ReportPrinter.ApplyTabsToSelection(_rulers(15), _report)

			' The three records form a stacked header, with eight text cells per record. The last
			' cell of the third record embeds Totals.AlphaText.
			ReportPrinter.WriteRecord(StringTable2.GetText(529827), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(847491), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(847510), 0, StringTable2.GetText(84038), 0, StringTable2.GetText(1086854), 0, StringTable2.GetText(713949), 0, _report)
			ReportPrinter.WriteRecord(StringTable2.GetText(256984), 0, StringTable2.GetText(737164), 0, StringTable2.GetText(1085613), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(1085613), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(1057602), 0, _report)
			ReportPrinter.WriteRecord(StringTable2.GetText(185100), 0, StringTable2.GetText(1086960), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(527484), 0, _
			StringTable2.GetText(843270) + Totals.AlphaText + StringTable2.GetText(269294), 0, _report)

			ReportPrinter.SetPosition(_report, 0, 0)

			' ReDim clears any earlier values. Index 0 is unused, so slots 1 to 8 match the eight
			' header columns.
			ReDim _rowValues(8)
			_rowValues(1) = StringTable2.GetText(1085676)
			_rowValues(2) = FormatHelpers.FormatNumber(ColumnOptions.FirstRange.CI.Value, ColumnOptions.CIFormat)
			_rowValues(3) = FormatHelpers.FormatNumber(ColumnOptions.FirstGroup.Estimate, ColumnOptions.EstimateFormat)
			_rowValues(4) = FormatHelpers.FormatNumber(ColumnOptions.FirstGroup.Tolerance, ColumnOptions.ProbabilityFormat)
			_rowValues(5) = FormatHelpers.FormatNumber(ColumnOptions.SecondGroup.Estimate, ColumnOptions.EstimateFormat)
			_rowValues(6) = FormatHelpers.FormatNumber(ColumnOptions.SecondGroup.Tolerance, ColumnOptions.ProbabilityFormat)
			_rowValues(7) = FormatHelpers.FormatNumber(ColumnOptions.SecondRange.PValue, ColumnOptions.ProbabilityFormat)
			' Decision is written as is, while the other numbers go through FormatHelpers with
			' their option formats.
			_rowValues(8) = ColumnOptions.SecondRange.Decision
			ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _rowValues(8), 0, _report)

			ReportPrinter.Commit(_report)
			ReportPrinter.WriteRecord(StringTable2.GetText(1085737), 0, _report)
			ReportPrinter.Commit(_report)
			ReportPrinter.Commit(_report)

		End If

	End Sub

#End Region

End Class
End Namespace

' Writes one group's block of a Deming regression report into the shared Document. The block holds
' a titled table header, intercept and slope rows, a line about the t value and degrees of
' freedom, and a fitted-equation line. All fixed text comes from StringTable2 lookups, and the
' numbers come from _regression.Group(groupIndex) formatted by _numberFormat. The ReportPrinter
' calls run in a set order: rulers and tab stops are applied before cells are written, SetPosition
' changes placement before the table and before the equation, and Commit is called after each
' finished part.
Namespace Charting
Partial Friend NotInheritable Class DemingReportWriter

    ''' <summary>
    ''' Row buffer reused by both coefficient rows; slot 0 is never filled, and slots 1 to 6 hold
    ''' the label and the five columns passed to WriteCell.
    ''' </summary>
    Private _rowValues As Object()

    ''' <summary>
    ''' groupIndex selects the group's results and, when there is more than one grouping level, also
    ''' its label in the title.
    ''' </summary>
    Private Sub WriteGroupBlock(groupIndex As Integer)

        '*******************************  Write The Report Header Values
        ReportSettings.LayoutSettings.ReportStyle = 15
        Document.TitleRuler = _rulers(1)
        ReportPrinter.PrintReport(Document)
        ReportPrinter.SetPosition(Document, 1, 1)
        ReportPrinter.ApplyTabsToSelection(_rulers(3), Document)
        Document.FirstSectionTitle = 1

        Dim titleText As String = StringTable2.GetText(652495)
        Dim groupSuffix As String
        ' With one grouping level or fewer the title gets no suffix, so GroupingLabels is read
        ' only when there are several levels.
        If _regression.NumGroupingLevels <= 1 Then
            groupSuffix = ""
        Else
            groupSuffix = StringTable2.GetText(819999) & _groupSeparator & StringTable2.GetText(519221) & FormatHelpers.TI(_regression.GroupingLabels(groupIndex), False)
        End If
        ReportPrinter.WriteTitle(titleText & groupSuffix, 0, Document)

        ReportPrinter.ApplyTabsToSelection(_rulers(3), Document)
        ReportPrinter.SetPosition(Document, 1, 0)
        ReportPrinter.WriteCell(StringTable2.GetText(803010), 0, StringTable2.GetText(403633), 0, StringTable2.GetText(652417), 0, StringTable2.GetText(118599), 0, "", 0, "", 0, Document)

        ' The two interval headings show the confidence level as a percentage; for example, an
        ' Alpha_CI of 0.05 gives 100 * (1 - 0.05) = 95.
        ReportPrinter.WriteCell(StringTable2.GetText(803010), 0, _
             StringTable2.GetText(530487), 0, StringTable2.GetText(804287), 0, _
             StringTable2.GetText(118599), 0, _
             StringTable2.GetText(476727) & 100 * (1 - _regression.Alpha_CI) & StringTable2.GetText(29083), 0, _
             StringTable2.GetText(476798) & 100 * (1 - _regression.Alpha_CI) & StringTable2.GetText(29083), _
             0, Document)

        ReportPrinter.WriteCell(StringTable2.GetText(803010), 0, _
             StringTable2.GetText(527849), 0, StringTable2.GetText(804306), 0, _
             StringTable2.GetText(118599), 0, _
             StringTable2.GetText(759378), 0, StringTable2.GetText(759378), 0, Document)

        ReportPrinter.WriteCell(StringTable2.GetText(710065), 0, _
             StringTable2.GetText(847283), 0, _
             StringTable2.GetText(886997), 0, StringTable2.GetText(527415), 0, _
             StringTable2.GetText(887016), 0, _
             StringTable2.GetText(887016), 0, Document)

        ReportPrinter.SetPosition(Document, 0, 0)

        ' ReDim reallocates the buffer on every call, so values from an earlier group do not carry
        ' over.
        ReDim _rowValues(6)
        _rowValues(1) = StringTable2.GetText(447695)
        _rowValues(2) = FormatHelpers.FormatNumber(_regression.Group(groupIndex).Beta(0), _numberFormat.Beta)
        _rowValues(3) = FormatHelpers.FormatNumber(_regression.Group(groupIndex).BetaSE(0), _numberFormat.SD)
        _rowValues(4) = _regression.Group(groupIndex).DF
        _rowValues(5) = FormatHelpers.FormatNumber(_regression.Group(groupIndex).BetaLCL(0), _numberFormat.Beta)
        _rowValues(6) = FormatHelpers.FormatNumber(_regression.Group(groupIndex).BetaUCL(0), _numberFormat.Beta)
        ' The standard-error cell is the only cell given ResidualFlag instead of 0.
        ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), ResidualFlag, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, Document)

        _rowValues(1) = StringTable2.GetText(887039) & XVarName & StringTable2.GetText(36886)
        ' A label longer than 15 characters is written on its own line first, and the numeric row
        ' then follows with an empty label cell.
        If Len(_rowValues(1)) > 15 Then
            ReportPrinter.WriteCell(_rowValues(1), 0, Document)
            _rowValues(1) = ""
        End If
        ' Index 1 of Beta, BetaSE, BetaLCL and BetaUCL is the coefficient labelled with XVarName,
        ' while index 0 above is the intercept row.
        _rowValues(2) = FormatHelpers.FormatNumber(_regression.Group(groupIndex).Beta(1), _numberFormat.Beta)
        _rowValues(3) = FormatHelpers.FormatNumber(_regression.Group(groupIndex).BetaSE(1), _numberFormat.SD)
        _rowValues(4) = _regression.Group(groupIndex).DF
        _rowValues(5) = FormatHelpers.FormatNumber(_regression.Group(groupIndex).BetaLCL(1), _numberFormat.Beta)
        _rowValues(6) = FormatHelpers.FormatNumber(_regression.Group(groupIndex).BetaUCL(1), _numberFormat.Beta)
        ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), ResidualFlag, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, Document)
        ReportPrinter.Commit(Document)

        Dim SumS(6) As String
        SumS(0) = StringTable2.GetText(887054)
        SumS(1) = FormatHelpers.FormatNumber(_regression.Group(groupIndex).TValue_CI, _numberFormat.TS)
        SumS(2) = StringTable2.GetText(887167)
        ' The degrees-of-freedom wording depends on whether Deming_DF_Type is Standard.
        SumS(3) = If(_regression.Deming_DF_Type = DemingModel.DfKind.Standard, _
            StringTable2.GetText(886596), StringTable2.GetText(886589))
        SumS(4) = StringTable2.GetText(519221)
        SumS(5) = _regression.Group(groupIndex).DF
        SumS(6) = StringTable2.GetText(887182)
        ReportPrinter.WriteCell(String.Concat(SumS), 0, Document)
        ReportPrinter.Commit(Document)

        ReportPrinter.SetPosition(Document, 1, 1)
        ReportPrinter.WriteCell(StringTable2.GetText(824292), 0, Document)
        ReportPrinter.SetPosition(Document, 0, 0)

        ' The buffer is resized to five slots, and the Beta values below are placed into strings
        ' by default conversion rather than through _numberFormat.
        ReDim SumS(4)
        SumS(0) = StringTable2.GetText(533273)
        SumS(1) = _regression.Group(groupIndex).Beta(0)
        ' The sign text follows the slope's sign and the magnitude is taken with Math.Abs; for
        ' example, a slope of -0.8 is written as the second text followed by 0.8, and a slope of
        ' exactly 0 also takes the second text.
        SumS(2) = If(_regression.Group(groupIndex).Beta(1) > 0, StringTable2.GetText(532058), StringTable2.GetText(1741))
        SumS(3) = Math.Abs(_regression.Group(groupIndex).Beta(1))
        SumS(4) = StringTable2.GetText(887223)
        ReportPrinter.WriteCell(String.Concat(SumS), 0, Document)
        ReportPrinter.Commit(Document)
        ReportPrinter.Commit(Document)

    End Sub

End Class
End Namespace

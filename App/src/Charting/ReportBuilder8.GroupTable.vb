' Writes a grouped summary table into the shared Report: a title, two header lines, then rows of
' count, mean, standard deviation and standard error for Cells(1) and Cells(2) across Periods(1)
' and Periods(2), their Total and Difference, and rows that average pairs of period means. Each
' row is built in the class field FormatArgs, re-dimensioned before every row, and passed to
' ReportPrinter.WriteCell together with Report. Two of the averaging rows set Alpha and Beta,
' which the optional footnote at the end substitutes into its text, so those rows must run before
' it. The method finishes by committing Report.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder8

    ''' <summary>
    ''' Reads both entries of Cells, both of their Periods, and their Total and Difference, so all
    ''' of these must be filled before the call. It overwrites the class fields SeriesCount,
    ''' FormatArgs, Alpha, Beta, PooledStdDev, PooledStdError and _footnotes.
    ''' </summary>
    Private Sub WriteGroupTable()
        Report.FirstSectionTitle = 1
        ' _footnoteFlag sets the title size: 0 gives 18 and any other value gives 27. The same
        ' flag later decides whether the footnote is written.
        ReportSettings.LayoutSettings.TitleFontSize = If(_footnoteFlag = 0, 18, 27)
        ' The title uses _rulers(1), while the table body below uses the tab stops of _rulers(2),
        ' which are applied only after PrintReport.
        Report.TitleRuler = _rulers(1)
        ReportPrinter.PrintReport(Report)
        ReportPrinter.ApplyTabsToSelection(_rulers(2), Report)
        Call ReportPrinter.SetPosition(Report, 1, 1)
        ReportPrinter.WriteTitle(StringTable2.GetText(769833), 0, Report)
        Call ReportPrinter.SetPosition(Report, 1, 0)
        ' The first header line leaves the four leading columns blank and fills only the last
        ' three; the last two of these use the same string ID.
        ReportPrinter.WriteCell("", 0, "", 0, "", 0, "", 0, StringTable2.GetText(860881), 0, StringTable2.GetText(127550), 0, StringTable2.GetText(127550), 0, Report)
        Call ReportPrinter.SetPosition(Report, 1, 1)
        ' The second header line labels all seven columns.
        ReportPrinter.WriteCell(StringTable2.GetText(860908), 0, StringTable2.GetText(738891), 0, StringTable2.GetText(627054), 0, StringTable2.GetText(527147), 0, StringTable2.GetText(339307), 0, StringTable2.GetText(527431), 0, StringTable2.GetText(267634), 0, Report)
        Call ReportPrinter.SetPosition(Report, 0, 0)

        ' SeriesCount is a class field that serves both as the Cells index for the row and as the
        ' value printed in column 1.
        SeriesCount = 1
        ' ReDim without Preserve resets all eight slots (0 to 7) to their default, so no value can
        ' carry over from an earlier row. Slot 0 is never passed to WriteCell.
        ReDim FormatArgs(7)
        FormatArgs(1) = SeriesCount
        FormatArgs(2) = 1
        FormatArgs(3) = Cells(1).Name
        FormatArgs(4) = Cells(SeriesCount).Periods(1).Count
        FormatArgs(5) = FormatHelpers.FormatNumber(Cells(SeriesCount).Periods(1).Mean, FactorName)
        FormatArgs(6) = FormatHelpers.FormatNumber(Cells(SeriesCount).Periods(1).StdDev, Footnote)
        FormatArgs(7) = FormatHelpers.FormatNumber(Cells(SeriesCount).Periods(1).StdError, Footnote)
        ' The three label columns are written with 0 and the four numeric columns with Padding;
        ' every data row below follows this pattern.
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

        SeriesCount = 2
        ReDim FormatArgs(7)
        FormatArgs(1) = SeriesCount
        FormatArgs(2) = 2
        FormatArgs(3) = Cells(1).Name
        FormatArgs(4) = Cells(SeriesCount).Periods(2).Count
        FormatArgs(5) = FormatHelpers.FormatNumber(Cells(SeriesCount).Periods(2).Mean, FactorName)
        FormatArgs(6) = FormatHelpers.FormatNumber(Cells(SeriesCount).Periods(2).StdDev, Footnote)
        FormatArgs(7) = FormatHelpers.FormatNumber(Cells(SeriesCount).Periods(2).StdError, Footnote)
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

        SeriesCount = 1
        ReDim FormatArgs(7)
        FormatArgs(1) = SeriesCount
        FormatArgs(2) = 2
        FormatArgs(3) = Cells(2).Name
        FormatArgs(4) = Cells(SeriesCount).Periods(1).Count
        FormatArgs(5) = FormatHelpers.FormatNumber(Cells(SeriesCount).Periods(2).Mean, FactorName)
        FormatArgs(6) = FormatHelpers.FormatNumber(Cells(SeriesCount).Periods(2).StdDev, Footnote)
        FormatArgs(7) = FormatHelpers.FormatNumber(Cells(SeriesCount).Periods(2).StdError, Footnote)
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

        SeriesCount = 2
        ReDim FormatArgs(7)
        FormatArgs(1) = SeriesCount
        FormatArgs(2) = 1
        FormatArgs(3) = Cells(2).Name
        FormatArgs(4) = Cells(SeriesCount).Periods(2).Count
        FormatArgs(5) = FormatHelpers.FormatNumber(Cells(SeriesCount).Periods(1).Mean, FactorName)
        FormatArgs(6) = FormatHelpers.FormatNumber(Cells(SeriesCount).Periods(1).StdDev, Footnote)
        FormatArgs(7) = FormatHelpers.FormatNumber(Cells(SeriesCount).Periods(1).StdError, Footnote)
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

        ' These are the Total rows for each series. Column 3 is a label built from string-table
        ' pieces around the two cell names, with Cells(2) before Cells(1).
        SeriesCount = 1
        ReDim FormatArgs(7)
        FormatArgs(1) = SeriesCount
        FormatArgs(2) = StringTable2.GetText(530911)
        FormatArgs(3) = StringTable2.GetText(37187) & Cells(2).Name & StringTable2.GetText(171998) & Cells(1).Name & StringTable2.GetText(860917)
        FormatArgs(4) = Cells(SeriesCount).Total.Count
        FormatArgs(5) = FormatHelpers.FormatNumber(Cells(SeriesCount).Total.Mean, FactorName)
        FormatArgs(6) = FormatHelpers.FormatNumber(Cells(SeriesCount).Total.StdDev, Footnote)
        FormatArgs(7) = FormatHelpers.FormatNumber(Cells(SeriesCount).Total.StdError, Footnote)
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

        SeriesCount = 2
        ReDim FormatArgs(7)
        FormatArgs(1) = SeriesCount
        FormatArgs(2) = StringTable2.GetText(530911)
        FormatArgs(3) = StringTable2.GetText(37187) & Cells(2).Name & StringTable2.GetText(171998) & Cells(1).Name & StringTable2.GetText(860917)
        FormatArgs(4) = Cells(SeriesCount).Total.Count
        FormatArgs(5) = FormatHelpers.FormatNumber(Cells(SeriesCount).Total.Mean, FactorName)
        FormatArgs(6) = FormatHelpers.FormatNumber(Cells(SeriesCount).Total.StdDev, Footnote)
        FormatArgs(7) = FormatHelpers.FormatNumber(Cells(SeriesCount).Total.StdError, Footnote)
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

        ' These are the Difference rows. Their label names Cells(1) first and then Cells(2), which
        ' is the reverse of the Total label.
        SeriesCount = 1
        ReDim FormatArgs(7)
        FormatArgs(1) = SeriesCount
        FormatArgs(2) = StringTable2.GetText(505461)
        FormatArgs(3) = Cells(1).Name & StringTable2.GetText(181242) & Cells(2).Name
        FormatArgs(4) = Cells(SeriesCount).Difference.Count
        FormatArgs(5) = FormatHelpers.FormatNumber(Cells(SeriesCount).Difference.Mean, FactorName)
        FormatArgs(6) = FormatHelpers.FormatNumber(Cells(SeriesCount).Difference.StdDev, Footnote)
        FormatArgs(7) = FormatHelpers.FormatNumber(Cells(SeriesCount).Difference.StdError, Footnote)
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

        SeriesCount = 2
        ReDim FormatArgs(7)
        FormatArgs(1) = SeriesCount
        FormatArgs(2) = StringTable2.GetText(505461)
        FormatArgs(3) = Cells(1).Name & StringTable2.GetText(181242) & Cells(2).Name
        FormatArgs(4) = Cells(SeriesCount).Total.Count
        FormatArgs(5) = FormatHelpers.FormatNumber(Cells(SeriesCount).Difference.Mean, FactorName)
        FormatArgs(6) = FormatHelpers.FormatNumber(Cells(SeriesCount).Difference.StdDev, Footnote)
        FormatArgs(7) = FormatHelpers.FormatNumber(Cells(SeriesCount).Difference.StdError, Footnote)
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

        ' Rows from here on print string-table labels in columns 1 and 2 instead of numbers. The
        ' count adds the two groups being combined, for example Cells(1).Periods(1).Count = 5 and
        ' Cells(2).Periods(2).Count = 7 give 12.
        ReDim FormatArgs(7)
        FormatArgs(1) = StringTable2.GetText(172067)
        FormatArgs(2) = StringTable2.GetText(172067)
        FormatArgs(3) = Cells(1).Name
        FormatArgs(4) = Cells(1).Periods(1).Count + Cells(2).Periods(2).Count
        ' If either mean equals -1.7E+308, the whole computation is skipped. Columns 5 to 7 then
        ' keep the defaults ReDim gave them, while column 4 still shows the summed count. VB's And
        ' evaluates both comparisons.
        If Not (Cells(1).Periods(1).Mean = -1.7E+308) And Not (Cells(2).Periods(2).Mean = -1.7E+308) Then
            ' PooledStdError is read right after this call as the row's standard error, so this call must
            ' come before FormatArgs(7) is set.
            IntervalCalculator.ComputePooledStdError(Cells(1).Periods(1).Count, Cells(1).Periods(1).StdDev, Cells(2).Periods(2).Count, Cells(2).Periods(2).StdDev, PooledStdDev, PooledStdError)
            ' Alpha is the plain average of the two means and is not weighted by count, so means
            ' 10 and 14 give 12 whatever the counts are.
            Alpha = (Cells(1).Periods(1).Mean + Cells(2).Periods(2).Mean) / 2
            FormatArgs(5) = FormatHelpers.FormatNumber(Alpha, FactorName)
            ' Column 6 is filled by formatting -1.7E+308 rather than a computed deviation, so how
            ' it appears is decided by FormatHelpers.FormatNumber.
            FormatArgs(6) = FormatHelpers.FormatNumber(-1.7E+308, Footnote)
            FormatArgs(7) = FormatHelpers.FormatNumber(PooledStdError, Footnote)
        Else
            ' Alpha is still assigned in this branch because the footnote substitutes it later
            ' whichever branch ran.
            Alpha = -1.7E+308
        End If
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

        ReDim FormatArgs(7)
        FormatArgs(1) = StringTable2.GetText(172067)
        FormatArgs(2) = StringTable2.GetText(172067)
        FormatArgs(3) = Cells(2).Name
        FormatArgs(4) = Cells(1).Periods(2).Count + Cells(2).Periods(1).Count
        If Not (Cells(1).Periods(2).Mean = -1.7E+308) And Not (Cells(2).Periods(1).Mean = -1.7E+308) Then
            ' Beta averages the other pairing, Cells(1).Periods(2) with Cells(2).Periods(1). Its
            ' position before the pooled call is free because it uses only the means, but that
            ' call must still precede column 7.
            Beta = (Cells(1).Periods(2).Mean + Cells(2).Periods(1).Mean) / 2
            FormatArgs(5) = FormatHelpers.FormatNumber(Beta, FactorName)
            IntervalCalculator.ComputePooledStdError(Cells(1).Periods(2).Count, Cells(1).Periods(2).StdDev, Cells(2).Periods(1).Count, Cells(2).Periods(1).StdDev, PooledStdDev, PooledStdError)
            FormatArgs(6) = FormatHelpers.FormatNumber(-1.7E+308, Footnote)
            FormatArgs(7) = FormatHelpers.FormatNumber(PooledStdError, Footnote)
        Else
            ' Beta is set here for the same reason as Alpha: the footnote reads it on every path.
            Beta = -1.7E+308
        End If
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

        ' This row and the next average the two periods within one cell, Cells(1) here and
        ' Cells(2) next. There is no pooled call, so columns 6 and 7 both format -1.7E+308, and
        ' the average is computed inline rather than stored in a field.
        ReDim FormatArgs(7)
        FormatArgs(1) = StringTable2.GetText(28068)
        FormatArgs(2) = StringTable2.GetText(172067)
        FormatArgs(3) = StringTable2.GetText(172067)
        FormatArgs(4) = Cells(1).Periods(1).Count + Cells(1).Periods(2).Count
        If Not (Cells(1).Periods(1).Mean = -1.7E+308) And Not (Cells(1).Periods(2).Mean = -1.7E+308) Then
            FormatArgs(5) = FormatHelpers.FormatNumber((Cells(1).Periods(1).Mean + Cells(1).Periods(2).Mean) / 2, FactorName)
            FormatArgs(6) = FormatHelpers.FormatNumber(-1.7E+308, Footnote)
            FormatArgs(7) = FormatHelpers.FormatNumber(-1.7E+308, Footnote)
        End If
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

        ReDim FormatArgs(7)
        FormatArgs(1) = StringTable2.GetText(20294)
        FormatArgs(2) = StringTable2.GetText(172067)
        FormatArgs(3) = StringTable2.GetText(172067)
        FormatArgs(4) = Cells(2).Periods(1).Count + Cells(2).Periods(2).Count
        If Not (Cells(2).Periods(1).Mean = -1.7E+308) And Not (Cells(2).Periods(2).Mean = -1.7E+308) Then
            FormatArgs(5) = FormatHelpers.FormatNumber((Cells(2).Periods(1).Mean + Cells(2).Periods(2).Mean) / 2, FactorName)
            FormatArgs(6) = FormatHelpers.FormatNumber(-1.7E+308, Footnote)
            FormatArgs(7) = FormatHelpers.FormatNumber(-1.7E+308, Footnote)
        End If
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

        ' This row and the next average the two cells within one period, Periods(1) here and
        ' Periods(2) next, with a pooled standard error as in the Alpha and Beta rows. When the
        ' check fails, PooledStdError keeps the value from an earlier call, but it is not read in
        ' that case.
        ReDim FormatArgs(7)
        FormatArgs(1) = StringTable2.GetText(172067)
        FormatArgs(2) = StringTable2.GetText(28068)
        FormatArgs(3) = StringTable2.GetText(172067)
        FormatArgs(4) = Cells(1).Periods(1).Count + Cells(2).Periods(1).Count
        If Not (Cells(1).Periods(1).Mean = -1.7E+308) And Not (Cells(2).Periods(1).Mean = -1.7E+308) Then
            IntervalCalculator.ComputePooledStdError(Cells(1).Periods(1).Count, Cells(1).Periods(1).StdDev, Cells(2).Periods(1).Count, Cells(2).Periods(1).StdDev, PooledStdDev, PooledStdError)
            FormatArgs(5) = FormatHelpers.FormatNumber((Cells(1).Periods(1).Mean + Cells(2).Periods(1).Mean) / 2, FactorName)
            FormatArgs(6) = FormatHelpers.FormatNumber(-1.7E+308, Footnote)
            FormatArgs(7) = FormatHelpers.FormatNumber(PooledStdError, Footnote)
        End If
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

        ReDim FormatArgs(7)
        FormatArgs(1) = StringTable2.GetText(172067)
        FormatArgs(2) = StringTable2.GetText(20294)
        FormatArgs(3) = StringTable2.GetText(172067)
        FormatArgs(4) = Cells(1).Periods(2).Count + Cells(2).Periods(2).Count
        If Not (Cells(1).Periods(2).Mean = -1.7E+308) And Not (Cells(2).Periods(2).Mean = -1.7E+308) Then
            IntervalCalculator.ComputePooledStdError(Cells(1).Periods(2).Count, Cells(1).Periods(2).StdDev, Cells(2).Periods(2).Count, Cells(2).Periods(2).StdDev, PooledStdDev, PooledStdError)
            FormatArgs(5) = FormatHelpers.FormatNumber((Cells(1).Periods(2).Mean + Cells(2).Periods(2).Mean) / 2, FactorName)
            FormatArgs(6) = FormatHelpers.FormatNumber(-1.7E+308, Footnote)
            FormatArgs(7) = FormatHelpers.FormatNumber(PooledStdError, Footnote)
        End If
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

        ' The footnote is written only when both cells have a positive total count and
        ' _footnoteFlag is nonzero, which matches the larger title size chosen at the top. And
        ' evaluates all three conditions.
        If Cells(1).Total.Count > 0 And Cells(2).Total.Count > 0 And Not (_footnoteFlag = 0) Then
            ' _footnotes is rebuilt with its one used entry at index 1, joined from string-table
            ' fragments with the two cell names spliced in.
            ReDim _footnotes(1)
            _footnotes(1) = StringTable2.GetText(860924)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(861098) & Cells(1).Name & StringTable2.GetText(861171) & Cells(2).Name & StringTable2.GetText(861224)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(861245)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(861527)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(861679)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(861861)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(862033)
            ' Two tokens in the assembled text are replaced by Alpha and Beta, formatted the same
            ' way as the means. These values come from the rows written above, so moving those
            ' rows after this block would insert values left over from a previous run.
            _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(862239), FormatHelpers.FormatNumber(Alpha, FactorName), "")
            _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(862248), FormatHelpers.FormatNumber(Beta, FactorName), "")
            ' Passes _footnotes with one entry and _rulers(1), the same ruler used for the title.
            RulerReport2.WriteTitleSection(0, StringTable2.GetText(857477), 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)
        End If
        ' Commit is reached on every path, whether or not the footnote was written.
        ReportPrinter.Commit(Report)
    End Sub

End Class
End Namespace

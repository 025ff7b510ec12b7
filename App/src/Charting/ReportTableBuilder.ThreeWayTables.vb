' Writes three-factor mean tables and a summary section into Report through ReportPrinter.
' WriteThreeWayTables buckets every sample's response into a 2x2x2 cube by the signs of three
' factor columns in _signMatrix and gets eight cell means through RotationEncoder.CubeCellMean. It
' writes a two-row table only when no call set _emptyCellFlag. WriteSummaryReport writes a block
' of run details, then one row per factor. Both follow the same order: set ReportStyle,
' PrintReport, write a title, AddSection, Commit, then tabbed cell rows, sharing Report, Sections,
' _sectionIndex, ColumnFactors and SecondaryGrid.
Namespace Charting
Partial Friend NotInheritable Class ReportTableBuilder

    Private Sub WriteThreeWayTables()
        Dim clsn1, clsn2, clsn3 As Integer
        ' Fewer than three factors give no triple, so nothing is written. With n factors the loops
        ' yield n(n-1)(n-2)/6 tables at most, for example 10 for 5 factors.
        If FactorCount < 3 Then Exit Sub
        ' Only indices 1 to 3 are used; they hold the names of the current first, second and third
        ' factor.
        ReDim Formats(3)
        ' The loops visit each triple once, with FirstFactor < SecondFactor < ThirdFactor. For
        ' example, 4 factors give 4 triples: 123, 124, 134 and 234.
        For FirstFactor = 1 To FactorCount - 1
            AppHelpers.Tick()
            Formats(1) = ColumnFactors(FirstFactor).VarName
            For SecondFactor = FirstFactor + 1 To FactorCount
                Formats(2) = ColumnFactors(SecondFactor).VarName
                For ThirdFactor = SecondFactor + 1 To FactorCount
                    Formats(3) = ColumnFactors(ThirdFactor).VarName
                    ' Both cubes are redimensioned for each triple so that totals from the
                    ' previous triple start again at zero.
                    ReDim CubeSums(1, 1, 1)
                    ReDim CubeCounts(1, 1, 1)
                    For LastRank = 1 To _sampleCount
                        ' A sign of -1 maps to level 0 and any other value to level 1. For
                        ' example, signs (-1, 1, -1) put that case in cell (0, 1, 0).
                        If _signMatrix(LastRank, FirstFactor) = -1 Then
                            FirstLevel = 0
                        Else
                            FirstLevel = 1
                        End If
                        If _signMatrix(LastRank, SecondFactor) = -1 Then
                            SecondLevel = 0
                        Else
                            SecondLevel = 1
                        End If
                        If _signMatrix(LastRank, ThirdFactor) = -1 Then
                            ThirdLevel = 0
                        Else
                            ThirdLevel = 1
                        End If
                        ' Each cell totals the responses of its cases. The matching CubeCounts
                        ' cell counts how many cases fell there.
                        CubeSums(FirstLevel, SecondLevel, ThirdLevel) = CubeSums(FirstLevel, SecondLevel, ThirdLevel) + Responses(LastRank)
                        CubeCounts(FirstLevel, SecondLevel, ThirdLevel) = CubeCounts(FirstLevel, SecondLevel, ThirdLevel) + 1
                    Next LastRank
                    ' _emptyCellFlag is reset per triple, because the table below is written only if
                    ' it is still 0 after all eight calls.
                    _emptyCellFlag = 0
                    ' Each later call passes its indices in the order matching the digits of the
                    ' mean it fills: Mean110 receives 1, 1, 0. In this first call all three are
                    ' zero, so their order has no effect.
                    clsn1 = 0
                    clsn2 = 0
                    clsn3 = 0
                    RotationEncoder.CubeCellMean(clsn1, clsn2, clsn3, CubeSums, CubeCounts, _emptyCellFlag, Mean000)
                    clsn3 = 1 ' Step 1,0,0
                    clsn2 = 0
                    clsn1 = 0
                    RotationEncoder.CubeCellMean(clsn3, clsn2, clsn1, CubeSums, CubeCounts, _emptyCellFlag, Mean100)
                    clsn3 = 0 ' Step 0,1,0
                    clsn2 = 1
                    clsn1 = 0
                    RotationEncoder.CubeCellMean(clsn3, clsn2, clsn1, CubeSums, CubeCounts, _emptyCellFlag, Mean010)
                    clsn3 = 1
                    clsn2 = 1
                    clsn1 = 0
                    RotationEncoder.CubeCellMean(clsn3, clsn2, clsn1, CubeSums, CubeCounts, _emptyCellFlag, Mean110)
                    clsn3 = 0
                    clsn2 = 0
                    clsn1 = 1
                    RotationEncoder.CubeCellMean(clsn3, clsn2, clsn1, CubeSums, CubeCounts, _emptyCellFlag, Mean001)
                    clsn3 = 1
                    clsn2 = 0
                    clsn1 = 1
                    RotationEncoder.CubeCellMean(clsn3, clsn2, clsn1, CubeSums, CubeCounts, _emptyCellFlag, Mean101)
                    clsn3 = 0
                    clsn2 = 1
                    clsn1 = 1
                    RotationEncoder.CubeCellMean(clsn3, clsn2, clsn1, CubeSums, CubeCounts, _emptyCellFlag, Mean011)
                    clsn3 = 1
                    clsn2 = 1
                    clsn1 = 1
                    RotationEncoder.CubeCellMean(clsn3, clsn2, clsn1, CubeSums, CubeCounts, _emptyCellFlag, Mean111)
                    ' The flag is shared by all eight calls, so any one of them leaving it nonzero
                    ' suppresses the whole table for this triple.
                    If _emptyCellFlag = 0 Then
                        ReportSettings.LayoutSettings.ReportStyle = 11
                        ReportPrinter.PrintReport(Report)
                        ReportPrinter.SetPosition(Report, 1, 1)
                        Report.FirstSectionTitle = 1
                        ' The title names the second factor first, then the first and third,
                        ' followed by the first entry of Factors.
                        ReportPrinter.WriteTitle(_labels(11) & ColumnFactors(SecondFactor).VarName & StringTable2.GetText(512488) & ColumnFactors(FirstFactor).VarName & _
                                             StringTable2.GetText(512488) & ColumnFactors(ThirdFactor).VarName & StringTable2.GetText(819999) & _
                                             Factors(1).VarName, 0, Report)
                        ReportPrinter.AddSection(1, 11, _sectionIndex, Sections)
                        ReportPrinter.Commit(Report)
                        ReportPrinter.ApplyTabsToSelection(_rulers(6), Report)
                        ' These four header rows set the column layout. Row one repeats the first
                        ' factor's name. Row two gives its level labels as 1, 1, 2, 2. Row three
                        ' repeats the third factor's name. Row four puts the second factor's name
                        ' in the row-label column and the third factor's labels as 1, 2, 1, 2.
                        ReportPrinter.WriteCell("", 0, Formats(1), 0, Formats(1), 0, Formats(1), 0, Formats(1), 0, Report)
                        ReportPrinter.WriteCell("", 0, SecondaryGrid(FirstFactor, 1), 0, SecondaryGrid(FirstFactor, 1), 0, SecondaryGrid(FirstFactor, 2), 0, SecondaryGrid(FirstFactor, 2), 0, Report)
                        ReportPrinter.WriteCell("", 0, Formats(3), 0, Formats(3), 0, Formats(3), 0, Formats(3), 0, Report)
                        ReportPrinter.WriteCell(Formats(2), 0, SecondaryGrid(ThirdFactor, 1), 0, SecondaryGrid(ThirdFactor, 2), 0, SecondaryGrid(ThirdFactor, 1), 0, SecondaryGrid(ThirdFactor, 2), 0, Report)
                        ReportPrinter.SetPosition(Report, 0, 0)
                        ' Columns follow the headers: for the first-factor and third-factor levels
                        ' they run (0,0), (0,1), (1,0), (1,1). For example, Mean001 sits under
                        ' first-factor label 1 and third-factor label 2. This row is second-factor
                        ' level 0, and the next row is level 1.
                        ReportPrinter.WriteCell(SecondaryGrid(SecondFactor, 1), 0, FormatHelpers.FormatNumber(Mean000, NumberFormat), Alignment, _
                                                FormatHelpers.FormatNumber(Mean001, NumberFormat), Alignment, _
                                                FormatHelpers.FormatNumber(Mean100, NumberFormat), Alignment, _
                                                FormatHelpers.FormatNumber(Mean101, NumberFormat), Alignment, Report)
                        ReportPrinter.WriteCell(SecondaryGrid(SecondFactor, 2), 0, FormatHelpers.FormatNumber(Mean010, NumberFormat), Alignment, _
                                                FormatHelpers.FormatNumber(Mean011, NumberFormat), Alignment, _
                                                FormatHelpers.FormatNumber(Mean110, NumberFormat), Alignment, _
                                                FormatHelpers.FormatNumber(Mean111, NumberFormat), Alignment, Report)
                        ReportPrinter.Commit(Report)
                    End If
                Next ThirdFactor
            Next SecondFactor
        Next FirstFactor
    End Sub
    Private Sub WriteSummaryReport()
        ' The style number grows with the factor count; for example, 4 factors select style 16.
        ReportSettings.LayoutSettings.ReportStyle = 12 + FactorCount
        ReportPrinter.PrintReport(Report)
        ReportPrinter.SetPosition(Report, 1, 1)
        Report.FirstSectionTitle = 1
        ReportPrinter.WriteTitle(_labels(12), 0, Report)
        ReportPrinter.AddSection(1, 12, _sectionIndex, Sections)
        ReportPrinter.Commit(Report)
        ' FirstSectionTitle is set again before the second title, as it was before the first one.
        Report.FirstSectionTitle = 1
        ReportPrinter.WriteTitle(StringTable2.GetText(911005), 0, Report)
        ReportPrinter.SetPosition(Report, 0, 0)
        ReportPrinter.ApplyTabsToSelection(_rulers(5), Report)
        ReportPrinter.WriteCell(StringTable2.GetText(558814), 0, Factors(1).VarName, 0, Report)
        ReportPrinter.WriteCell(StringTable2.GetText(121035), 0, CStr(_sampleCount), 0, Report)
        ReportPrinter.WriteCell(StringTable2.GetText(911026), 0, CStr(ReplicateCount), 0, Report)
        ' With Horizon above zero, the layer factor's name and the joined Rows entries are shown.
        ' Otherwise a fixed text from StringTable2 takes their place.
        If Horizon > 0 Then
            ReportPrinter.WriteCell(StringTable2.GetText(911037), 0, LayerFactors(1).VarName, 0, Report)
            Caption2 = ""
            ' Rows(1) to Rows(Level) are joined with the separator placed between entries but not
            ' after the last one. For example, Level = 3 gives Rows(1), separator, Rows(2),
            ' separator, Rows(3). A Level below 1 leaves Caption2 empty.
            For FirstVisible = 1 To Level
                Caption2 = Caption2 & Rows(FirstVisible)
                If FirstVisible < Level Then Caption2 = Caption2 + StringTable2.GetText(280137)
            Next FirstVisible
            ReportPrinter.WriteCell(StringTable2.GetText(911052), 0, Caption2, 0, Report)
        Else
            ReportPrinter.WriteCell(StringTable2.GetText(911037), 0, StringTable2.GetText(152145), 0, Report)
        End If
        ReportPrinter.Commit(Report)
        ReportPrinter.SetPosition(Report, 1, 1)
        ' These two header rows give column captions for the per-factor rows written below them.
        ReportPrinter.WriteCell(StringTable2.GetText(730510), 0, StringTable2.GetText(730510), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(527484), 0, Report)
        ReportPrinter.WriteCell(StringTable2.GetText(64941), 0, StringTable2.GetText(185100), 0, StringTable2.GetText(911079), 0, StringTable2.GetText(911086), 0, Report)
        ReportPrinter.SetPosition(Report, 0, 0)
        For _charIndex = 1 To FactorCount
            ' Chr(_charIndex + 64) turns 1 into "A", 2 into "B" and so on. The letter is followed
            ' by a text, the factor's number and another text.
            GroupLabel = Chr(_charIndex + 64) & StringTable2.GetText(37187) & _charIndex & StringTable2.GetText(36886)
            ' Each row gives the factor's label, its name, then the same two SecondaryGrid level
            ' labels used as headers in the three-way tables.
            ReportPrinter.WriteCell(GroupLabel, 0, ColumnFactors(_charIndex).VarName, 0, SecondaryGrid(_charIndex, 1), 0, SecondaryGrid(_charIndex, 2), 0, Report)
        Next _charIndex
        ReportPrinter.Commit(Report)
    End Sub

End Class
End Namespace

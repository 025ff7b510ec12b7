' BuildReport writes a sequence of optional report sections, each run only when its own flag field
' is nonzero, and logs progress notes to the notes box as it goes. The factor and schedule
' sections write their tables row by row. They print two heading lines whenever HeaderPending is
' 0, and reset it when the page line count reaches the layout maximum. The table section instead
' fills PrintSettings and hands the Basis matrix to MatrixPrinter. All three share Header,
' Sections and PageCount, and follow the same order: AddSection, headings, rows, then Commit and
' EndTable.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder3

    Private Sub BuildReport()

        ' Resets the page index before any section is written, so every section of this run starts
        ' from index zero.
        Tolerances.PageLayout.PageIndex = 0
        RichTextHelper.AppendNote(OutputPanel.RichTextBox_Notes, Messages(7))

        ' Sections run in this fixed order, and any of them may be skipped independently of the
        ' others.
        If _topPad <> 0 Then AddFactorSection()

        If _rightPad <> 0 Then AddTableSection()

        If _leftPad <> 0 Then AddScheduleSection()

        If _tickCount <> 0 Then BuildReport2()

        If _bottomPad <> 0 Then BuildFirstTable()

        If _minorTickCount <> 0 Then BuildExpandedTable()

        ' BuildBlocks can set ErrorMessage; when it does, the report stops here and skips the
        ' scatter plots and FillGroupCells.
        If _tickLength <> 0 Then
            BuildBlocks()
            If Len(ErrorMessage) > 0 Then Exit Sub
        End If

        If _fontWeight <> 0 Then
            _plotTextItem = 34
            _editItem = 35
            _plotNumber = 0
            ' Builds one plot per ordered pair of columns. With HalfColumnCount = 3, the loops
            ' make 9 plots, numbered 1 to 9 by _yColumn then _xColumn, and each is logged before
            ' it is built.
            For _yColumn = 1 To HalfColumnCount
                For _xColumn = 1 To HalfColumnCount
                    _plotNumber += 1
                    RichTextHelper.AppendNote(OutputPanel.RichTextBox_Notes, Messages(3) & ResourceStrings.GetString(50052) & _plotNumber)
                    BuildScatterPlot()
                    If Len(ErrorMessage) > 0 Then Exit Sub
                Next _xColumn
            Next _yColumn

            AppHelpers.Tick()

            ' Sections are written only when _minSeries is positive, with FirstSectionTitle set to
            ' 1 first, as the section builders do.
            If _minSeries > 0 Then
                Header.FirstSectionTitle = 1
                ReportPrinter.WriteSections(_minSeries, Messages(6), 6, 8, 5, _groupLabels, PageCount, Messages, Rulers, Sections, Header)
            End If
        End If

        ' Runs whichever flags were set, unless an earlier step has already exited on an error.
        FillGroupCells()
        If Len(ErrorMessage) > 0 Then Exit Sub

    End Sub

    Private Sub AddFactorSection()

        ReportPrinter.AddSection(27, 27, PageCount, Sections)

        RichTextHelper.AppendNote(OutputPanel.RichTextBox_Notes, Messages(2))

        Tolerances.PageLayout.ColumnCount = 7 + BlockRowStart

        ' Forces headings before the first row; the loop sets this back to 0 when a page fills.
        HeaderPending = 0

        Header.FirstSectionTitle = 1

        'Print a row.
        For ColumnIndex2 = 1 To PredictorCount
            'Print the headings
            If HeaderPending = 0 Then
                AppHelpers.Tick()
                Header.TitleRuler = Rulers(6)
                ReportPrinter.PrintReport(Header)
                ReportPrinter.ApplyTabsToSelection(Rulers(1), Header)
                ReportPrinter.SetPosition(Header, 1, 1)
                ReportPrinter.WriteTitle(Messages(27), 0, Header)
                ReportPrinter.ApplyTabsToSelection(Rulers(4), Header)
                ReportPrinter.WriteCell("", 0, "", 0, "", 0, Messages(28), 0, Messages(29), 0, Header)
                ReportPrinter.WriteCell(Messages(30), 0, Messages(31), 0, Messages(34), 0, Messages(32), 0, Messages(33), 0, Header)
                ReportPrinter.SetPosition(Header, 0, 0)
                HeaderPending = 1
            End If

            ' Rows fall into three index ranges. With OffsetRow = 2 and SecondBlockSize = 3, rows
            ' 1–2 get ColumnLabelPrefix, rows 3–5 get Label, and rows 6 onward get a fixed
            ' resource string.
            If ColumnIndex2 <= OffsetRow Then
                _axisLabel = ColumnLabelPrefix
            ElseIf ColumnIndex2 <= SecondBlockSize + OffsetRow Then
                _axisLabel = Label
            Else
                _axisLabel = ResourceStrings.GetString(627073)
            End If

            _htmlHeader = StorageHelper.GetVariableDisplayName(Factors(ColumnIndex2), FactorSeed, 0)

            ' After this cell, if the page line count has reached MaxCount and rows remain,
            ' HeaderPending is reset so headings repeat before the next row; the last row never
            ' triggers a reprint.
            ReportPrinter.WriteCell(_axisLabel, 0, _htmlHeader, 0, MeanRow(ColumnIndex2), DoubleSpacing, ScaleVector(ColumnIndex2), DoubleSpacing, CriterionLimit, DoubleSpacing, Header)

            'To account for long lists
            If Tolerances.PageLayout.LineCount >= ReportSettings.LayoutSettings.MaxCount And ColumnIndex2 < PredictorCount Then HeaderPending = 0
        Next ColumnIndex2
        ' Commit and EndTable close the table once, after all rows.
        ReportPrinter.Commit(Header)
        ReportPrinter.EndTable(Header)

    End Sub

    Private Sub AddTableSection()

        ReportPrinter.AddSection(25, 25, PageCount, Sections)
        Tolerances.PageLayout.ColumnCount = 4 + BlockRowStart
        ' PrintSettings is initialised first and then filled in, taking its page title from the
        ' shared Header.
        MatrixPrinter.InitPrinter(PrintSettings)
        PrintSettings.Page = Header.PageTitle

        'Set the section title.
        If MaxBlock = 0 Then
            ' The title depends only on whether MaxBlock is zero.
            PrintSettings.SectionTitle = Messages(25)
        Else
            PrintSettings.SectionTitle = Messages(26)
        End If

        'Set the double
        PrintSettings.Dbl = DoubleSpacing

        'Initialize the column formats
        For Index = 1 To 6
            ' All six column formats use the same format string.
            PrintSettings.ColFormat(Index) = ResourceStrings.GetString(802534)
        Next Index

        'Set number of headings
        PrintSettings.NumHeaders = 1

        'Boldface the column headings.
        PrintSettings.BoldHeaders = -1
        PrintSettings.UnderlineHeaders = -1

        PrintSettings.MatFormat = 1

        ' The table size comes from BlockRowStart and BlockColStart, with at most 5 columns and
        ' MaxCount rows, the same row limit the row-by-row sections page on.
        PrintSettings.NumRows = BlockRowStart
        PrintSettings.NumColumns = BlockColStart
        PrintSettings.MaxRows = ReportSettings.LayoutSettings.MaxCount
        PrintSettings.BoldRowLabels = 1
        PrintSettings.MaxColumns = 5
        PrintSettings.LabelRuler = Rulers(8)
        PrintSettings.DataRuler = Rulers(8)

        ' The array holds BlockRowStart + 1 entries, filled from index 1, so index 0 stays empty.
        ' The same array is passed as all three heading arguments below.
        ReDim ColumnHeaders(BlockRowStart)
        For Index = 1 To BlockRowStart
            ColumnHeaders(Index) = StorageHelper.GetVariableDisplayName(Factors(Index), FactorSeed, 0)
        Next Index

        'Write the output
        MatrixPrinter.PrintMatrixTable(0, PrintSettings, Basis, ColumnHeaders, ColumnHeaders, ColumnHeaders, Header)

        ReportPrinter.Commit(Header)
        ReportPrinter.EndTable(Header)

    End Sub

    ''' <summary>
    ''' Writes one eight-cell row per column from 1 to HalfColumnCount, repeating headings on long
    ''' lists as AddFactorSection does.
    ''' </summary>
    Private Sub AddScheduleSection()

        ReportPrinter.AddSection(51, 51, PageCount, Sections)

        RichTextHelper.AppendNote(OutputPanel.RichTextBox_Notes, Messages(2))

        Tolerances.PageLayout.ColumnCount = HalfColumnCount + 4

        HeaderPending = 0

        Header.FirstSectionTitle = 1


        'Print a row.
        For ColumnCounter = 1 To HalfColumnCount
            'Print the headings
            If HeaderPending = 0 Then
                AppHelpers.Tick()
                Header.TitleRuler = Rulers(6)
                ReportPrinter.PrintReport(Header)
                ReportPrinter.ApplyTabsToSelection(Rulers(1), Header)
                ReportPrinter.SetPosition(Header, 1, 1)
                ReportPrinter.WriteTitle(Messages(51), 0, Header)
                ReportPrinter.Commit(Header)
                ReportPrinter.ApplyTabsToSelection(Rulers(3), Header)
                ReportPrinter.WriteCell(Messages(40), 0, Messages(39), 0, "", 0, "", 0, Messages(52), 0, Messages(53), 0, Messages(54), 0, Messages(59), 0, Header)
                ReportPrinter.WriteCell(Messages(41), 0, Messages(48), 0, Messages(58), 0, Messages(57), 0, Messages(56), 0, Messages(56), 0, Messages(55), 0, Messages(60), 0, Header)
                ReportPrinter.SetPosition(Header, 0, 0)
                HeaderPending = 1
            End If

            ReDim Cells(8)
            ' _shiftedRow is the zero-based row. For ColumnCounter = 2, OffsetRow = 4 and
            ' SecondBlockSize = 3, _pRemaining is 3 and _qRemaining is 2.
            _shiftedRow = ColumnCounter - 1

            _pRemaining = OffsetRow - _shiftedRow
            _qRemaining = SecondBlockSize - _shiftedRow

            ' These values are set just before ComputeRaoFTest, whose fields _raoF, _df1, _df2 and
            ' _fProbability fill cells 4 to 7.
            _wilksLambda = _fitted(ColumnCounter)

            ComputeRaoFTest()
            Cells(1) = ColumnCounter

            Cells(2) = FormatHelpers.FormatNumber(_dataValues(ColumnCounter), ResourceStrings.GetString(802553))
            Cells(3) = FormatHelpers.FormatNumber(_eigenvalues(ColumnCounter), ResourceStrings.GetString(802553))
            Cells(4) = FormatHelpers.FormatNumber(_raoF, ResourceStrings.GetString(804256))
            Cells(5) = FormatHelpers.FormatNumber(_df1, ResourceStrings.GetString(819470))
            Cells(6) = FormatHelpers.FormatNumber(_df2, ResourceStrings.GetString(819470))
            Cells(7) = FormatHelpers.FormatNumber(_fProbability, ResourceStrings.GetString(802553))
            Cells(8) = FormatHelpers.FormatNumber(_fitted(ColumnCounter), ResourceStrings.GetString(802553))

            ' Only the row number is written without spacing; the seven numeric cells use
            ' DoubleSpacing.
            ReportPrinter.WriteCell(Cells(1), 0, Cells(2), DoubleSpacing, Cells(3), DoubleSpacing, Cells(4), DoubleSpacing, Cells(5), DoubleSpacing, Cells(6), DoubleSpacing, Cells(7), DoubleSpacing, Cells(8), DoubleSpacing, Header)

            'To account for long lists
            If Tolerances.PageLayout.LineCount >= ReportSettings.LayoutSettings.MaxCount And ColumnCounter < HalfColumnCount Then HeaderPending = 0
        Next ColumnCounter
        ' A closing line is written once after the last row, before the table is committed and
        ' ended.
        ReportPrinter.WriteCell(Messages(61), 0, Header)
        ReportPrinter.Commit(Header)
        ReportPrinter.EndTable(Header)

    End Sub

End Class
End Namespace

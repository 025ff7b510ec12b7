Namespace Charting
Partial Friend NotInheritable Class ReportWriter
    Private Sub BuildSummarySection() 'Individual Date and Individual Value
        'Indicate that we have not created headings
        Initialized = 0
        'Indicate that we have not printed the initial table
        FirstPassDone = 0
        'Indicate that this is the first time we print the title of a section.
        Sheet.FirstSectionTitle = 1

        ' With no moments, one placeholder record is written using the same text in both columns.
        If _momentIndex = 0 Then
            If Initialized = 0 Then RenderReport()
            ReportPrinter.WriteRecord(StringTable2.GetText(1180645), 0, StringTable2.GetText(1180645), 0, Sheet)
            'Indicate that we have printed the initial table
            FirstPassDone = 1
        Else
            ' Rows are 1-based; _componentListB needs _momentIndex + 1 entries.
            For _peakIndex = 1 To _momentIndex
                If Initialized = 0 Then RenderReport()
                'INDIVIDUAL DATA VALUES--------------------------------------------------------
                ReDim CellValues(9)
                ' ReDim gives slots 0 to 9; only 1 and 2 are filled here.
                CellValues(1) = _componentListB(_peakIndex).RowName
                CellValues(2) = _componentListB(_peakIndex).ValueText
                ReportPrinter.WriteRecord(CellValues(1), 0, CellValues(2), 0, Sheet)
                ' Once the page count passes its limit, headings are cleared so the next row
                ' redraws them first. If the last row overflows, no heading is drawn.
                If ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount Then Initialized = 0
                'Indicate that we have printed the initial table
                FirstPassDone = 1
            Next _peakIndex
        End If
        ' A blank line goes before the date notes only when at least one of them will be printed.
        If _hasStartDate <> 0 Or _hasFinishDate <> 0 Then ReportPrinter.Commit(Sheet)
        'Special Lines for Automatic Data Based on findings.
        If _hasStartDate <> 0 Then ReportPrinter.WriteRecord(StringTable2.GetText(1180658) + Date.FromOADate(_startDate).ToString(DateFormat) + StringTable2.GetText(1180717), 0, Sheet)
        If _hasFinishDate <> 0 Then ReportPrinter.WriteRecord(StringTable2.GetText(1180830) + Date.FromOADate(_finishDate).ToString(DateFormat) + StringTable2.GetText(1180717), 0, Sheet)

        'Move forward 2 lines
        ReportPrinter.Commit(Sheet)

        'Move to the data output ruler
        ReportPrinter.ApplyTabsToSelection(Rulers(7), Sheet)

        'Output the table of values.
        ReportPrinter.WriteRecord(StringTable2.GetText(1180887), 0, _peakStep, 0, Sheet)
        ReportPrinter.WriteRecord(StringTable2.GetText(1180942), 0, LabelCount, 0, Sheet)
        ' Remaining count is what is left after labels and records, e.g. _peakStep 50, LabelCount
        ' 3, RecordCount 2 gives 45. Nothing here keeps it from going negative.
        ReportPrinter.WriteRecord(StringTable2.GetText(1181001), 0, _peakStep - LabelCount - RecordCount, 0, Sheet)
        ReportPrinter.WriteRecord(StringTable2.GetText(1181060), 0, RecordCount, 0, Sheet)

        'Move forward 2 lines
        ReportPrinter.Commit(Sheet)
        'Move forward 2 lines
        ReportPrinter.Commit(Sheet)

    End Sub
    ''' <summary>
    ''' Callers depend on this setting Initialized to 1, or they would redraw headings before every
    ''' row.
    ''' </summary>
    Private Sub BuildTitleSection2() 'Summary Table for Group Analysis
        'Determine if we have printed the first table
        If FirstPassDone = 0 Then
            'Move to the data output ruler
            ReportPrinter.ApplyTabsToSelection(Rulers(1), Sheet)
            Sheet.TitleRuler = Rulers(1)
            'Make sure we have enough room for the forthcoming titles
            ReportSettings.LayoutSettings.ReportStyle = 20
            'See if we have enough room for the first table on this page.
            ReportPrinter.PrintReport(Sheet)
            'Move to the TableTitle ruler
            ReportPrinter.ApplyTabsToSelection(Rulers(1), Sheet)
            'Do not print title for any more sections
            ReportPrinter.SetPosition(Sheet, 1, 1)

            ' With more than one label, the title names the active group. Otherwise a general
            ' title is used.
            If LabelCount > 1 Then _sectionTitle = StringTable2.GetText(1181123) + Groups(ActiveLabelIndex).Label(0) Else _sectionTitle = StringTable2.GetText(688141)
            ReportPrinter.WriteTitledLine(_sectionTitle, 0, Sheet)
            'Move forward 2 lines
            ReportPrinter.Commit(Sheet)
        Else
            ' When the section title was already printed, a repeated heading is only set off by
            ' one blank line.
            ReportPrinter.Commit(Sheet)
        End If

        'Output the title
        ReportPrinter.ApplyTabsToSelection(Rulers(4), Sheet)
        'Do not print title for any more sections
        ReportPrinter.SetPosition(Sheet, 1, 1)
        ' Two header rows, one cell per data column written in BuildDetailSection.
        ReportPrinter.WriteRecord(StringTable2.GetText(1181206), 0, "", 0, "", 0, StringTable2.GetText(127550), 0, "", 0, StringTable2.GetText(812739), 0, Sheet)
        ReportPrinter.WriteRecord(StringTable2.GetText(565532), 0, StringTable2.GetText(526880), 0, StringTable2.GetText(339307), 0, StringTable2.GetText(527431), 0, StringTable2.GetText(474007), 0, StringTable2.GetText(1181227), 0, Sheet)
        'Do not print title for any more sections
        ReportPrinter.SetPosition(Sheet, 0, 0)

        'Indicate that we have created the heading
        Initialized = 1
    End Sub
    Private Sub BuildDetailSection() 'Group Addresses and Group Values
        'Indicate that we have not created headings
        Initialized = 0
        'Indicate that we have not printed the initial table
        FirstPassDone = 0
        'Indicate that this is the first time we print the title of a section.
        Sheet.FirstSectionTitle = 1

        ' Rows run from 1 to DateColumnIndex, so element 0 is never read. FeatureRules and XSim
        ' need at least DateColumnIndex + 1 entries. With zero rows no heading is drawn and only
        ' the blank lines follow.
        For AdjustmentPass = 1 To DateColumnIndex
            If Initialized = 0 Then BuildTitleSection2()
            ReDim CellValues(9)
            CellValues(1) = FeatureRules(AdjustmentPass).RowName
            CellValues(2) = FeatureRules(AdjustmentPass).GroupText
            'Determine if we are reporting individual x or group x.
            If ShowDates <> 0 Then
                ' Only the last row shows dates: its FirstValue is read as an OLE Automation date
                ' and column 6 holds the target date. Every other row shows numbers.
                If AdjustmentPass = DateColumnIndex Then
                    CellValues(3) = Date.FromOADate(FeatureRules(AdjustmentPass).FirstValue).ToString(DateFormat)
                    CellValues(5) = ""
                    ' The suffix goes on the target date only when the group note below is also
                    ' printed, so the two stay paired.
                    If ShowGroup <> 0 Then DateSuffix = StringTable2.GetText(181313) Else DateSuffix = ""
                    CellValues(6) = Date.FromOADate(OaDate).ToString(DateFormat) + DateSuffix
                Else
                    CellValues(3) = FormatHelpers.FormatNumber(FeatureRules(AdjustmentPass).FirstValue, ReportSettings.NumberFormats(FirstFormatIndex))
                    CellValues(5) = FormatHelpers.FormatNumber(FeatureRules(AdjustmentPass).Probability, ReportSettings.NumberFormats(ThirdFormatIndex))
                    CellValues(6) = Groups(ActiveLabelIndex).XSim(AdjustmentPass)
                End If
            Else
                CellValues(3) = FormatHelpers.FormatNumber(FeatureRules(AdjustmentPass).FirstValue, ReportSettings.NumberFormats(FirstFormatIndex))
                CellValues(5) = FormatHelpers.FormatNumber(FeatureRules(AdjustmentPass).Probability, ReportSettings.NumberFormats(ThirdFormatIndex))
                CellValues(6) = Groups(ActiveLabelIndex).XSim(AdjustmentPass)
            End If
            ' Column 4 is always numeric, whatever ShowDates is.
            CellValues(4) = FormatHelpers.FormatNumber(FeatureRules(AdjustmentPass).SecondValue, ReportSettings.NumberFormats(SecondFormatIndex))
            ReportPrinter.WriteRecord(CellValues(1), 2, CellValues(2), 2, CellValues(3), 2, CellValues(4), 2, CellValues(5), 2, CellValues(6), 2, Sheet)
            ' Same page-overflow rule as the summary table: the next row, if any, reprints the
            ' headings via BuildTitleSection2.
            If ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount Then Initialized = 0
        Next AdjustmentPass

        'Special titles if data is automatic
        If ShowDates <> 0 AndAlso ShowGroup <> 0 Then
            ReportPrinter.Commit(Sheet)
            ReportPrinter.WriteRecord(StringTable2.GetText(1181244) + Label + StringTable2.GetText(823431), 0, Sheet)
        End If

        'Move forward 2 lines
        ReportPrinter.Commit(Sheet)
        'Move forward 2 lines
        ReportPrinter.Commit(Sheet)

    End Sub
End Class
End Namespace

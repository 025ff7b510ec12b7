' Writes a table of adjustment rows onto a report sheet through ReportPrinter, using shared fields
' such as Sheet, Rulers, CellValues and the Initialized and FirstPassDone flags. GenerateReport
' clears both flags, then for each adjustment slot calls WriteFooterSection whenever Initialized
' is 0, which prints the heading and column captions before a six-cell row is added. Once the
' layout's CurrentCount passes MaxCount, Initialized drops back to 0, so the next row is preceded
' by fresh captions. FirstPassDone limits the title and summary block to the first heading.
Namespace Charting
Partial Friend NotInheritable Class ReportWriter

    Private Sub WriteHeaderSection()
        Call ReportPrinter.ApplyTabsToSelection(Rulers(1), Sheet)
        Sheet.TitleRuler = Rulers(1)
        ' The style is offset by ClampedCount, so a ClampedCount of 3 gives style 8.
        ReportSettings.LayoutSettings.ReportStyle = 5 + ClampedCount
        Call ReportPrinter.PrintReport(Sheet)
        Call ReportPrinter.ApplyTabsToSelection(Rulers(13), Sheet)
        ' ReDim discards earlier contents; index 0 stays unused and slots 1 and 2 hold the caption
        ' pair written below.
        ReDim CellValues(2)
        CellValues(1) = StringTable2.GetText(1181227)
        CellValues(2) = Options.Name & StringTable2.GetText(1181662)
        Call ReportPrinter.SetPosition(Sheet, 1, 1)
        Call ReportPrinter.WriteCell(StringTable2.GetText(1181703), 0, Sheet)
        Call ReportPrinter.Commit(Sheet)
        Call ReportPrinter.WriteCell(CellValues(1), 0, CellValues(2), 0, Sheet)
        Call ReportPrinter.SetPosition(Sheet, 0, 0)
        Initialized = 1
    End Sub
    Private Sub WriteFooterSection()
        ' Only the first call prints the title, style change and summary block; later calls just
        ' commit pending content before repeating the column captions.
        If FirstPassDone = 0 Then
            Call ReportPrinter.ApplyTabsToSelection(Rulers(1), Sheet)
            Sheet.TitleRuler = Rulers(1)
            ReportSettings.LayoutSettings.ReportStyle = 6 + AdjustmentSlots
            ' Any nonzero FooterEnabled adds 8, so 4 slots give style 10, or 18 with the footer
            ' on; the summary block below runs only when FooterEnabled is exactly 1.
            If FooterEnabled <> 0 Then ReportSettings.LayoutSettings.ReportStyle = ReportSettings.LayoutSettings.ReportStyle + 8
            Call ReportPrinter.PrintReport(Sheet)
            Call ReportPrinter.ApplyTabsToSelection(Rulers(1), Sheet)
            Call ReportPrinter.SetPosition(Sheet, 1, 1)
            ' With more than one label, the title names the active group's first label; otherwise
            ' a fixed title is used.
            If LabelCount > 1 Then
                _sectionTitle = StringTable2.GetText(1181754) & Groups(ActiveLabelIndex).Label(0)
            Else
                _sectionTitle = StringTable2.GetText(688262)
            End If
            Call ReportPrinter.WriteTitle(_sectionTitle, 0, Sheet)
            Call ReportPrinter.Commit(Sheet)
            If FooterEnabled = 1 Then
                Call ReportPrinter.SetPosition(Sheet, 0, 0)
                Call ReportPrinter.ApplyTabsToSelection(Rulers(9), Sheet)
                Call ReportPrinter.WriteCell(StringTable2.GetText(685583), 0, PrimaryRecord.Name, 0, Sheet)
                ' ReportDate is an OLE Automation date number, converted to a Date before being
                ' formatted with DateFormat.
                Call ReportPrinter.WriteCell(StringTable2.GetText(686207), 0, (Date.FromOADate(ReportDate).ToString(DateFormat) & StringTable2.GetText(1181837)), 0, Sheet)
                Call ReportPrinter.WriteCell(StringTable2.GetText(580148), 0, (CompletionRatio & StringTable2.GetText(49368) & (CompletionRatio * 100) & StringTable2.GetText(1181964)), 0, Sheet)
                Call ReportPrinter.WriteCell(StringTable2.GetText(1181989), 0, (StringTable2.GetText(1182040) & CompletionRatio & StringTable2.GetText(1182085)), 0, Sheet)
                Call ReportPrinter.WriteCell(StringTable2.GetText(1182122), 0, Sheet)
                Call ReportPrinter.WriteCell(StringTable2.GetText(1182326), 0, Sheet)
                Call ReportPrinter.Commit(Sheet)
                Call ReportPrinter.SetPosition(Sheet, 1, 1)
            End If
            FirstPassDone = 1
        Else
            Call ReportPrinter.Commit(Sheet)
        End If
        Call ReportPrinter.ApplyTabsToSelection(Rulers(8), Sheet)
        Call ReportPrinter.SetPosition(Sheet, 1, 1)
        ' These two caption rows head the six columns that GenerateReport writes for each
        ' adjustment.
        Call ReportPrinter.WriteCell(StringTable2.GetText(844625), 0, StringTable2.GetText(844625), 0, "", 0, StringTable2.GetText(127550), 0, "", 0, StringTable2.GetText(812739), 0, Sheet)
        Call ReportPrinter.WriteCell(StringTable2.GetText(565532), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(339307), 0, StringTable2.GetText(527431), 0, StringTable2.GetText(474007), 0, StringTable2.GetText(1181227), 0, Sheet)
        Call ReportPrinter.SetPosition(Sheet, 0, 0)
        Initialized = 1
    End Sub
    Private Sub GenerateReport()
        Initialized = 0
        FirstPassDone = 0
        Sheet.FirstSectionTitle = 1
        For AdjustmentPass = 1 To AdjustmentSlots
            If Initialized = 0 Then Call WriteFooterSection()
            ' Each pass reallocates CellValues, clearing the previous row; only indices 1 to 6 are
            ' filled.
            ReDim CellValues(9)
            With Adjustments(AdjustmentPass)
                CellValues(1) = .Name
                ' EntryType 0 puts a text before the section number; any other type puts a text
                ' after it.
                If .EntryType = 0 Then
                    CellValues(2) = StringTable2.GetText(172031) & .SectionNumber
                Else
                    CellValues(2) = .SectionNumber & StringTable2.GetText(29083)
                End If
                CellValues(3) = FormatHelpers.FormatNumber(.FirstValue, ReportSettings.NumberFormats(FirstFormatIndex))
                CellValues(4) = FormatHelpers.FormatNumber(.SecondValue, ReportSettings.NumberFormats(SecondFormatIndex))
                CellValues(5) = FormatHelpers.FormatNumber(.ThirdValue, ReportSettings.NumberFormats(ThirdFormatIndex))
            End With
            CellValues(6) = Groups(ActiveLabelIndex).X(AdjustmentPass)
            Call ReportPrinter.WriteCell(CellValues(1), 2, CellValues(2), 2, CellValues(3), 2, CellValues(4), 2, CellValues(5), 2, CellValues(6), 2, Sheet)
            ' Resetting Initialized makes the next pass write the heading again; after the final
            ' slot there is no next pass, so the reset has no effect.
            If ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount Then
                Initialized = 0
            End If
        Next
        Call ReportPrinter.Commit(Sheet)
        Call ReportPrinter.Commit(Sheet)
    End Sub
End Class
End Namespace

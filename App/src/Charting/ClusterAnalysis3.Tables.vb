' Writes three paginated tables into the shared Header through ReportPrinter, each first appending
' its title label to the notes box. Each table routine sets ReportStyle, resets the shared Cutoff
' row counter, and writes a fresh page header whenever Cutoff is zero; after MaxCount rows it
' calls EndTable, but only while rows remain, so Commit closes the last block. One table lists
' corrections as percentages of Slope with a running total and a text bar, one prints up to seven
' matrix columns per alias, and one derives two scores per row from Norms before adding summary
' lines. Loop indices, Cutoff, Front and CellValues are class fields shared by these routines.
Namespace Charting
Partial Friend NotInheritable Class ClusterAnalysis3

    Private Sub RenderPercentTable()

        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Labels(2))

        ReportSettings.LayoutSettings.ReportStyle = 7 + ColumnCount
        Cutoff = 0
        CumulativePercent = 0
        Header.FirstSectionTitle = 1

        For CurrentRow = 1 To ColumnCount
            If Cutoff = 0 Then
                ' Runs at the start of each block of MaxCount rows, so every block gets its own
                ' layout.
                LayoutPage()
            End If
            Cutoff = Cutoff + 1

            ' Each correction becomes its absolute share of Slope in percent. With a correction of
            ' -0.6 and Slope 3, Midpoint is 20, the running total grows by 20 and the bar gets
            ' CInt(10) = 10 marks.
            Midpoint = Math.Abs(Corrections(CurrentRow)) / Slope * 100
            CumulativePercent = CumulativePercent + Midpoint
            BarCount = CInt(Midpoint / 2)

            RowLabel = Trim(CStr(CurrentRow))
            ' Only the row equal to HighlightRow gets the extra suffix on its label.
            If CurrentRow = HighlightRow Then
                RowLabel = RowLabel & StringTable2.GetText(50052) & Labels(14)
            End If

            ' A percentage under 1 rounds to zero marks, so the bar is just its prefix text.
            If BarCount > 0 Then
                BarText = StringTable2.GetText(272517) & New String("I"c, BarCount)
            Else
                BarText = StringTable2.GetText(272517)
            End If

            ReportPrinter.WriteCell(RowLabel, 0, FormatHelpers.FormatNumber(Corrections(CurrentRow), StringTable2.GetText(804256)), Mode, _
                FormatHelpers.FormatNumber(Midpoint, StringTable2.GetText(804256)), Mode, _
                FormatHelpers.FormatNumber(CumulativePercent, StringTable2.GetText(804256)), Mode, BarText, 0, Header)

            ' Ending the table on the last row is skipped because Commit below finishes the final
            ' block.
            If Cutoff = ReportSettings.LayoutSettings.MaxCount And CurrentRow < ColumnCount Then
                Cutoff = 0
                ReportPrinter.EndTable(Header)
            End If
        Next

        ' A closing row reports the Slope that every percentage was divided by.
        ReportPrinter.WriteCell(Labels(8), 0, FormatHelpers.FormatNumber(Slope, StringTable2.GetText(804256)), Mode, Header)
        ReportPrinter.Commit(Header)
        ReportPrinter.AddSection(2, 2, [Option], SectionLists)

    End Sub

    Private Sub WriteHeaderSection()

        Header.TitleRuler = Rulers(6)
        AppHelpers.Tick()
        ReportPrinter.PrintReport(Header)
        ReportPrinter.ApplyTabsToSelection(Rulers(1), Header)
        ReportPrinter.SetPosition(Header, 1, 1)
        ReportPrinter.WriteTitle(Labels(15), 0, Header)
        ReportPrinter.ApplyTabsToSelection(Rulers(5), Header)

        ' The array is rebuilt with eight slots so that column headings past Front stay empty
        ' instead of keeping old text.
        ReDim CellValues(7)
        CellValues(0) = Labels(10)
        For CurrentColumn = 1 To Front
            ' At most seven numbered headings fit, so larger Front values are cut off.
            If CurrentColumn <= 7 Then
                CellValues(CurrentColumn) = Labels(16) & CStr(CurrentColumn)
            End If
        Next

        ReportPrinter.WriteCell(CellValues(0), 0, CellValues(1), 0, CellValues(2), 0, CellValues(3), 0, _
            CellValues(4), 0, CellValues(5), 0, CellValues(6), 0, CellValues(7), 0, Header)
        ReportPrinter.SetPosition(Header, 0, 0)

    End Sub

    Private Sub RenderMatrixTable()

        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Labels(15))

        ' Front becomes the smaller of MaxRows and SecondRowCount, or HighlightRow in compact
        ' mode. It must be set before the loop because WriteHeaderSection reads it.
        If MaxRows > SecondRowCount Then
            Front = SecondRowCount
        Else
            Front = MaxRows
        End If
        If IsCompact = 1 Then
            Front = HighlightRow
        End If

        ReportSettings.LayoutSettings.ReportStyle = 7 + Front
        Cutoff = 0
        Header.FirstSectionTitle = 1

        For CurrentRow = 1 To ColumnCount
            If Cutoff = 0 Then
                WriteHeaderSection()
            End If
            Cutoff = Cutoff + 1

            ' The array is cleared for each row so that a row with fewer columns does not print
            ' values from the previous one.
            ReDim CellValues(7)
            For CurrentColumn = 1 To Front
                If CurrentColumn <= 7 Then
                    ' The matrix is indexed as (column, row), so each printed row reads down one
                    ' second index.
                    CellValues(CurrentColumn) = FormatHelpers.FormatNumber(_dataMatrix(CurrentColumn, CurrentRow), StringTable2.GetText(804723))
                End If
            Next
            CellValues(0) = Aliases(CurrentRow)

            ReportPrinter.WriteCell(CellValues(0), Mode, CellValues(1), Mode, CellValues(2), Mode, CellValues(3), Mode, _
                CellValues(4), Mode, CellValues(5), Mode, CellValues(6), Mode, CellValues(7), Mode, Header)

            If Cutoff = ReportSettings.LayoutSettings.MaxCount And CurrentRow < ColumnCount Then
                Cutoff = 0
                ReportPrinter.EndTable(Header)
            End If
        Next

        ReportPrinter.Commit(Header)
        ReportPrinter.AddSection(15, 15, [Option], SectionLists)

    End Sub

    Private Sub WriteTableHeader()

        Header.TitleRuler = Rulers(6)
        ReportPrinter.PrintReport(Header)
        ReportPrinter.ApplyTabsToSelection(Rulers(1), Header)
        ReportPrinter.SetPosition(Header, 1, 1)
        ReportPrinter.WriteTitle(Labels(22), 0, Header)
        ReportPrinter.ApplyTabsToSelection(Rulers(2), Header)
        ReportPrinter.WriteCell(Labels(54), 0, Labels(17), 0, "", 0, Labels(20), 0, Header)
        ReportPrinter.WriteCell(Labels(55), 0, Labels(18), 0, StringTable2.GetText(749872), 0, Labels(21), 0, Header)
        ReportPrinter.SetPosition(Header, 0, 0)

    End Sub

    Private Sub RenderScoreTable()

        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Labels(22))
        AppHelpers.Tick()

        ReportSettings.LayoutSettings.ReportStyle = 9 + BaseLines
        Cutoff = 0
        CumulativePercent = 0
        Header.FirstSectionTitle = 1

        For CurrentRow = 1 To SecondRowCount
            If Cutoff = 0 Then
                WriteTableHeader()
            End If
            Cutoff = Cutoff + 1

            ' Minimum is the square root of the norm's ratio to Baseline. A norm of 4 with
            ' Baseline 16 gives 0.5, and a Baseline of zero or less gives 0 instead of dividing.
            If Baseline > 0 Then
                Minimum = Math.Sqrt(Math.Abs(Norms(CurrentRow) / Baseline))
            Else
                Minimum = 0
            End If

            ' Maximum is the share of Intercept left after the norm. A norm of 30 with Intercept
            ' 120 gives 75 percent, a norm above Intercept is held at 0, and an Intercept of zero
            ' or less gives 100.
            If Intercept > 0 Then
                Maximum = 1 - Norms(CurrentRow) / Intercept
                If Maximum < 0 Then
                    Maximum = 0
                End If
            Else
                Maximum = 1
            End If
            Maximum = 100 * Maximum

            ReportPrinter.WriteCell(CStr(CurrentRow), 0, FormatHelpers.FormatNumber(Norms(CurrentRow), StringTable2.GetText(802553)), Mode, _
                FormatHelpers.FormatNumber(Minimum, StringTable2.GetText(802553)), Mode, _
                FormatHelpers.FormatNumber(Maximum, StringTable2.GetText(804256)), Mode, Header)

            If Cutoff = ReportSettings.LayoutSettings.MaxCount And CurrentRow < SecondRowCount Then
                Cutoff = 0
                ReportPrinter.EndTable(Header)
            End If
        Next

        ReportPrinter.Commit(Header)
        ' The summary rows use their own ruler and come after the main table has been committed.
        ReportPrinter.ApplyTabsToSelection(Rulers(3), Header)
        ReportPrinter.WriteCell(Labels(23), 0, CStr(Count), Mode, Header)
        ReportPrinter.WriteCell(Labels(24), 0, FormatHelpers.FormatNumber(Sum, StringTable2.GetText(802553)), Mode, Header)
        ReportPrinter.WriteCell(Labels(25), 0, FormatHelpers.FormatNumber(Baseline, StringTable2.GetText(802553)), Mode, Header)
        ReportPrinter.WriteCell(Labels(26), 0, FormatHelpers.FormatNumber(Intercept, StringTable2.GetText(802553)), Mode, Header)
        ReportPrinter.Commit(Header)
        ReportPrinter.AddSection(22, 22, [Option], SectionLists)

    End Sub

End Class
End Namespace

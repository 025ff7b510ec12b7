' Lays out a comparison report on the shared Sheet through ReportPrinter, one block of up to three
' item columns at a time. InitializeLevels clamps the column count, splits items 1 to EndIndex
' into blocks, stores each block's item numbers in ColumnMap and calls BuildReport for each block.
' BuildRulerLayout reads ColumnMap and LevelCount to write a section title, a caption row, a value
' row and a packed third row, then sets Initialized. When ShowDetails is set, a two-column listing
' of the active group and every item follows, and the title section is rebuilt whenever
' Initialized is cleared.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Friend NotInheritable Class ReportWriter

    Private Sub BuildRulerLayout()
        ReportPrinter.ApplyTabsToSelection(Rulers(1), Sheet)

        Sheet.TitleRuler = Rulers(1)

        With ReportSettings.LayoutSettings
            .ReportStyle = 18 + AdjustmentSlots + BaseOffset
        End With

        ReportPrinter.PrintReport(Sheet)
        ReportPrinter.ApplyTabsToSelection(Rulers(1), Sheet)

        ReportPrinter.SetPosition(Sheet, 1, 1)

        ' With more than one label the title names the active group; otherwise a fixed text is
        ' used.
        If LabelCount > 1 Then
            _sectionTitle = StringTable2.GetText(1182522) & Groups(ActiveLabelIndex).Label(0)
        Else
            _sectionTitle = StringTable2.GetText(1182637)

        End If


        ' FirstPassDone is cleared in InitializeLevels, so only the first call of a run keeps the
        ' plain title and every later call appends the extra text.
        If FirstPassDone = 0 Then
            FirstPassDone = 1
        Else
            _sectionTitle = _sectionTitle & StringTable2.GetText(509400)

        End If

        ReportPrinter.WriteTitle(_sectionTitle, 0, Sheet)
        ReportPrinter.Commit(Sheet)

        ReDim CellValues(11)
        ReDim CellCaptions(11)

        If Options.UseCaption = 0 Then

            CellValues(1) = StringTable2.GetText(1182722)

        Else

            CellValues(1) = Options.Caption & StringTable2.GetText(318739)

        End If

        CellCaptions(1) = ""
        CellValues(2) = EmptyValue
        CellCaptions(2) = EmptyValue
        CellValues(3) = EmptyValue
        CellCaptions(3) = EmptyValue
        ' Slot 4 holds the active group's label, and slots 1 to 4 form the leading columns of both
        ' rows.
        CellValues(4) = TruncateLabel(Groups(ActiveLabelIndex).Label(0), StyleIdA, AdjustmentA, AdjustmentB)
        CellCaptions(4) = StringTable2.GetText(812739)

        ' Column k fills slots 2k+3 and 2k+4, so three columns use slots 5 to 10. The loop stops
        ' at the first zero in ColumnMap, which leaves the columns of a short final block empty.
        For ItemIndex2 = 1 To LevelCount
            If ColumnMap(ItemIndex2) <= 0 Then Exit For

            CellValues(ItemIndex2 + ItemIndex2 + 3) = EmptyValue
            CellValues(ItemIndex2 + ItemIndex2 + 4) = TruncateLabel(Comparables(GroupOrder(ColumnMap(ItemIndex2))).Label(0), Sequence, AdjustmentA, AdjustmentB)
            CellCaptions(ItemIndex2 + ItemIndex2 + 3) = EmptyValue
            CellCaptions(ItemIndex2 + ItemIndex2 + 4) = StringTable2.GetText(1182745) & ColumnMap(ItemIndex2)
        Next

        ReportPrinter.SetPosition(Sheet, 1, 1)

        ' Both layouts leave out slot 2. The default layout also drops slot 5 and uses ruler 15,
        ' while the alternate layout prints slot 5 and uses ruler 11.
        If UseAlternateLayout = 0 Then

            ReportPrinter.ApplyTabsToSelection(Rulers(15), Sheet)

            ReportPrinter.WriteRecord(CellCaptions(1), 0, CellCaptions(3), 0, CellCaptions(4), 0, CellCaptions(6), 0, CellCaptions(7), 0, CellCaptions(8), 0, CellCaptions(9), 0, CellCaptions(10), 0, CellCaptions(11), 0, Sheet)

            ReportPrinter.WriteRecord(CellValues(1), 0, CellValues(3), 0, CellValues(4), 0, CellValues(6), 0, CellValues(7), 0, CellValues(8), 0, CellValues(9), 0, CellValues(10), 0, CellValues(11), 0, Sheet)
        Else

            ReportPrinter.ApplyTabsToSelection(Rulers(11), Sheet)

            ReportPrinter.WriteRecord(CellCaptions(1), 0, CellCaptions(3), 0, CellCaptions(4), 0, CellCaptions(5), 0, CellCaptions(6), 0, CellCaptions(7), 0, CellCaptions(8), 0, CellCaptions(9), 0, CellCaptions(10), 0, CellCaptions(11), 0, Sheet)

            ReportPrinter.WriteRecord(CellValues(1), 0, CellValues(3), 0, CellValues(4), 0, CellValues(5), 0, CellValues(6), 0, CellValues(7), 0, CellValues(8), 0, CellValues(9), 0, CellValues(10), 0, CellValues(11), 0, Sheet)
        End If


        ' Clearing the array drops the previous row's values. Here column k uses slots 2k+2 and
        ' 2k+3, so the columns sit one slot earlier than in the rows above.
        ReDim CellValues(11)
        CellValues(2) = EmptyValue & StringTable2.GetText(1182768)
        CellValues(3) = EmptyValue & StringTable2.GetText(318728)

        For ItemIndex2 = 1 To LevelCount
            If ColumnMap(ItemIndex2) <= 0 Then Exit For

            CellValues(ItemIndex2 + ItemIndex2 + 2) = EmptyValue & StringTable2.GetText(318728)
            CellValues(ItemIndex2 + ItemIndex2 + 3) = StringTable2.GetText(844216)

        Next

        ReportPrinter.ApplyTabsToSelection(Rulers(10), Sheet)

        ReportPrinter.PackIndices(CellValues(1), 0, CellValues(2), 0, CellValues(3), 0, CellValues(4), 0, CellValues(5), 0, CellValues(6), 0, CellValues(7), 0, CellValues(8), 0, CellValues(9), 0, CellValues(10), 0, CellValues(11), 0, Sheet)

        ReportPrinter.SetPosition(Sheet, 0, 0)

        Initialized = 1


    End Sub

    Private Sub InitializeLevels()

        ' The stored value plus one is clamped to between 1 and 3. For example, a stored 4 gives
        ' 5, which becomes 3.
        LevelCount = CInt(ApplicationContexts(85).Values(0) + 1)
        If LevelCount < 1 Then LevelCount = 1
        If LevelCount > 3 Then LevelCount = 3
        ReDim ColumnMap(LevelCount)
        FirstPassDone = 0
        Sheet.FirstSectionTitle = 1

        ' With EndIndex 5 and LevelCount 3, blocks start at 1 and 4, and the second block maps to
        ' 4, 5, 0.
        For BlockStart = 1 To EndIndex Step LevelCount
            ValidCellCount = 0

            For CurrentIndex = 1 To LevelCount
                ColumnMap(CurrentIndex) = BlockStart + CurrentIndex - 1
                If ColumnMap(CurrentIndex) > EndIndex Then
                    ColumnMap(CurrentIndex) = 0
                Else
                    ValidCellCount = ValidCellCount + 1
                End If
            Next
            BuildReport()

        Next

        If ShowDetails Then

            ' Clearing Initialized makes the first pass of the listing call BuildTitleSection.
            Initialized = 0
            FirstPassDone = 0

            ReportPrinter.Commit(Sheet)
            ' Index 0 lists the active group, and each later index lists the item that GroupOrder
            ' places there.
            For CurrentIndex = 0 To EndIndex

                If Initialized = 0 Then BuildTitleSection()
                ReDim CellValues(2)

                If CurrentIndex = 0 Then
                    CellValues(1) = StringTable2.GetText(812739)
                    CellValues(2) = Groups(ActiveLabelIndex).Label(0)

                Else
                    CellValues(1) = StringTable2.GetText(1182745) & CurrentIndex
                    ItemIndex = GroupOrder(CurrentIndex)
                    CellValues(2) = Comparables(ItemIndex).Label(0)
                End If

                ReportPrinter.WriteCell(CellValues(1), 0, CellValues(2), 0, Sheet)

                ' Once the count passes the limit, Initialized is cleared so the next row starts
                ' with a new title section.
                If ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount Then

                    Initialized = 0
                End If

            Next
        End If

    End Sub
End Class
End Namespace

' Writes a feature comparison table into Sheet in blocks of up to four feature columns.
' WriteReport splits feature indices 1 to DateColumnIndex into blocks in ColumnMap and calls
' WriteRows once per block. WriteRows writes one row per comparable and calls WriteHeader whenever
' Initialized is 0, which happens at the start of a block and after the layout count passes
' MaxCount. The three methods share CellValues, ColumnMap, Suffix, Initialized and FirstPassDone,
' so the order of the calls matters. An optional details list of the subject and each comparable
' follows, and it reuses the same header flag.
Namespace Charting
Partial Friend NotInheritable Class ReportWriter

    ''' <summary>
    ''' Writes the section title, two heading lines and the subject row for the current column
    ''' block, then sets Initialized so that WriteRows skips it until the page overflows.
    ''' </summary>
    Private Sub WriteHeader()
        ReportPrinter.ApplyTabsToSelection(Rulers(1), Sheet)
        Sheet.TitleRuler = Rulers(1)
        ' The report style grows with the row count. For example, a ClampedCount of 5 gives style
        ' 13.
        ReportSettings.LayoutSettings.ReportStyle = 8 + ClampedCount
        ReportPrinter.PrintReport(Sheet)
        ReportPrinter.ApplyTabsToSelection(Rulers(1), Sheet)
        ' Only slots 1 to 7 are written. Slot 1 holds the label, slot 2 the distance, slot 3 the
        ' price, and slots 4 to 7 hold the block's feature columns at ColumnIndex + 3.
        CellValues = New Object(9) {}
        If Options.Count > 0 Then
            CellValues(1) = Options.Name
        Else
            CellValues(1) = StringTable2.GetText(505454)
        End If
        CellValues(3) = Total.Name
        For ColumnIndex = 1 To ColumnCount
            ' A ColumnMap entry of 0 marks a slot past the last feature, so its heading cell stays
            ' Nothing.
            If ColumnMap(ColumnIndex) > 0 Then
                CellValues(ColumnIndex + 3) = FeatureRules(ColumnMap(ColumnIndex)).Name
            End If
        Next
        ReportPrinter.SetPosition(Sheet, 1, 1)
        ' The active group's label goes into the title only when there is more than one label.
        ' Suffix is non-empty for every block after the first.
        If LabelCount > 1 Then
            _sectionTitle = StringTable2.GetText(844665) & Groups(ActiveLabelIndex).Label(0) & Suffix
        Else
            _sectionTitle = StringTable2.GetText(545784) & Suffix
        End If
        ' FirstPassDone is reset to 0 by WriteRows, so the block's first header has the plain
        ' title. Headers repeated after a page overflow get the extra text appended.
        If FirstPassDone = 0 Then
            FirstPassDone = 1
        Else
            _sectionTitle &= StringTable2.GetText(509400)
        End If
        ReportPrinter.WriteTitle(_sectionTitle, 0, Sheet)
        ReportPrinter.Commit(Sheet)
        ReportPrinter.ApplyTabsToSelection(Rulers(2), Sheet)
        ReportPrinter.SetPosition(Sheet, 1, 1)
        ' The caption is printed on the first heading line only when FooterEnabled is exactly 1.
        If FooterEnabled = 1 Then
            Caption = StringTable2.GetText(1181297)
        Else
            Caption = ""
        End If
        ' The heading text for the distance column follows the same DistanceMethod cases that
        ' WriteRows uses to format that column. Methods 0 and 1 share the second-line heading, and
        ' any other method picks its first-line text by ShowGroup.
        Select Case DistanceMethod
            Case 0
                ReportPrinter.WriteRecord("", BRAVATRO.Enums._HorizontalAlign.Left, StringTable2.GetText(1181322), BRAVATRO.Enums._HorizontalAlign.Left, Caption, BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, Sheet)
                CellValues(2) = StringTable2.GetText(721419)
            Case 1
                ReportPrinter.WriteRecord("", BRAVATRO.Enums._HorizontalAlign.Left, StringTable2.GetText(1181341), BRAVATRO.Enums._HorizontalAlign.Left, Caption, BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, Sheet)
                CellValues(2) = StringTable2.GetText(721419)
            Case Else
                If ShowGroup <> 0 Then
                    ReportPrinter.WriteRecord("", BRAVATRO.Enums._HorizontalAlign.Left, StringTable2.GetText(1181360), BRAVATRO.Enums._HorizontalAlign.Left, Caption, BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, Sheet)
                Else
                    ReportPrinter.WriteRecord("", BRAVATRO.Enums._HorizontalAlign.Left, StringTable2.GetText(844003), BRAVATRO.Enums._HorizontalAlign.Left, Caption, BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, "", BRAVATRO.Enums._HorizontalAlign.Left, Sheet)
                End If
                CellValues(2) = StringTable2.GetText(1181389)
        End Select
        ReportPrinter.WriteRecord(CellValues(1), BRAVATRO.Enums._HorizontalAlign.Left, CellValues(2), BRAVATRO.Enums._HorizontalAlign.Left, CellValues(3), BRAVATRO.Enums._HorizontalAlign.Left, CellValues(4), BRAVATRO.Enums._HorizontalAlign.Left, CellValues(5), BRAVATRO.Enums._HorizontalAlign.Left, CellValues(6), BRAVATRO.Enums._HorizontalAlign.Left, CellValues(7), BRAVATRO.Enums._HorizontalAlign.Left, Sheet)
        ReportPrinter.SetPosition(Sheet, 0, 0)
        ' A new array clears the heading values so they do not reach the subject row. The subject
        ' row leaves columns 2 and 3 blank.
        CellValues = New Object(9) {}
        CellValues(1) = TruncateLabel(Groups(ActiveLabelIndex).Label(0), DistanceColumnIndex, Precision, SalePriceColumnIndex)
        For ColumnIndex = 1 To ColumnCount
            If ColumnMap(ColumnIndex) > 0 Then
                ' When dates are shown, the date column of the subject row comes from OaDate
                ' rather than XSim. It gets a suffix only when ShowGroup is set.
                If ShowDates <> 0 Then
                    If ColumnMap(ColumnIndex) = DateColumnIndex Then
                        If ShowGroup <> 0 Then
                            DateSuffix = StringTable2.GetText(181313)
                        Else
                            DateSuffix = ""
                        End If
                        CellValues(ColumnIndex + 3) = DateTime.FromOADate(OaDate).ToString(DateFormat) & DateSuffix
                    Else
                        CellValues(ColumnIndex + 3) = Groups(ActiveLabelIndex).XSim(ColumnMap(ColumnIndex))
                    End If
                Else
                    CellValues(ColumnIndex + 3) = Groups(ActiveLabelIndex).XSim(ColumnMap(ColumnIndex))
                End If
            End If
        Next
        ReportPrinter.WriteRecord(CellValues(1), BRAVATRO.Enums._HorizontalAlign.Right, "", BRAVATRO.Enums._HorizontalAlign.Right, "", BRAVATRO.Enums._HorizontalAlign.Right, CellValues(4), BRAVATRO.Enums._HorizontalAlign.Left, CellValues(5), BRAVATRO.Enums._HorizontalAlign.Left, CellValues(6), BRAVATRO.Enums._HorizontalAlign.Left, CellValues(7), BRAVATRO.Enums._HorizontalAlign.Left, Sheet)
        Initialized = 1
    End Sub

    ''' <summary>
    ''' Example: with DateColumnIndex 10 and ColumnCount 4, the blocks start at 1, 5 and 9. The last
    ''' block maps 9, 10, 0, 0.
    ''' </summary>
    Private Sub WriteReport()
        ColumnCount = 4
        ' The array covers indices 0 to 4, and index 0 is never used.
        ColumnMap = New Integer(ColumnCount) {}
        FirstPassDone = 0
        Sheet.FirstSectionTitle = 1
        For BlockStart = 1 To DateColumnIndex Step ColumnCount
            For CurrentIndex = 1 To ColumnCount
                ColumnMap(CurrentIndex) = BlockStart + CurrentIndex - 1
                ' Indices past DateColumnIndex are set to 0 so that headings and rows skip them.
                ' Zeros can only appear at the end of a block.
                If ColumnMap(CurrentIndex) > DateColumnIndex Then
                    ColumnMap(CurrentIndex) = 0
                End If
            Next
            ' The suffix marks every block after the first, and WriteHeader adds it to the section
            ' title.
            If BlockStart > 1 Then
                Suffix = StringTable2.GetText(509400)
            Else
                Suffix = ""
            End If
            WriteRows()
        Next
        ' The note is written once after all blocks, and only when both ShowGroup and ShowDates
        ' are set.
        If ShowGroup <> 0 AndAlso ShowDates <> 0 Then
            ReportPrinter.WriteCell(StringTable2.GetText(1181244) & Label & StringTable2.GetText(823431), BRAVATRO.Enums._HorizontalAlign.Left, Sheet)
        End If
        If WriteDetails <> 0 Then
            ' Clearing the flags makes the first pass of the loop write the details header.
            Initialized = 0
            FirstPassDone = 0
            ReportPrinter.Commit(Sheet)
            ReportPrinter.Commit(Sheet)
            For CurrentIndex = 0 To ClampedCount
                If Initialized = 0 Then
                    WriteHeaderSection()
                End If
                CellValues = New Object(2) {}
                ' Position 0 is the subject taken from Groups(ActiveLabelIndex). Positions 1 to
                ' ClampedCount are numbered and taken from Comparables through GroupOrder.
                If CurrentIndex = 0 Then
                    CellValues(1) = StringTable2.GetText(812739)
                    CellValues(2) = Groups(ActiveLabelIndex).Label(0)
                Else
                    CellValues(1) = StringTable2.GetText(1181412) & CurrentIndex
                    ItemIndex = GroupOrder(CurrentIndex)
                    CellValues(2) = Comparables(ItemIndex).Label(0)
                End If
                ReportPrinter.WriteCell(CellValues(1), BRAVATRO.Enums._HorizontalAlign.Left, CellValues(2), BRAVATRO.Enums._HorizontalAlign.Left, Sheet)
                ' Once the layout count passes MaxCount, the next row starts with a fresh header.
                If ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount Then
                    Initialized = 0
                End If
            Next
        End If
        ReportPrinter.Commit(Sheet)
        ReportPrinter.Commit(Sheet)
    End Sub

    ''' <summary>
    ''' Writes one row per comparable, from 1 to ClampedCount in GroupOrder order, for the column
    ''' block currently in ColumnMap. The flags are reset so that the block's first row triggers
    ''' WriteHeader.
    ''' </summary>
    Private Sub WriteRows()
        Initialized = 0
        FirstPassDone = 0
        For CurrentIndex = 1 To ClampedCount
            If Initialized = 0 Then
                WriteHeader()
            End If
            ' GroupOrder maps a display position to an index into Comparables, so it must hold at
            ' least ClampedCount entries.
            ItemIndex = GroupOrder(CurrentIndex)
            CellValues = New Object(9) {}
            With Comparables(ItemIndex)
                CellValues(1) = TruncateLabel(.Label(0), DistanceColumnIndex, Precision, SalePriceColumnIndex)
                ' Method 0 shows DistanceEucl. Method 1 shows 100 times DistanceMink with a fixed
                ' text appended. Any other method shows the percentage (BaseValue - DistanceEucl)
                ' / BaseValue * 100. For example, BaseValue 200 and DistanceEucl 50 give 75. When
                ' BaseValue is 0 or less, the cell stays Nothing, so there is no division by zero.
                Select Case DistanceMethod
                    Case 0
                        CellValues(2) = FormatHelpers.FormatNumber(.DistanceEucl, ReportSettings.NumberFormats(DistanceFormatIndex))
                    Case 1
                        CellValues(2) = FormatHelpers.FormatNumber(100 * .DistanceMink, ReportSettings.NumberFormats(DistanceFormatIndex)) & StringTable2.GetText(29083)
                    Case Else
                        If BaseValue > 0 Then
                            CellValues(2) = FormatHelpers.FormatNumber((BaseValue - .DistanceEucl) / BaseValue * 100, ReportSettings.NumberFormats(PercentFormatIndex)) & StringTable2.GetText(29083)
                        End If
                End Select
                CellValues(3) = FormatHelpers.FormatNumber(.SalePrice, PriceFormat)
                For ColumnIndex = 1 To ColumnCount
                    ' Because zeros only occur at the end of ColumnMap, leaving the loop at the
                    ' first zero skips exactly the unused slots.
                    If ColumnMap(ColumnIndex) <= 0 Then Exit For
                    If ShowDates <> 0 Then
                        If ColumnMap(ColumnIndex) = DateColumnIndex Then
                            ' The date feature is stored in XSim as an OLE Automation date and is
                            ' converted before it is formatted.
                            CellValues(ColumnIndex + 3) = DateTime.FromOADate(.XSim(ColumnMap(ColumnIndex))).ToString(DateFormat)
                        Else
                            CellValues(ColumnIndex + 3) = .XSim(ColumnMap(ColumnIndex))
                        End If
                    Else
                        CellValues(ColumnIndex + 3) = .XSim(ColumnMap(ColumnIndex))
                    End If
                Next
            End With
            ' Every row cell is right-aligned, unlike the left-aligned headings.
            ReportPrinter.WriteRecord(CellValues(1), BRAVATRO.Enums._HorizontalAlign.Right, CellValues(2), BRAVATRO.Enums._HorizontalAlign.Right, CellValues(3), BRAVATRO.Enums._HorizontalAlign.Right, CellValues(4), BRAVATRO.Enums._HorizontalAlign.Right, CellValues(5), BRAVATRO.Enums._HorizontalAlign.Right, CellValues(6), BRAVATRO.Enums._HorizontalAlign.Right, CellValues(7), BRAVATRO.Enums._HorizontalAlign.Right, Sheet)
            If ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount Then
                Initialized = 0
            End If
        Next
        ' The closing note, which includes BaseValue, applies only to the percentage method (2)
        ' with ShowGroup set. It is written after a Commit, below the block's rows.
        If ShowGroup <> 0 AndAlso DistanceMethod = 2 Then
            ReportPrinter.Commit(Sheet)
            ReportPrinter.WriteCell(StringTable2.GetText(1181433) & BaseValue & StringTable2.GetText(1181627) & BaseValue & StringTable2.GetText(172067), BRAVATRO.Enums._HorizontalAlign.Left, Sheet)
        End If
    End Sub

End Class
End Namespace

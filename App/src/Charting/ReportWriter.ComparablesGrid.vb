' Builds the comparables grid and writes it row by row to Sheet through ReportPrinter.
' AdjustmentPass runs from 0 to AdjustmentSlots. Pass 0 emits the distance, sale price, component
' label and optional footer rows, and each later pass emits one adjustment row. After the loop
' come the net adjustment, absolute adjustment and final adjusted sale price rows, then an
' explanatory paragraph when ShowGroup is set. Every row is assembled in the shared CellValues
' array, with slots 1 to 11, and handed to PackIndices or PackIndexPairs.
Namespace Charting
    Partial Friend NotInheritable Class ReportWriter
        ''' <summary>
        ''' Reads class state (Comparables, GroupOrder, ColumnMap, Adjustments, Groups,
        ''' SummaryStats) and writes only to Sheet. CellValues, CurrentIndex, Difference and several
        ''' underscore fields are left holding values from the last row written.
        ''' </summary>
        Private Sub BuildReport()
            Dim d As String

            ' The header label depends on ValidCellCount: one text for 1, another for 2, and a
            ' third for 0, negatives or anything above 2. When _sectionTag is nonzero, this label
            ' is written before most rows.
            Select Case ValidCellCount
                Case 1
                    _heLabel = StringTable2.GetText(1182787)
                Case 2
                    _heLabel = StringTable2.GetText(1182919)
                Case Else
                    _heLabel = StringTable2.GetText(1183107)
            End Select

            ' Clearing Initialized here makes BuildRulerLayout run on the first pass. The check at
            ' the end of each pass can clear it again.
            Initialized = 0
            ' Pass 0 writes the fixed top rows. Pass k, from 1 to AdjustmentSlots, writes the row
            ' for Adjustments(k). If AdjustmentSlots is 0, no adjustment rows are written.
            For AdjustmentPass = 0 To AdjustmentSlots
                ' Ruler layout is rebuilt whenever Initialized is 0. That happens at the start and
                ' after any pass in which the layout's CurrentCount grew past MaxCount.
                If Initialized = 0 Then
                    BuildRulerLayout()
                End If
                If AdjustmentPass = 0 Then
                    ' ReDim discards the previous row, so unmapped comparable slots stay Nothing
                    ' rather than carrying old text.
                    ReDim CellValues(11)
                    ' The distance row's caption follows DistanceMethod: 0, 1, or any other value.
                    ' The same three-way split chooses how each comparable's distance is computed
                    ' below.
                    Select Case DistanceMethod
                        Case 0
                            CellValues(1) = StringTable2.GetText(1183351)
                        Case 1
                            CellValues(1) = StringTable2.GetText(1183384)
                        Case Else
                            CellValues(1) = StringTable2.GetText(844003)
                    End Select
                    CellValues(2) = EmptyValue
                    CellValues(3) = EmptyValue
                    ' Comparable column i fills slot 2i+2 with its value and slot 2i+3 with its
                    ' adjustment. So i=1 uses slots 4 and 5, and i=4 uses slots 10 and 11, the
                    ' last slot in the array.
                    For CurrentIndex = 1 To LevelCount
                        ' A ColumnMap entry of 0 or less leaves that column pair blank. A positive
                        ' entry goes through GroupOrder to pick which Comparables element fills
                        ' it.
                        If ColumnMap(CurrentIndex) > 0 Then
                            Select Case DistanceMethod
                                Case 0
                                    ' Euclidean distance is shown as is, clamped so a negative
                                    ' value prints as 0.
                                    Difference = Comparables(GroupOrder(ColumnMap(CurrentIndex))).DistanceEucl
                                    If Difference < 0 Then
                                        Difference = 0
                                    End If
                                    CellValues(CurrentIndex + CurrentIndex + 2) = EmptyValue &
                                        FormatHelpers.FormatNumber(Difference, ReportSettings.NumberFormats(DistanceFormatIndex))
                                Case 1
                                    ' The Minkowski distance is scaled by 100 before clamping and
                                    ' gets the same suffix text used on the percentage rows. For
                                    ' example, 0.237 prints as 23.7 followed by that suffix.
                                    Difference = Comparables(GroupOrder(ColumnMap(CurrentIndex))).DistanceMink * 100
                                    If Difference < 0 Then
                                        Difference = 0
                                    End If
                                    CellValues(CurrentIndex + CurrentIndex + 2) = EmptyValue &
                                        FormatHelpers.FormatNumber(Difference, ReportSettings.NumberFormats(DistanceFormatIndex)) &
                                        StringTable2.GetText(29083)
                                Case Else
                                    ' Shows similarity as the share of BaseValue left after
                                    ' subtracting the Euclidean distance. For example, BaseValue
                                    ' 10 and distance 4 give (10-4)/10*100 = 60. A distance above
                                    ' BaseValue goes negative and is clamped to 0.
                                    Difference = (BaseValue - Comparables(GroupOrder(ColumnMap(CurrentIndex))).DistanceEucl) / BaseValue * 100
                                    If Difference < 0 Then
                                        Difference = 0
                                    End If
                                    CellValues(CurrentIndex + CurrentIndex + 2) = EmptyValue &
                                        FormatHelpers.FormatNumber(Difference, ReportSettings.NumberFormats(PercentFormatIndex)) &
                                        StringTable2.GetText(29083)
                            End Select
                        End If
                    Next
                    ' With _sectionTag set, the header label cell is written before this row.
                    If _sectionTag <> 0 Then
                        ReportPrinter.WriteCell("", 0, _heLabel, 0, Sheet)
                    End If
                    ' Each of the eleven cells is passed with the same argument 2, followed by the
                    ' target Sheet.
                    ReportPrinter.PackIndices(CellValues(1), 2, CellValues(2), 2,
                                              CellValues(3), 2, CellValues(4), 2,
                                              CellValues(5), 2, CellValues(6), 2,
                                              CellValues(7), 2, CellValues(8), 2,
                                              CellValues(9), 2, CellValues(10), 2,
                                              CellValues(11), 2, Sheet)
                End If

                ReDim CellValues(11)
                ' Sale price row: the subject slots 2 and 3 are blank, and each comparable gets
                ' its unadjusted SalePrice in PriceFormat.
                If AdjustmentPass = 0 Then
                    ' Write SALE PRICE row:
                    CellValues(1) = Total.Caption
                    CellValues(2) = EmptyValue
                    CellValues(3) = EmptyValue
                    For CurrentIndex = 1 To LevelCount
                        If ColumnMap(CurrentIndex) > 0 Then
                            CellValues(CurrentIndex + CurrentIndex + 2) = EmptyValue &
                                FormatHelpers.FormatNumber(Comparables(GroupOrder(ColumnMap(CurrentIndex))).SalePrice, PriceFormat)
                            ' The adjustment slot is set to an empty string rather than left as
                            ' Nothing.
                            CellValues(CurrentIndex + CurrentIndex + 3) = ""
                        End If
                    Next
                    ReportPrinter.PackIndices(CellValues(1), 2, CellValues(2), 2,
                                              CellValues(3), 2, CellValues(4), 2,
                                              CellValues(5), 2, CellValues(6), 2,
                                              CellValues(7), 2, CellValues(8), 2,
                                              CellValues(9), 2, CellValues(10), 2,
                                              CellValues(11), 2, Sheet)
                End If

                If AdjustmentPass = 0 Then
                    ReDim CellValues(11)
                    ' One row per component, from 1 to BaseOffset. The loop variable is the field
                    ' _cellCount, so after the loop it holds BaseOffset + 1, or 1 if BaseOffset is
                    ' below 1.
                    For _cellCount = 1 To BaseOffset
                        ReDim CellValues(11)
                        CellValues(1) = _componentList(_cellCount).Caption
                        CellValues(2) = EmptyValue
                        ' Slot 3 carries the subject's label for this component, taken from
                        ' Groups(ActiveLabelIndex). Comparables fill only their value slot here,
                        ' and their adjustment slots stay empty.
                        CellValues(3) = EmptyValue & Groups(ActiveLabelIndex).Label(_cellCount)
                        For CurrentIndex = 1 To LevelCount
                            If ColumnMap(CurrentIndex) > 0 Then
                                CellValues(CurrentIndex + CurrentIndex + 2) = EmptyValue &
                                    Comparables(GroupOrder(ColumnMap(CurrentIndex))).Label(_cellCount)
                            End If
                        Next
                        If _sectionTag <> 0 Then
                            ReportPrinter.WriteCell("", 0, _heLabel, 0, Sheet)
                        End If
                        ReportPrinter.PackIndices(CellValues(1), 2, CellValues(2), 2,
                                                  CellValues(3), 2, CellValues(4), 2,
                                                  CellValues(5), 2, CellValues(6), 2,
                                                  CellValues(7), 2, CellValues(8), 2,
                                                  CellValues(9), 2, CellValues(10), 2,
                                                  CellValues(11), 2, Sheet)
                    Next
                End If

                ' The footer row is checked on every pass but written only on pass 0.
                If FooterEnabled = 1 Then
                    ' d is the percentage text, used only for its length to choose the suffix. For
                    ' example, a ratio of 0.5 gives "50" (length 2) and takes the second suffix,
                    ' while 0.12345 gives "12.345" (length 6) and takes the first.
                    d = CStr(CompletionRatio * 100)
                    ReDim CellValues(11)
                    If AdjustmentPass = 0 Then
                        CellValues(1) = StringTable2.GetText(1183413)
                        If d.Length > 4 Then
                            CellValues(2) = EmptyValue & CStr(CompletionRatio * 100) & StringTable2.GetText(29083)
                        Else
                            CellValues(2) = EmptyValue & CStr(CompletionRatio * 100) & StringTable2.GetText(1183442)
                        End If
                        ' ReportDate and each comparable's Days are OLE Automation date numbers.
                        ' Date.FromOADate turns them into dates, which are formatted with
                        ' DateFormat.
                        CellValues(3) = EmptyValue & Date.FromOADate(ReportDate).ToString(DateFormat)
                        For CurrentIndex = 1 To LevelCount
                            If ColumnMap(CurrentIndex) > 0 Then
                                CellValues(CurrentIndex + CurrentIndex + 2) = EmptyValue &
                                    Date.FromOADate(Comparables(GroupOrder(ColumnMap(CurrentIndex))).Days).ToString(DateFormat)
                                ' The adjustment slot shows Adj(0), the base adjustment that pairs
                                ' with the date column.
                                CellValues(CurrentIndex + CurrentIndex + 3) =
                                    FormatHelpers.FormatNumber(Comparables(GroupOrder(ColumnMap(CurrentIndex))).Adj(0), PriceFormat)
                            End If
                        Next
                        If _sectionTag <> 0 Then
                            ReportPrinter.WriteCell("", 0, _heLabel, 0, Sheet)
                        End If
                        ReportPrinter.PackIndices(CellValues(1), 2, CellValues(2), 2,
                                                  CellValues(3), 2, CellValues(4), 2,
                                                  CellValues(5), 2, CellValues(6), 2,
                                                  CellValues(7), 2, CellValues(8), 2,
                                                  CellValues(9), 2, CellValues(10), 2,
                                                  CellValues(11), 2, Sheet)
                    End If
                End If

                ' Adjustment rows: caption from Adjustments(AdjustmentPass). The amount in slot 2
                ' either follows a prefix text when Unit is 0 or is followed by the percentage
                ' suffix otherwise.
                If AdjustmentPass > 0 Then
                    ReDim CellValues(11)
                    CellValues(1) = Adjustments(AdjustmentPass).Caption
                    With Adjustments(AdjustmentPass)
                        If .Unit = 0 Then
                            CellValues(2) = EmptyValue & StringTable2.GetText(172031) & CStr(.Amount)
                        Else
                            CellValues(2) = EmptyValue & CStr(.Amount) & StringTable2.GetText(29083)
                        End If
                        ' FormatCode 0 prints X with plain CStr. Any other code n formats it with
                        ' NumberFormats(n-1), so code 1 uses NumberFormats(0). The subject's value
                        ' goes in slot 3, and each comparable's goes in its value slot.
                        If .FormatCode = 0 Then
                            CellValues(3) = EmptyValue & CStr(Groups(ActiveLabelIndex).X(AdjustmentPass))
                        Else
                            CellValues(3) = EmptyValue &
                                FormatHelpers.FormatNumber(Groups(ActiveLabelIndex).X(AdjustmentPass),
                                                           ReportSettings.NumberFormats(CInt(.FormatCode - 1)))
                        End If
                        For CurrentIndex = 1 To LevelCount
                            If ColumnMap(CurrentIndex) > 0 Then
                                If .FormatCode = 0 Then
                                    CellValues(CurrentIndex + CurrentIndex + 2) = EmptyValue &
                                        CStr(Comparables(GroupOrder(ColumnMap(CurrentIndex))).X(AdjustmentPass))
                                Else
                                    CellValues(CurrentIndex + CurrentIndex + 2) = EmptyValue &
                                        FormatHelpers.FormatNumber(Comparables(GroupOrder(ColumnMap(CurrentIndex))).X(AdjustmentPass),
                                                                   ReportSettings.NumberFormats(CInt(.FormatCode - 1)))
                                End If
                                ' The comparable's dollar adjustment for this pass,
                                ' Adj(AdjustmentPass), goes in the pair's second slot in
                                ' PriceFormat.
                                CellValues(CurrentIndex + CurrentIndex + 3) =
                                    FormatHelpers.FormatNumber(Comparables(GroupOrder(ColumnMap(CurrentIndex))).Adj(AdjustmentPass), PriceFormat)
                            End If
                        Next
                    End With
                    ' The header label is repeated only before the first adjustment row, not
                    ' before each one.
                    If AdjustmentPass = 1 AndAlso _sectionTag <> 0 Then
                        ReportPrinter.WriteCell("", 0, _heLabel, 0, Sheet)
                    End If
                    ReportPrinter.PackIndices(CellValues(1), 2, CellValues(2), 2,
                                              CellValues(3), 2, CellValues(4), 2,
                                              CellValues(5), 2, CellValues(6), 2,
                                              CellValues(7), 2, CellValues(8), 2,
                                              CellValues(9), 2, CellValues(10), 2,
                                              CellValues(11), 2, Sheet)
                End If

                ' If the layout's running count has gone past MaxCount, Initialized is cleared so
                ' the next pass starts by rebuilding the ruler layout.
                If ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount Then
                    Initialized = 0
                End If
            Next

            ' Net adjustment row, written once after all passes. SalePriceAdj(AdjustmentSlots) is
            ' treated as the fully adjusted price.
            ReDim CellValues(11)
            CellValues(1) = StringTable2.GetText(1183451)
            CellValues(2) = EmptyValue
            CellValues(3) = EmptyValue
            For CurrentIndex = 1 To LevelCount
                If ColumnMap(CurrentIndex) > 0 Then
                    ' Net is adjusted minus original price. For example, 210000 against 200000
                    ' gives 10000, which shows as 5 percent.
                    _netAdjustment = Comparables(GroupOrder(ColumnMap(CurrentIndex))).SalePriceAdj(AdjustmentSlots) -
                                 Comparables(GroupOrder(ColumnMap(CurrentIndex))).SalePrice
                    ' A zero SalePrice would divide by zero, so the percentage is shown as 0 in
                    ' that case.
                    If Comparables(GroupOrder(ColumnMap(CurrentIndex))).SalePrice <> 0 Then
                        _netAdjustmentPercent = 100 * _netAdjustment / Comparables(GroupOrder(ColumnMap(CurrentIndex))).SalePrice
                    Else
                        _netAdjustmentPercent = 0
                    End If
                    CellValues(CurrentIndex + CurrentIndex + 2) = EmptyValue &
                        FormatHelpers.FormatNumber(_netAdjustmentPercent, ReportSettings.NumberFormats(_percentFormatIndex)) &
                        StringTable2.GetText(29083)
                    CellValues(CurrentIndex + CurrentIndex + 3) = FormatHelpers.FormatNumber(_netAdjustment, PriceFormat)
                End If
            Next
            If _sectionTag <> 0 Then
                ReportPrinter.WriteCell("", 0, _heLabel, 0, Sheet)
            End If
            ReportPrinter.PackIndices(CellValues(1), 2, CellValues(2), 2,
                                      CellValues(3), 2, CellValues(4), 2,
                                      CellValues(5), 2, CellValues(6), 2,
                                      CellValues(7), 2, CellValues(8), 2,
                                      CellValues(9), 2, CellValues(10), 2,
                                      CellValues(11), 2, Sheet)

            ' Write out ABSOLUTE ADJUSTMENT:
            ReDim CellValues(11)
            ' Absolute adjustment row: it uses AbsDollarAdj, the gross dollar change, instead of
            ' the signed net. For example, 30000 against a 200000 sale price gives 15 percent, or
            ' 0 when SalePrice is 0. No header label is written before this row.
            CellValues(1) = StringTable2.GetText(1183482)
            CellValues(2) = EmptyValue
            CellValues(3) = EmptyValue
            For CurrentIndex = 1 To LevelCount
                If ColumnMap(CurrentIndex) > 0 Then
                    _absDollarDiff = Comparables(GroupOrder(ColumnMap(CurrentIndex))).AbsDollarAdj
                    If Comparables(GroupOrder(ColumnMap(CurrentIndex))).SalePrice <> 0 Then
                        _grossAdjustmentPercent = 100 * _absDollarDiff / Comparables(GroupOrder(ColumnMap(CurrentIndex))).SalePrice
                    Else
                        _grossAdjustmentPercent = 0
                    End If
                    CellValues(CurrentIndex + CurrentIndex + 2) = EmptyValue &
                        FormatHelpers.FormatNumber(_grossAdjustmentPercent, ReportSettings.NumberFormats(_percentFormatIndex)) &
                        StringTable2.GetText(29083)
                    CellValues(CurrentIndex + CurrentIndex + 3) = FormatHelpers.FormatNumber(_absDollarDiff, PriceFormat)
                End If
            Next
            ReportPrinter.PackIndices(CellValues(1), 2, CellValues(2), 2,
                                      CellValues(3), 2, CellValues(4), 2,
                                      CellValues(5), 2, CellValues(6), 2,
                                      CellValues(7), 2, CellValues(8), 2,
                                      CellValues(9), 2, CellValues(10), 2,
                                      CellValues(11), 2, Sheet)

            ' Write out Final SALE PRICE:
            ReDim CellValues(11)
            ' The caption for the final price row depends on whether the group summary is shown.
            If ShowGroup <> 0 Then
                CellValues(1) = StringTable2.GetText(1183517)
            Else
                CellValues(1) = StringTable2.GetText(1183550)
            End If
            CellValues(2) = EmptyValue
            CellValues(3) = EmptyValue
            ' Slot 4 holds the summary value SummaryStats(SummaryIndex + 1). The comparable pairs
            ' are shifted one slot right, so column i uses slots 2i+3 (blank) and 2i+4 (adjusted
            ' price).
            CellValues(4) = FormatHelpers.FormatNumber(SummaryStats(SummaryIndex + 1), PriceFormat)
            For CurrentIndex = 1 To LevelCount
                If ColumnMap(CurrentIndex) > 0 Then
                    CellValues(CurrentIndex + CurrentIndex + 3) = EmptyValue
                    CellValues(CurrentIndex + CurrentIndex + 4) =
                        FormatHelpers.FormatNumber(Comparables(GroupOrder(ColumnMap(CurrentIndex))).SalePriceAdj(AdjustmentSlots), PriceFormat)
                End If
            Next
            If _sectionTag <> 0 Then
                ReportPrinter.WriteCell("", 0, _heLabel, 0, Sheet)
            End If
            ' Rulers(12) sets the tab stops for this row alone. Rulers(10) is applied right after,
            ' so the text that follows uses that ruler.
            ReportPrinter.ApplyTabsToSelection(Rulers(12), Sheet)
            ' Unlike PackIndices, this call takes triples and skips slot 2. Only the slot 4
            ' summary value gets 1 as its third argument, while every other cell gets 0.
            ReportPrinter.PackIndexPairs(CellValues(1), 2, 0,
                                         CellValues(3), 2, 0,
                                         CellValues(4), 2, 1,
                                         CellValues(5), 2, 0,
                                         CellValues(6), 2, 0,
                                         CellValues(7), 2, 0,
                                         CellValues(8), 2, 0,
                                         CellValues(9), 2, 0,
                                         CellValues(10), 2, 0,
                                         CellValues(11), 2, 0,
                                         Sheet)
            ReportPrinter.ApplyTabsToSelection(Rulers(10), Sheet)

            ' With ShowGroup set, the grid is committed and an explanatory paragraph follows.
            ' Otherwise the sheet is simply committed twice.
            If ShowGroup <> 0 Then
                ReportPrinter.Commit(Sheet)
                ' SummaryIndex chooses the paragraph text, and each branch quotes
                ' SummaryStats(SummaryIndex + 1) in PriceFormat. Index 0 and 2 and higher split
                ' again on AdjustmentMode, and index 1 always writes the same two lines.
                Select Case SummaryIndex
                    Case 0
                        ' With AdjustmentMode 0, a second line follows that depends on
                        ' DistanceMethod (0, 1, or other). With any other AdjustmentMode, only the
                        ' first line is written.
                        If AdjustmentMode = 0 Then
                            ReportPrinter.WriteCell(StringTable2.GetText(1183581) &
                                                    FormatHelpers.FormatNumber(SummaryStats(SummaryIndex + 1), PriceFormat) &
                                                    StringTable2.GetText(1183662), 0, Sheet)
                            Select Case DistanceMethod
                                Case 0
                                    ReportPrinter.WriteCell(StringTable2.GetText(1183789), 0, Sheet)
                                Case 1
                                    ReportPrinter.WriteCell(StringTable2.GetText(1183868), 0, Sheet)
                                Case Else
                                    ReportPrinter.WriteCell(StringTable2.GetText(1183947), 0, Sheet)
                            End Select
                        Else
                            ReportPrinter.WriteCell(StringTable2.GetText(1183581) &
                                                    FormatHelpers.FormatNumber(SummaryStats(SummaryIndex + 1), PriceFormat) &
                                                    StringTable2.GetText(1184018), 0, Sheet)
                        End If
                    Case 1
                        ReportPrinter.WriteCell(StringTable2.GetText(1183581) &
                                                FormatHelpers.FormatNumber(SummaryStats(SummaryIndex + 1), PriceFormat) &
                                                StringTable2.GetText(1184156), 0, Sheet)
                        ReportPrinter.WriteCell(StringTable2.GetText(1184283), 0, Sheet)
                    ' Index 2 adds IncludedCount to the first line. It then chooses its second
                    ' line from DistanceMethod when AdjustmentMode is 0, or writes one fixed line
                    ' otherwise.
                    Case 2
                        If AdjustmentMode = 0 Then
                            ReportPrinter.WriteCell(StringTable2.GetText(1183581) &
                                                    FormatHelpers.FormatNumber(SummaryStats(SummaryIndex + 1), PriceFormat) &
                                                    StringTable2.GetText(1184344) & CStr(IncludedCount), 0, Sheet)
                            Select Case DistanceMethod
                                Case 0
                                    ReportPrinter.WriteCell(StringTable2.GetText(1184463), 0, Sheet)
                                Case 1
                                    ReportPrinter.WriteCell(StringTable2.GetText(1184603), 0, Sheet)
                                Case Else
                                    ReportPrinter.WriteCell(StringTable2.GetText(1184743), 0, Sheet)
                            End Select
                        Else
                            ReportPrinter.WriteCell(StringTable2.GetText(1183581) &
                                                    FormatHelpers.FormatNumber(SummaryStats(SummaryIndex + 1), PriceFormat) &
                                                    StringTable2.GetText(1184344) & CStr(IncludedCount), 0, Sheet)
                            ReportPrinter.WriteCell(StringTable2.GetText(1184875), 0, Sheet)
                        End If
                    ' Any SummaryIndex above 2 (or below 0) uses this branch. It writes the first
                    ' line with IncludedCount, a DistanceMethod-specific line, and a final line
                    ' that repeats ScaleDistance.
                    Case Else
                        If AdjustmentMode = 0 Then
                            ReportPrinter.WriteCell(StringTable2.GetText(1183581) &
                                                    FormatHelpers.FormatNumber(SummaryStats(SummaryIndex + 1), PriceFormat) &
                                                    StringTable2.GetText(1184940) & CStr(IncludedCount), 0, Sheet)
                            Select Case DistanceMethod
                                Case 0
                                    ReportPrinter.WriteCell(StringTable2.GetText(1185063), 0, Sheet)
                                Case 1
                                    ReportPrinter.WriteCell(StringTable2.GetText(1185281), 0, Sheet)
                                Case Else
                                    ReportPrinter.WriteCell(StringTable2.GetText(1185499), 0, Sheet)
                            End Select
                            ' ScaleDistance is inserted three times between fixed text pieces.
                            ReportPrinter.WriteCell(StringTable2.GetText(1185709) & CStr(ScaleDistance) &
                                                    StringTable2.GetText(1185760) & CStr(ScaleDistance) &
                                                    StringTable2.GetText(1185803) & CStr(ScaleDistance) &
                                                    StringTable2.GetText(172067), 0, Sheet)
                        Else
                            ReportPrinter.WriteCell(StringTable2.GetText(1183581) &
                                                    FormatHelpers.FormatNumber(SummaryStats(SummaryIndex + 1), PriceFormat) &
                                                    StringTable2.GetText(1184940) & CStr(IncludedCount), 0, Sheet)
                            ' With a nonzero AdjustmentMode, DistanceMethod 0 and the "other" case
                            ' write the same line. Only method 1 differs, and each line includes
                            ' ScaleDistance.
                            Select Case DistanceMethod
                                Case 0
                                    ReportPrinter.WriteCell(StringTable2.GetText(1185826) & CStr(ScaleDistance) &
                                                            StringTable2.GetText(1186022), 0, Sheet)
                                Case 1
                                    ReportPrinter.WriteCell(StringTable2.GetText(1186043) & CStr(ScaleDistance) &
                                                            StringTable2.GetText(1186022), 0, Sheet)
                                Case Else
                                    ReportPrinter.WriteCell(StringTable2.GetText(1185826) & CStr(ScaleDistance) &
                                                            StringTable2.GetText(1186022), 0, Sheet)
                            End Select
                            ReportPrinter.WriteCell(StringTable2.GetText(1186239) & CStr(ScaleDistance) &
                                                    StringTable2.GetText(1185803) & CStr(ScaleDistance) &
                                                    StringTable2.GetText(172067), 0, Sheet)
                        End If
                End Select
                ' The explanatory paragraph is committed after it is written, matching the Commit
                ' made before it.
                ReportPrinter.Commit(Sheet)
            Else
                ReportPrinter.Commit(Sheet)
                ReportPrinter.Commit(Sheet)
            End If
        End Sub
    End Class
End Namespace

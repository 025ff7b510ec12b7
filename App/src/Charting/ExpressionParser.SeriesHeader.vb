' Both routines check a normalized formula against a fixed prefix, read parameters and a variable
' list from the text after it, find how many rows the columns hold, and write a derived column
' through ExportHelpers. ParseSeriesHeader flattens several list columns into ObjectItems and
' writes, for each item, the value itself, its position within its block or its block number.
' ParseExtendedHeader reads a block length and a picked position, copies one column into
' ObjectItems, then hands it to FillBlockGrid or FillMissingRows. All of them share class fields
' rather than parameters. A non-empty _errorMessage ends a routine early.
Namespace Charting
Partial Friend NotInheritable Class ExpressionParser

    Private Sub ParseSeriesHeader()

        ' Clears state left by a previous run before any check below can fail.
        ProfileName = "" : ClearExtracts() 'EXTRACTS -------------

        FormatHelpers.NormalizeLine(Formula, StringTable2.GetText(50052))

        'CHECK PROTOTYPE: Means for VAR vvvvv* PER(nnnn) INTO varlist$
        If FormVariant = 1 Then
            ' FormVariant 1 expects a 7-character prefix and any other value an 8-character one;
            ' the offsets below depend on these lengths.
            If Left(Formula, 7) <> StringTable2.GetText(521236) Then
                _errorMessage = ReportSettings.Messages(535) : Exit Sub
            End If
        Else
            If Left(Formula, 8) <> StringTable2.GetText(521507) Then
                _errorMessage = ReportSettings.Messages(536) : Exit Sub
            End If
        End If
        FullLength = Len(Formula)
        ' Text after the prefix is taken without the formula's last character, so ListText is
        ' FullLength minus 8 characters long in the first variant and minus 9 in the other.
        If FormVariant = 1 Then
            ListText = Mid(Formula, 8, FullLength - 8)
        Else
            ListText = Mid(Formula, 9, FullLength - 9)
        End If
        ' Three characters are the minimum: a mode digit, one following character that is dropped
        ' below, and list text.
        If Len(ListText) < 3 Then
            _errorMessage = ReportSettings.Messages(537) : Exit Sub
        End If

        ' The first character is the output mode, accepted only from 0 to 2; it picks what the
        ' target column receives at the end.
        OutputMode = Int(MathHelper.ParseIntegerPart(Left(ListText, 1)))
        If OutputMode > 2 Or OutputMode < 0 Then
            _errorMessage = ReportSettings.Messages(538) : Exit Sub
        End If
        ListText = Right(ListText, Len(ListText) - 2)
        ' ParseFormulaTokens fills ListVarCount and ListVars and may set _errorMessage, which
        ' stops parsing here.
        FormulaHelpers.ParseFormulaTokens(ListText, ListVarCount, ListVars, ColumnLimit, _errorMessage)
        If _errorMessage > "" Then Exit Sub

        'SET VARLIST IN LIST ORDER
        ReDim TertiaryValues(ColumnLimit)
        ' Targets are merged first, then list variables, into TertiaryValues, with MergedVarCount
        ' as the running count.
        MergedVarCount = 0
        FormulaHelpers.MergeVarNumbers(MergedVarCount, TargetCount, TargetVars, TertiaryValues)
        FormulaHelpers.MergeVarNumbers(MergedVarCount, ListVarCount, ListVars, TertiaryValues)

        ReDim LastFilledRows(ColumnLimit)
        ' The loop starts at 2 and skips the first merged entry; FilledRowCount ends as the
        ' largest last filled row of the others, e.g. 5, 9 and 7 give 9.
        For _searchIndex = 2 To MergedVarCount
            VarNumber = TertiaryValues(_searchIndex).VarNo
            LastFilledRows(VarNumber) = ExportHelpers.FindLastFilledRow(VarNumber, RowLimit)
            If _searchIndex = 2 Then
                FilledRowCount = LastFilledRows(VarNumber)
            Else
                If LastFilledRows(VarNumber) > FilledRowCount Then FilledRowCount = LastFilledRows(VarNumber)
            End If
        Next _searchIndex
        If FilledRowCount < 1 Then _errorMessage = ReportSettings.Messages(464) : Exit Sub
        ' The product is taken in Single so it cannot overflow Integer, e.g. 9 rows and 3
        ' variables give 27; anything above 32000 is rejected before ObjectItems is sized.
        OutputLength = CSng(FilledRowCount) * CSng(ListVarCount)
        If OutputLength > 32000 Then _errorMessage = ReportSettings.Messages(465) : Exit Sub

        'READ Data INTO 2-DIMENSIONAL ARRAY xxx(iobs,ivar)
        ReDim ObjectItems(CInt(OutputLength))
        ItemCount = 0
        For _searchIndex = 1 To MergedVarCount : TertiaryValues(_searchIndex).InternalType = BRAVATRO.Enums._InternalType.Text : Next _searchIndex

        ' In quiet mode only the list variable numbers are recorded, and no rows are read or
        ' written.
        If QuietMode Then
            UsedVarCount = ListVarCount : ReDim UsedVarNumbers(UsedVarCount)
            For _searchIndex = 1 To UsedVarCount
                UsedVarNumbers(_searchIndex) = ListVars(_searchIndex).VarNo
            Next _searchIndex
            Exit Sub
        End If

        For TableIndex = 1 To FilledRowCount
            ExportHelpers.ApplyRowValues(TableIndex, MergedVarCount, TertiaryValues, RowValues, MissingCount)
            For LineCount = 1 To ListVarCount
                If FormVariant = 1 Then
                    ' Column-major order: each source column fills a block of FilledRowCount rows,
                    ' e.g. 4 rows, column 2, row 3 goes to 7.
                    ObjectItems(TableIndex + (LineCount - 1) * FilledRowCount) = RowValues(ListVars(LineCount).VarNo)
                Else
                    ' Row-major order: the items of one row sit together and ItemCount runs from 1
                    ' to OutputLength.
                    ItemCount = ItemCount + 1
                    ObjectItems(ItemCount) = RowValues(ListVars(LineCount).VarNo)
                End If
            Next LineCount
        Next TableIndex

        'Compute MEANS FOR VAR varlist PER nnnn
        PositionInBlock = 0 : BlockCount = 1
        For TableIndex = 1 To CInt(OutputLength)
            PositionInBlock = PositionInBlock + 1
            If FormVariant = 1 Then
                ' PositionInBlock cycles within a block and BlockCount counts blocks, e.g. block length 3
                ' gives 1,2,3,1,2,3 and 1,1,1,2,2,2.
                If PositionInBlock > FilledRowCount Then PositionInBlock = 1 : BlockCount = 1 + BlockCount
            Else
                If PositionInBlock > ListVarCount Then PositionInBlock = 1 : BlockCount = 1 + BlockCount
            End If
            ' Mode 0 writes the item, 1 its position in its block, 2 its block number; in the
            ' first variant a block is a source column, otherwise a source row.
            Select Case OutputMode
                Case 0
                    RowValues(TargetVars(1).VarNo) = ObjectItems(TableIndex)
                Case 2
                    RowValues(TargetVars(1).VarNo) = BlockCount
                Case 1
                    RowValues(TargetVars(1).VarNo) = PositionInBlock
            End Select
            ExportHelpers.WriteRowValues(TableIndex, 1, TargetVars, RowValues)
            ' Progress is shown once every 1000 written rows.
            If TableIndex Mod 1000 = 0 Then ExportHelpers.ShowStatus(StringTable2.GetText(523289) & TargetVars(1).VarNo & StringTable2.GetText(523310) & TableIndex, False, True)
        Next TableIndex
    End Sub

    Private Sub ParseExtendedHeader()

        ProfileName = "" : ClearExtracts() 'EXTRACTS --------

        FormatHelpers.NormalizeLine(Formula, StringTable2.GetText(50052))

        'CHECK PROTOTYPE: Means for VAR* vvvvv* PER(nnnn) INTO (New*)var
        If FormVariant = 1 Then
            If Left(Formula, 9) <> StringTable2.GetText(520623) Then
                _errorMessage = ReportSettings.Messages(539) : Exit Sub
            End If
        Else
            If Left(Formula, 10) <> StringTable2.GetText(520949) Then
                _errorMessage = ReportSettings.Messages(540) : Exit Sub
            End If
        End If
        FullLength = Len(Formula)
        If FormVariant = 1 Then
            ListText = Mid(Formula, 10, FullLength - 10)
        Else
            ListText = Mid(Formula, 11, FullLength - 11)
        End If

        ' The first DefaultCode separator ends the block length; it may not be the first or last
        ' character of ListText.
        LineCount = InStr(ListText, ValueModule.DefaultCode)
        If LineCount <= 1 Or _
           LineCount = Len(ListText) Then _errorMessage = ReportSettings.Messages(541) & StringTable2.GetText(50052) & Formula : Exit Sub

        ' Only whole numbers from 1 to 1000 are accepted as the block length.
        ParsedNumber = Int(MathHelper.ParseIntegerPart(Left(ListText, LineCount - 1)))
        If ParsedNumber >= 1 And ParsedNumber <= 1000 Then
            BlockLength = CInt(ParsedNumber)
        Else
            _errorMessage = ReportSettings.Messages(542) & StringTable2.GetText(50052) & Formula : Exit Sub
        End If
        ' Drops the number and its separator so ListText starts at the picked position.
        ListText = Right(ListText, Len(ListText) - LineCount)

        LineCount = InStr(ListText, ValueModule.DefaultCode)
        If LineCount <= 1 Or _
           LineCount = Len(ListText) Then _errorMessage = ReportSettings.Messages(498) & StringTable2.GetText(50052) & Formula : Exit Sub

        ' The picked position has the same 1 to 1000 range but is not checked against BlockLength.
        ParsedNumber = Int(MathHelper.ParseIntegerPart(Left(ListText, LineCount - 1)))
        If ParsedNumber >= 1 And ParsedNumber <= 1000 Then
            PickedPosition = CInt(ParsedNumber)
        Else
            _errorMessage = ReportSettings.Messages(499) & StringTable2.GetText(50052) & Formula : Exit Sub
        End If
        ListText = Right(ListText, Len(ListText) - LineCount)

        FormulaHelpers.ParseFormulaTokens(ListText, ListVarCount, ListVars, ColumnLimit, _errorMessage)
        If _errorMessage > "" Then Exit Sub

        If ListVarCount > 1 Then _errorMessage = ReportSettings.Messages(500) : Exit Sub 'New var list contains more than 1 name

        ' ListVarCount is at most 1 here, so FilledRowCount becomes that single variable's last
        ' filled row.
        ReDim LastFilledRows(ColumnLimit)
        For _searchIndex = 1 To ListVarCount
            VarNumber = ListVars(_searchIndex).VarNo
            LastFilledRows(VarNumber) = ExportHelpers.FindLastFilledRow(VarNumber, RowLimit)
            If _searchIndex = 1 Then
                FilledRowCount = LastFilledRows(VarNumber)
            Else
                If LastFilledRows(VarNumber) < FilledRowCount Then FilledRowCount = LastFilledRows(VarNumber)
            End If
        Next _searchIndex

        'PUT VARS INTO COLUMN ORDER
        ListVars(1).InternalType = BRAVATRO.Enums._InternalType.Text
        ReDim TertiaryValues(ColumnLimit)
        MergedVarCount = 0
        ReDim ObjectItems(FilledRowCount)
        ' LineCount is reused to hold the source variable number.
        LineCount = ListVars(1).VarNo
        BlockCount = 0 : PositionInBlock = 0

        ' BlockCount counts blocks of BlockLength rows; with BlockLength 3 and 7 rows it ends at 3,
        ' and FillMissingRows loops that many times.
        For TableIndex = 1 To FilledRowCount
            PositionInBlock = PositionInBlock + 1
            ' PositionInBlock goes back to 0 on reaching BlockLength, so the next row starts a new
            ' block.
            If PositionInBlock = 1 Then
                BlockCount = BlockCount + 1
            ElseIf PositionInBlock = BlockLength Then
                PositionInBlock = 0
            End If
            ' Reads row TableIndex of the single variable into RowValues, then keeps its value in
            ' ObjectItems.
            ExportHelpers.ApplyRowValues(TableIndex, 1, ListVars, RowValues, MissingCount)
            ObjectItems(TableIndex) = RowValues(LineCount)
        Next TableIndex

        ' Both fills read ObjectItems, FilledRowCount, BlockLength and BlockCount as set above.
        If FormVariant = 1 Then FillBlockGrid() Else FillMissingRows()
    End Sub
    ''' <summary>
    ''' Walks BlockCount blocks of BlockLength positions over ObjectItems; positions past
    ''' FilledRowCount in the last block read as -1.7E+308, so a picked position past the data still
    ''' writes that value.
    ''' </summary>
    Private Sub FillMissingRows()

        ' SourceRow is the running source row across all blocks.
        SourceRow = 0
        For TableIndex = 1 To BlockCount
            For ItemCount = 1 To BlockLength
                SourceRow = SourceRow + 1
                If SourceRow <= FilledRowCount Then
                    RowValues(TargetVars(1).VarNo) = ObjectItems(SourceRow)
                Else
                    RowValues(TargetVars(1).VarNo) = -1.7E+308
                End If
                ' Only the value at position PickedPosition of each block is written, as row
                ' TableIndex, e.g. BlockLength 3, PickedPosition 2, 7 rows give source rows 2 and 5,
                ' then the padding value. A PickedPosition above BlockLength writes nothing.
                If ItemCount = PickedPosition Then
                    ExportHelpers.WriteRowValues(TableIndex, 1, TargetVars, RowValues)
                End If
            Next ItemCount
            ' Progress is shown once every 1000 blocks.
            If TableIndex Mod 1000 = 0 Then ExportHelpers.ShowStatus(StringTable2.GetText(523289) & TargetVars(1).VarNo & StringTable2.GetText(523310) & TableIndex, False, True)
        Next TableIndex
    End Sub
End Class
End Namespace

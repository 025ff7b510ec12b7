' Parses a selection formula and, unless in quiet mode, applies it to every row from StartRow to
' EndRow. The text before the separator must resolve to exactly one source column. The text after
' it is split into condition items, and each item is handed to ParseItem to fill Conditions. For
' each row, the source value is tested against the conditions in order, and the first match
' decides the value written to the first column in TargetVars. Any parse problem stops the routine
' with a message in _errorMessage, and -1.7E+308 marks a missing number throughout.
Namespace Charting
    Partial Friend NotInheritable Class ExpressionParser

        Private Sub ParseSelection()

            ' Clears results of an earlier parse first, so an early exit below leaves no stale
            ' profile or extracts behind.
            ProfileName = ""
            Call ClearExtracts()

            ' Drops the first seven characters and then the final one, so FormulaAsTyped must hold at
            ' least eight characters. A shorter value gives Right or Left a negative length, which
            ' raises an error.
            FormulaAsTyped = Right(FormulaAsTyped, Len(FormulaAsTyped) - 7)
            FormulaAsTyped = Trim(Left(FormulaAsTyped, Len(FormulaAsTyped) - 1))
            SeparatorPos = InStr(FormulaAsTyped, ValueModule.Separator)
            ' A result below 2 covers both no separator (0) and a separator in the first position
            ' (1), which would leave an empty column name.
            If SeparatorPos < 2 Then
                _errorMessage = ReportSettings.Messages(508)
                Exit Sub
            Else
                ListText = Trim(UCase(Left(FormulaAsTyped, SeparatorPos - 1)))
                Call FormatHelpers.AssignStringCode(ListText, StringTable2.GetText(50052))
                ReDim ListVars(1)
                ' ListVars is resized to one slot and ParseFormulaTokens fills it and
                ' ListVarCount; any count other than exactly one column is rejected.
                Call FormulaHelpers.ParseFormulaTokens(ListText, ListVarCount, ListVars, ColumnLimit, _errorMessage)
                If ListVarCount <> 1 Then
                    _errorMessage = ReportSettings.Messages(509) + StringTable2.GetText(50052) + ListText
                    Exit Sub
                End If
                ListVars(1).InternalType = BRAVATRO.Enums._InternalType.Text
                'Last non blank character
                ArgumentsLength = Len(FormulaAsTyped)
                ' The lengths are equal only when the separator is the final character, so no
                ' condition text follows it.
                If ArgumentsLength = SeparatorPos Then
                    _errorMessage = ReportSettings.Messages(510)
                    Exit Sub
                End If

                'Remove function name: leaving only the parameters
                FormulaAsTyped = Trim(Right(FormulaAsTyped, ArgumentsLength - SeparatorPos))
                ' Because of And, the text is wrapped only when both the leading and trailing
                ' markers are absent; text with just one of them is left as is and then fails the
                ' count checks below.
                If Not Left(FormulaAsTyped, 1) = StringTable2.GetText(37187) And Not Right(FormulaAsTyped, 1) = StringTable2.GetText(36886) Then
                    FormulaAsTyped = StringTable2.GetText(37187) + FormulaAsTyped + StringTable2.GetText(36886)
                End If
                FormulaAsTyped = Replace(FormulaAsTyped, ValueModule.DefaultCode, StringTable2.GetText(523327))
                ' The three counts must agree, so each item carries one of each marker. TableIndex
                ' holds a count only here and is reused as the row counter later.
                Call FormatHelpers.find_char_pos(FormulaAsTyped, StringTable2.GetText(180058), TableIndex)
                Call FormatHelpers.find_char_pos(FormulaAsTyped, StringTable2.GetText(37187), ConditionCount)
                Call FormatHelpers.find_char_pos(FormulaAsTyped, StringTable2.GetText(36886), ItemCount)
                If ConditionCount <> ItemCount Then
                    _errorMessage = ReportSettings.Messages(511)
                    Exit Sub
                Else
                    If ItemCount <> TableIndex Then
                        _errorMessage = ReportSettings.Messages(512)
                        Exit Sub
                    Else
                        ' Zero items would leave nothing to test, so at least one complete item is
                        ' required.
                        If ConditionCount <= 0 Then
                            _errorMessage = ReportSettings.Messages(513)
                            Exit Sub
                        Else
                            ' Conditions is used from index 1, so it is sized to ConditionCount
                            ' and initialised before ParseItem fills each entry.
                            ReDim Conditions(ConditionCount)
                            Call FormulaHelpers.InitConditions(ConditionCount, Conditions)
                            RowVarCount = 0
                            For ConditionIndex = 1 To ConditionCount
                                ' Each pass cuts at the first trailing marker. A position above 2
                                ' requires the leading marker plus at least one character before
                                ' it.
                                ConditionEnd = InStr(FormulaAsTyped, StringTable2.GetText(36886))
                                If ConditionEnd > 2 Then
                                    ConditionText = Left(FormulaAsTyped, ConditionEnd)
                                    Call ParseItem()
                                    ' ParseItem reports failure only through _errorMessage, so its
                                    ' length is checked after every item.
                                    If Len(_errorMessage) > 0 Then Exit Sub
                                    ' The consumed item is removed so the next pass finds the next
                                    ' trailing marker; on the last pass the text is left alone.
                                    If ConditionIndex < ConditionCount Then FormulaAsTyped = Trim(Right(FormulaAsTyped, Len(FormulaAsTyped) - ConditionEnd))
                                Else
                                    _errorMessage = ReportSettings.Messages(514) + StringTable2.GetText(50052) + FormulaAsTyped
                                    Exit Sub
                                End If
                            Next ConditionIndex
                        End If
                    End If
                End If

                ' Quiet mode only records the source column number in UsedVarNumbers and touches
                ' no rows.
                If QuietMode Then

                    UsedVarCount = ListVarCount

                    ReDim UsedVarNumbers(UsedVarCount)
                    For _searchIndex = 1 To UsedVarCount
                        UsedVarNumbers(_searchIndex) = ListVars(_searchIndex).VarNo
                    Next _searchIndex

                Else

                    ' Spreadsheet layout is suspended for the whole row loop and resumed once
                    ' every row has been written.
                    AppContext.ChartFormFactory.ActiveForm().FpSpread1.SuspendLayout()

                    RowVarCount += 1
                    ' The source column is appended after whatever RowVars already holds, so
                    ' ApplyRowValues reads it along with any other listed columns.
                    ReDim Preserve RowVars(RowVarCount)
                    RowVars(RowVarCount) = ListVars(1)
                    FilledRowCount = RangeRowCount

                    ' Indexed by VarNo, so no column number used here may exceed ColumnLimit.
                    ReDim LastFilledRows(ColumnLimit)

                    ' FilledRowCount becomes the smallest last-filled row across all listed columns.
                    ' Rows past it count as missing, so a shorter column never yields a stale
                    ' value.
                    For _searchIndex = 1 To RowVarCount
                        VarNumber = RowVars(_searchIndex).VarNo
                        ' Example: last filled rows of 120 and 95 give FilledRowCount 95, so row
                        ' 100 of the longer column is also treated as missing.
                        LastFilledRows(VarNumber) = ExportHelpers.FindLastFilledRow(VarNumber, RowLimit)
                        If _searchIndex = 1 Then
                            FilledRowCount = LastFilledRows(VarNumber)
                        ElseIf LastFilledRows(VarNumber) < FilledRowCount Then
                            FilledRowCount = LastFilledRows(VarNumber)
                        End If
                    Next _searchIndex

                    ReDim ObjectItems(TargetCount)
                    ReDim WorkValues(ColumnLimit)
                    TargetColumnNo = TargetVars(1).VarNo
                    ' TableIndex now walks the rows; its earlier count is no longer needed.
                    For TableIndex = StartRow To EndRow
                        ' Loads this row's values for every column in RowVars into RowValues,
                        ' indexed by column number.
                        Call ExportHelpers.ApplyRowValues(TableIndex, RowVarCount, RowVars, RowValues, MissingCount)

                        ' Slot 0 holds the row number, so a condition whose VarType is 2 and
                        ' NewValue is 0 copies the row number itself.
                        WorkValues(0) = TableIndex
                        For ExtraIndex = 1 To RowVarCount
                            WorkValues(RowVars(ExtraIndex).VarNo) = RowValues(RowVars(ExtraIndex).VarNo)
                            ' Rows past the shortest column, or columns flagged IsMissing, get the
                            ' missing-number marker instead of their stored value.
                            If TableIndex > FilledRowCount Or RowVars(ExtraIndex).IsMissing Then WorkValues(RowVars(ExtraIndex).VarNo) = -1.7E+308
                        Next ExtraIndex
                        SourceColumnNo = ListVars(1).VarNo
                        SourceValue = WorkValues(SourceColumnNo)
                        ' CInt of a Boolean gives -1 or 0. The test "If Not IsNumericValue" relies on
                        ' exactly those two values.
                        IsNumericValue = CInt(IsNumeric(SourceValue))
                        ' HasValue is -1 when a value is present. For example, a present number
                        ' gives -1 And -1 = -1, while a missing number gives -1 And 0 = 0. So
                        ' "(IsNumericValue And HasValue) = 0" means the value is not a usable
                        ' number.
                        If Not IsNumericValue Then
                            If SourceValue = "" Then
                                HasValue = 0
                            Else
                                HasValue = -1
                            End If
                        Else
                            If SourceValue = -1.7E+308 Then
                                HasValue = 0
                            Else
                                HasValue = -1
                            End If
                        End If
                        ' The fallback starts as the source value. A single-criterion condition
                        ' with code 2 replaces it, and it is used only when no condition matches.
                        FallbackValue = WorkValues(SourceColumnNo)
                        For LoopIndex = 1 To ConditionCount
                            LowerMatched = 0
                            UpperMatched = 0
                            ' SelCri 1 means one criterion in CriArray(1); any other value means a
                            ' range with lower bound ValArray(1) and upper bound ValArray(2).
                            If Conditions(LoopIndex).SelCri = 1 Then

                                Select Case Conditions(LoopIndex).CriArray(1)
                                    Case 0
                                        ' Continue For moves straight to the next condition, so a
                                        ' value that is not a present number cannot match a
                                        ' numeric equality.
                                        If (IsNumericValue And HasValue) = 0 Then Continue For
                                        If Conditions(LoopIndex).ValArray(1) = MathHelper.ReadDouble(SourceValue) Then LowerMatched = 1 : UpperMatched = 1
                                    Case 1
                                        If HasValue = 0 Then Continue For
                                        If Conditions(LoopIndex).ValArray(1) = SourceValue Then LowerMatched = 1 : UpperMatched = 1
                                    Case 2
                                        ' Code 2 never sets the match flags; it only chooses what
                                        ' unmatched rows with a present value receive.
                                        Select Case Conditions(LoopIndex).VarType
                                            Case 0
                                                FallbackValue = Conditions(LoopIndex).NewValue
                                            Case 1
                                                FallbackValue = Conditions(LoopIndex).NewValue
                                            Case 2
                                                FallbackValue = WorkValues(CInt(Conditions(LoopIndex).NewValue))
                                            Case Else
                                                FallbackValue = -1.7E+308
                                        End Select
                                    Case 3 'missing value
                                        ' Numeric sources count as missing when they hold the
                                        ' marker, and text sources when they are empty.
                                        If IsNumericValue <> 0 Then
                                            If Not SourceValue = -1.7E+308 Then Continue For
                                            LowerMatched = 1 : UpperMatched = 1
                                        Else
                                            If SourceValue = "" Then LowerMatched = 1 : UpperMatched = 1
                                        End If
                                    Case 4 '<=
                                        ' Codes 4 and 5 require a present number; code 4 compares
                                        ' SourceValue as it stands, while code 5 converts it with
                                        ' ReadDouble first.
                                        If (IsNumericValue And HasValue) = 0 Then Continue For
                                        If SourceValue <= Conditions(LoopIndex).ValArray(1) Then LowerMatched = 1 : UpperMatched = 1
                                    Case 5 '>=
                                        If (IsNumericValue And HasValue) = 0 Then Continue For
                                        If MathHelper.ReadDouble(SourceValue) >= Conditions(LoopIndex).ValArray(1) Then LowerMatched = 1 : UpperMatched = 1
                                    Case 6 '<=
                                        ' Codes 6 and 7 only require a present value, so
                                        ' non-numeric text also reaches these comparisons.
                                        If HasValue = 0 Then Continue For
                                        If MathHelper.ReadDouble(SourceValue) <= Conditions(LoopIndex).ValArray(1) Then LowerMatched = 1 : UpperMatched = 1
                                    Case 7 '>=
                                        If HasValue = 0 Then Continue For
                                        If SourceValue >= Conditions(LoopIndex).ValArray(1) Then LowerMatched = 1 : UpperMatched = 1
                                End Select
                            Else
                                ' Both bounds must hold. Example: a range of 10 to 20 with source
                                ' 15 sets LowerMatched from 10 <= 15 and UpperMatched from 20 >=
                                ' 15, so the row matches.
                                Select Case Conditions(LoopIndex).CriArray(1)
                                    Case 0
                                        If (IsNumericValue And HasValue) <> 0 Then
                                            If Conditions(LoopIndex).ValArray(1) <= MathHelper.ReadDouble(SourceValue) Then LowerMatched = 1
                                        End If
                                    Case 1
                                        If HasValue <> 0 Then
                                            If Conditions(LoopIndex).ValArray(1) <= SourceValue Then LowerMatched = 1
                                        End If
                                    Case 3
                                        ' On a bound, code 3 matches only empty text, not the
                                        ' missing-number marker.
                                        If SourceValue = "" Then LowerMatched = 1
                                End Select

                                Select Case Conditions(LoopIndex).CriArray(2)
                                    Case 0
                                        If (IsNumericValue And HasValue) <> 0 Then
                                            If Conditions(LoopIndex).ValArray(2) >= MathHelper.ReadDouble(SourceValue) Then UpperMatched = 1
                                        End If
                                    Case 1
                                        If HasValue <> 0 Then
                                            If Conditions(LoopIndex).ValArray(2) >= SourceValue Then UpperMatched = 1
                                        End If
                                    Case 3
                                        If SourceValue = "" Then UpperMatched = 1
                                End Select
                            End If
                            ' The first matching condition wins; Exit For keeps both flags at 1 so
                            ' the check after the loop is skipped.
                            If UpperMatched = 1 And LowerMatched = 1 Then
                                ' VarType 0 and 1 take NewValue as the result, 2 uses NewValue as
                                ' a column number into WorkValues, and any other type yields a
                                ' missing number.
                                Select Case Conditions(LoopIndex).VarType
                                    Case 0
                                        ResultValue = Conditions(LoopIndex).NewValue
                                    Case 1
                                        ResultValue = Conditions(LoopIndex).NewValue
                                    Case 2
                                        ResultValue = WorkValues(CInt(Conditions(LoopIndex).NewValue))
                                    Case Else
                                        ResultValue = -1.7E+308
                                End Select
                                Exit For
                            End If
                        Next LoopIndex
                        ' With no match, present values take the fallback and missing ones pass
                        ' through unchanged. Example: a missing number has HasValue 0, so the
                        ' marker itself is written.
                        If UpperMatched = 0 Or LowerMatched = 0 Then
                            If HasValue <> 0 Then
                                ResultValue = FallbackValue
                            Else
                                ResultValue = SourceValue
                            End If
                        End If
                        ' The result goes into the target column, which is the first entry of
                        ' TargetVars.
                        RowValues(TargetColumnNo) = ResultValue
                        ' Only the first entry of TargetVars is written back for this row.
                        Call ExportHelpers.WriteRowValues(TableIndex, 1, TargetVars, RowValues)
                        ' Progress is shown once every 1000 rows, showing the target column number
                        ' and the current row.
                        If TableIndex Mod 1000 = 0 Then
                            Call ExportHelpers.ShowStatus(StringTable2.GetText(523332) & TargetVars(1).VarNo & StringTable2.GetText(299420) & TableIndex, False, True)
                        End If
                    Next TableIndex

                    AppContext.ChartFormFactory.ActiveForm().FpSpread1.ResumeLayout()

                End If
            End If

        End Sub

    End Class
End Namespace

' Parses one stored condition line into Conditions(ConditionIndex), and separately fills a target
' column with the distinct values of a source column. ParseItem strips the line's first and last
' characters and splits the rest at a separator. It classifies the right-hand side into VarType
' and NewValue, adding to RowVars for column references. It then classifies the left-hand side
' into SelCri, CriArray and ValArray by passing each term to ParseSegment through the shared
' fields TermText and TermSlot. ApplyReplacements puts the KeyNames texts back into Formula before
' calling ExtractValues, and errors on both paths travel through _errorMessage or errorText.
Namespace Charting

    Partial Friend NotInheritable Class ExpressionParser

#Region "Other Procedures"

        ''' <summary>
        ''' Parses one stored line held in ConditionText into Conditions(ConditionIndex). Failures are
        ''' reported only through _errorMessage, so callers must check it after the call.
        ''' </summary>
        Private Sub ParseItem()
            ' This procedure extracts the information we need from the field.
            ConditionText = Trim(Mid(ConditionText, 2, Len(ConditionText) - 2))

            ' Both rejecting substrings are checked before any field of Conditions(ConditionIndex)
            ' is written, so a rejected line leaves that entry unchanged.
            If InStr(ConditionText, StringTable2.GetText(36886)) > 0 Then
                _errorMessage = ReportSettings.Messages(515)
                Exit Sub
            End If

            If InStr(ConditionText, StringTable2.GetText(37187)) > 0 Then
                _errorMessage = ReportSettings.Messages(516)
                Exit Sub
            End If

            ' A missing separator (InStr gives 0) and a separator in the first position are both
            ' rejected, so the left side has at least one character before trimming.
            ConditionSepPos = InStr(ConditionText, StringTable2.GetText(180058))
            If ConditionSepPos <= 1 Then
                _errorMessage = ReportSettings.Messages(517) & ConditionText
                Exit Sub
            End If
            ' Everything after the character at ConditionSepPos becomes the right-hand side.
            RightSide = Trim(Right(ConditionText, Len(ConditionText) - ConditionSepPos))

            'Act depending on what type of data or command is on the right-hand side.
            If RightSide = StringTable2.GetText(172067) Then

                ' NewValue is not assigned in this case, unlike the other branches that set
                ' VarType.
                Conditions(ConditionIndex).VarType = 3

            Else
                ' Text without the column prefix is normalised first, so that the branches below
                ' handle both forms. One uppercased word is mapped to the text that gives VarType
                ' 3. A name found in ReportSettings.VarNames is rewritten as the prefix plus its
                ' index, e.g. a match at VarNames(4) makes RightSide the prefix followed by "4".
                If Left(RightSide, 1) <> StringTable2.GetText(498776) Then 'Else, check if it is the name of a column
                    RightSideUpper = UCase(RightSide)
                    If RightSideUpper = StringTable2.GetText(185264) Then
                        RightSide = StringTable2.GetText(172067)
                    Else
                        ' The search stops at the first matching index. With no match, RightSide
                        ' stays as typed and falls through to the tests below.
                        For _searchIndex = 1 To ColumnLimit
                            If ReportSettings.VarNames(_searchIndex) = RightSideUpper Then
                                RightSide = StringTable2.GetText(498776) & Format(_searchIndex)
                                Exit For
                            End If
                        Next _searchIndex
                    End If
                End If

                If RightSide = StringTable2.GetText(172067) Then
                    Conditions(ConditionIndex).VarType = 3
                ElseIf Left(RightSide, 1) = StringTable2.GetText(498776) Then
                    'This is a column, so get the column number.
                    RightSideLength = Len(RightSide)
                    If RightSideLength < 2 Then
                        _errorMessage = ReportSettings.Messages(518)
                        Exit Sub
                    End If
                    ' The text after the one-character prefix is converted, e.g. the prefix plus
                    ' "12" gives FirstColumn 12 when ColumnLimit is at least 12.
                    FirstColumn = MathHelper.ParseIntegerPart(Right(RightSide, RightSideLength - 1))
                    ' Column numbers are valid only from 1 to ColumnLimit.
                    If FirstColumn < 1 Or FirstColumn > ColumnLimit Then
                        _errorMessage = ReportSettings.Messages(519) & StringTable2.GetText(50052) & RightSide
                        Exit Sub
                    End If
                    Conditions(ConditionIndex).NewValue = FirstColumn
                    Conditions(ConditionIndex).VarType = 2
                    ' Every column reference adds an entry to RowVars starting at index 1, so
                    ' element 0 stays unused.
                    RowVarCount += 1
                    ReDim Preserve RowVars(RowVarCount)
                    RowVars(RowVarCount).VarNo = CInt(FirstColumn)
                    RowVars(RowVarCount).InternalType = BRAVATRO.Enums._InternalType.Text
                ElseIf Left(RightSide, 1) = StringTable2.GetText(175864) Then
                    ' A key reference must be exactly four characters: the prefix plus three
                    ' characters read by Mid(RightSide, 2, 3) as a KeyNames index, e.g. the prefix
                    ' plus "007" reads KeyNames(7).
                    If Len(RightSide) <> 4 Then
                        _errorMessage = ReportSettings.Messages(520) & StringTable2.GetText(50052) & RightSide
                        Exit Sub
                    End If
                    Conditions(ConditionIndex).NewValue = KeyNames(CInt(MathHelper.ParseIntegerPart(Mid(RightSide, 2, 3))))
                    ' An empty key name gets the same VarType (3) as the first comparison above.
                    If Conditions(ConditionIndex).NewValue = "" Then
                        Conditions(ConditionIndex).VarType = 3

                    Else
                        Conditions(ConditionIndex).VarType = 1
                    End If
                    'This is numeric
                ElseIf InStr(StringTable2.GetText(523403) & ReportSettings.Separator & StringTable2.GetText(523408), Left(Trim(RightSide), 1)) > 0 Then
                    ' A first character found in the string built from two table texts and
                    ' ReportSettings.Separator marks a number. ReadDouble converts the whole right
                    ' side, and VarType 0 records it as numeric.
                    Conditions(ConditionIndex).NewValue = MathHelper.ReadDouble(RightSide)
                    Conditions(ConditionIndex).VarType = 0
                    'We assume the rest is in error.
                ElseIf Len(RightSide) <= 1 Then 'Error
                    ' Only leftover text of length 0 or 1 is rejected here. Longer text that
                    ' matched no branch sets no condition fields.
                    _errorMessage = ReportSettings.Messages(520) & StringTable2.GetText(50052) & RightSide
                    Exit Sub

                End If
            End If

            'Now we will see if there are possible operations
            LeftSide = Trim(Left(ConditionText, ConditionSepPos - 1))

            ' Two whole words, compared uppercased, set a single criterion with CriArray(1) of 2
            ' or 3 directly. They skip ParseSegment, so ValArray(1) is not written.
            If UCase(LeftSide) = StringTable2.GetText(523429) Then
                Conditions(ConditionIndex).SelCri = 1
                Conditions(ConditionIndex).CriArray(1) = 2
            ElseIf UCase(LeftSide) = StringTable2.GetText(185264) Then
                Conditions(ConditionIndex).SelCri = 1
                Conditions(ConditionIndex).CriArray(1) = 3
            Else
                ' Where the range mark sits decides the shape of the condition. A mark on its own
                ' is an error, and a mark strictly inside gives two terms. A mark at the start or
                ' end gives a one-sided term, and no mark gives a plain term.
                RangeMarkPos = InStr(LeftSide, StringTable2.GetText(318739))
                If RangeMarkPos = 1 And Len(LeftSide) = 1 Then
                    _errorMessage = ReportSettings.Messages(520)
                    Exit Sub
                ElseIf RangeMarkPos > 0 And RangeMarkPos <> 1 And RangeMarkPos <> Len(LeftSide) Then 'we have formula!
                    ' With the mark at position 3 of 5, characters 1 and 2 go to slot 1 and
                    ' characters 4 and 5 go to slot 2. _errorMessage is checked after each
                    ' ParseSegment call so that a bad first term stops before the second is
                    ' parsed.
                    Conditions(ConditionIndex).SelCri = 2
                    TermText = Trim(Left(LeftSide, RangeMarkPos - 1))
                    TermSlot = 1
                    ParseSegment()
                    If Len(_errorMessage) > 0 Then Exit Sub
                    TermText = Trim(Right(LeftSide, Len(LeftSide) - RangeMarkPos))
                    TermSlot = 2
                    ParseSegment()
                    If Len(_errorMessage) > 0 Then Exit Sub
                Else
                    Conditions(ConditionIndex).SelCri = 1
                    If RangeMarkPos = 0 Then
                        TermText = Trim(LeftSide)
                        TermSlot = 1
                        ParseSegment()
                        If Len(_errorMessage) > 0 Then Exit Sub
                    ElseIf RangeMarkPos = 1 Then
                        ' Mark in the first position: slot 1 receives everything after it.
                        TermText = Right(LeftSide, Len(LeftSide) - 1)
                        TermSlot = 1
                        ParseSegment()
                        If Len(_errorMessage) > 0 Then Exit Sub
                        ' A leading operator gives 4 for a numeric term (CriArray 0) and 6
                        ' otherwise.
                        If Conditions(ConditionIndex).CriArray(1) = 0 Then
                            Conditions(ConditionIndex).CriArray(1) = 4
                        Else
                            Conditions(ConditionIndex).CriArray(1) = 6
                        End If
                    Else
                        ' Mark in the last position: slot 1 receives everything before it, and the
                        ' code from ParseSegment becomes 5 or 7 instead of 4 or 6.
                        TermText = Left(LeftSide, Len(LeftSide) - 1)
                        TermSlot = 1
                        ParseSegment()
                        If Len(_errorMessage) > 0 Then Exit Sub
                        If Conditions(ConditionIndex).CriArray(1) = 0 Then
                            Conditions(ConditionIndex).CriArray(1) = 5
                        Else
                            Conditions(ConditionIndex).CriArray(1) = 7
                        End If
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Parses TermText into term slot TermSlot (1 or 2). Callers must set both fields before
        ''' the call.
        ''' </summary>
        Private Sub ParseSegment()
            ' A four-character key reference reads KeyNames the same way as the right-hand side
            ' and gives code 1, and a numeric term gives code 0 with its ReadDouble value. An
            ' empty term also gets code 1 with empty text, so ParseItem's 4/6 and 5/7 choices
            ' treat keys and empty terms alike.
            If Left(TermText, 1) = StringTable2.GetText(175864) Then
                If Len(TermText) <> 4 Then
                    _errorMessage = ReportSettings.Messages(522)
                    Exit Sub
                End If
                Conditions(ConditionIndex).ValArray(TermSlot) = KeyNames(CInt(MathHelper.ParseIntegerPart(Mid(TermText, 2, 3))))
                Conditions(ConditionIndex).CriArray(TermSlot) = 1
            ElseIf InStr(StringTable2.GetText(523403) & ReportSettings.Separator & StringTable2.GetText(523408), Left(Trim(TermText), 1)) > 0 Then
                Conditions(ConditionIndex).CriArray(TermSlot) = 0
                Conditions(ConditionIndex).ValArray(TermSlot) = MathHelper.ReadDouble(TermText)
            Else
                ' Non-empty text that is neither a key reference nor numeric is rejected, and the
                ' slot is left as it was.
                If Len(TermText) > 0 Then
                    _errorMessage = ReportSettings.Messages(520) & StringTable2.GetText(50052) & TermText
                    Exit Sub
                End If
                Conditions(ConditionIndex).CriArray(TermSlot) = 1
                Conditions(ConditionIndex).ValArray(TermSlot) = ""
            End If
        End Sub

        ''' <summary>
        ''' Does nothing when targetColumn is 0. The expression must be longer than 9 characters;
        ''' its first 8 and last 1 are stripped, e.g. a 12-character expression leaves characters 9
        ''' to 11 for ParseVariable.
        ''' </summary>
        Public Sub ExtractValues(ByRef targetColumn As Integer, ByRef expression As String, ByRef errorText As String)
            If targetColumn = 0 Then
                Exit Sub
            End If
            If Len(expression) <= 9 Then
                errorText = StringTable2.GetText(523438)
                Exit Sub
            End If
            Dim kind As ValueModule.DataKind
            Dim inner As String = Left(expression, Len(expression) - 1)
            inner = Right(inner, Len(inner) - 8)
            Dim count As Integer
            Dim lastRow As Integer
            Dim outputRows As Integer
            Dim rank As Integer
            Dim sourceColumn As Integer
            Dim values() As Object
            Dim info As ValueModule.ValueType
            Dim cellValue As Object
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            ' The parsed source column must be positive, otherwise errorText is set and nothing
            ' else happens.
            sourceColumn = ParserHelpers.ParseVariable(0, inner)
            If sourceColumn <= 0 Then
                errorText = StringTable2.GetText(523501)
                Exit Sub
            End If
            ' In this mode only the source column is recorded in UsedVarNumbers(1), and nothing is
            ' written to cells.
            If QuietMode Then
                ' Element 0 of UsedVarNumbers stays unused, matching the 1-based arrays elsewhere
                ' in this class.
                UsedVarCount = 1
                ReDim UsedVarNumbers(UsedVarCount)
                UsedVarNumbers(1) = sourceColumn
                Exit Sub
            End If
            RowLimit = ExportHelpers.GetLastDataRow()
            ' An empty source column returns before the target column is cleared, so earlier
            ' output stays in place.
            lastRow = ExportHelpers.FindLastFilledRow(sourceColumn, RowLimit)
            If lastRow <= 0 Then
                Exit Sub
            End If
            ' outputRows is the target column's current extent, used below to blank exactly those
            ' rows.
            outputRows = ExportHelpers.FindLastFilledRow(targetColumn, RowLimit)
            ' RangeRowCount must be at least the number of non-missing values up to lastRow, or
            ' values(count) goes out of range.
            ReDim values(RangeRowCount)
            kind = ExportHelpers.GetVarType(sourceColumn)
            info.VarNo = sourceColumn
            Select Case kind
                Case ValueModule.DataKind.Ascending2
                    info.InternalType = BRAVATRO.Enums._InternalType.TextOrNumeric
                Case ValueModule.DataKind.Text2
                    info.InternalType = BRAVATRO.Enums._InternalType.Text
                Case ValueModule.DataKind.Date2
                    info.InternalType = BRAVATRO.Enums._InternalType.[Date]
            End Select
            For i = 1 To lastRow
                info.Row = i
                cellValue = ExportHelpers.GetRowValue(info)
                ' Rows reported as missing are skipped, so values holds the non-missing cells
                ' packed from index 1, with element 0 left unset.
                If Not info.IsMissing Then
                    count += 1
                    values(count) = cellValue
                End If
            Next i
            ' Shrinking to count drops the unused tail before SortValues receives the array and
            ' its count.
            ReDim Preserve values(count)
            RankUtilities.SortValues(kind, count, values)
            For j = 1 To outputRows
                ' The target column is blanked up to its previous last filled row, so values from
                ' a longer earlier run do not remain below the new list.
                ExportHelpers.SetCellValue("", j, targetColumn)
            Next j
            For k = 1 To count
                If values(k) IsNot Nothing Then
                    ' A value is written only when its string form differs from the element before
                    ' it, and rank counts the rows written. For values in the order 2, 2, 5, rows
                    ' 1 and 2 receive 2 and 5.
                    If CStr(values(k)) <> CStr(values(k - 1)) Then
                        rank += 1
                        ExportHelpers.SetCellValue(values(k), rank, targetColumn)
                    End If
                End If
            Next k
            ' Reduces the array to a single element once the values are written.
            ReDim values(0)
        End Sub

        ''' <summary>
        ''' For i from 1 to QuotedTextCount, each placeholder in Formula, made of the prefix plus i
        ''' formatted with a table pattern, is replaced by the formatted KeyNames(i). The rebuilt
        ''' Formula then goes to ExtractValues with FormulaColumn as the target.
        ''' </summary>
        Private Sub ApplyReplacements()
            Dim i As Integer
            For i = 1 To QuotedTextCount
                Formula = Replace(Formula, StringTable2.GetText(175864) & Format(i, StringTable2.GetText(505297)), FormatHelpers.FormatLiteral(KeyNames(i), False))
            Next i
            ' ExtractValues writes errorText only on its error paths, so _errorMessage otherwise
            ' keeps whatever it held before this call.
            ExtractValues(FormulaColumn, Formula, _errorMessage)
            If Len(_errorMessage) > 0 Then
                Exit Sub
            End If
        End Sub

#End Region

    End Class

End Namespace

' Loads the selected filter condition into the editor and fills the value lists that go with it.
' RefreshConditionControls reads the condition at _selectedConditionIndex, shows the panel for its
' kind (list, range or advanced) and loads its saved settings into that panel's controls. For list
' and range conditions it calls PopulateValueLists, which reads the variable's column from the
' active chart form's data sheet, sorts it and removes duplicates. It then fills either the two
' range combo boxes or the checked list box, where the condition's saved values are merged in and
' checked. Both methods share form fields: _currentCondition detects a change of kind between
' calls, and _valueListsDirty gates the rebuild of the lists.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class FilterEditFrmNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the panel for the selected condition's kind and loads its saved values into it.
    ''' _currentFilter and _selectedConditionIndex must already point at a valid condition.
    ''' </summary>
    Private Sub RefreshConditionControls()
        Dim conditions As ImportSettings.FilterConditionType() = _currentFilter.Conditions
        Dim index As Integer = _selectedConditionIndex
        ' All panels are hidden only when the kind differs from the last refresh, so refreshing a
        ' condition of the same kind does not hide and reshow its panel. Panel_NoConditions is
        ' only ever hidden here.
        If conditions(index).ConditionType <> _currentCondition Then
            Panel_ListCondition.Visible = False
            Panel_RangeCondition.Visible = False
            Panel_AdvancedCondition.Visible = False
            Panel_NoConditions.Visible = False
        End If
        Select Case conditions(index).ConditionType
            Case ImportSettings.ConditionKind.List
                Heading_ListCondition.LabelText = AppHelpers.TrimStr(conditions(index).VarName, 20) & StringTable2.GetText(185109)
                Label_ListVar.Text = _editorTag & AppHelpers.TrimStr(conditions(index).VarName, 20) & StringTable2.GetText(185130)
                ' The label's width depends on the trimmed variable name, so the radio buttons are
                ' moved each time to sit 6 DPI-scaled pixels to its right, one after the other.
                RB_ListEq.Left = Label_ListVar.Right + DpiScaler.ScaleByDpi(6)
                RB_ListNotEq.Left = RB_ListEq.Right + DpiScaler.ScaleByDpi(6)
                If _comboBoxesFilled = False Then
                    FillComboBoxes()
                End If

                ' The lists are rebuilt only while _valueListsDirty is set, so repeated refreshes reuse
                ' them.
                PopulateValueLists(_currentFilter.Conditions(_selectedConditionIndex))

                Panel_ListCondition.Visible = True

                ' Or logic is shown as the first radio button and And logic as the second; any
                ' other value leaves both unchecked.
                RB_ListEq.Checked = (conditions(index).ListLogic = ImportSettings.LogicRule.[Or])
                RB_ListNotEq.Checked = (conditions(index).ListLogic = ImportSettings.LogicRule.[And])

            Case ImportSettings.ConditionKind.Range
                Heading_RangeCondition.LabelText = AppHelpers.TrimStr(conditions(index).VarName, 20) & StringTable2.GetText(185109)
                Label_RangeVar.Text = _editorTag & AppHelpers.TrimStr(conditions(index).VarName, 20) & StringTable2.GetText(185137)

                ' The enum's integer value is used directly as the combo index, so the combo items
                ' must be in the same order as the enum members.
                ComboBox_RangeLogic1.SelectedIndex = CInt(conditions(index).RangeLogic1)
                ComboBox_RangeVal1.Text = conditions(index).RangeValue1
                ComboBox_RangeLogic2.SelectedIndex = CInt(conditions(index).RangeLogic2)
                ComboBox_RangeVal2.Text = conditions(index).RangeValue2
                Select Case conditions(index).RangeCombineType
                    Case ImportSettings.CombineType.[And]
                        RB_RangeAnd.Checked = True
                        RB_RangeOr.Checked = False
                    Case ImportSettings.CombineType.[Or]
                        RB_RangeAnd.Checked = False
                        RB_RangeOr.Checked = True
                    ' InExclusive has no radio button of its own and is shown the same way as And.
                    Case ImportSettings.CombineType.InExclusive
                        RB_RangeAnd.Checked = True
                        RB_RangeOr.Checked = False
                End Select

                PopulateValueLists(_currentFilter.Conditions(_selectedConditionIndex))
                Panel_RangeCondition.Visible = True

            Case ImportSettings.ConditionKind.None2
                ' Defaults for the advanced panel are set up only while _advancedInitialized is
                ' False.
                If _advancedInitialized = False Then
                    InitializeDefaults()
                End If

                Label_AdvancedCondition.Text = _editorTag & StringTable2.GetText(185146)
                TextBox_AdvancedFilter.Text = conditions(index).AdvancedString
                ' Keeps a copy of the text as loaded, in a field shared with the rest of the
                ' class.
                _lastAdvancedText = conditions(index).AdvancedString
                Panel_AdvancedCondition.Visible = True

        End Select

        ' Recorded so the next call can tell whether the condition kind changed.
        _currentCondition = conditions(index).ConditionType
    End Sub

    ''' <summary>
    ''' Builds the value choices for a list or range condition from the variable's data and the
    ''' condition's saved values. Work is done only while _valueListsDirty is set. A range condition
    ''' fills both range combo boxes with the distinct data values. A list condition fills
    ''' CheckedListBox1 with the union of data values and saved values, checks the saved ones and
    ''' marks those not found in the data. All working arrays are 1-based, and element 0 is left
    ''' empty as a sentinel for the adjacent-duplicate checks.
    ''' </summary>
    Private Sub PopulateValueLists(ByVal condition As ImportSettings.FilterConditionType)


        Dim listItems As String()
        Dim varPos As Integer
        Dim varKind As ValueModule.DataKind
        Dim hasMissing, missingSelected As Boolean
        Dim startIndex, rowCount As Integer
        Dim foundInData As Boolean()
        Dim maxItems As Double
        Dim mergedValues, dataValues, selectedValues As Object()
        Dim mergedCount, dataCount, selectedCount, combinedCount, rowLimit, listCount As Integer
        Dim combinedValues, rawValues, parsedList As Object()
        Dim rowIndex, uniqueIndex, rangeIndex, listIndex, sortedIndex, selIndex, dataIndex, copyIndex, appendIndex, mergeIndex, addIndex, checkIndex, matchIndex As Integer
        Dim mergedTexts, dataTexts, selectedTexts As String()
        Dim mergedTextCount, dataTextCount, selectedTextCount As Integer

        If _valueListsDirty Then

            ReDim listItems(0)
            maxItems = ReportSettings.MaxListValues

            ReDim foundInData(0)

            ' The flag is cleared before the work starts, so later refreshes skip the rebuild
            ' until something sets it again.
            _valueListsDirty = False

            ' Pending window messages are processed first so the newly shown panel paints before
            ' the wait cursor and the slow data read.
            Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor
            ' A setting of zero means no limit, which is expressed as Integer.MaxValue.
            If maxItems = 0 Then
                maxItems = 2147483647
            End If

            varPos = ExportHelpers.FindVariableIndex(condition.VarName)
            ' A position of 0 means the variable was not found; it is treated as the numeric kind,
            ' with no data rows, so only the saved values can appear.
            If varPos = 0 Then
                varKind = ValueModule.DataKind.Ascending2
            Else
                varKind = ExportHelpers.GetVarType(varPos)
            End If

            ' Stores the kind in a form field so other members of the class can see which kind the
            ' lists were built for.
            _conditionKind = varKind
            Label_ValNotInDatabase.Visible = False
            CheckedListBox1.Items.Clear()
            ComboBox_RangeVal1.Items.Clear()
            ComboBox_RangeVal2.Items.Clear()

            Select Case varKind
                Case ValueModule.DataKind.Ascending2, ValueModule.DataKind.Date2

                    ReDim parsedList(0), selectedValues(0), rawValues(0), dataValues(0), combinedValues(0), mergedValues(0)
                    rowLimit = ExportHelpers.GetMaxMissingAllowed()

                    If varPos > 0 Then
                        rowCount = ExportHelpers.FindLastFilledRow(varPos, rowLimit)
                    Else
                        rowCount = 0
                    End If

                    ' When the last filled row lies below the row limit, reading stops at that
                    ' row. In this branch a missing entry is offered only if at least one row
                    ' exists, so an unknown variable (rowCount 0) gets none.
                    If rowCount < rowLimit Then
                        If rowCount > 0 Then
                            hasMissing = True
                        End If
                        rowLimit = rowCount
                    End If

                    ReDim rawValues(rowLimit)
                    For rowIndex = 1 To rowLimit

                        ' Reads the cell at this row and the variable's column from the active
                        ' form's data sheet.
                        rawValues(rowIndex) = ExportHelpers.GetCellValue(AppContext.ChartFormFactory.ActiveForm().DataSheet(), rowIndex, varPos)
                        If Not rawValues(rowIndex) Is Nothing Then
                            ' String cells are trimmed so that values differing only by
                            ' surrounding spaces end up as one list entry.
                            If VarType(rawValues(rowIndex)) = VariantType.String Then
                                rawValues(rowIndex) = Trim(CStr(rawValues(rowIndex)))
                            End If
                        End If

                    Next

                    RankUtilities.SortValues(varKind, rowLimit, rawValues)
                    ReDim dataValues(rowLimit)

                    ' Each value is compared only with the one before it, so the sort above must
                    ' place equal values next to each other. For example, sorted 1, 1, 2, 5 gives
                    ' dataValues 1, 2, 5 and dataCount 3. For the first value, the previous item
                    ' is the empty element 0. Empty cells are not listed; they only switch on the
                    ' missing entry.
                    For uniqueIndex = 1 To rowLimit
                        If Not rawValues(uniqueIndex) Is Nothing Then
                            If CStr(rawValues(uniqueIndex)) <> CStr(rawValues(uniqueIndex - 1)) Then
                                dataCount = dataCount + 1
                                dataValues(dataCount) = rawValues(uniqueIndex)
                            End If
                        Else
                            hasMissing = True
                        End If
                    Next

                    ' A range condition needs only the distinct data values, capped at the
                    ' maximum, in both combo boxes. The sub returns here, so no missing entry is
                    ' added and no items are checked.
                    If condition.ConditionType = ImportSettings.ConditionKind.Range Then
                        If dataCount > maxItems Then
                            dataCount = maxItems
                        End If

                        For rangeIndex = 1 To dataCount
                            ComboBox_RangeVal1.Items.Add(NormalizeValue(CStr(dataValues(rangeIndex))))
                            ComboBox_RangeVal2.Items.Add(NormalizeValue(CStr(dataValues(rangeIndex))))
                        Next
                        Exit Sub

                    Else

                        If condition.ListValues <> "" Then
                            ' Splits the saved list on the separator text from the string table
                            ' into listItems, which is indexed from 1 up to listCount.
                            listCount = LineParser.GetColumnCount(condition.ListValues, StringTable2.GetText(185261), listItems)
                            ReDim parsedList(listCount)
                            If listCount > 0 Then

                                For listIndex = 1 To listCount
                                    ' An item equal to the string-table marker, after
                                    ' upper-casing, stands for missing values: it is not added as
                                    ' a value but makes the missing entry appear checked.
                                    If UCase(listItems(listIndex)) = StringTable2.GetText(185264) Then
                                        hasMissing = True
                                        missingSelected = True
                                    Else
                                        ' Saved items are converted to the same types as the data:
                                        ' numbers for numeric variables, and dates, then numbers,
                                        ' for date variables. This makes them sort the same way
                                        ' and give the same CStr text as the matching data values.
                                        ' Anything that does not convert is kept as cleaned text.
                                        If varKind = ValueModule.DataKind.Ascending2 Then
                                            If IsNumeric(listItems(listIndex)) Then
                                                parsedList(listIndex) = CDbl(listItems(listIndex))
                                            Else
                                                parsedList(listIndex) = CleanListValue(listItems(listIndex))
                                            End If
                                        Else
                                            If ExportHelpers.IsDateText(listItems(listIndex)) Then
                                                parsedList(listIndex) = CDate(listItems(listIndex))
                                            Else
                                                If IsNumeric(listItems(listIndex)) Then
                                                    parsedList(listIndex) = CDbl(listItems(listIndex))
                                                Else
                                                    parsedList(listIndex) = CleanListValue(listItems(listIndex))
                                                End If
                                            End If
                                        End If


                                    End If
                                Next
                                ' The saved values are sorted and deduplicated the same way as the
                                ' data, which keeps both lists in the same order for the matching
                                ' passes below.
                                ReDim selectedValues(listCount)
                                RankUtilities.SortValues(varKind, listCount, parsedList)
                                For sortedIndex = 1 To listCount
                                    If Not parsedList(sortedIndex) Is Nothing Then
                                        If CStr(parsedList(sortedIndex)) <> CStr(parsedList(sortedIndex - 1)) Then
                                            selectedCount = selectedCount + 1
                                            selectedValues(selectedCount) = parsedList(sortedIndex)
                                        End If
                                    End If
                                Next

                                ' Trims selectedValues to the distinct count and sizes foundInData
                                ' to match, with every flag starting as False.
                                ReDim Preserve selectedValues(selectedCount)
                                ReDim foundInData(selectedCount)
                            End If
                        End If

                        ' Both lists are sorted, so each search resumes at the last match instead
                        ' of at the start. A value with no match leaves startIndex unchanged.
                        ' Matching runs before the maximum is applied, so a saved value that
                        ' exists beyond the cap still counts as found.
                        startIndex = 1

                        For selIndex = 1 To selectedCount
                            For dataIndex = startIndex To dataCount
                                If CStr(selectedValues(selIndex)) = CStr(dataValues(dataIndex)) Then
                                    foundInData(selIndex) = True
                                    startIndex = dataIndex
                                    Exit For
                                End If
                            Next dataIndex
                        Next selIndex

                        ReDim Preserve dataValues(dataCount)

                        If dataCount > maxItems Then
                            dataCount = maxItems
                        End If

                        ' Data values (after the cap) and saved values are concatenated, then
                        ' sorted and deduplicated, so saved values missing from the data still get
                        ' an entry. For example, data 1, 2, 5 and saved 2, 7 give 1, 2, 2, 5, 7,
                        ' which becomes 1, 2, 5, 7.
                        combinedCount = dataCount + selectedCount
                        ReDim combinedValues(combinedCount)

                        For copyIndex = 1 To dataCount
                            combinedValues(copyIndex) = dataValues(copyIndex)
                        Next copyIndex

                        For appendIndex = 1 To selectedCount
                            combinedValues(dataCount + appendIndex) = selectedValues(appendIndex)
                        Next appendIndex

                        RankUtilities.SortValues(varKind, combinedCount, combinedValues)
                        ReDim mergedValues(combinedCount)

                        For mergeIndex = 1 To combinedCount
                            If Not combinedValues(mergeIndex) Is Nothing Then
                                If CStr(combinedValues(mergeIndex)) <> CStr(combinedValues(mergeIndex - 1)) Then
                                    mergedCount = mergedCount + 1
                                    mergedValues(mergedCount) = combinedValues(mergeIndex)
                                End If
                            End If
                        Next mergeIndex
                        ReDim Preserve mergedValues(mergedCount)

                        For addIndex = 1 To mergedCount
                            CheckedListBox1.Items.Add(mergedValues(addIndex))
                        Next addIndex

                        ' Checks each saved value in the list. The merged array is 1-based and the
                        ' list box is 0-based, hence matchIndex - 1. In the example, 2 is checked
                        ' at list index 1, and 7 is checked at index 3 with the marker text
                        ' appended, because foundInData is False for it.
                        startIndex = 1
                        For checkIndex = 1 To selectedCount
                            For matchIndex = startIndex To mergedCount
                                If CStr(selectedValues(checkIndex)) = CStr(mergedValues(matchIndex)) Then
                                    startIndex = matchIndex
                                    CheckedListBox1.SetItemChecked(matchIndex - 1, True)
                                    If foundInData(checkIndex) = True Then
                                        Exit For
                                    Else
                                        Label_ValNotInDatabase.Visible = True
                                        ' Appending the marker text replaces that item with a
                                        ' string of its own.
                                        CheckedListBox1.Items(matchIndex - 1) = CheckedListBox1.Items(matchIndex - 1) & StringTable2.GetText(181313)
                                        Exit For
                                    End If
                                End If
                            Next matchIndex
                        Next checkIndex

                    End If

                Case ValueModule.DataKind.Text2
                    ' The text branch follows the same steps as the numeric branch, but works on
                    ' string arrays and treats empty text as missing.
                    Dim combinedTextCount, textRowLimit, textListCount As Integer
                    Dim combinedTexts, rawTexts, parsedTexts As String()
                    Dim textRowIndex, textUniqueIndex, textRangeIndex, textListIndex, textSortedIndex, textSelIndex, textDataIndex, textCopyIndex, textAppendIndex, textMergeIndex, textAddIndex, textCheckIndex, textMatchIndex As Integer

                    ReDim parsedTexts(0), selectedTexts(0), rawTexts(0), dataTexts(0), combinedTexts(0), mergedTexts(0)
                    textRowLimit = ExportHelpers.GetMaxMissingAllowed()
                    ' This branch calls FindLastFilledRow without checking varPos first.
                    rowCount = ExportHelpers.FindLastFilledRow(varPos, textRowLimit)

                    ' Unlike the numeric branch, the missing entry is switched on whenever the
                    ' last filled row is below the limit, even if no rows exist.
                    If rowCount < textRowLimit Then
                        hasMissing = True
                        textRowLimit = rowCount
                    End If

                    ReDim rawTexts(textRowLimit)
                    For textRowIndex = 1 To textRowLimit
                        ' Every cell is turned into trimmed text, so an empty cell becomes an
                        ' empty string and is counted as missing below.
                        rawTexts(textRowIndex) = Trim(CStr(ExportHelpers.GetCellValue(AppContext.ChartFormFactory.ActiveForm().DataSheet(), textRowIndex, varPos)))
                    Next textRowIndex

                    RankUtilities.Resize(textRowLimit, rawTexts)

                    ReDim dataTexts(textRowLimit)
                    ' Again only adjacent repeats are dropped, with the empty element 0 serving as
                    ' the predecessor of the first item.
                    For textUniqueIndex = 1 To textRowLimit
                        If rawTexts(textUniqueIndex) <> "" Then
                            If rawTexts(textUniqueIndex) <> CStr(rawTexts(textUniqueIndex - 1)) Then
                                dataTextCount = dataTextCount + 1
                                dataTexts(dataTextCount) = rawTexts(textUniqueIndex)
                            End If
                        Else
                            hasMissing = True
                        End If
                    Next textUniqueIndex

                    If condition.ConditionType = ImportSettings.ConditionKind.Range Then
                        If dataTextCount > maxItems Then
                            dataTextCount = maxItems
                        End If

                        For textRangeIndex = 1 To dataTextCount
                            ComboBox_RangeVal1.Items.Add(NormalizeValue(dataTexts(textRangeIndex)))
                            ComboBox_RangeVal2.Items.Add(NormalizeValue(dataTexts(textRangeIndex)))
                        Next textRangeIndex

                        Exit Sub
                    Else
                        If condition.ListValues <> "" Then
                            textListCount = LineParser.GetColumnCount(condition.ListValues, StringTable2.GetText(185261), listItems)
                            ReDim parsedTexts(textListCount)
                            If textListCount > 0 Then
                                For textListIndex = 1 To textListCount
                                    ' Saved text items other than the missing marker are only
                                    ' cleaned, not converted, because the data values are plain
                                    ' text too.
                                    If UCase(listItems(textListIndex)) = StringTable2.GetText(185264) Then
                                        hasMissing = True
                                        missingSelected = True
                                    Else
                                        parsedTexts(textListIndex) = CleanListValue(listItems(textListIndex))
                                    End If
                                Next textListIndex
                                ReDim selectedTexts(textListCount)
                                RankUtilities.Resize(textListCount, parsedTexts)
                                For textSortedIndex = 1 To textListCount
                                    If Not parsedTexts(textSortedIndex) Is Nothing Then
                                        If CStr(parsedTexts(textSortedIndex)) <> CStr(parsedTexts(textSortedIndex - 1)) Then
                                            selectedTextCount = selectedTextCount + 1
                                            selectedTexts(selectedTextCount) = parsedTexts(textSortedIndex)
                                        End If
                                    End If
                                Next textSortedIndex
                                ReDim Preserve selectedTexts(selectedTextCount)
                                ReDim foundInData(selectedTextCount)
                            End If
                        End If

                        startIndex = 1
                        ' Matches saved texts against the data using the same resuming scan,
                        ' before the cap is applied to the data.
                        For textSelIndex = 1 To selectedTextCount
                            For textDataIndex = startIndex To dataTextCount
                                If selectedTexts(textSelIndex) = dataTexts(textDataIndex) Then
                                    foundInData(textSelIndex) = True
                                    startIndex = textDataIndex
                                    Exit For
                                End If
                            Next textDataIndex
                        Next textSelIndex

                        ReDim Preserve dataTexts(dataTextCount)
                        If dataTextCount > maxItems Then
                            dataTextCount = maxItems
                        End If

                        ' Builds the union of capped data texts and saved texts, then sorts and
                        ' deduplicates it, the same way as the numeric merge.
                        combinedTextCount = dataTextCount + selectedTextCount
                        ReDim combinedTexts(combinedTextCount)
                        For textCopyIndex = 1 To dataTextCount
                            combinedTexts(textCopyIndex) = dataTexts(textCopyIndex)
                        Next textCopyIndex

                        For textAppendIndex = 1 To selectedTextCount
                            combinedTexts(dataTextCount + textAppendIndex) = selectedTexts(textAppendIndex)
                        Next textAppendIndex

                        RankUtilities.Resize(combinedTextCount, combinedTexts)
                        ReDim mergedTexts(combinedTextCount)
                        For textMergeIndex = 1 To combinedTextCount
                            If Not combinedTexts(textMergeIndex) Is Nothing Then
                                If CStr(combinedTexts(textMergeIndex)) <> CStr(combinedTexts(textMergeIndex - 1)) Then
                                    mergedTextCount = mergedTextCount + 1
                                    mergedTexts(mergedTextCount) = combinedTexts(textMergeIndex)
                                End If
                            End If
                        Next textMergeIndex
                        ReDim Preserve mergedTexts(mergedTextCount)
                        For textAddIndex = 1 To mergedTextCount
                            CheckedListBox1.Items.Add(mergedTexts(textAddIndex))
                        Next textAddIndex

                        startIndex = 1
                        ' Checks each saved text and marks those absent from the data with the
                        ' appended string-table text, shifting from the 1-based array to the
                        ' 0-based list box.
                        For textCheckIndex = 1 To selectedTextCount
                            For textMatchIndex = startIndex To mergedTextCount
                                If selectedTexts(textCheckIndex) = mergedTexts(textMatchIndex) Then
                                    startIndex = textMatchIndex
                                    CheckedListBox1.SetItemChecked(textMatchIndex - 1, True)
                                    If foundInData(textCheckIndex) = True Then
                                        Exit For
                                    Else
                                        Label_ValNotInDatabase.Visible = True
                                        CheckedListBox1.Items(textMatchIndex - 1) = CheckedListBox1.Items(textMatchIndex - 1) & StringTable2.GetText(181313)
                                        Exit For
                                    End If
                                End If
                            Next textMatchIndex
                        Next textCheckIndex
                    End If
            End Select

            ' The missing entry is added after all values, so it is always the last list item, and
            ' it is checked only when the saved list contained the missing marker. Range
            ' conditions return before this point.
            If hasMissing = True Then
                CheckedListBox1.Items.Add(_filterExpression)
                If missingSelected = True Then
                    CheckedListBox1.SetItemChecked(CheckedListBox1.Items.Count - 1, True)
                End If
            End If

            Cursor.Current = Cursors.Default
        End If


    End Sub


End Class
End Namespace

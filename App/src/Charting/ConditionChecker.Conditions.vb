' Maintains the active form's filter conditions, each held in a FilterType whose Conditions array
' is indexed from 1 to NumConditions. AddCondition grows that array with default fields and a
' built condition string, and LoadFilterConditions uses it as a grow-then-overwrite step while
' merging stored filter settings before calling RebuildStatement. ClearConditionsInRange removes
' conditions tied to a column span by restarting its scan after each DeleteCondition.
' IsFilterDifferent compares two filters field by field, RecordUndoEntry pushes a
' ReplaceUndoAction onto the spread's undo list, and ReplaceWholeWordReference renames a reference
' inside a formula through temporary markers.
Imports BRAVATRO

Namespace Charting
Partial Module ConditionChecker

    ''' <summary>
    ''' Lists, in VarList order, each variable that has values and whose lowercase name occurs in
    ''' formula; the InStr match is case-sensitive, so only lowercase occurrences count. Nothing is
    ''' written to result when formula is empty or no variable matches.
    ''' </summary>
    Sub FormatVariableList(ByVal formula As String, ByRef result As String)
        Dim count, k As Integer
        Dim names() As String

        If formula = "" Then Exit Sub
        ' names is 1-based, and slot 0 stays unused.
        ReDim names(0)
        For k = 1 To Tolerances.NumVars
            If Tolerances.VarList(k).NumValues > 0 Then If InStr(formula, LCase(Tolerances.VarList(k).Name)) > 0 Then count = count + 1 : ReDim Preserve names(count) : names(count) = Tolerances.VarList(k).Name
        Next k
        If count > 0 Then
            If count = 1 Then
                result = names(1) & ResourceStrings.GetString(518477)
            ElseIf count = 2 Then
                result = names(1) & ResourceStrings.GetString(292912) & names(2) & ResourceStrings.GetString(518524)
            Else
                ' With three matches A, B, C, the loop adds A and one separator, then B, a second
                ' separator, C and a closing string. One or two names take their own fixed forms,
                ' and every non-empty list gets the final suffix below.
                result = ""
                For k = 1 To count - 2
                    result = result & names(k) & ResourceStrings.GetString(280137)
                Next k
                result = result & names(count - 1) & ResourceStrings.GetString(518571) & names(count) & ResourceStrings.GetString(518524)
            End If
            result = result & ResourceStrings.GetString(518584)
        End If
    End Sub

    ''' <summary>
    ''' Deletes every condition of the active form whose kind isn't None2 and whose uppercased
    ''' VarName equals the uppercase label of a column from firstColumn to firstColumn + columnCount
    ''' - 1; a columnCount of zero or less deletes nothing.
    ''' </summary>
    Friend Sub ClearConditionsInRange(ByVal firstColumn As Integer, ByVal columnCount As Integer)
        Dim k, col As Integer

        With AppContext.ActiveForm.ActiveForm()
            If .Context.FilterByCond.NumConditions > 0 Then
Restart:
                For k = 1 To .Context.FilterByCond.NumConditions
                    If .Context.FilterByCond.Conditions(k).ConditionType <> ImportSettings.ConditionKind.None2 Then
                        For col = firstColumn To firstColumn + columnCount - 1
                            If UCase(.Context.FilterByCond.Conditions(k).VarName) = Tolerances.UpperColumnLabels(col) Then
                                ' DeleteCondition shifts the array and lowers NumConditions while
                                ' the For bound was fixed on entry, so the scan restarts from the
                                ' first condition after each deletion rather than reading shifted
                                ' or stale slots.
                                DeleteCondition(k, AppContext.ActiveForm.ActiveForm().Context.FilterByCond)
                                GoTo Restart
                            End If
                        Next col
                    End If
                Next k
            End If
        End With
    End Sub

    ''' <summary>
    ''' Appends one condition to filter with default list and range fields, ConditionComplete False
    ''' and a ConditionString built from those defaults; LoadFilterConditions calls it to grow the
    ''' array and then overwrites the new slot.
    ''' </summary>
    Public Sub AddCondition(ByRef filter As ImportSettings.FilterType, Optional ByVal kind As ImportSettings.ConditionKind = ImportSettings.ConditionKind.List, Optional ByVal varName As String = "")
        filter.NumConditions = filter.NumConditions + 1
        ' Conditions runs from 1 to NumConditions, so the new slot is at NumConditions.
        ReDim Preserve filter.Conditions(filter.NumConditions)
        Dim column As Integer

        With filter.Conditions(filter.NumConditions)
            ' A numeric varName is a column number, clamped to 1 through MaxColumns and replaced
            ' by that column's label; for example 0 becomes column 1. An empty name is not numeric
            ' and stays empty.
            If IsNumeric(varName) Then
                column = varName
                If column > Tolerances.MaxColumns Then column = Tolerances.MaxColumns
                If column < 1 Then column = 1
                varName = ReportSettings.ColumnLabels(column)
            End If
            .VarName = varName
            ' Equal and NotEqual, the variable's filter chooser's two choices, are a list
            ' condition with that logic.
            .ConditionType = If(kind = ImportSettings.ConditionKind.Equal OrElse kind = ImportSettings.ConditionKind.NotEqual, ImportSettings.ConditionKind.List, kind)
            .ListLogic = If(kind = ImportSettings.ConditionKind.NotEqual, ImportSettings.LogicRule.NotEqualTo, ImportSettings.LogicRule.EqualTo)
            .ListValues = ""
            .RangeLogic1 = ImportSettings.LogicRule.GreaterOrEqual
            .RangeLogic2 = ImportSettings.LogicRule.LessOrEqual
            .RangeValue1 = ""
            .RangeValue2 = ""
            .RangeCombineType = ImportSettings.CombineType.[And]
            .AdvancedString = ""
            .ConditionComplete = False

            ' Built last so it reflects every default set above.
            .ConditionString = BuildFilterCondition(filter.Conditions(filter.NumConditions), ImportSettings.ConditionFormat.Standard)
        End With
    End Sub

    ''' <summary>
    ''' Returns True at the first difference in combine type, statement, count or any condition
    ''' field; conditions are compared slot by slot, so the same conditions in another order count
    ''' as different. When nothing differs, the function ends without assignment and returns False.
    ''' </summary>
    Public Function IsFilterDifferent(ByVal first As ImportSettings.FilterType, ByVal second As ImportSettings.FilterType) As Boolean
        Dim k As Integer

        If first.ConditionCombineType <> second.ConditionCombineType Then IsFilterDifferent = True : Exit Function
        If first.Statement <> second.Statement Then IsFilterDifferent = True : Exit Function
        If first.NumConditions <> second.NumConditions Then IsFilterDifferent = True : Exit Function

        For k = 1 To first.NumConditions
            With first.Conditions(k)
                If .VarName <> second.Conditions(k).VarName Then IsFilterDifferent = True : Exit Function
                If .ConditionType <> second.Conditions(k).ConditionType Then IsFilterDifferent = True : Exit Function
                If .ConditionString <> second.Conditions(k).ConditionString Then IsFilterDifferent = True : Exit Function
                If .ConditionComplete <> second.Conditions(k).ConditionComplete Then IsFilterDifferent = True : Exit Function
                If .ListLogic <> second.Conditions(k).ListLogic Then IsFilterDifferent = True : Exit Function
                If .ListValues <> second.Conditions(k).ListValues Then IsFilterDifferent = True : Exit Function
                If .RangeLogic1 <> second.Conditions(k).RangeLogic1 Then IsFilterDifferent = True : Exit Function
                If .RangeLogic2 <> second.Conditions(k).RangeLogic2 Then IsFilterDifferent = True : Exit Function
                If .RangeValue1 <> second.Conditions(k).RangeValue1 Then IsFilterDifferent = True : Exit Function
                If .RangeValue2 <> second.Conditions(k).RangeValue2 Then IsFilterDifferent = True : Exit Function
                If .RangeCombineType <> second.Conditions(k).RangeCombineType Then IsFilterDifferent = True : Exit Function
                If .AdvancedString <> second.Conditions(k).AdvancedString Then IsFilterDifferent = True : Exit Function
            End With
        Next k
    End Function

    ''' <summary>
    ''' Records a ReplaceUndoAction only while the grid form is loaded, the active form has
    ''' conditions or transforms, and it is not in selection mode; the action is kept only if it
    ''' reports changed filters or rows.
    ''' </summary>
    Public Sub RecordUndoEntry(ByVal itemIndex As Integer, ByVal oldValue As String, ByVal newValue As String)
        Dim action As ReplaceUndoAction

        If AppContext.ActiveForm.ActiveForm().GrdFrmLoadedFlag Then
            If AppContext.ActiveForm.ActiveForm().Context.FilterByCond.NumConditions > 0 Or AppContext.ActiveForm.ActiveForm().TransformTable.NumTransforms > 0 Then
                ' The function table is loaded on demand before the action is built.
                If Tolerances.NumFunctions = 0 Then FormulaHelpers.LoadFunctions()
                If Not AppContext.ActiveForm.ActiveForm().IsSelectionMode Then
                    action = New ReplaceUndoAction(itemIndex, oldValue, newValue)
                    With action
                        If .FiltersChanged Or .RowsChanged Then
                            ' Inserting at Count - 1 places the action ahead of the list's current
                            ' last entry, which keeps that entry last.
                            AppContext.ActiveForm.ActiveForm().FpSpread1.UndoManager.UndoList.Insert(AppContext.ActiveForm.ActiveForm().FpSpread1.UndoManager.UndoList.Count - 1, action)
                        End If
                    End With
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces, ignoring case, occurrences of findText in formula by replaceText, except
    ''' occurrences whose nearest neighbour on the right is in afterChars or on the left is in
    ''' beforeChars, which stay as written. formula is written only at the end of a successful pass,
    ''' and the result is True only when the text differs beyond letter case.
    ''' </summary>
    Function ReplaceWholeWordReference(ByVal findText As String, ByVal replaceText As String, ByRef formula As String) As Boolean
        Dim upperFormula, upperFind, work, upperWork As String
        Dim afterChars, beforeChars, prevChar, nextChar, errorText As String
        Dim keptText(), args() As String
        Dim position, offset, keptCount, argCount, extraCount, k As Integer

        upperFormula = UCase(formula)
        work = formula
        upperFind = UCase(findText)
        Try
            If InStr(upperFormula, upperFind) <> 0 Then
                afterChars = ResourceStrings.GetString(518879)
                beforeChars = ResourceStrings.GetString(518960)

                ' Replacing a name by itself in another case is treated as no change and returns
                ' False.
                If upperFind = UCase(replaceText) Then GoTo Done
                ' The restore loop at the end replaces a numbered token for each of the argCount
                ' entries in args, so from here on work holds those tokens in place of the
                ' split-out arguments; a parse error leaves formula unchanged.
                FormulaHelpers.SplitArgumentList(work, argCount, args, extraCount, errorText)
                If Len(errorText) > 0 Then GoTo Done
                work = Trim(work)
                upperWork = UCase(work)
                position = InStr(upperWork, upperFind)
                ' An empty findText would match at position 1 forever, so the scan is skipped.
                If upperFind = "" Then position = 0
                Do While position > 0
                    ' Runs of the resource character in 50052 are skipped on both sides so the
                    ' neighbour tested is the first other character; at the start or end of the
                    ' text, the neighbour is the resource string 181242.
                    If position > 1 Then
                        prevChar = Mid(upperWork, position - 1, 1)
                        offset = 0
                        Do While prevChar = ResourceStrings.GetString(50052)
                            offset = offset + 1
                            prevChar = Mid(upperWork, position - offset, 1)
                        Loop
                    Else
                        prevChar = ResourceStrings.GetString(181242)
                    End If
                    If position + Len(findText) <= Len(work) Then
                        nextChar = Mid(work, position + Len(findText), 1)
                        offset = 0
                        Do While nextChar = ResourceStrings.GetString(50052)
                            offset = offset + 1
                            nextChar = Mid(upperWork, position + Len(findText) + offset, 1)
                        Loop
                    Else
                        nextChar = ResourceStrings.GetString(181242)
                    End If
                    ' Each hit is swapped for a marker in both work and upperWork, and the first
                    ' occurrence in upperWork is the one at position, so the next InStr finds the
                    ' following hit and not the same one. Kept hits save their original text for
                    ' restoring.
                    If InStr(afterChars, nextChar) Or InStr(beforeChars, prevChar) Then
                        keptCount = keptCount + 1
                        ReDim Preserve keptText(keptCount)
                        keptText(keptCount) = Mid(work, position, Len(findText))
                        work = work.Remove(position - 1, Len(findText))
                        work = work.Insert(position - 1, ResourceStrings.GetString(498776))
                        upperWork = Replace(upperWork, upperFind, ResourceStrings.GetString(498776), 1, 1)
                    Else
                        work = work.Remove(position - 1, Len(findText))
                        work = work.Insert(position - 1, ResourceStrings.GetString(519041))
                        upperWork = Replace(upperWork, upperFind, ResourceStrings.GetString(519041), 1, 1)
                    End If
                    position = InStr(upperWork, upperFind)
                Loop
                ' Kept markers are restored left to right in the order found; the one-character
                ' Remove assumes the marker in 498776 is one character long.
                For k = 1 To keptCount
                    position = InStr(work, ResourceStrings.GetString(498776))
                    work = work.Remove(position - 1, 1)
                    work = work.Insert(position - 1, keptText(k))
                Next k
                ' replaceText goes in only after all markers are placed, so a replaceText
                ' containing findText is not scanned again.
                work = Replace(work, ResourceStrings.GetString(519041), replaceText)
                For k = 1 To argCount
                    ' Arguments go back last, through RestoreArgument, after all replacements.
                    work = Replace(work, ResourceStrings.GetString(175864) & Format(k, ResourceStrings.GetString(505297)), FormatHelpers.RestoreArgument(args(k), False))
                Next k
                formula = work
            End If
        Catch ex As Exception
            ' On any exception, formula is left as it was and False is returned.
            Return False
        End Try
        Return upperFormula <> UCase(work)
Done:
        Return False
    End Function

    ''' <summary>
    ''' Merges stored filter settings into filter unless a statement is active, in which case only
    ''' the status labels are refreshed; both merge paths end with RebuildStatement on the updated
    ''' filter.
    ''' </summary>
    Public Sub LoadFilterConditions(ByVal varIndex As Integer, ByRef filter As ImportSettings.FilterType, ByVal advanced As Boolean)
        Dim condIndex, matchCount, count, k, moveIndex As Integer
        Dim newFilter As ImportSettings.FilterType, varInfo As ImportSettings.VarInfoType
        Dim advParts() As String

        If Not AppContext.ActiveForm.ActiveForm().Context.StatementActive Then
            ' newFilter carries the combine type so that the advanced path, which replaces filter
            ' with newFilter, keeps it.
            newFilter.ConditionCombineType = filter.ConditionCombineType
            AppContext.ActiveForm.ActiveForm().Context.SubItemsChanged = True

            If Not advanced Then
                ' In the list path, the stored filter of variable varIndex is parsed into
                ' newFilter, and the n-th existing condition for that variable, matched without
                ' regard to case, is overwritten by the n-th new one; VarName and
                ' ConditionComplete of that slot are kept.
                ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.All, varIndex, varInfo)
                BuildFilterConditions(varInfo.Filter, varInfo.Name, newFilter)

                count = filter.NumConditions
                ' condIndex tracks the slot apart from k because deletions shift the array: k runs
                ' the original count times while condIndex steps back after each removal. Example:
                ' conditions for the variable at slots 2 and 5 with one new condition leave slot 2
                ' updated and slot 5 removed.
                For k = 1 To count
                    condIndex = condIndex + 1
                    If UCase(filter.Conditions(condIndex).VarName) = UCase(varInfo.Name) Then
                        matchCount = matchCount + 1
                        If matchCount <= newFilter.NumConditions Then
                            If newFilter.Conditions(matchCount).ConditionType = ImportSettings.ConditionKind.List Then
                                filter.Conditions(condIndex).ConditionType = ImportSettings.ConditionKind.List
                                filter.Conditions(condIndex).ListLogic = newFilter.Conditions(matchCount).ListLogic
                                filter.Conditions(condIndex).ListValues = newFilter.Conditions(matchCount).ListValues
                            Else
                                filter.Conditions(condIndex).ConditionType = ImportSettings.ConditionKind.Range
                                filter.Conditions(condIndex).RangeLogic1 = newFilter.Conditions(matchCount).RangeLogic1
                                filter.Conditions(condIndex).RangeLogic2 = newFilter.Conditions(matchCount).RangeLogic2
                                filter.Conditions(condIndex).RangeValue1 = newFilter.Conditions(matchCount).RangeValue1
                                filter.Conditions(condIndex).RangeValue2 = newFilter.Conditions(matchCount).RangeValue2
                                filter.Conditions(condIndex).RangeCombineType = newFilter.Conditions(matchCount).RangeCombineType
                            End If
                            filter.Conditions(condIndex).ConditionString = newFilter.Conditions(matchCount).ConditionString
                        Else
                            For moveIndex = condIndex To filter.NumConditions - 1
                                filter.Conditions(moveIndex) = filter.Conditions(moveIndex + 1).Clone
                            Next moveIndex
                            filter.NumConditions = filter.NumConditions - 1
                            condIndex = condIndex - 1
                            ReDim Preserve filter.Conditions(filter.NumConditions)
                        End If
                    End If
                Next k

                ' New conditions beyond the matched ones are appended as clones; with three new
                ' conditions and two matches, the third is added at the end.
                If matchCount < newFilter.NumConditions Then
                    For k = matchCount + 1 To newFilter.NumConditions
                        AddCondition(filter, ImportSettings.ConditionKind.List, "")
                        filter.Conditions(filter.NumConditions) = newFilter.Conditions(k).Clone
                    Next k
                End If
            Else
                ReDim advParts(0)
                ' The advanced path reads the AdvancedFilter field with index 1 and splits it on
                ' ValueModule.Separator; if no part is found, filter is left unchanged.
                ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.AdvancedFilter, 1, varInfo)
                matchCount = LineParser.GetColumnCount(Trim(varInfo.AdvancedFilter), ValueModule.Separator, advParts)
                If matchCount >= 1 Then
                    ' Existing None2 conditions are dropped, and every other condition is copied
                    ' over in order.
                    For k = 1 To filter.NumConditions
                        If filter.Conditions(k).ConditionType <> ImportSettings.ConditionKind.None2 Then
                            AddCondition(newFilter, ImportSettings.ConditionKind.List, "")
                            newFilter.Conditions(newFilter.NumConditions) = filter.Conditions(k).Clone
                        End If
                    Next k

                    filter = newFilter.Clone
                    For k = 1 To matchCount
                        If advParts(k) <> "" Then
                            ' Empty parts are skipped. ConditionString is rebuilt after
                            ' AdvancedString is set, since AddCondition built it from the empty
                            ' default, and the condition counts as complete only when that string
                            ' is non-empty.
                            AddCondition(filter, ImportSettings.ConditionKind.None2, "")
                            filter.Conditions(filter.NumConditions).AdvancedString = advParts(k)
                            filter.Conditions(filter.NumConditions).ConditionString = BuildFilterCondition(filter.Conditions(filter.NumConditions), ImportSettings.ConditionFormat.Standard)
                            If filter.Conditions(filter.NumConditions).ConditionString = "" Then filter.Conditions(filter.NumConditions).ConditionComplete = False Else filter.Conditions(filter.NumConditions).ConditionComplete = True
                        End If
                    Next k
                End If
            End If

            RebuildStatement(filter)
        Else
            AppContext.ActiveForm.ActiveForm().UpdateStatusLabels()
        End If
    End Sub

End Module
End Namespace

' Builds condition text from a filter condition record, and separately rewrites filter text
' through a fixed series of substitutions. BuildFilterCondition first branches on the condition
' kind (list, range, or free-form advanced text). It then branches on an output style that decides
' whether the variable name is written as is, passed through AppHelpers.PadRight with width 20, or
' dropped in favour of trimmed operator text. Every operator, joiner and wrapper piece comes from
' a StringTable2 lookup, so the exact output characters depend on that table. NormalizeFilterText
' shares no state with BuildFilterCondition and does not call it.
Namespace Charting
Partial Module ConditionChecker
    ''' <summary>
    ''' Runs twelve Replace calls in sequence, each on the output of the previous one. Four
    ''' looked-up texts map to the 519044 text, then eight more map to the 328415 text. Because the
    ''' steps chain, a later search text can match something an earlier replacement produced, so
    ''' reordering the steps can change the result.
    ''' </summary>
    Public Function NormalizeFilterText(ByVal text As String) As String

        Dim word As String
        Dim symbol As String = StringTable2.GetText(519097)
        text = Replace(text, symbol, StringTable2.GetText(519044))
        symbol = StringTable2.GetText(519106)
        text = Replace(text, symbol, StringTable2.GetText(519044))
        symbol = StringTable2.GetText(519115)
        text = Replace(text, symbol, StringTable2.GetText(519044))
        symbol = StringTable2.GetText(519124)
        text = Replace(text, symbol, StringTable2.GetText(519044))


        ' This second group runs only after the first four substitutions are done, so it sees
        ' their replacements already in place.
        word = StringTable2.GetText(519133)
        text = Replace(text, word, StringTable2.GetText(328415))
        word = StringTable2.GetText(519144)
        text = Replace(text, word, StringTable2.GetText(328415))
        word = StringTable2.GetText(519155)
        text = Replace(text, word, StringTable2.GetText(328415))
        word = StringTable2.GetText(519166)
        text = Replace(text, word, StringTable2.GetText(328415))
        word = StringTable2.GetText(519177)
        text = Replace(text, word, StringTable2.GetText(328415))
        word = StringTable2.GetText(519188)
        text = Replace(text, word, StringTable2.GetText(328415))
        word = StringTable2.GetText(519199)
        text = Replace(text, word, StringTable2.GetText(328415))
        word = StringTable2.GetText(519210)
        text = Replace(text, word, StringTable2.GetText(328415))
        Return text

    End Function

    ''' <summary>
    ''' Returns an empty string when the kind or the style matches no Case, because result starts
    ''' empty and only the listed branches assign it.
    ''' </summary>
    Public Function BuildFilterCondition(ByVal condition As ImportSettings.FilterConditionType, Optional ByVal style As ImportSettings.ConditionFormat = ImportSettings.ConditionFormat.Standard) As String

        Dim result As String = ""
        Dim logic2 As String = ""
        Dim listText As String = ""
        Dim logic1 As String = ""
        Dim prefix As String = ""
        Dim combineText As String = ""

        Select Case condition.ConditionType

            Case ImportSettings.ConditionKind.List


                ' For Equal, the Compact style gets no operator text, so a compact list condition
                ' is just the value list. The other styles use the 519221 text. NotEqual uses the
                ' 519228 text in every style, and any other ListLogic leaves logic1 empty.
                If condition.ListLogic = ImportSettings.LogicRule.Equal Then
                    Select Case style
                        Case ImportSettings.ConditionFormat.Standard
                            logic1 = StringTable2.GetText(519221)
                        Case ImportSettings.ConditionFormat.Padded
                            logic1 = StringTable2.GetText(519221)
                        Case ImportSettings.ConditionFormat.Compact
                            logic1 = ""
                        Case ImportSettings.ConditionFormat.Raw
                            logic1 = StringTable2.GetText(519221)
                    End Select
                ElseIf condition.ListLogic = ImportSettings.LogicRule.NotEqual Then
                    logic1 = StringTable2.GetText(519228)
                End If
                ' Only a complete condition shows its values. An incomplete one falls back to the
                ' name and operator followed by the 269294 text, the same fallback the range
                ' branch uses when both values are blank.
                If condition.ConditionComplete = True Then
                    Select Case style
                        Case ImportSettings.ConditionFormat.Standard
                            prefix = condition.VarName & logic1

                        Case ImportSettings.ConditionFormat.Padded

                            prefix = AppHelpers.PadRight(condition.VarName, 20) & logic1

                        ' Compact and Raw omit the variable name entirely and keep only the
                        ' trimmed operator.
                        Case ImportSettings.ConditionFormat.Compact, ImportSettings.ConditionFormat.Raw

                            prefix = Trim(logic1)

                    End Select
                    If Len(condition.ListValues) > 0 Then
                        ' Each occurrence of the 185261 text becomes ValueModule.DefaultCode. The
                        ' loop then removes the last character while it equals DefaultCode, so the
                        ' list never ends with that code. For example, a list ending in two such
                        ' occurrences loses both.
                        listText = Replace(condition.ListValues, StringTable2.GetText(185261), ValueModule.DefaultCode)
                        Do While Right(listText, 1) = ValueModule.DefaultCode
                            listText = Left(listText, Len(listText) - 1)
                        Loop
                    End If
                    result = prefix & listText
                Else

                    Select Case style
                        Case ImportSettings.ConditionFormat.Standard
                            result = condition.VarName & logic1 & StringTable2.GetText(269294)
                        Case ImportSettings.ConditionFormat.Padded
                            result = AppHelpers.PadRight(condition.VarName, 20) & logic1 & StringTable2.GetText(269294)
                        Case ImportSettings.ConditionFormat.Compact, ImportSettings.ConditionFormat.Raw
                            result = Trim(logic1) & StringTable2.GetText(269294)
                    End Select
                End If

            Case ImportSettings.ConditionKind.Range

                ' Both range operators are mapped from the same six rules. A rule outside those
                ' six leaves its operator empty.
                Select Case condition.RangeLogic1

                    Case ImportSettings.LogicRule.Equal
                        logic1 = StringTable2.GetText(519221)
                    Case ImportSettings.LogicRule.NotEqual

                        logic1 = StringTable2.GetText(519228)
                    Case ImportSettings.LogicRule.LessThan
                        logic1 = StringTable2.GetText(519237)
                    Case ImportSettings.LogicRule.LessOrEqual
                        logic1 = StringTable2.GetText(519244)
                    Case ImportSettings.LogicRule.GreaterThan
                        logic1 = StringTable2.GetText(412925)
                    Case ImportSettings.LogicRule.GreaterOrEqual
                        logic1 = StringTable2.GetText(519253)
                End Select
                Select Case condition.RangeLogic2
                    Case ImportSettings.LogicRule.Equal
                        logic2 = StringTable2.GetText(519221)
                    Case ImportSettings.LogicRule.NotEqual

                        logic2 = StringTable2.GetText(519228)
                    Case ImportSettings.LogicRule.LessThan
                        logic2 = StringTable2.GetText(519237)
                    Case ImportSettings.LogicRule.LessOrEqual
                        logic2 = StringTable2.GetText(519244)
                    Case ImportSettings.LogicRule.GreaterThan
                        logic2 = StringTable2.GetText(412925)
                    Case ImportSettings.LogicRule.GreaterOrEqual
                        logic2 = StringTable2.GetText(519253)
                End Select

                ' There are four outcomes. With both values set, two wrapped clauses are joined.
                ' With only the first, or only the second (using logic2), a single clause is
                ' built. With neither, the branch falls back to the name, logic1 and the 269294
                ' text.
                If condition.RangeValue1 <> "" Or condition.RangeValue2 <> "" Then

                    If condition.RangeValue1 <> "" Then
                        Select Case style
                            Case ImportSettings.ConditionFormat.Standard
                                result = condition.VarName & logic1
                            Case ImportSettings.ConditionFormat.Padded

                                result = AppHelpers.PadRight(condition.VarName, 20) & logic1

                            Case ImportSettings.ConditionFormat.Compact, ImportSettings.ConditionFormat.Raw

                                result = Trim(logic1)
                        End Select
                        result = result & condition.RangeValue1
                        ' A combine type other than And or Or returns immediately with the first
                        ' clause alone, ignoring RangeValue2 even when it is set.
                        If condition.RangeCombineType = ImportSettings.CombineType.AndCombine Then
                            combineText = StringTable2.GetText(519077)
                        ElseIf condition.RangeCombineType = ImportSettings.CombineType.OrCombine Then
                            combineText = StringTable2.GetText(519088)
                        Else
                            Return result
                        End If
                        ' Worked example in Standard style: VarName "Age", RangeValue1 "18",
                        ' RangeValue2 "65" and AndCombine give the 37187 text, then Age, logic1,
                        ' 18, the 36886 text, the And joiner, the 37187 text, then Age, logic2,
                        ' 65, and the 36886 text. Each clause is wrapped in the same pair of
                        ' looked-up texts.
                        If condition.RangeValue2 <> "" Then
                            Select Case style

                                Case ImportSettings.ConditionFormat.Standard
                                    result = StringTable2.GetText(37187) & result & StringTable2.GetText(36886) & combineText & StringTable2.GetText(37187) & condition.VarName & logic2 & condition.RangeValue2 & StringTable2.GetText(36886)
                                Case ImportSettings.ConditionFormat.Padded

                                    result = StringTable2.GetText(37187) & result & StringTable2.GetText(36886) & combineText & StringTable2.GetText(37187) & AppHelpers.PadRight(condition.VarName, 20) & logic2 & condition.RangeValue2 & StringTable2.GetText(36886)

                                Case ImportSettings.ConditionFormat.Compact, ImportSettings.ConditionFormat.Raw

                                    ' Compact and Raw drop the name from the second clause as
                                    ' well, and trim both the joiner and the operator.
                                    result = StringTable2.GetText(37187) & result & StringTable2.GetText(36886) & Trim(combineText) & StringTable2.GetText(37187) & Trim(logic2) & condition.RangeValue2 & StringTable2.GetText(36886)
                            End Select
                        End If
                    Else
                        ' Only RangeValue2 is set here, so the single clause uses logic2 and no
                        ' joiner or wrapper is added.
                        Select Case style
                            Case ImportSettings.ConditionFormat.Standard
                                result = condition.VarName & logic2
                            Case ImportSettings.ConditionFormat.Padded
                                result = AppHelpers.PadRight(condition.VarName, 20) & logic2
                            Case ImportSettings.ConditionFormat.Compact, ImportSettings.ConditionFormat.Raw
                                result = Trim(logic2)
                        End Select
                        result = result & condition.RangeValue2
                    End If
                Else
                    Select Case style
                        Case ImportSettings.ConditionFormat.Standard
                            result = condition.VarName & logic1 & StringTable2.GetText(269294)
                        Case ImportSettings.ConditionFormat.Padded
                            result = AppHelpers.PadRight(condition.VarName, 20) & logic1 & StringTable2.GetText(269294)

                        Case ImportSettings.ConditionFormat.Compact, ImportSettings.ConditionFormat.Raw
                            result = Trim(logic1) & StringTable2.GetText(269294)
                    End Select
                End If

            ' The advanced string passes through unchanged, except that the Padded style replaces
            ' a blank or whitespace-only string with the 519262 text.
            Case ImportSettings.ConditionKind.None2
                Select Case style
                    Case ImportSettings.ConditionFormat.Standard
                        result = condition.AdvancedString
                    Case ImportSettings.ConditionFormat.Padded

                        If Trim(condition.AdvancedString) = "" Then
                            result = StringTable2.GetText(519262)
                        Else
                            result = condition.AdvancedString
                        End If
                    Case ImportSettings.ConditionFormat.Compact, ImportSettings.ConditionFormat.Raw
                        result = condition.AdvancedString
                End Select

        End Select

        Return result

    End Function

End Module
End Namespace

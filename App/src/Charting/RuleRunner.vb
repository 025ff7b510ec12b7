' Drives a rule-scripted walk through the controls of a panel. ParseRules turns the panel's rule
' text into numbered entries in the GuideState: show a variable, mark a label, jump to a label,
' end, and conditional forms of show, jump and end. NavigatePanel then steps QuesCounter through
' those entries. For conditional entries it calls EvaluateCondition, and it calls FocusControl and
' ColorSelected to move focus and highlighting to the variable it shows. ParseRules has to run
' first, because navigation indexes Entries through QuesCounter, LastIndex and EntryCount. Each
' entry's LastIndex is a back-link that forward steps write and backward steps read.
Imports Microsoft.VisualBasic.CompilerServices

Namespace Charting
Partial Module RuleRunner
    ''' <summary>
    ''' Folds the conditions of the entry at acp.QuesCounter, left to right, into logic_check, and
    ''' callers treat any nonzero result as true. AndOr 0 restarts the result, 1 adds (or) and any
    ''' other value multiplies (and). There is no precedence. Example: A true (AndOr 0), B false
    ''' (1), C true (2) gives 1, then 1+0=1, then 1*1=1, so "A or B and C" is evaluated as (A+B)*C.
    ''' </summary>
    Public Sub EvaluateCondition(ByRef logic_check As Integer, ByRef Crdat() As PlotData.VariableInfo, ByRef acp As PlotData.GuideState)
        '      This subroutine determines if logic conditions exist for a question
        '       to be displayed.

        Dim answerText As String
        Dim answerValue As Double
        Dim crcnt, cc, sts As Integer

        ' Starting at 1 means an entry whose ConditionCount is 0 counts as true.
        logic_check = 1

        For crcnt = 1 To acp.Entries(acp.QuesCounter).ConditionCount
            With acp.Entries(acp.QuesCounter).Conditions(crcnt)
                If .VarType = 1 Then
                    ' Answers(0) goes through a late-bound call on the Strings module, named by
                    ' the string table. Copy-back is on, so if the call changes its ByRef
                    ' argument, the changed value is written back into Answers(0).
                    Dim lateArgs() As Object = {Crdat(.VarIndex).Answers(0)}
                    Dim copyBack() As Boolean = {True}
                    Dim result As Object = NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), lateArgs, Nothing, Nothing, copyBack)
                    If copyBack(0) Then
                        Crdat(.VarIndex).Answers(0) = lateArgs(0)
                    End If
                    answerText = CStr(result)
                    ' A fixed string-table text is stripped from the result before it is compared
                    ' with CompareText.
                    Call FormatHelpers.RemoveText(answerText, StringTable2.GetText(50052))
                Else
                    ' Every VarType other than 1 is parsed as a number (or date) into answerValue. sts is
                    ' not checked here.
                    Call MathHelper.ReadNumberAndStatus(Crdat(.VarIndex).Answers(0), answerValue, sts)
                End If

                'compare value of answer with recorded condition
                Select Case .Operator

                    ' These operator codes match the ones ParseRules writes: 1 equal, 2 less, 3
                    ' greater, 4 less or equal, 5 greater or equal, and Case Else, which
                    ' ParseRules writes as 6, not equal.
                    Case 1      '      =

                        If .VarType = 0 Then
                            If answerValue = .CompareValue Then
                                cc = 1
                            Else
                                cc = 0
                            End If
                        Else          'var type=1  compare strings
                            ' CompareText was uppercased by ParseRules, and this comparison uses
                            ' Visual Basic's string operators, so the result follows the Option
                            ' Compare setting in effect.
                            If answerText = .CompareText Then
                                cc = 1
                            Else
                                cc = 0
                            End If
                        End If


                    Case 2
                        If .VarType = 0 Then        'less than
                            If answerValue < .CompareValue Then
                                cc = 1
                            Else
                                cc = 0
                            End If
                        Else          'var type=1  compare strings
                            If answerText < .CompareText Then
                                cc = 1
                            Else
                                cc = 0
                            End If
                        End If


                    Case 3


                        If .VarType = 0 Then        'greater than
                            If answerValue > .CompareValue Then
                                cc = 1
                            Else
                                cc = 0
                            End If
                        Else          'var type=1  compare strings
                            If answerText > .CompareText Then
                                cc = 1
                            Else
                                cc = 0
                            End If
                        End If


                    Case 4
                        If .VarType = 0 Then        'less than or equal
                            If answerValue <= .CompareValue Then
                                cc = 1
                            Else
                                cc = 0
                            End If
                        Else          'var type=1  compare strings
                            If answerText <= .CompareText Then
                                cc = 1
                            Else
                                cc = 0
                            End If
                        End If


                    Case 5
                        If .VarType = 0 Then        'greater than or equal
                            If answerValue >= .CompareValue Then
                                cc = 1
                            Else
                                cc = 0
                            End If
                        Else          'var type=1  compare strings
                            If answerText >= .CompareText Then
                                cc = 1
                            Else
                                cc = 0
                            End If
                        End If


                    Case Else
                        If .VarType = 0 Then        'not equal to
                            If answerValue <> .CompareValue Then
                                cc = 1
                            Else
                                cc = 0
                            End If
                        Else          'var type=1  compare strings
                            If answerText <> .CompareText Then
                                cc = 1
                            Else
                                cc = 0
                            End If
                        End If

                End Select

                'Determine logicality
                Select Case .AndOr
                    ' cc is the 1 or 0 set by the operator block above, so the first condition
                    ' (AndOr 0) discards the starting value of 1.
                    Case 0      'begin condition
                        logic_check = cc
                    Case 1      'or condition (or together, then And later)
                        ' An or-sum can go above 1, for example 1+1 gives 2. NavigatePanel only
                        ' tests gts for zero, so any positive value means true.
                        logic_check = logic_check + cc
                    Case Else
                        logic_check = logic_check * cc
                End Select

            End With

        Next
    End Sub

    ''' <summary>
    ''' Builds acp.Entries from ReportSettings.Entries(prcn.ProcIdNum).RuleText, with one entry for
    ''' each delimited piece whose first letter matches a keyword. Pieces that match no keyword add
    ''' nothing. Entries are 1-based: slot 0 stays unused and EntryCount is the last filled index.
    ''' Any exception while parsing clears the list to EntryCount 0 and one empty slot. Causes
    ''' include a non-numeric CInt, more than 2000 entries, or more than 10 conditions in one rule.
    ''' </summary>
    Public Sub ParseRules(ByRef prcn As BRAVATRO.PanelFrm, ByRef acp As PlotData.GuideState)

        'parse the rule instructions brought in for this panel

        Dim words() As String
        Dim wrd As String
        Dim condcnt As Integer
        Dim vpos, wrdpos, sts As Integer
        Dim istr, prt1 As String
        Dim andor, ct, wrdcnt As Integer
        Dim prt2, ltr As String
        Dim wrkint2 As Integer
        Dim c_buf() As String
        Dim cnt As Integer

        ' c_buf receives the pieces, and they are read from index 1 to ct.
        ct = LineParser.GetColumnCount(ReportSettings.Entries(prcn.ProcIdNum).RuleText, StringTable2.GetText(37146), c_buf)
        ' Makes room for indices 0 to 2000. The array is cut back to EntryCount after the loop.
        ReDim acp.Entries(2000)
        acp.Initialized = 1
        acp.EntryCount = 0
        Try
            If ct > 0 Then
                For cnt = 1 To ct
                    istr = UCase(c_buf(cnt))
                    ' Text from the first occurrence of this marker onward is dropped. If the
                    ' marker is at position 1, the whole piece is emptied, ltr is empty, and no
                    ' Case below matches.
                    vpos = InStr(istr, StringTable2.GetText(175867))
                    Select Case vpos
                        Case 1
                            istr = ""
                            ltr = ""
                        Case 0
                            ' With no marker, istr keeps its surrounding spaces; only ltr is taken
                            ' from the trimmed text.
                            ltr = UCase(Left(Trim(istr), 1))
                        Case Else
                            istr = UCase(Left(istr, vpos - 1))
                            istr = Trim(istr)
                            ltr = Left(istr, 1)
                    End Select
                    Select Case ltr
                        Case StringTable2.GetText(413408)
                            ' For ItemType 1, the keyword letter is removed and the rest must be
                            ' an integer: the variable number that NavigatePanel focuses.
                            acp.EntryCount = acp.EntryCount + 1
                            Call FormatHelpers.RemoveText(istr, StringTable2.GetText(413408))
                            acp.Entries(acp.EntryCount).ItemType = 1
                            acp.Entries(acp.EntryCount).VarNumber = CInt(istr)

                        ' ItemType 2 marks a label. Its number is what the jumps of ItemType 3 and
                        ' 13 search for.
                        Case StringTable2.GetText(413396)
                            acp.EntryCount = acp.EntryCount + 1
                            Call FormatHelpers.RemoveText(istr, StringTable2.GetText(413396))
                            acp.Entries(acp.EntryCount).ItemType = 2
                            acp.Entries(acp.EntryCount).VarNumber = CInt(istr)

                        Case StringTable2.GetText(171794)
                            acp.EntryCount = acp.EntryCount + 1
                            ' For a jump, several keyword texts are removed so that only the
                            ' target label number is left for CInt.
                            Call FormatHelpers.RemoveText(istr, StringTable2.GetText(171794))
                            Call FormatHelpers.RemoveText(istr, StringTable2.GetText(171788))
                            Call FormatHelpers.RemoveText(istr, StringTable2.GetText(498253))
                            Call FormatHelpers.RemoveText(istr, StringTable2.GetText(413396))
                            wrkint2 = CInt(istr)
                            acp.Entries(acp.EntryCount).ItemType = 3
                            acp.Entries(acp.EntryCount).VarNumber = CInt(istr)

                        Case StringTable2.GetText(413399)
                            acp.EntryCount = acp.EntryCount + 1
                            ' ItemType 4 carries no number. NavigatePanel stops on it and sets
                            ' EndFlag.
                            acp.Entries(acp.EntryCount).ItemType = 4

                        Case StringTable2.GetText(268750)
                            acp.EntryCount = acp.EntryCount + 1
                            ' Condition slots run from 0 to 10 and condcnt starts at 1, so one
                            ' rule holds at most 10 conditions.
                            ReDim acp.Entries(acp.EntryCount).Conditions(10)
                            istr = UCase(Trim(istr))
                            ' The action word sets ItemType: 11 shows a variable, 13 jumps to a
                            ' label, 14 ends. Every other word is a connector or a condition.
                            wrdcnt = LineParser.SplitWords(istr, words)
                            ' wrdpos is incremented before each read, so words(1) is never read
                            ' here. The loop ends once the word at wrdcnt has been handled.
                            wrdpos = 1
                            ' andor applies to the next condition parsed: 0 for the first, then 1
                            ' or 2 after a connector word.
                            andor = 0
                            condcnt = 1
                            Do
                                wrdpos = wrdpos + 1
                                wrd = words(wrdpos)
                                wrd = Trim(wrd)
                                If wrd = StringTable2.GetText(498256) Then
                                    ' The action keyword also consumes the word after it. That
                                    ' word's prefix letter, the same letters used for ItemType 1
                                    ' and 2 pieces, chooses between show and jump.
                                    wrdpos = wrdpos + 1
                                    wrd = words(wrdpos)
                                    wrd = Trim(wrd)
                                    If Left(wrd, 1) = StringTable2.GetText(413408) Then
                                        acp.Entries(acp.EntryCount).ItemType = 11
                                        Call FormatHelpers.RemoveText(wrd, StringTable2.GetText(413408))
                                        acp.Entries(acp.EntryCount).ItemType = 11
                                        acp.Entries(acp.EntryCount).VarNumber = CInt(wrd)
                                    ElseIf Left(wrd, 1) = StringTable2.GetText(413396) Then
                                        acp.Entries(acp.EntryCount).ItemType = 13
                                        Call FormatHelpers.RemoveText(wrd, StringTable2.GetText(413396))
                                        wrkint2 = CInt(wrd)
                                        acp.Entries(acp.EntryCount).ItemType = 13
                                        acp.Entries(acp.EntryCount).VarNumber = CInt(wrd)
                                    Else
                                        acp.Entries(acp.EntryCount).ItemType = 14
                                    End If
                                ElseIf wrd = StringTable2.GetText(181591) Then
                                    ' A connector moves to a new condition slot. The next
                                    ' condition written takes this andor, which EvaluateCondition
                                    ' adds (1) or multiplies (2).
                                    andor = 1
                                    condcnt = condcnt + 1
                                ElseIf wrd = StringTable2.GetText(181493) Then
                                    andor = 2
                                    condcnt = condcnt + 1
                                Else
                                    ' Any other word is a condition made of a variable number, an
                                    ' operator text and a comparison value. ConditionCount is
                                    ' rewritten each time, so it ends at the highest slot filled.
                                    Call FormatHelpers.RemoveText(wrd, StringTable2.GetText(413408))
                                    acp.Entries(acp.EntryCount).ConditionCount = condcnt
                                    ' Operator texts are tried in this fixed order, and the first
                                    ' one InStr finds is used to split the word. A word containing
                                    ' none of them is split on another text and stored as Operator
                                    ' 1. Because InStr matches substrings, a text that contains
                                    ' another must be tested before it.
                                    If InStr(wrd, StringTable2.GetText(185442)) > 0 Then
                                        Call FormatHelpers.SplitAtFirstMatch(wrd, StringTable2.GetText(185442), prt1, prt2)
                                        With acp.Entries(acp.EntryCount).Conditions(condcnt)
                                            .Operator = 6
                                            .AndOr = andor
                                            ' prt1 must convert to an integer variable index, or
                                            ' CInt throws and the whole parse is discarded.
                                            .VarIndex = CInt(prt1)
                                            ' A right side that IsNumeric accepts becomes a number
                                            ' (VarType 0). Anything else is kept as uppercase text
                                            ' (VarType 1).
                                            If Not IsNumeric(prt2) Then
                                                .VarType = 1
                                                .CompareText = prt2
                                            Else
                                                .VarType = 0
                                                ' sts is not checked, so CompareValue keeps whatever
                                                ' ReadNumberAndStatus leaves in it.
                                                Call MathHelper.ReadNumberAndStatus(prt2, .CompareValue, sts)
                                            End If
                                        End With
                                    ElseIf InStr(wrd, StringTable2.GetText(185432)) > 0 Then
                                        Call FormatHelpers.SplitAtFirstMatch(wrd, StringTable2.GetText(185432), prt1, prt2)
                                        With acp.Entries(acp.EntryCount).Conditions(condcnt)
                                            .Operator = 4
                                            .AndOr = andor
                                            .VarIndex = CInt(prt1)
                                            If Not IsNumeric(prt2) Then
                                                .VarType = 1
                                                .CompareText = prt2
                                            Else
                                                .VarType = 0
                                                Call MathHelper.ReadNumberAndStatus(prt2, .CompareValue, sts)
                                            End If
                                        End With
                                    ElseIf InStr(wrd, StringTable2.GetText(185437)) > 0 Then
                                        Call FormatHelpers.SplitAtFirstMatch(wrd, StringTable2.GetText(185437), prt1, prt2)
                                        With acp.Entries(acp.EntryCount).Conditions(condcnt)
                                            .Operator = 5
                                            .AndOr = andor
                                            .VarIndex = CInt(prt1)
                                            If Not IsNumeric(prt2) Then
                                                .VarType = 1
                                                .CompareText = prt2
                                            Else
                                                .VarType = 0
                                                Call MathHelper.ReadNumberAndStatus(prt2, .CompareValue, sts)
                                            End If
                                        End With
                                    ElseIf InStr(wrd, StringTable2.GetText(180016)) > 0 Then
                                        Call FormatHelpers.SplitAtFirstMatch(wrd, StringTable2.GetText(180016), prt1, prt2)
                                        With acp.Entries(acp.EntryCount).Conditions(condcnt)
                                            .Operator = 2
                                            .AndOr = andor
                                            .VarIndex = CInt(prt1)
                                            If Not IsNumeric(prt2) Then
                                                .VarType = 1
                                                .CompareText = prt2
                                            Else
                                                .VarType = 0
                                                Call MathHelper.ReadNumberAndStatus(prt2, .CompareValue, sts)
                                            End If
                                        End With
                                    ElseIf InStr(wrd, StringTable2.GetText(180519)) > 0 Then
                                        Call FormatHelpers.SplitAtFirstMatch(wrd, StringTable2.GetText(180519), prt1, prt2)
                                        With acp.Entries(acp.EntryCount).Conditions(condcnt)
                                            .Operator = 3
                                            .AndOr = andor
                                            .VarIndex = CInt(prt1)
                                            If Not IsNumeric(prt2) Then
                                                .VarType = 1
                                                .CompareText = prt2
                                            Else
                                                .VarType = 0
                                                Call MathHelper.ReadNumberAndStatus(prt2, .CompareValue, sts)
                                            End If
                                        End With
                                    Else
                                        Call FormatHelpers.SplitAtFirstMatch(wrd, StringTable2.GetText(180058), prt1, prt2)
                                        With acp.Entries(acp.EntryCount).Conditions(condcnt)
                                            .Operator = 1
                                            .AndOr = andor
                                            .VarIndex = CInt(prt1)
                                            If Not IsNumeric(prt2) Then
                                                .VarType = 1
                                                .CompareText = prt2
                                            Else
                                                .VarType = 0
                                                Call MathHelper.ReadNumberAndStatus(prt2, .CompareValue, sts)
                                            End If
                                        End With
                                    End If
                                End If
                            Loop Until wrdpos = wrdcnt

                    End Select
                Next
                ' HasRules is set only after every piece has been parsed. An exception leaves it
                ' at its earlier value while the entries are cleared.
                acp.HasRules = 1
            End If

            ' Cuts Entries down to indices 0 through EntryCount. With no pieces, only slot 0
            ' remains.
            ReDim Preserve acp.Entries(acp.EntryCount)
        Catch ex As Exception
            acp.EntryCount = 0
            ReDim acp.Entries(0)
        End Try
    End Sub

    ''' <summary>
    ''' Moves acp.QuesCounter to the next entry that stops navigation. stp 1 steps forward and
    ''' stores in the shown entry's LastIndex the entry shown before it. stp 2 steps back by
    ''' restarting the search just before that stored entry. The loop continues while q_found is 1,
    ''' which here means "skip and look further". It stops on a shown variable, an end entry, a jump
    ''' with no matching label, or any ItemType not listed.
    ''' </summary>
    Public Sub NavigatePanel(ByRef stp As Integer, ByRef acp As PlotData.GuideState, ByRef Crdat() As PlotData.VariableInfo, ByRef prcn As BRAVATRO.PanelFrm)
        acp.EndFlag = 0
        If stp = 2 Then
            ' Example: entry 1 shows var 5, entry 2 is a label, entry 3 shows var 7. Going forward
            ' from 1 passes the label, shows 3 and stores Entries(3).LastIndex = 1. Going back
            ' from 3 sets QuesCounter to 0, the increment below lands on 1, and var 5 is shown
            ' again; Entries(1).LastIndex is not rewritten.
            acp.QuesCounter = acp.Entries(acp.QuesCounter).LastIndex - 1
        End If
        Dim gts As Integer
        ' cts_color is never assigned, so it holds Color.Empty. As a default, it makes
        ' ColorSelected apply Empty when the given color is empty.
        Dim cts_color As Color
        Dim qn, q_found As Integer

        Do
            q_found = 0
            acp.QuesCounter = acp.QuesCounter + 1
            Select Case acp.Entries(acp.QuesCounter).ItemType
                Case 1
                    ' A variable whose IsAsked is not 1 is skipped.
                    If Crdat(acp.Entries(acp.QuesCounter).VarNumber).IsAsked = 1 Then
                        ' The previously shown control goes back to NormalColor text on a
                        ' TextColor background. The new control gets HighlightColor for both, with
                        ' NormalColor and TextColor as fallbacks when HighlightColor is empty.
                        Call ColorSelected(acp.Entries(acp.LastIndex).VarNumber, acp.NormalColor, cts_color, acp.TextColor, cts_color, Crdat, prcn)
                        If stp = 1 Then
                            ' Only a forward step writes the back-link, so a back step keeps the
                            ' link the entry got when it was first reached.
                            acp.Entries(acp.QuesCounter).LastIndex = acp.LastIndex
                        End If
                        Call FocusControl(acp.Entries(acp.QuesCounter).VarNumber, Crdat, prcn)
                        ' This has to follow the back-link write above, so that the link points to
                        ' the entry shown before this one.
                        acp.LastIndex = acp.QuesCounter      'resets last question displayed
                        Call ColorSelected(acp.Entries(acp.QuesCounter).VarNumber, acp.HighlightColor, acp.NormalColor, acp.HighlightColor, acp.TextColor, Crdat, prcn)
                    Else
                        q_found = 1
                    End If
                Case 2
                    ' Labels are passed over.
                    q_found = 1
                Case 3
                    ' Searches every entry for a label with the same number. On a match, the next
                    ' iteration continues just after the label. With no match, q_found stays 0 and
                    ' navigation stops on the jump entry itself.
                    For qn = 1 To acp.EntryCount
                        If acp.Entries(qn).ItemType = 2 Then
                            If acp.Entries(qn).VarNumber = acp.Entries(acp.QuesCounter).VarNumber Then
                                acp.QuesCounter = qn
                                q_found = 1
                                Exit For
                            End If
                        End If
                    Next
                Case 4
                    ' The end entry records the back-link on either kind of step, so a back step
                    ' from the end returns to the last entry shown.
                    acp.Entries(acp.QuesCounter).LastIndex = acp.LastIndex
                    acp.EndFlag = 1 ' end survey
                Case 11
                    ' The variable is shown only when the conditions hold (gts nonzero), and, as
                    ' with ItemType 1, only if IsAsked is 1.
                    Call EvaluateCondition(gts, Crdat, acp)
                    If gts = 0 Then       'logic condition was false
                        q_found = 1     ' continue to find the next question
                    ElseIf Crdat(acp.Entries(acp.QuesCounter).VarNumber).IsAsked = 1 Then
                        Call ColorSelected(acp.Entries(acp.LastIndex).VarNumber, acp.NormalColor, cts_color, acp.TextColor, cts_color, Crdat, prcn)
                        If stp = 1 Then
                            acp.Entries(acp.QuesCounter).LastIndex = acp.LastIndex
                        End If
                        Call FocusControl(acp.Entries(acp.QuesCounter).VarNumber, Crdat, prcn)
                        acp.LastIndex = acp.QuesCounter      'resets last question displayed
                        Call ColorSelected(acp.Entries(acp.QuesCounter).VarNumber, acp.HighlightColor, acp.NormalColor, acp.HighlightColor, acp.TextColor, Crdat, prcn)
                    Else
                        q_found = 1
                    End If
                Case 13
                    Call EvaluateCondition(gts, Crdat, acp)
                    If gts = 0 Then       'logic condition was false
                        q_found = 1     ' continue to find the next question
                    Else              'logic condition was true
                        ' Same label search as ItemType 3. With no matching label, navigation
                        ' stops on this entry.
                        For qn = 1 To acp.EntryCount
                            If acp.Entries(qn).ItemType = 2 Then
                                If acp.Entries(qn).VarNumber = acp.Entries(acp.QuesCounter).VarNumber Then
                                    acp.QuesCounter = qn
                                    q_found = 1
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                Case 14
                    Call EvaluateCondition(gts, Crdat, acp)
                    If gts = 0 Then       'logic condition was false
                        q_found = 1     ' continue to find the next question
                    Else              'logic condition was true
                        ' Navigation stops here with EndFlag set, and no back-link is stored for
                        ' this entry.
                        acp.EndFlag = 1 ' end survey
                    End If
            End Select
        Loop Until q_found = 0
    End Sub

    ''' <summary>
    ''' Brings the tab holding variables(variableIndex) to the front, then focuses its control.
    ''' TabNumber is zero-based and the tab buttons are one-based. For example, TabNumber 2 uses
    ''' TabButton1(3) and counts as already shown when ActiveTabIndex is 3.
    ''' </summary>
    Public Sub FocusControl(ByRef variableIndex As Integer, ByRef variables() As PlotData.VariableInfo, ByRef panel As BRAVATRO.PanelFrm)

        With panel

            If variables(variableIndex).TabNumber <> .ActiveTabIndex - 1 Then
                ' The tab is switched through the panel's own mouse-down handler, using a
                ' synthetic single left click at 0,0, so whatever that handler does on a real
                ' click happens here too.
                Call .TabButton_MouseDown(.TabButton1(variables(variableIndex).TabNumber + 1), New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))
            End If

            ' Types 6, 27, 17 and 22, and any type not listed, focus nothing. ColorSelected uses
            ' the same type-to-control mapping, so a new type must be added to both.
            Select Case variables(variableIndex).ItemType
                Case 0, 30, 99
                    .Textbox1(variableIndex).Focus()
                Case 102
                    .CheckedListbox1(variableIndex).Focus()
                Case 1, 42, 100
                    .Combobox1(variableIndex).Focus()
                Case 2, 29
                    .Checkbox1(variableIndex).Focus()
                Case 25
                    .RadioButton1(variableIndex).Focus()
                Case 3, 32, 33
                    .Textbox1(variableIndex).Focus()
                Case 101
                    .Spreadsheet(variableIndex).Focus()

                Case 4, 43, 44, 45
                    .Combobox1(variableIndex).Focus()
                Case 5, 13, 31
                    .Textbox1(variableIndex).Focus()
                Case 6, 27
                Case 7
                    .Textbox1(variableIndex).Focus()
                Case 8, 9, 10, 11, 12
                    .Textbox1(variableIndex).Focus()
                Case 14, 21
                    .Checkbox1(variableIndex).Focus()
                Case 15
                    .Picturebox1(variableIndex).Focus()
                Case 16
                    .Picturebox1(variableIndex).Focus()
                Case 17
                Case 18
                    .Picturebox1(variableIndex).Focus()
                Case 19
                    .Picturebox1(variableIndex).Focus()
                Case 20
                    .Picturebox1(variableIndex).Focus()
                Case 22
                Case 23
                    .Picturebox1(variableIndex).Focus()
            End Select

        End With

    End Sub

    ''' <summary>
    ''' Colors the control of variable index: foreColor and backColor, or the given defaults where
    ''' a color is empty. The control is found by ItemType as FocusControl finds it; types
    ''' without a control are left alone.
    ''' </summary>
    Public Sub ColorSelected(ByVal index As Integer, ByVal foreColor As System.Drawing.Color, ByVal defaultFore As System.Drawing.Color, ByVal backColor As System.Drawing.Color, ByVal defaultBack As System.Drawing.Color, ByRef records() As PlotData.VariableInfo, ByRef panel As BRAVATRO.PanelFrm)
        ' Stays Nothing for types that have no control, which ends the method below.
        Dim target As System.Windows.Forms.Control = Nothing
        With panel
            Select Case records(index).ItemType
                Case 0, 30, 99, 3, 32, 33, 5, 13, 31, 7, 8, 9, 10, 11, 12
                    ' Control arrays are indexed by the same variable index as records.
                    target = .Textbox1(index)
                Case 102
                    target = .CheckedListbox1(index)
                Case 1, 42, 100, 4, 43, 44, 45
                    target = .Combobox1(index)
                Case 2, 29, 14, 21
                    target = .Checkbox1(index)
                Case 25
                    target = .RadioButton1(index)
                Case 101
                    target = .Spreadsheet(index)
                Case 15, 16, 18, 19, 20, 23
                    target = .Picturebox1(index)
            End Select
        End With
        If target Is Nothing Then Exit Sub
        ' IsEmpty is true only for Color.Empty, not for named colors such as Transparent, so only
        ' an empty argument selects the default.
        target.ForeColor = If(foreColor.IsEmpty, defaultFore, foreColor)
        target.BackColor = If(backColor.IsEmpty, defaultBack, backColor)
    End Sub

End Module
End Namespace

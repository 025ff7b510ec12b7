' Defines shared helpers for the chart data grid built on the FarPoint Spread control: keyboard
' bindings, selection ranges, conditional number formats and a few cell and character tests.
' Selections read from a sheet pass through NormalizeCellRange, and ExcludeLockedColumns can then
' split them around locked columns of the active chart form's data sheet. ParseConditionRules
' turns a format text into a 1-based FormatRuleSet. ResolveConditionalFormat later runs each rule
' through MatchesCondition to pick a colour and format string for a value. ParseColor backs both
' the parsing and the default colour.
Namespace Charting
    Partial Friend Module SpreadHelpers

        ''' <summary>
        ''' Rebinds keys on the given control's input maps and adds four custom selection actions to
        ''' its action map. Both maps are ByRef, so the caller ends up holding the last maps fetched
        ''' here. Each Put replaces any earlier binding for the same keystroke in that map, so
        ''' calling this twice gives the same result.
        ''' </summary>
        Friend Sub ConfigureKeyMappings(ByRef spreadControl As FarPoint.Win.Spread.FpSpread, ByRef keyMap As FarPoint.Win.Spread.InputMap, ByRef actions As FarPoint.Win.Spread.ActionMap)

            'remove = (use to evaluate a formula), it starts the edit mode
            keyMap = spreadControl.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            keyMap.Put(New FarPoint.Win.Spread.Keystroke("="c), FarPoint.Win.Spread.SpreadActions.None)

            'map [Backspace] to clear the cell value
            keyMap = spreadControl.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Back, Keys.None), FarPoint.Win.Spread.SpreadActions.ClearCell)

            'map [ENTER] (go down one cell, also commits the current cell edit)
            keyMap = spreadControl.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            ' Enter is bound in both the WhenFocused and the WhenAncestorOfFocused maps, so the
            ' move to the next row also happens while a child editor control holds focus during a
            ' cell edit.
            keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Enter, Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToNextRow)

            'map [ENTER] (go down one cell, also commits the current cell edit)
            keyMap = spreadControl.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
            keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Enter, Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToNextRow)

            'map [SHIFT]+[ENTER]
            keyMap = spreadControl.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Enter, Keys.Shift), FarPoint.Win.Spread.SpreadActions.MoveToPreviousRow)

            'map [SHIFT]+[ENTER]
            keyMap = spreadControl.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
            keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Enter, Keys.Shift), FarPoint.Win.Spread.SpreadActions.MoveToPreviousRow)

            'map CTRL+SHIFT+END
            keyMap = spreadControl.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            ' Keys.Control + Keys.Shift adds two distinct modifier flags, so it gives the same
            ' value as combining them with Or.
            keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.End, Keys.Control + Keys.Shift),
                  FarPoint.Win.Spread.SpreadActions.ExtendToLastCellWithData)

            'map CTRL+End
            keyMap = spreadControl.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.End, Keys.Control),
                  FarPoint.Win.Spread.SpreadActions.MoveToLastCellWithData)

            'map SHIFT+END
            keyMap = spreadControl.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.End, Keys.Shift),
                  FarPoint.Win.Spread.SpreadActions.ExtendToLastColumnWithData)

            'map END
            keyMap = spreadControl.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.End, Keys.None),
                  FarPoint.Win.Spread.SpreadActions.MoveToLastColumnWithData)

            'define CTRL+SHIFT+Down & CTRL+SHIFT+Down actions
            actions.Put(StringTable2.GetText(513531), New BRAVATRO.MyExtendSelectionDown)  'Down Arrow
            keyMap = spreadControl.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Down,
                                                    Keys.Control + Keys.Shift), StringTable2.GetText(513531)) 'CTRL+SHIFT+Down

            'define CTRL+SHIFT+UP & CTRL+SHIFT+Up actions
            actions = spreadControl.GetActionMap()
            actions.Put(StringTable2.GetText(513562), New BRAVATRO.MyExtendSelectionUp)  'Up Arrow
            keyMap = spreadControl.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Up,
                                                    Keys.Control + Keys.Shift), StringTable2.GetText(513562)) 'CTRL+SHIFT+Up

            'define CTRL+SHIFT+Left & CTRL+SHIFT+Left actions
            actions = spreadControl.GetActionMap()
            actions.Put(StringTable2.GetText(513589),
                  New BRAVATRO.MyExtendSelectionLeft)  'Left Arrow
            keyMap = spreadControl.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Left, Keys.Control + Keys.Shift),
                  StringTable2.GetText(513589)) 'CTRL+SHIFT+Left

            'define CTRL+SHIFT+Right & CTRL+SHIFT+Right actions
            actions = spreadControl.GetActionMap()
            actions.Put(StringTable2.GetText(513620),
                  New BRAVATRO.MyExtendSelectionRight)  'Right Arrow
            keyMap = spreadControl.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Right, Keys.Control + Keys.Shift),
                  StringTable2.GetText(513620)) 'CTRL+SHIFT+Right

        End Sub

        ''' <summary>
        ''' Replaces a whole-row or whole-column selection (-1 in Column or Row) with explicit
        ''' bounds, using either the full sheet size or, when dataOnly is set, the non-empty counts.
        ''' For example, whole rows 3 to 4 (Row 3, RowCount 2, Column -1) on a 10-column sheet
        ''' become CellRange(3, 0, 2, 10).
        ''' </summary>
        Public Sub NormalizeCellRange(ByRef sheet As FarPoint.Win.Spread.SheetView, ByRef range As FarPoint.Win.Spread.Model.CellRange, Optional ByRef dataOnly As Boolean = False)
            If range.Column = -1 Then
                If dataOnly Then
                    range = New FarPoint.Win.Spread.Model.CellRange(range.Row, 0, range.RowCount, sheet.NonEmptyColumnCount) 'all columns with data
                Else
                    range = New FarPoint.Win.Spread.Model.CellRange(range.Row, 0, range.RowCount, sheet.ColumnCount) 'all columns
                End If
            End If
            ' Runs after the column step, so for a whole-sheet selection (both -1) the column step
            ' first sets Column to 0 and this step then fills in the rows, giving (0, 0, RowCount,
            ' ColumnCount).
            If range.Row = -1 Then
                If dataOnly Then
                    range = New FarPoint.Win.Spread.Model.CellRange(0, range.Column, sheet.NonEmptyRowCount, range.ColumnCount) 'all rows with data
                Else
                    range = New FarPoint.Win.Spread.Model.CellRange(0, range.Column, sheet.RowCount, range.ColumnCount) 'all rows
                End If
            End If
            If range Is Nothing Then
                range = New FarPoint.Win.Spread.Model.CellRange(sheet.ActiveRowIndex, sheet.ActiveColumnIndex, 1, 1)
            End If
        End Sub

        ''' <summary>
        ''' Selection number index of the sheet, with a whole-row or whole-column selection (-1 in
        ''' Row or Column) turned into explicit bounds by NormalizeCellRange.
        ''' </summary>
        Public Function TransformWholeRowColumnRange(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal index As Integer) As FarPoint.Win.Spread.Model.CellRange
            Dim range As FarPoint.Win.Spread.Model.CellRange = sheet.GetSelection(index)
            ' dataOnly is left at False, so -1 bounds expand to the full sheet size rather than to
            ' the non-empty counts.
            NormalizeCellRange(sheet, range)
            Return range
        End Function

        ''' <summary>
        ''' Splits each of ranges(0..lastIndex) into runs of unlocked columns and replaces the array
        ''' with those runs, updating lastIndex. For example, columns 2 to 6 with column 4 locked
        ''' give two ranges: columns 2 to 3 (width 2) and columns 5 to 6 (width 2), each keeping the
        ''' original Row and RowCount. A range whose columns are all locked produces nothing.
        ''' Nothing changes unless excludeLocked is True and the active form reports at least one
        ''' locked column.
        ''' </summary>
        Public Sub ExcludeLockedColumns(ByRef lastIndex As Integer, ByRef ranges() As FarPoint.Win.Spread.Model.CellRange, ByVal excludeLocked As Boolean)
            Dim unlockedCount, startColumn As Integer, hasUnlocked, hasLocked As Boolean, endColumn As Integer
            Dim result() As FarPoint.Win.Spread.Model.CellRange
            Dim width, resultCount As Integer
            If excludeLocked = True Then
                ' Locked state is read from the DataSheet of the form returned by ActiveForm, so a
                ' chart form must be active when this runs.
                If AppContext.ChartFormFactory.ActiveForm().TransformTable.LockedColumnCount > 0 Then
                    For rangeIndex As Integer = 0 To lastIndex
                        ' A ColumnCount of -1 marks a whole-row range. Its columns are taken as 0
                        ' up to ReportSettings.SortColumnIndex - 1.
                        If ranges(rangeIndex).ColumnCount = -1 Then
                            startColumn = 0
                            endColumn = ReportSettings.SortColumnIndex - 1
                        Else
                            startColumn = ranges(rangeIndex).Column
                            endColumn = startColumn + ranges(rangeIndex).ColumnCount - 1
                        End If
                        width = endColumn - startColumn + 1
                        unlockedCount = 0
                        hasLocked = False
                        hasUnlocked = False
                        For column As Integer = startColumn To endColumn
                            ' width counts the unlocked columns seen since startColumn. A locked
                            ' column either skips ahead, when it is at startColumn, or closes the
                            ' current run.
                            If (AppContext.ChartFormFactory.ActiveForm().DataSheet.Columns(column).Locked) Then
                                hasLocked = True
                                ' A locked column at the start of the current run only moves
                                ' startColumn past it. Because startColumn moves, a following
                                ' locked column also meets this test, so consecutive locked
                                ' columns never emit zero-width ranges.
                                If column = startColumn Then
                                    unlockedCount = 0 'Can be locked
                                    width = 0
                                    startColumn = column + 1
                                Else
                                    ' Closes the unlocked run that ended just before this locked
                                    ' column. The result array grows by one slot with its contents
                                    ' kept.
                                    width = unlockedCount
                                    ReDim Preserve result(resultCount)
                                    result(resultCount) = New FarPoint.Win.Spread.Model.CellRange(ranges(rangeIndex).Row, startColumn, ranges(rangeIndex).RowCount, width)
                                    resultCount += 1
                                    unlockedCount = 0
                                    width = 0
                                    startColumn = column + 1
                                End If
                            Else
                                hasUnlocked = True
                                unlockedCount += 1
                                width += 1
                            End If
                        Next
                        ' Flushes the unlocked run that reaches the end of the range. When the
                        ' range had no locked column at all, the original ColumnCount is kept, so
                        ' a whole-row range keeps its -1 instead of a computed width.
                        If width Then
                            If hasUnlocked Then
                                If hasLocked = 0 Then
                                    width = ranges(rangeIndex).ColumnCount
                                End If
                                ReDim Preserve result(resultCount)
                                result(resultCount) = New FarPoint.Win.Spread.Model.CellRange(ranges(rangeIndex).Row, startColumn, ranges(rangeIndex).RowCount, width)
                                resultCount += 1
                            End If
                        End If
                    Next
                    ' If every range was fully locked, result was never allocated, so ranges
                    ' becomes Nothing and lastIndex becomes -1. Callers looping 0 To lastIndex
                    ' then do nothing.
                    ranges = result
                    lastIndex = resultCount - 1
                End If
            End If
        End Sub

        ''' <summary>
        ''' Tests value against a two-sided rule: the lower operator compares with LowerLimit, and
        ''' the upper operator compares with UpperLimit. An operator outside the cases below, such
        ''' as None, leaves its side False, so the rule cannot match. For example,
        ''' GreaterThanOrEqualTo 10 with LessThan 20 accepts 15 and rejects 20. NotEqualTo on both
        ''' sides with the same limit means "not equal to that limit".
        ''' </summary>
        Public Function MatchesCondition(ByVal value As Object, ByVal rule As ValueModule.ConditionRule) As Boolean
            Dim lowerMatched As Boolean = False
            Dim upperMatched As Boolean = False

            Select Case rule.LowerOperator
                Case FarPoint.Win.Spread.ComparisonOperator.GreaterThanOrEqualTo
                    If value >= rule.LowerLimit Then
                        lowerMatched = True
                    End If
                Case FarPoint.Win.Spread.ComparisonOperator.NotEqualTo
                    If value <> rule.LowerLimit Then
                        lowerMatched = True
                    End If
                Case FarPoint.Win.Spread.ComparisonOperator.EqualTo
                    If value = rule.LowerLimit Then
                        lowerMatched = True
                    End If
                Case FarPoint.Win.Spread.ComparisonOperator.GreaterThan
                    If value > rule.LowerLimit Then
                        lowerMatched = True
                    End If
            End Select

            Select Case rule.UpperOperator
                Case FarPoint.Win.Spread.ComparisonOperator.LessThanOrEqualTo
                    If value <= rule.UpperLimit Then
                        upperMatched = True
                    End If
                Case FarPoint.Win.Spread.ComparisonOperator.NotEqualTo
                    If value <> rule.UpperLimit Then
                        upperMatched = True
                    End If
                Case FarPoint.Win.Spread.ComparisonOperator.EqualTo
                    If value = rule.UpperLimit Then
                        upperMatched = True
                    End If
                Case FarPoint.Win.Spread.ComparisonOperator.LessThan
                    If value < rule.UpperLimit Then
                        upperMatched = True
                    End If

            End Select

            ' The equals sign binds tighter than And, so this reads lowerMatched And (upperMatched
            ' = True): both sides must match.
            If lowerMatched And upperMatched = True Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Same two-sided test as the ConditionRule overload, applied to a ConditionRuleWithLimits.
        ''' </summary>
        Public Function MatchesCondition(ByVal value As Object, ByVal rule As ValueModule.ConditionRuleWithLimits) As Boolean
            Dim lowerMatched As Boolean = False
            Dim upperMatched As Boolean = False

            Select Case rule.LowerOperator
                Case FarPoint.Win.Spread.ComparisonOperator.GreaterThanOrEqualTo
                    If value >= rule.LowerLimit Then
                        lowerMatched = True
                    End If
                Case FarPoint.Win.Spread.ComparisonOperator.NotEqualTo
                    If value <> rule.LowerLimit Then
                        lowerMatched = True
                    End If
                Case FarPoint.Win.Spread.ComparisonOperator.EqualTo
                    If value = rule.LowerLimit Then
                        lowerMatched = True
                    End If
                Case FarPoint.Win.Spread.ComparisonOperator.GreaterThan
                    If value > rule.LowerLimit Then
                        lowerMatched = True
                    End If
            End Select

            Select Case rule.UpperOperator
                Case FarPoint.Win.Spread.ComparisonOperator.LessThanOrEqualTo
                    If value <= rule.UpperLimit Then
                        upperMatched = True
                    End If
                Case FarPoint.Win.Spread.ComparisonOperator.NotEqualTo
                    If value <> rule.UpperLimit Then
                        upperMatched = True
                    End If
                Case FarPoint.Win.Spread.ComparisonOperator.EqualTo
                    If value = rule.UpperLimit Then
                        upperMatched = True
                    End If
                Case FarPoint.Win.Spread.ComparisonOperator.LessThan
                    If value < rule.UpperLimit Then
                        upperMatched = True
                    End If

            End Select

            If lowerMatched And upperMatched = True Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Finds the format for a value by testing every rule in order. formatText starts as a
        ''' fixed string-table default, and cellColor starts as the caller's colour. Each matching
        ''' rule overwrites both, so the last matching rule wins. For example, if rules 1 and 3 both
        ''' match, rule 3's colour and FormatString are returned.
        ''' </summary>
        Public Sub ResolveConditionalFormat(ByVal value As Object,
                                            ByRef cellColor As Color,
                                            ByRef formatText As String,
                                            ByVal ruleSet As ValueModule.FormatRuleSet)
            Dim ruleIndex As Integer
            formatText = StringTable2.GetText(24269)
            Dim originalColor As Color = cellColor
            ' Rules is read from index 1 to RuleCount, matching the 1-based layout that
            ' ParseConditionRules builds (slot 0 is unused).
            For ruleIndex = 1 To ruleSet.RuleCount
                If MatchesCondition(value,
                                    ruleSet.Rules(ruleIndex)) = True Then
                    cellColor = ruleSet.Rules(ruleIndex).RuleColor
                    formatText = ruleSet.Rules(ruleIndex).FormatString
                End If
            Next
            ' A winning rule with an empty colour (Nothing, the default Color) would blank the
            ' cell colour, so the caller's original colour is put back in that case.
            If cellColor = Nothing Then cellColor = originalColor
        End Sub

        ''' <summary>
        ''' Same last-match-wins search as the FormatRuleSet overload, taking CellColor and Label
        ''' from the DateFormatStyle rules.
        ''' </summary>
        Public Sub ResolveConditionalFormat(ByVal value As Object,
                                            ByRef cellColor As Color,
                                            ByRef formatText As String,
                                            ByVal ruleSet As ValueModule.DateFormatStyle)
            Dim ruleIndex As Integer
            formatText = StringTable2.GetText(24269)
            Dim originalColor As Color = cellColor
            For ruleIndex = 1 To ruleSet.RuleCount
                If MatchesCondition(value,
                                    ruleSet.Rules(ruleIndex)) = True Then
                    cellColor = ruleSet.Rules(ruleIndex).CellColor
                    formatText = ruleSet.Rules(ruleIndex).Label
                End If
            Next
            If cellColor = Nothing Then cellColor = originalColor
        End Sub

        ''' <summary>
        ''' Turns text into a Color. Text containing the separator is read as red, green and blue
        ''' parts. Any other text is looked up as a known colour name. Anything that cannot be
        ''' converted, including an unknown name, returns defaultColor.
        ''' </summary>
        Public Function ParseColor(ByVal text As String,
                                   ByVal defaultColor As Color) As Color
            Try
                Dim result As Color = defaultColor

                ' InStr returns a position, and any non-zero position counts as True, so this
                ' branch is taken when the separator appears anywhere in the text.
                If InStr(text, StringTable2.GetText(37146)) Then
                    Dim parts() As String = New String(0) {}
                    LineParser.GetColumnCount(text, StringTable2.GetText(37146), parts)
                    ' Parts 1 to 3 are converted to Integer implicitly. Non-numeric text, fewer
                    ' than three parts, or a value outside 0 to 255 throws and is turned into
                    ' defaultColor by the Catch.
                    Dim red As Integer = parts(1)
                    Dim green As Integer = parts(2)
                    Dim blue As Integer = parts(3)
                    result = Color.FromArgb(red, green, blue)
                    Return (result)
                End If
                ' Color.FromName does not fail on an unknown name; it returns a colour whose
                ' IsKnownColor is False, which the next line checks.
                result = Color.FromName(text)
                If result.IsKnownColor = False Then result = defaultColor
                Return (result)
            Catch ex As Exception
                Return (defaultColor)
            End Try
        End Function

        ''' <summary>
        ''' Parses a format text into ruleSet. The text is split into up to four rule texts. From
        ''' each rule, bracketed segments are pulled out as limits, operators and colours, and the
        ''' rest becomes the rule's format string. Any exception, such as a non-numeric limit, is
        ''' swallowed and stops parsing, so ruleSet can be left partly filled.
        ''' </summary>
        Public Sub ParseConditionRules(ByVal rulesText As String, ByRef ruleSet As ValueModule.FormatRuleSet)

            Dim nestedText As String
            Dim collectedText As String

            Dim closePosition As Integer
            Dim ruleTexts() As String = New String(0) {}
            Dim parts() As String = New String(0) {}
            Dim openPosition As Integer
            Dim noColor As Color = Nothing
            Dim partCount As Integer
            Dim ruleText As String
            Dim foundColor As Color

            Try
                Dim isSpecial As Boolean = False
                rulesText = Trim(rulesText)
                ' Positions are combined with Or, so each test is true when either token occurs. A
                ' special text keeps its rule texts as written, without the positional prefixes
                ' added below.
                If InStr(rulesText, StringTable2.GetText(268981)) Or InStr(rulesText, StringTable2.GetText(177008)) Then
                    If InStr(rulesText, StringTable2.GetText(180519)) _
                        Or InStr(rulesText, StringTable2.GetText(180016)) _
                        Or InStr(rulesText, StringTable2.GetText(180058)) _
                        Or InStr(UCase(rulesText), StringTable2.GetText(513653)) Then
                        isSpecial = True
                    End If
                End If

                ' RuleCount is the number of parts returned by the split. Rules is sized 0 to
                ' RuleCount and used from index 1.
                ruleSet.RuleCount = LineParser.GetColumnCount(rulesText, StringTable2.GetText(76844), ruleTexts)
                ReDim ruleSet.Rules(ruleSet.RuleCount)
                ruleSet.DefaultColor = noColor

                ' With two or more plain rule texts, each text gets a string-table prefix that
                ' depends on its position and on the total count. Position 2 always gets the same
                ' prefix; positions 1, 3 and 4 depend on the count.
                If ruleSet.RuleCount > 1 And isSpecial = False Then

                    ' At most four rules are kept. Extra rule texts are dropped by shrinking the
                    ' array to index 4.
                    If ruleSet.RuleCount > 4 Then
                        ruleSet.RuleCount = 4
                        ReDim Preserve ruleTexts(4)
                    End If

                    Select Case ruleSet.RuleCount
                        Case 2
                            ruleTexts(1) = StringTable2.GetText(
                                513666) + ruleTexts(1)
                            ruleTexts(2) = StringTable2.GetText(
                                513677) + ruleTexts(2)
                        Case 3
                            ruleTexts(1) = StringTable2.GetText(
                                513686) + ruleTexts(1)
                            ruleTexts(2) = StringTable2.GetText(
                                513677) + ruleTexts(2)
                            ruleTexts(3) = StringTable2.GetText(
                                513695) + ruleTexts(3)
                        Case 4
                            ruleTexts(1) = StringTable2.GetText(
                                513686) + ruleTexts(1)
                            ruleTexts(2) = StringTable2.GetText(
                                513677) + ruleTexts(2)
                            ruleTexts(3) = StringTable2.GetText(
                                513695) + ruleTexts(3)
                            ruleTexts(4) = StringTable2.GetText(
                                513704) + ruleTexts(4)
                    End Select
                End If

                ' Each rule starts as MinValue to MaxValue with inclusive operators and no colour,
                ' so a rule without bracketed conditions matches every numeric value.
                For ruleIndex As Integer = 1 To ruleSet.RuleCount
                    ruleSet.Rules(ruleIndex).LowerLimit = Double.MinValue
                    ruleSet.Rules(ruleIndex).UpperLimit = Double.MaxValue
                    ruleSet.Rules(ruleIndex).LowerOperator = _
                        FarPoint.Win.Spread.ComparisonOperator.GreaterThanOrEqualTo
                    ruleSet.Rules(ruleIndex).UpperOperator = _
                        FarPoint.Win.Spread.ComparisonOperator.LessThanOrEqualTo
                    ruleSet.Rules(ruleIndex).RuleColor = noColor

                    ruleText = ruleTexts(ruleIndex)
                    openPosition = InStr(ruleText, StringTable2.GetText(268981))
                    collectedText = ""

                    If openPosition > 0 Then
                        ' Collects every bracketed segment of the rule text into collectedText,
                        ' each followed by a separator, and removes the segment from ruleText. The
                        ' loop ends when no opening token is left.
                        Do While openPosition <> 0

                            closePosition = InStr(ruleText, StringTable2.GetText(177008))
                            ' An opening token without a closing one makes the rule's interval
                            ' empty (upper below lower) and leaves the whole method. Later rules
                            ' keep their ReDim defaults and are not parsed.
                            If closePosition = 0 Then
                                ruleSet.Rules(ruleIndex).UpperLimit = Double.MinValue
                                ruleSet.Rules(ruleIndex).LowerLimit = Double.MaxValue
                                Exit Sub
                            End If
                            ' Takes the characters strictly between the two tokens. For example,
                            ' with an opening token at 1 and a closing token at 6, it takes four
                            ' characters starting at position 2.
                            nestedText = Mid(ruleText, openPosition + 1, closePosition - openPosition - 1)

                            collectedText = collectedText + Trim(nestedText) + StringTable2.GetText(171779)
                            ' Removing the exact segment text also removes any identical segment
                            ' later in ruleText, so repeated segments are collected only once.
                            ruleText = Trim(Replace(ruleText, StringTable2.GetText(268981) + nestedText + StringTable2.GetText(177008), ""))
                            openPosition = InStr(ruleText, StringTable2.GetText(268981))
                        Loop

                        ' Each collected segment ends with a separator, which leaves an empty last
                        ' part after the split, so one is subtracted from the count.
                        partCount = LineParser.GetColumnCount(collectedText, StringTable2.GetText(171779), parts) - 1

                        For partIndex As Integer = 1 To partCount

                            ' The checks run in this order and the first hit wins. The first three
                            ' branches drop two leading characters before converting the limit,
                            ' and the later ones drop one. For example, a part whose text after
                            ' its first two characters is 100 makes LowerLimit 100 with
                            ' GreaterThanOrEqualTo, so the rule accepts 100 and above.
                            If InStr(parts(partIndex), StringTable2.GetText(185437)) Then
                                ruleSet.Rules(ruleIndex).LowerLimit = _
                                    CDbl(Right(parts(partIndex), Len(parts(partIndex)) - 2))
                                ruleSet.Rules(ruleIndex).LowerOperator = _
                                    FarPoint.Win.Spread.ComparisonOperator.GreaterThanOrEqualTo
                            ElseIf InStr(parts(partIndex), StringTable2.GetText(185432)) Then
                                ruleSet.Rules(ruleIndex).UpperLimit = _
                                    CDbl(Right(parts(partIndex), Len(parts(partIndex)) - 2))
                                ruleSet.Rules(ruleIndex).UpperOperator = _
                                    FarPoint.Win.Spread.ComparisonOperator.LessThanOrEqualTo
                            ElseIf InStr(parts(partIndex), StringTable2.GetText(185442)) Then
                                ' Both limits are set to the same number with NotEqualTo on both
                                ' sides, so MatchesCondition accepts every value except that
                                ' number.
                                ruleSet.Rules(ruleIndex).UpperLimit = _
                                    CDbl(Right(parts(partIndex), Len(parts(partIndex)) - 2))
                                ruleSet.Rules(ruleIndex).LowerLimit = _
                                    ruleSet.Rules(ruleIndex).UpperLimit
                                ruleSet.Rules(ruleIndex).UpperOperator = _
                                    FarPoint.Win.Spread.ComparisonOperator.NotEqualTo
                                ruleSet.Rules(ruleIndex).LowerOperator = _
                                    FarPoint.Win.Spread.ComparisonOperator.NotEqualTo
                            ElseIf InStr(parts(partIndex), StringTable2.GetText(180058)) Then
                                ' Both limits equal with EqualTo on both sides, so only that exact
                                ' value matches.
                                ruleSet.Rules(ruleIndex).UpperLimit = _
                                    CDbl(Right(parts(partIndex), Len(parts(partIndex)) - 1))
                                ruleSet.Rules(ruleIndex).LowerLimit = _
                                    ruleSet.Rules(ruleIndex).UpperLimit
                                ruleSet.Rules(ruleIndex).UpperOperator = _
                                    FarPoint.Win.Spread.ComparisonOperator.EqualTo
                                ruleSet.Rules(ruleIndex).LowerOperator = _
                                    FarPoint.Win.Spread.ComparisonOperator.EqualTo
                            ElseIf InStr(parts(partIndex), StringTable2.GetText(180519)) Then
                                ruleSet.Rules(ruleIndex).LowerLimit = _
                                    CDbl(Right(parts(partIndex), Len(parts(partIndex)) - 1))
                                ruleSet.Rules(ruleIndex).LowerOperator = _
                                    FarPoint.Win.Spread.ComparisonOperator.GreaterThan
                            ElseIf InStr(parts(partIndex), StringTable2.GetText(180016)) Then
                                ruleSet.Rules(ruleIndex).UpperLimit = _
                                    CDbl(Right(parts(partIndex), Len(parts(partIndex)) - 1))
                                ruleSet.Rules(ruleIndex).UpperOperator = _
                                    FarPoint.Win.Spread.ComparisonOperator.LessThan
                            ElseIf UCase(parts(partIndex)) = StringTable2.GetText(
                                513717) Then
                                ' Makes this rule's interval empty and searches every part for a
                                ' colour. A colour found becomes the set's DefaultColor, and the
                                ' lower operator is set to None, so MatchesCondition always
                                ' rejects this rule.
                                ruleSet.Rules(ruleIndex).UpperLimit = _
                                    Double.MinValue
                                ruleSet.Rules(ruleIndex).LowerLimit = _
                                    Double.MaxValue
                                For colorIndex As Integer = 1 To partCount
                                    foundColor = ParseColor(parts(colorIndex), noColor)
                                    If foundColor <> noColor Then
                                        ruleSet.DefaultColor = foundColor
                                        ruleSet.Rules(ruleIndex).LowerOperator = _
                                            FarPoint.Win.Spread.ComparisonOperator.None
                                    End If
                                Next
                            Else
                                ' A part that matches no operator token is read as a colour. Text
                                ' that is not a colour gives noColor, which
                                ' ResolveConditionalFormat treats as "keep the caller's colour".
                                ruleSet.Rules(ruleIndex).RuleColor = _
                                    ParseColor(parts(partIndex),
                                               noColor)
                            End If
                        Next
                    End If

                    ' A rule with nothing left outside its brackets falls back to a fixed
                    ' string-table format.
                    If ruleText = "" Then ruleText = StringTable2.GetText(24269)
                    ' For rules whose upper limit is zero or below, the format text gets the
                    ' separator prefixed, or loses its first character, depending on how it begins
                    ' and ends.
                    If ruleSet.Rules(ruleIndex).UpperLimit <= 0 Then
                        If Left(ruleText, 1) = StringTable2.GetText(37187) And Right(ruleText, 1) = StringTable2.GetText(36886) Then
                            ruleText = StringTable2.GetText(76844) + ruleText
                        ElseIf Left(ruleText, 1) = StringTable2.GetText(171998) Then
                            ruleText = Right(ruleText, Len(ruleText) - 1)
                        End If
                    End If
                    ' Formats three extreme values with the format text. Any exception counts as
                    ' an unusable format, and a string-table prefix is added instead of rejecting
                    ' the text.
                    Try
                        Dim zAny As String
                        zAny = Format(Double.MaxValue, ruleText)
                        zAny = Format(Double.MinValue, ruleText)
                        zAny = Format(0.0, ruleText)
                    Catch ex As Exception
                        ruleText = StringTable2.GetText(175867) + ruleText
                    End Try
                    ' The format string is stored even when the limits parsed above are the
                    ' defaults, so every parsed rule has a format string.
                    ruleSet.Rules(ruleIndex).FormatString = ruleText
                Next
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Returns 1 when the first character of character may be part of a field name at the given
        ''' position, and 0 otherwise. Letters, underscore and the listed extended codes are
        ''' accepted at any position. An empty string makes Asc throw.
        ''' </summary>
        Public Function IsIdentifierChar(ByRef character As String, ByRef position As Integer) As Integer
            Const LastLowerLetter As Integer = 122

            ' Asc gives the character's code in the system's ANSI code page, so which accented
            ' letters fall in the extended ranges depends on that code page.
            Select Case Asc(character)
                Case 48 To 57 '"0"-"9"
                    IsIdentifierChar = IIf(position = 0, 1, 0)
                    'return field characters but not names beginning with numbers

                Case 65 To 90 'A-Z
                    IsIdentifierChar = 1

                Case 95, 97 To LastLowerLetter ' "_","a"-"z"
                    IsIdentifierChar = 1
                    'return field characters

                Case 178, 179, 181, 192 To 246, 248 To 255 'special  <Alt-0178>, <Alt-0179>,<Alt-0181>,     <Alt-0192>-<Alt-0246>,<Alt-0248>-<Alt-0255>
                    IsIdentifierChar = 1

                Case Else
                    IsIdentifierChar = 0
            End Select

        End Function


        ''' <summary>
        ''' Reports whether a cell holds nothing. Nothing and an empty string count as empty. Any
        ''' other value, including 0 or False, counts as non-empty.
        ''' </summary>
        Public Function IsCellEmpty(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal row As Integer, ByVal column As Integer) As Boolean
            Dim kind As VariantType = VariantType.Empty

            ' Coordinates outside 1 to RowCount or 1 to ColumnCount, including 0 or negative
            ' values, skip the lookup and report the cell as empty.
            If (row > 0 And column > 0 And row <=
                sheet.RowCount And column <=
                sheet.ColumnCount) Then
                Dim cellValue As Object = ExportHelpers.GetCellValue(sheet, row, column)
                If cellValue IsNot Nothing Then
                    kind = VarType(cellValue)
                    ' Only strings are compared with an empty string, so whitespace-only text
                    ' still counts as non-empty.
                    If kind = VariantType.String Then
                        If cellValue = "" Then kind = VariantType.Empty
                    End If
                Else
                    kind = VariantType.Empty
                End If

                If kind <> VariantType.Empty Then Return (False)

            End If
            Return True
        End Function

    End Module
End Namespace

' Turns a procedure's script text into a numbered list of steps and then runs those steps against
' the fields of a panel form. ParseScript fills the scheme's Steps array from the script lines,
' giving each step a type, a target field number and up to ten conditions. RunPanelScript walks
' the steps from CurrentStep, calling EvaluateStepConditions for conditional steps. It uses
' FocusControl to move the input focus and SwapColors to move a highlight from the last focused
' field to the new one. The scheme carries state between runs: CurrentStep, LastStep, Halted and
' the saved original colors. Each step also keeps a back-pointer that lets a later run step
' backwards.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.PowerPacks
Imports Microsoft.VisualBasic.CompilerServices
Imports Extreme.Numerics
Imports System.Windows.Forms
Imports System.Drawing

Friend Module ScriptRunner
#Region "RunSubs"

    Public Sub InitializeStep(ByVal row As Integer, ByVal col As Integer, ByVal args() As String)
    End Sub

    Public Sub Reserved()
    End Sub

    ' Evaluates the conditions of the current step; result is 0 when the conditions fail
    Public Sub EvaluateStepConditions(ByRef result As Integer, ByRef objs() As SharedTypes.PanelObjType, ByRef scheme As SharedTypes.ColorSchemeType)
        ' Starting at 1 lets a step with no conditions pass. ParseScript gives the first condition
        ' Combine 0, so that condition's outcome replaces this starting value.
        result = 1
        Dim matched, condIndex, convResult As Integer
        Dim textValue As String
        Dim numValue As Double

        ' Conditions are 1-based, up to the ConditionCount that ParseScript stored for the step;
        ' ParseScript sets it to the highest condition index it filled.
        For condIndex = 1 To scheme.Steps(scheme.CurrentStep).ConditionCount
            With scheme.Steps(scheme.CurrentStep).Conditions(condIndex)
                ' Text conditions read the field's first value through a late-bound call on the
                ' Strings module, whose member name comes from the resource table.
                If .IsText = 1 Then
                    Dim lateArgs() As Object = {objs(.ObjIndex).V(0)}
                    ' The copy-back flag lets the late-bound call write its argument back; when it
                    ' does, the new value is stored into the field's V(0).
                    Dim copyBack() As Boolean = {True}
                    Dim lateResult As Object = NewLateBinding.LateGet(Nothing, GetType(Strings), ResourceStrings.Lookup(225009), lateArgs, Nothing, Nothing, copyBack)
                    If copyBack(0) Then
                        objs(.ObjIndex).V(0) = lateArgs(0)
                    End If
                    textValue = CStr(lateResult)
                    ' The resource text is removed from the field's value before it is compared
                    ' with the stored text. The stored text was upper-cased by ParseScript.
                    FormatHelper.RemoveText(textValue, ResourceStrings.Lookup(78786))
                Else
                    ' The conversion status is ignored, so numValue holds whatever ToNumber leaves
                    ' in it. Only the branch that matches IsText is used in the comparison below.
                    NumericConverter.ToNumber(objs(.ObjIndex).V(0), numValue, convResult)
                End If

                ' Operator codes come from ParseScript: 1 equal, 2 less, 3 greater, 4
                ' less-or-equal, 5 greater-or-equal, and anything else not-equal.
                Select Case .CompareOp
                    Case 1
                        If .IsText = 0 Then
                            If numValue = .NumValue Then
                                matched = 1
                            Else
                                matched = 0
                            End If
                        ElseIf textValue = .TextValue Then
                            matched = 1
                        Else
                            matched = 0
                        End If
                    Case 2
                        If .IsText = 0 Then
                            If numValue < .NumValue Then
                                matched = 1
                            Else
                                matched = 0
                            End If
                        ElseIf textValue < .TextValue Then
                            matched = 1
                        Else
                            matched = 0
                        End If
                    Case 3
                        If .IsText = 0 Then
                            If numValue > .NumValue Then
                                matched = 1
                            Else
                                matched = 0
                            End If
                        ElseIf textValue > .TextValue Then
                            matched = 1
                        Else
                            matched = 0
                        End If
                    Case 4
                        If .IsText = 0 Then
                            If numValue <= .NumValue Then
                                matched = 1
                            Else
                                matched = 0
                            End If
                        ElseIf textValue <= .TextValue Then
                            matched = 1
                        Else
                            matched = 0
                        End If
                    Case 5
                        If .IsText = 0 Then
                            If numValue >= .NumValue Then
                                matched = 1
                            Else
                                matched = 0
                            End If
                        ElseIf textValue >= .TextValue Then
                            matched = 1
                        Else
                            matched = 0
                        End If
                    ' Code 6, and any code not listed above, is treated as not-equal.
                    Case Else
                        If .IsText = 0 Then
                            If numValue <> .NumValue Then
                                matched = 1
                            Else
                                matched = 0
                            End If
                        ElseIf textValue <> .TextValue Then
                            matched = 1
                        Else
                            matched = 0
                        End If
                End Select

                ' Conditions are folded left to right with no precedence. For A (Combine 0), B
                ' (Combine 1), C (Combine 2) the result is (mA + mB) * mC. With mA=1, mB=0 and
                ' mC=0 this gives (1 + 0) * 0 = 0, so the step fails.
                Select Case .Combine
                    Case 0
                        result = matched
                    Case 1
                        ' A sum can exceed 1, for example 1 + 1 = 2. Callers only test for 0, so
                        ' any nonzero result counts as a pass.
                        result = result + matched
                    Case Else
                        ' A product with a 0 turns the whole result so far into 0, whatever the
                        ' earlier conditions gave.
                        result = result * matched
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Gives the raw script lines of the record at procIndex without parsing them; fields is filled
    ''' by SplitFields.
    ''' </summary>
    Public Sub ResolveProcedure(ByVal procIndex As Integer, ByRef count As Integer, ByRef fields() As String)
        count = 0
        ' Splits the procedure's script text into lines with the same separator ParseScript uses;
        ' count is the number of lines.
        count = ColumnParser.SplitFields(SharedState.RecordTable(procIndex).ScriptText, ResourceStrings.Lookup(34324), fields)
    End Sub

    ' Parses the script of the current procedure into steps
    Public Sub ParseScript(ByRef form As BRAVATRO.PanelFrm, ByRef scheme As SharedTypes.ColorSchemeType)
        Dim tokens() As String
        Dim token As String
        Dim condIndex As Integer
        Dim pos, tokenIndex, convResult As Integer
        Dim line, leftPart As String
        Dim combine, lineCount, tokenCount As Integer
        Dim rightPart, firstChar As String
        Dim target As Integer
        Dim lines() As String

        ' The lines are indexed from 1 up to lineCount.
        lineCount = ColumnParser.SplitFields(SharedState.RecordTable(form.ProcIdNum).ScriptText, ResourceStrings.Lookup(34324), lines)
        ' Slot 0 is left unused so that step numbers start at 1. A script with more than 2000
        ' steps raises an index error, which the Catch below turns into an empty script.
        ReDim scheme.Steps(2000)
        scheme.FirstStep = 1
        scheme.StepCount = 0
        Try
            If lineCount > 0 Then
                For lineIndex As Integer = 1 To lineCount
                    ' Each line is upper-cased, so keyword prefixes are matched against upper-case
                    ' text and text values are stored in upper case.
                    line = UCase(lines(lineIndex))
                    ' The marker's position decides what is kept. At position 1 the whole line is
                    ' dropped. At a later position only the text before it is kept and trimmed.
                    ' When the marker is absent (0) the line is kept whole.
                    pos = InStr(line, ResourceStrings.Lookup(33580))
                    Select Case pos
                        Case 1
                            line = ""
                            firstChar = ""
                        Case 0
                            firstChar = UCase(Left(Trim(line), 1))
                        Case Else
                            line = UCase(Left(line, pos - 1))
                            line = Trim(line)
                            firstChar = Left(line, 1)
                    End Select

                    ' The first character picks the kind of step. A line whose first character
                    ' matches no case, including an empty line, adds no step.
                    Select Case firstChar
                        ' Type 1 focuses a field. The number left after the prefix is removed
                        ' becomes Target, and a non-numeric remainder makes CInt throw, which
                        ' empties the whole script.
                        Case ResourceStrings.Lookup(296427)
                            scheme.StepCount = scheme.StepCount + 1
                            FormatHelper.RemoveText(line, ResourceStrings.Lookup(296427))
                            scheme.Steps(scheme.StepCount).StepType = 1
                            scheme.Steps(scheme.StepCount).Target = CInt(line)
                        ' Type 2 is a marker. RunPanelScript passes over it, but jump steps look
                        ' up the marker whose Target matches theirs.
                        Case ResourceStrings.Lookup(296430)
                            scheme.StepCount = scheme.StepCount + 1
                            FormatHelper.RemoveText(line, ResourceStrings.Lookup(296430))
                            scheme.Steps(scheme.StepCount).StepType = 2
                            scheme.Steps(scheme.StepCount).Target = CInt(line)
                        ' Type 3 is an unconditional jump. Several resource strings are stripped
                        ' so that only the marker number is left for CInt.
                        Case ResourceStrings.Lookup(296433)
                            scheme.StepCount = scheme.StepCount + 1
                            FormatHelper.RemoveText(line, ResourceStrings.Lookup(296433))
                            FormatHelper.RemoveText(line, ResourceStrings.Lookup(230766))
                            FormatHelper.RemoveText(line, ResourceStrings.Lookup(296436))
                            FormatHelper.RemoveText(line, ResourceStrings.Lookup(296430))
                            target = CInt(line)
                            scheme.Steps(scheme.StepCount).StepType = 3
                            scheme.Steps(scheme.StepCount).Target = CInt(line)
                        ' Type 4 halts the run and carries no target.
                        Case ResourceStrings.Lookup(296439)
                            scheme.StepCount = scheme.StepCount + 1
                            scheme.Steps(scheme.StepCount).StepType = 4
                        ' A condition line holds tokens for conditions, connectors and an action.
                        ' It becomes step type 11, 13 or 14, depending on the action token.
                        Case ResourceStrings.Lookup(296442)
                            scheme.StepCount = scheme.StepCount + 1
                            ' Conditions use indexes 1 to 10; an eleventh condition raises an
                            ' error and empties the script.
                            ReDim scheme.Steps(scheme.StepCount).Conditions(10)
                            line = UCase(Trim(line))
                            tokenCount = ColumnParser.Tokenize(line, tokens)
                            ' The index is raised before each read, so tokens(1), the keyword, is
                            ' never examined. The loop stops only when the index equals
                            ' tokenCount, so a line needs at least one token after its keyword.
                            tokenIndex = 1
                            combine = 0
                            condIndex = 1
                            Do
                                tokenIndex = tokenIndex + 1
                                token = tokens(tokenIndex)
                                token = Trim(token)
                                ' This token announces the action, and the token after it is
                                ' consumed here too. A field prefix makes type 11 (conditional
                                ' focus), a marker prefix makes type 13 (conditional jump), and
                                ' anything else makes type 14 (conditional halt).
                                If token = ResourceStrings.Lookup(296445) Then
                                    tokenIndex = tokenIndex + 1
                                    token = tokens(tokenIndex)
                                    token = Trim(token)
                                    If Left(token, 1) = ResourceStrings.Lookup(296427) Then
                                        scheme.Steps(scheme.StepCount).StepType = 11
                                        FormatHelper.RemoveText(token, ResourceStrings.Lookup(296427))
                                        scheme.Steps(scheme.StepCount).StepType = 11
                                        scheme.Steps(scheme.StepCount).Target = CInt(token)
                                    ElseIf Left(token, 1) = ResourceStrings.Lookup(296430) Then
                                        scheme.Steps(scheme.StepCount).StepType = 13
                                        FormatHelper.RemoveText(token, ResourceStrings.Lookup(296430))
                                        target = CInt(token)
                                        scheme.Steps(scheme.StepCount).StepType = 13
                                        scheme.Steps(scheme.StepCount).Target = CInt(token)
                                    Else
                                        scheme.Steps(scheme.StepCount).StepType = 14
                                    End If
                                ElseIf token = ResourceStrings.Lookup(218203) Then
                                    combine = 1
                                    condIndex = condIndex + 1
                                ElseIf token = ResourceStrings.Lookup(296454) Then
                                    combine = 2
                                    condIndex = condIndex + 1
                                Else
                                    FormatHelper.RemoveText(token, ResourceStrings.Lookup(296427))
                                    scheme.Steps(scheme.StepCount).ConditionCount = condIndex
                                    ' The separators are tested in this fixed order and the first
                                    ' one found wins, so reordering the tests can change which
                                    ' operator code a token receives.
                                    If InStr(token, ResourceStrings.Lookup(296461)) > 0 Then
                                        FormatHelper.SplitAt(token, ResourceStrings.Lookup(296461), leftPart, rightPart)
                                        With scheme.Steps(scheme.StepCount).Conditions(condIndex)
                                            .CompareOp = 6
                                            .Combine = combine
                                            .ObjIndex = CInt(leftPart)
                                            ' IsNumeric decides how the value is stored. A numeric
                                            ' right part is kept in NumValue; anything else is
                                            ' kept as upper-case TextValue and compared as a
                                            ' string.
                                            If Not IsNumeric(rightPart) Then
                                                .IsText = 1
                                                .TextValue = rightPart
                                            Else
                                                .IsText = 0
                                                NumericConverter.ToNumber(rightPart, .NumValue, convResult)
                                            End If
                                        End With
                                    ElseIf InStr(token, ResourceStrings.Lookup(296466)) > 0 Then
                                        FormatHelper.SplitAt(token, ResourceStrings.Lookup(296466), leftPart, rightPart)
                                        With scheme.Steps(scheme.StepCount).Conditions(condIndex)
                                            .CompareOp = 4
                                            .Combine = combine
                                            .ObjIndex = CInt(leftPart)
                                            If Not IsNumeric(rightPart) Then
                                                .IsText = 1
                                                .TextValue = rightPart
                                            Else
                                                .IsText = 0
                                                NumericConverter.ToNumber(rightPart, .NumValue, convResult)
                                            End If
                                        End With
                                    ElseIf InStr(token, ResourceStrings.Lookup(296471)) > 0 Then
                                        FormatHelper.SplitAt(token, ResourceStrings.Lookup(296471), leftPart, rightPart)
                                        With scheme.Steps(scheme.StepCount).Conditions(condIndex)
                                            .CompareOp = 5
                                            .Combine = combine
                                            .ObjIndex = CInt(leftPart)
                                            If Not IsNumeric(rightPart) Then
                                                .IsText = 1
                                                .TextValue = rightPart
                                            Else
                                                .IsText = 0
                                                NumericConverter.ToNumber(rightPart, .NumValue, convResult)
                                            End If
                                        End With
                                    ElseIf InStr(token, ResourceStrings.Lookup(87125)) > 0 Then
                                        FormatHelper.SplitAt(token, ResourceStrings.Lookup(87125), leftPart, rightPart)
                                        With scheme.Steps(scheme.StepCount).Conditions(condIndex)
                                            .CompareOp = 2
                                            .Combine = combine
                                            .ObjIndex = CInt(leftPart)
                                            If Not IsNumeric(rightPart) Then
                                                .IsText = 1
                                                .TextValue = rightPart
                                            Else
                                                .IsText = 0
                                                NumericConverter.ToNumber(rightPart, .NumValue, convResult)
                                            End If
                                        End With
                                    ElseIf InStr(token, ResourceStrings.Lookup(87128)) > 0 Then
                                        FormatHelper.SplitAt(token, ResourceStrings.Lookup(87128), leftPart, rightPart)
                                        With scheme.Steps(scheme.StepCount).Conditions(condIndex)
                                            .CompareOp = 3
                                            .Combine = combine
                                            .ObjIndex = CInt(leftPart)
                                            If Not IsNumeric(rightPart) Then
                                                .IsText = 1
                                                .TextValue = rightPart
                                            Else
                                                .IsText = 0
                                                NumericConverter.ToNumber(rightPart, .NumValue, convResult)
                                            End If
                                        End With
                                    Else
                                        ' When none of the other separators appears, the token is
                                        ' split as an equality comparison with operator code 1.
                                        FormatHelper.SplitAt(token, ResourceStrings.Lookup(84756), leftPart, rightPart)
                                        With scheme.Steps(scheme.StepCount).Conditions(condIndex)
                                            .CompareOp = 1
                                            .Combine = combine
                                            .ObjIndex = CInt(leftPart)
                                            If Not IsNumeric(rightPart) Then
                                                .IsText = 1
                                                .TextValue = rightPart
                                            Else
                                                .IsText = 0
                                                NumericConverter.ToNumber(rightPart, .NumValue, convResult)
                                            End If
                                        End With
                                    End If
                                End If
                            Loop While tokenIndex <> tokenCount
                    End Select
                Next
                ' HasScript is only ever set here, and only when the script had at least one line.
                scheme.HasScript = 1
            End If
            ' The array is trimmed to the steps actually parsed; with no steps only slot 0
            ' remains.
            ReDim Preserve scheme.Steps(scheme.StepCount)
        Catch ex As Exception
            ' Any parse error throws away every step, so RunPanelScript then finds StepCount 0 and
            ' runs nothing.
            scheme.StepCount = 0
            ReDim scheme.Steps(0)
        End Try
    End Sub

    ' Executes the script from the current step until a field receives focus or the script halts
    Public Sub RunPanelScript(ByRef mode As Integer, ByRef scheme As SharedTypes.ColorSchemeType, ByRef objs() As SharedTypes.PanelObjType, ByRef form As BRAVATRO.PanelFrm)
        ' Halted is cleared on each call, so it only reports whether this run stopped at a halt
        ' step.
        scheme.Halted = 0
        ' Mode 2 goes backwards. CurrentStep is set to one before the step recorded as its
        ' predecessor, so the increment below lands on it. For example, if step 6 recorded
        ' LastStep 2, CurrentStep becomes 1 and step 2 runs again.
        If mode = 2 Then
            scheme.CurrentStep = scheme.Steps(scheme.CurrentStep).LastStep - 1
        End If
        Dim result As Integer
        Dim savedColor As Color
        Dim stepIndex, again As Integer
        ' Each pass advances one step. The loop repeats while again is 1 and stops when a field is
        ' focused, the run halts, or a jump finds no marker.
        Do
            again = 0
            scheme.CurrentStep = scheme.CurrentStep + 1
            ' Past the last step the run ends and the last focused step stays current.
            If scheme.CurrentStep > scheme.StepCount Then
                ' For example, with StepCount 8, leaving step 8 sets CurrentStep back to the last
                ' step that focused a field.
                scheme.CurrentStep = scheme.LastStep
                Exit Do
            End If
            Select Case scheme.Steps(scheme.CurrentStep).StepType
                ' Type 1 focuses its target field only when that field is enabled.
                Case 1
                    If objs(scheme.Steps(scheme.CurrentStep).Target).Enabled = 1 Then
                        ' The previous field's colors are restored before the new field's colors
                        ' are saved, because the second SwapColors call overwrites the saved
                        ' originals. The old colors returned into savedColor are discarded.
                        SwapColors(scheme.Steps(scheme.LastStep).Target, scheme.OriginalBackColor, savedColor, scheme.OriginalLabelColor, savedColor, objs, form)
                        ' In forward mode the step records which step was focused before it, so
                        ' that mode 2 can return there.
                        If mode = 1 Then
                            scheme.Steps(scheme.CurrentStep).LastStep = scheme.LastStep
                        End If
                        FocusControl(scheme.Steps(scheme.CurrentStep).Target, objs, form)
                        scheme.LastStep = scheme.CurrentStep
                        ' The highlight color goes on both the field and its label, and the
                        ' field's original colors are saved in the scheme for the next restore.
                        SwapColors(scheme.Steps(scheme.CurrentStep).Target, scheme.HighlightColor, scheme.OriginalBackColor, scheme.HighlightColor, scheme.OriginalLabelColor, objs, form)
                    Else
                        ' A disabled target is skipped and the loop moves on to the next step.
                        again = 1
                    End If
                Case 2
                    ' Markers only serve as jump destinations, so the run passes straight through
                    ' them.
                    again = 1
                ' The first type-2 step with the same Target becomes current, and the next pass
                ' runs the step after it. For example, a jump with Target 7 and a marker at step 9
                ' with Target 7 continue at step 10. With no matching marker, again stays 0 and
                ' the run ends on the jump step.
                Case 3
                    For stepIndex = 1 To scheme.StepCount
                        If scheme.Steps(stepIndex).StepType = 2 AndAlso scheme.Steps(stepIndex).Target = scheme.Steps(scheme.CurrentStep).Target Then
                            scheme.CurrentStep = stepIndex
                            again = 1
                            Exit For
                        End If
                    Next
                ' The back-pointer is recorded here too, so a backward move from a halt returns to
                ' the last focused step.
                Case 4
                    scheme.Steps(scheme.CurrentStep).LastStep = scheme.LastStep
                    scheme.Halted = 1
                ' Type 11 works like type 1 but runs only when its conditions give a nonzero
                ' result.
                Case 11
                    EvaluateStepConditions(result, objs, scheme)
                    If result = 0 Then
                        again = 1
                    ElseIf objs(scheme.Steps(scheme.CurrentStep).Target).Enabled = 1 Then
                        SwapColors(scheme.Steps(scheme.LastStep).Target, scheme.OriginalBackColor, savedColor, scheme.OriginalLabelColor, savedColor, objs, form)
                        If mode = 1 Then
                            scheme.Steps(scheme.CurrentStep).LastStep = scheme.LastStep
                        End If
                        FocusControl(scheme.Steps(scheme.CurrentStep).Target, objs, form)
                        scheme.LastStep = scheme.CurrentStep
                        SwapColors(scheme.Steps(scheme.CurrentStep).Target, scheme.HighlightColor, scheme.OriginalBackColor, scheme.HighlightColor, scheme.OriginalLabelColor, objs, form)
                    Else
                        again = 1
                    End If
                ' Type 13 jumps the same way as type 3, but only when its conditions give a
                ' nonzero result.
                Case 13
                    EvaluateStepConditions(result, objs, scheme)
                    If result = 0 Then
                        again = 1
                    Else
                        For stepIndex = 1 To scheme.StepCount
                            If scheme.Steps(stepIndex).StepType = 2 AndAlso scheme.Steps(stepIndex).Target = scheme.Steps(scheme.CurrentStep).Target Then
                                scheme.CurrentStep = stepIndex
                                again = 1
                                Exit For
                            End If
                        Next
                    End If
                ' Type 14 halts when its conditions give a nonzero result and otherwise lets the
                ' run continue.
                Case 14
                    EvaluateStepConditions(result, objs, scheme)
                    If result = 0 Then
                        again = 1
                    Else
                        scheme.Halted = 1
                    End If
            End Select
        Loop While again = 1
    End Sub

    ' Sets the back colors of a field and its label, returning the previous colors
    Public Sub SwapColors(ByRef ctrlIndex As Integer, ByRef newBackColor As Color, ByRef oldBackColor As Color, ByRef newLabelColor As Color, ByRef oldLabelColor As Color, ByRef objs() As SharedTypes.PanelObjType, ByRef form As BRAVATRO.PanelFrm)
        ' emptyColor holds the default Color value. A new back color equal to it means no color
        ' has been saved yet, and nothing is changed.
        Dim emptyColor As Color
        ' Any statement that fails is skipped and the next one runs, so a field number with no
        ' matching control does not stop the caller.
        On Error Resume Next
        With form
            ' Field number 0 skips the change. This is what happens when LastStep still points at
            ' slot 0, whose Target is 0.
            If ctrlIndex > 0 And newBackColor <> emptyColor Then
                ' The label is recolored for every type, even the types below that leave the
                ' control itself alone.
                oldLabelColor = .Label1(ctrlIndex).BackColor
                .Label1(ctrlIndex).BackColor = newLabelColor
                Select Case objs(ctrlIndex).Type
                    Case 0, 30
                        oldBackColor = .Textbox1(ctrlIndex).BackColor
                        .Textbox1(ctrlIndex).BackColor = newBackColor
                    Case 1, 42, 70
                        oldBackColor = .Combobox1(ctrlIndex).BackColor
                        .Combobox1(ctrlIndex).BackColor = newBackColor
                    Case 2
                        oldBackColor = .Checkbox1(ctrlIndex).BackColor
                        .Checkbox1(ctrlIndex).BackColor = newBackColor
                    Case 3, 32
                        oldBackColor = .Textbox1(ctrlIndex).BackColor
                        .Textbox1(ctrlIndex).BackColor = newBackColor
                    Case 33
                        oldBackColor = .Textbox1(ctrlIndex).BackColor
                        .Textbox1(ctrlIndex).BackColor = newBackColor
                    Case 4, 81, 82
                        oldBackColor = .Combobox1(ctrlIndex).BackColor
                        .Combobox1(ctrlIndex).BackColor = newBackColor
                    Case 43, 44, 45, 80, 83
                        oldBackColor = .Textbox1(ctrlIndex).BackColor
                        .Textbox1(ctrlIndex).BackColor = newBackColor
                    Case 5, 13, 31
                        oldBackColor = .Textbox1(ctrlIndex).BackColor
                        .Textbox1(ctrlIndex).BackColor = newBackColor
                    ' Types 6, 72, 17, 22 and 24, and any type not listed, leave the control's
                    ' color and oldBackColor unchanged.
                    Case 6, 72
                    Case 7
                        oldBackColor = .Textbox1(ctrlIndex).BackColor
                        .Textbox1(ctrlIndex).BackColor = newBackColor
                    Case 8, 9, 10, 11, 12
                        oldBackColor = .Textbox1(ctrlIndex).BackColor
                        .Textbox1(ctrlIndex).BackColor = newBackColor
                    Case 14, 21
                        oldBackColor = .Checkbox1(ctrlIndex).BackColor
                        .Checkbox1(ctrlIndex).BackColor = newBackColor
                    Case 15
                        oldBackColor = .Textbox1(ctrlIndex).BackColor
                        .Textbox1(ctrlIndex).BackColor = newBackColor
                    Case 16
                        oldBackColor = .Picturebox1(ctrlIndex).BackColor
                        .Picturebox1(ctrlIndex).BackColor = newBackColor
                    Case 17
                    Case 18
                        oldBackColor = .Picturebox1(ctrlIndex).BackColor
                        .Picturebox1(ctrlIndex).BackColor = newBackColor
                    Case 19
                        oldBackColor = .Picturebox1(ctrlIndex).BackColor
                        .Picturebox1(ctrlIndex).BackColor = newBackColor
                    Case 20
                        oldBackColor = .Picturebox1(ctrlIndex).BackColor
                        .Picturebox1(ctrlIndex).BackColor = newBackColor
                    Case 22
                    Case 23
                        oldBackColor = .Picturebox1(ctrlIndex).BackColor
                        .Picturebox1(ctrlIndex).BackColor = newBackColor
                    Case 24
                    Case 25
                        oldBackColor = .RadioButton1(ctrlIndex).BackColor
                        .RadioButton1(ctrlIndex).BackColor = newBackColor
                End Select
            End If
        End With
    End Sub

    ' Brings the field's tab to the front and gives the field the focus
    Public Sub FocusControl(ByRef ctrlIndex As Integer, ByRef objs() As SharedTypes.PanelObjType, ByRef form As BRAVATRO.PanelFrm)
        With form
            ' Pages are 0-based and tab indexes 1-based, so Page 0 matches ActiveTabIndex 1. When
            ' they differ, a left mouse-down on tab button Page + 1 is simulated to show the
            ' field's page first.
            If objs(ctrlIndex).Page <> .ActiveTabIndex - 1 Then
                .TabButton_MouseDown(.TabButton1(objs(ctrlIndex).Page + 1), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            End If
            ' The field type picks the control array to focus. Types 6, 72, 17, 22 and any
            ' unlisted type get no focus. With no error handler here, a missing control raises the
            ' error to the caller.
            Select Case objs(ctrlIndex).Type
                Case 0, 30
                    .Textbox1(ctrlIndex).Focus()
                Case 1, 42, 70
                    .Combobox1(ctrlIndex).Focus()
                Case 2
                    .Checkbox1(ctrlIndex).Focus()
                Case 25
                    .RadioButton1(ctrlIndex).Focus()
                Case 3, 32
                    .Textbox1(ctrlIndex).Focus()
                Case 33
                    .Textbox1(ctrlIndex).Focus()
                Case 4, 81, 82
                    .Combobox1(ctrlIndex).Focus()
                Case 43, 44, 45, 80, 83
                    .Textbox1(ctrlIndex).Focus()
                Case 5, 13, 31
                    .Textbox1(ctrlIndex).Focus()
                Case 6, 72
                Case 7
                    .Textbox1(ctrlIndex).Focus()
                Case 8, 9, 10, 11, 12
                    .Textbox1(ctrlIndex).Focus()
                Case 14, 21
                    .Checkbox1(ctrlIndex).Focus()
                Case 15
                    .Picturebox1(ctrlIndex).Focus()
                Case 16
                    .Picturebox1(ctrlIndex).Focus()
                Case 17
                Case 18
                    .Picturebox1(ctrlIndex).Focus()
                Case 19
                    .Picturebox1(ctrlIndex).Focus()
                Case 20
                    .Picturebox1(ctrlIndex).Focus()
                Case 22
                Case 23
                    .Picturebox1(ctrlIndex).Focus()
            End Select
        End With
    End Sub

#End Region
End Module

' Parses a text description of date-based colour rules into a DateFormatStyle, and maps numbers to
' and from a set of numbered transformed scales. ParseConditions splits the text into rules. From
' each rule it pulls out marker-enclosed tokens as limits, operators and colours, and keeps the
' leftover text as the rule's label. ApplyForwardTransform and ApplyInverseTransform share
' transform codes 1 to 14, and each inverse case undoes the matching forward power, reciprocal or
' exponential. Both treat -1.7E+308 as a "no value" sentinel: it passes straight through, and it
' is also returned whenever a transform is undefined for the input.
Imports Microsoft.VisualBasic.CompilerServices

Namespace Charting
Partial Module ExportHelpers


    ''' <summary>
    ''' Fills style in place. Rules is read from index 1, so the slot 0 allocated by ReDim is never
    ''' set. Any exception ends parsing silently, which can leave style with only some rules filled.
    ''' </summary>
    Public Sub ParseConditions(ByVal text As String, ByRef style As ValueModule.DateFormatStyle)
        Dim token As String
        Dim tokenList As String
        Dim openPos As Integer
        Dim tokens() As String
        Dim closePos As Integer
        ' Never assigned, so it holds the default Color. ParseColor returns it for tokens it
        ' cannot read, which is how colour tokens are told apart from failures.
        Dim noColor As System.Drawing.Color
        Dim ruleIndex As Integer
        Dim parts() As String
        Dim part As String
        Dim tokenCount As Integer
        Dim tokenIndex As Integer
        Dim color As System.Drawing.Color
        Dim colorIndex As Integer
        Dim ex As System.Exception

        Try

            text = Trim(text)
            ' RuleCount is the number of pieces the text splits into on the string-table
            ' separator, and parts receives them, read from index 1.
            style.RuleCount = LineParser.GetColumnCount(text, StringTable2.GetText(76844), parts)
            ReDim style.Rules(style.RuleCount)
            style.DefaultColor = noColor

            ' Each rule starts open on both sides, from the earliest Date to Date.MaxValue with
            ' operator codes 8 and 9, so a rule with no limit tokens keeps this full range.
            For ruleIndex = 1 To style.RuleCount
                With style.Rules(ruleIndex)
                    .LowerLimit = #12:00:00 AM#
                    .UpperLimit = Date.MaxValue
                    .LowerOperator = CType(8, FarPoint.Win.Spread.ComparisonOperator)
                    .UpperOperator = CType(9, FarPoint.Win.Spread.ComparisonOperator)
                    .CellColor = noColor
                End With

                part = parts(ruleIndex)

                ' Each pass finds the first opening marker and takes the text up to the first
                ' closing marker as a token. It then deletes the whole marked token from part, so
                ' what remains after all passes becomes the label.
                openPos = InStr(part, StringTable2.GetText(268981))

                tokenList = ""

                If openPos > 0 Then
                    While openPos
                        closePos = InStr(part, StringTable2.GetText(177008))

                        ' A missing closing marker ends the whole parse, so later rules keep only
                        ' their ReDim defaults and get no label.
                        If closePos = 0 Then
                            Exit Sub
                        End If

                        token = Mid(part, openPos + 1, closePos - openPos - 1)
                        ' Each token is trimmed and followed by a separator, so the list always
                        ' ends in one.
                        tokenList = tokenList + Trim(token) + StringTable2.GetText(171779)
                        part = Trim(Replace(part, StringTable2.GetText(268981) + token + StringTable2.GetText(177008), ""))

                        openPos = InStr(part, StringTable2.GetText(268981))
                    End While

                    ' The minus one drops the empty piece after that trailing separator.
                    tokenCount = LineParser.GetColumnCount(tokenList, StringTable2.GetText(171779), tokens) - 1

                    For tokenIndex = 1 To tokenCount
                        ' Tests run in order and the first match wins. The two-character
                        ' operators, stripped with Len - 2, are checked before the one-character
                        ' ones, stripped with Len - 1, and the rest of the token is parsed as a
                        ' date.
                        If (InStr(tokens(tokenIndex), StringTable2.GetText(185437))) Then
                            With style.Rules(ruleIndex)
                                .LowerLimit = ParseDate(Right(tokens(tokenIndex), Len(tokens(tokenIndex)) - 2))
                                style.Rules(ruleIndex).LowerOperator = CType(8, FarPoint.Win.Spread.ComparisonOperator)
                            End With
                        ElseIf (InStr(tokens(tokenIndex), StringTable2.GetText(185432)) <> 0) Then
                            With style.Rules(ruleIndex)
                                .UpperLimit = ParseDate(Right(tokens(tokenIndex), Len(tokens(tokenIndex)) - 2))
                                style.Rules(ruleIndex).UpperOperator = CType(9, FarPoint.Win.Spread.ComparisonOperator)
                            End With
                        ElseIf (InStr(tokens(tokenIndex), StringTable2.GetText(185442)) <> 0) Then
                            ' Sets both limits to the same date with the same operator code,
                            ' giving an exact-date match; this branch uses code 5 and the next
                            ' uses code 4.
                            With style.Rules(ruleIndex)
                                .UpperLimit = ParseDate(Right(tokens(tokenIndex), Len(tokens(tokenIndex)) - 2))
                                .LowerLimit = .UpperLimit
                                .UpperOperator = CType(5, FarPoint.Win.Spread.ComparisonOperator)
                                .LowerOperator = CType(5, FarPoint.Win.Spread.ComparisonOperator)
                            End With
                        ElseIf (InStr(tokens(tokenIndex), StringTable2.GetText(180058)) <> 0) Then
                            With style.Rules(ruleIndex)
                                .UpperLimit = ParseDate(Right(tokens(tokenIndex), Len(tokens(tokenIndex)) - 1))
                                .LowerLimit = .UpperLimit
                                .UpperOperator = CType(4, FarPoint.Win.Spread.ComparisonOperator)
                                .LowerOperator = CType(4, FarPoint.Win.Spread.ComparisonOperator)
                            End With
                        ElseIf (InStr(tokens(tokenIndex), StringTable2.GetText(180519)) <> 0) Then
                            With style.Rules(ruleIndex)
                                .LowerLimit = ParseDate(Right(tokens(tokenIndex), Len(tokens(tokenIndex)) - 1))
                                style.Rules(ruleIndex).LowerOperator = CType(6, FarPoint.Win.Spread.ComparisonOperator)
                            End With
                        ElseIf (InStr(tokens(tokenIndex), StringTable2.GetText(180016)) <> 0) Then
                            With style.Rules(ruleIndex)
                                .UpperLimit = ParseDate(Right(tokens(tokenIndex), Len(tokens(tokenIndex)) - 1))
                                style.Rules(ruleIndex).UpperOperator = CType(7, FarPoint.Win.Spread.ComparisonOperator)
                            End With
                        ElseIf UCase(tokens(tokenIndex)) = StringTable2.GetText(513717) Then
                            ' Every token in the rule, not only this one, is tried as a colour.
                            ' Each one that parses overwrites DefaultColor, so the last wins, and
                            ' it also sets the rule's lower operator to code 0.
                            For colorIndex = 1 To tokenCount
                                color = SpreadHelpers.ParseColor(tokens(colorIndex), noColor)
                                If color <> noColor Then
                                    style.DefaultColor = color
                                    style.Rules(ruleIndex).LowerOperator = CType(0, FarPoint.Win.Spread.ComparisonOperator)
                                End If
                            Next colorIndex
                        Else
                            ' Any other token is read as the rule's cell colour; if it does not
                            ' parse, CellColor stays noColor.
                            With style.Rules(ruleIndex)
                                .CellColor = SpreadHelpers.ParseColor(tokens(tokenIndex), noColor)
                            End With
                        End If
                    Next tokenIndex
                End If

                ' Once all tokens are removed, the leftover text is the label, and an empty one is
                ' replaced by a fixed text from the string table.
                If part = "" Then
                    part = StringTable2.GetText(24269)
                End If

                style.Rules(ruleIndex).Label = part
            Next ruleIndex
        Catch ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns transformType's function of value, minus offset. Example: code 10, value 3, offset 1
    ''' gives 9 - 1 = 8. An offset of 0 or the sentinel leaves the result unshifted. Case 14 can
    ''' write back to value through its late-bound call.
    ''' </summary>
    Public Function ApplyForwardTransform(ByRef transformType As Integer, ByVal offset As Double, ByRef value As Object) As Object
        Dim transformed As Double
        Dim result As Object
        Dim number As Double
        If value = -1.7E+308 Then
            result = -1.7E+308
        ElseIf transformType = 0 Then
            result = value
        Else
            result = -1.7E+308
            transformed = -1.7E+308
            ' number drives the domain checks, while the power cases raise value itself, late
            ' bound. Inputs outside a case's domain leave transformed at the sentinel; for example
            ' code 3, x to the -1/2, does this for 0 or any negative.
            number = value
            Select Case transformType
                Case 1
                    If number > 0 Then transformed = value ^ (-1.0# / 3.0#)
                Case 2
                    If number > 0 Then transformed = value ^ (-2.0# / 5.0#)
                Case 3
                    If number > 0 Then transformed = value ^ (-1.0# / 2.0#)
                Case 4
                    If number > 0 Then transformed = value ^ (-2.0# / 3.0#)
                Case 5
                    If number <> 0 Then transformed = 1.0# / number
                Case 6
                    If number <> 0 Then transformed = 1.0# / (number * number)
                Case 7
                    If number <> 0 Then transformed = 1.0# / (number * number * number)
                Case 8
                    ' Inputs of 70 or more give the sentinel instead of 10 to that power; an input
                    ' of 2 gives 100.
                    If number < 70 Then transformed = 10.0# ^ number
                Case 9
                    transformed = number * number * number
                Case 10
                    transformed = number * number
                Case 11
                    If number > 0 Then transformed = value ^ (2.0# / 3.0#)
                Case 12
                    If number >= 0 Then transformed = Math.Sqrt(number)
                Case 13
                    If number > 0 Then transformed = value ^ 0.4
                Case 14
                    ' Takes a cube root that keeps the sign: 0 maps to 0, and positives use the
                    ' 1/3 power.
                    If number = 0 Then
                        transformed = 0
                    ElseIf number > 0 Then
                        transformed = value ^ (1.0# / 3.0#)
                    Else
                        Dim callArgs() As Object = {value}
                        Dim copyBack() As Boolean = {True}
                        ' For negatives, value is passed by reference to a Math method named in
                        ' the string table, and any changed argument is copied back to value. The
                        ' result is the negated cube root of what that method returns.
                        Dim mathResult As Object = NewLateBinding.LateGet(Nothing, GetType(Math), StringTable2.GetText(166521), callArgs, Nothing, Nothing, copyBack)
                        If copyBack(0) Then value = callArgs(0)
                        transformed = -(mathResult ^ (1.0# / 3.0#))
                    End If
                Case Else
                    transformed = number
            End Select
            ' The offset is applied only after a successful transform, so the sentinel is never
            ' shifted.
            If transformed <> -1.7E+308 Then
                If (offset = -1.7E+308) Or (offset = 0) Then
                    result = transformed
                Else
                    result = transformed - offset
                End If
            End If
        End If
        ApplyForwardTransform = result
    End Function

    ''' <summary>
    ''' Maps a transformed value back to the original scale for the same codes: code 1 gives y to
    ''' the -3, code 8 gives log10, and code 12 gives the square. It takes no offset, so value is
    ''' inverted exactly as passed, and out-of-domain inputs return the sentinel.
    ''' </summary>
    Public Function ApplyInverseTransform(ByRef transformType As Integer, ByRef value As Object) As Object
        Dim transformed As Double
        Dim result As Object
        Dim number As Double
        If value = -1.7E+308 Then
            result = -1.7E+308
        ElseIf transformType = 0 Then
            result = value
        Else
            result = -1.7E+308
            transformed = -1.7E+308
            number = value
            Select Case transformType
                Case 1
                    If number <> 0 Then transformed = 1.0# / (number * number * number)
                Case 2
                    ' Undoes x to the -2/5 by raising to the -5/2; for an input of 4 this is 1 /
                    ' (16 × 2) = 1/32.
                    If number > 0 Then transformed = 1.0# / (number * number * Math.Sqrt(number))
                Case 3
                    If number <> 0 Then transformed = 1.0# / (number * number)
                Case 4
                    If number > 0 Then transformed = 1.0# / (number * Math.Sqrt(number))
                Case 5
                    If number <> 0 Then transformed = 1.0# / number
                Case 6
                    ' Undoes 1 over x squared, defined only for positive inputs.
                    If number > 0 Then transformed = 1.0# / Math.Sqrt(number)
                Case 7
                    ' Undoes 1 over x cubed with the absolute value's -1/3 power, so the result is
                    ' positive for either sign of input.
                    If number <> 0 Then transformed = System.Math.Pow(System.Math.Abs(number), -0.333333333333333)
                Case 8
                    If number > 0 Then transformed = MathHelper.Log10(number)
                Case 9
                    If number > 0 Then
                        transformed = number ^ 0.333333333333333
                    ElseIf number = 0 Then
                        transformed = 0
                    Else
                        ' Takes the cube root of a negative on its magnitude and then negates it,
                        ' because Math.Pow of a negative base with a fractional exponent returns
                        ' NaN.
                        transformed = -(System.Math.Pow(-number, 0.333333333333333))
                    End If
                Case 10
                    If number >= 0 Then transformed = Math.Sqrt(number)
                Case 11
                    If number >= 0 Then transformed = number * Math.Sqrt(number)
                Case 12
                    transformed = number * number
                Case 13
                    If number >= 0 Then transformed = number * number * Math.Sqrt(number)
                Case 14
                    transformed = number * number * number
                Case Else
                    transformed = number
            End Select
            ' A case that left the sentinel in place returns the sentinel.
            If transformed <> -1.7E+308 Then result = transformed
        End If
        ApplyInverseTransform = result
    End Function

End Module
End Namespace

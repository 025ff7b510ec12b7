Namespace Charting
Partial Friend NotInheritable Class ExpressionParser

    ''' <summary>
    ''' Reads a function name ending at the next "(" and replaces it with its code from
    ''' Tolerances.Functions, then adds it as a token. An unknown name sets _errorMessage and adds
    ''' no token.
    ''' </summary>
    Private Sub ReadFunctionCall()
        OpenParenPos = InStr(FormulaPos, Formula, "(")
        TokenText = Mid(Formula, FormulaPos + 1, OpenParenPos - FormulaPos - 1)
        ' Leaves FormulaPos on the "(" so that reading resumes at the first argument.
        FormulaPos = FormulaPos + Len(TokenText) + 1
        FunctionIndex = 0
        For _searchIndex = 1 To Tolerances.NFUN
            If Tolerances.Functions(_searchIndex).Name = TokenText Then
                TokenText = Tolerances.Functions(_searchIndex).Code
                FunctionIndex = _searchIndex
                Exit For
            End If
        Next
        If FunctionIndex = 0 Then
            _errorMessage = Tolerances.MessageTable(533) + "'" + TokenText + "'" + Tolerances.MessageTable(534)
            Exit Sub
        End If
        'Test to see if we have function arguments with parens in them
        'This can only work with functions returning values
        '    and taking a fixed number of arguments
        If InStr("RORIRCRDBITBIDBTE", TokenText) > 0 Then
            ' ParenDepth is the paren depth, starting at 1 inside the call. The scan stops at
            ' the matching ")", and separators inside nested parens are not counted.
            SeparatorCount = 0 : ScanPos = FormulaPos + 1 : ParenDepth = 1
            RangeText = Formula
            Do While ParenDepth > 0
                ScanChar = Mid(Formula, ScanPos, 1)
                If ScanChar = "(" Then ParenDepth = ParenDepth + 1
                If ScanChar = ")" Then ParenDepth = ParenDepth - 1
                If ScanChar = ValueModule.DefaultCode And ParenDepth = 1 Then SeparatorCount = SeparatorCount + 1
                ' ParseIntervalBounds adds RangeSpan to the count and returns in RangeEndPos
                ' where to resume. The -1 offsets the increment below.
                If ScanChar = "|" And ParenDepth = 1 Then
                    MarkerPos = ScanPos
                    FormulaHelpers.ParseIntervalBounds(RangeText, ColumnLimit, MarkerPos, RangeSpan, RangeFirst, RangeLast, RangeCommaPos, RangeEndPos, _errorMessage)
                    If _errorMessage > "" Then Exit Sub
                    SeparatorCount = SeparatorCount + RangeSpan
                    ScanPos = RangeEndPos - 1
                End If
                ScanPos = ScanPos + 1
            Loop
        End If
        TokenIndex = TokenIndex + 1
        Tokens(TokenIndex) = TokenText
        'add change col number if a ranging function is used
        If InStr("RORIRCRDBITBIDBTE", TokenText) > 0 Then
            ' For example, a code with two top-level separators becomes the code followed by "2".
            Tokens(TokenIndex) = TokenText & SeparatorCount
        End If
    End Sub

    ''' <summary>
    ''' NextStackSlot is the next free stack slot and NextOutputSlot the next free output slot.
    ''' </summary>
    Private Sub ToPostfix()
        TokenIndex = 1 : NextOutputSlot = 1 : NextStackSlot = 1 : NextValueSlot = 1
        Do While TokenIndex <= TokenCount
            CurrentToken = Tokens(TokenIndex)
            TokenKind = FormulaHelpers.ClassifyOperator(CurrentToken)
            Select Case TokenKind
                Case ResourceStrings.GetString(513502), ResourceStrings.GetString(413405), ResourceStrings.GetString(413396)
                    'constants and cell refs should be printed immediately
                    PostfixTokens(NextOutputSlot) = CurrentToken
                    NextOutputSlot = NextOutputSlot + 1
                Case "("
                    'open parens go on the stack
                    OperatorStack(NextStackSlot) = CurrentToken
                    NextStackSlot = NextStackSlot + 1
                Case ")"
                    'close parens dumps the stack down to the next open paren
                    NextStackSlot = NextStackSlot - 1
                    If NextStackSlot < 0 Then
                        Error 244
                    Else
                        Do Until OperatorStack(NextStackSlot) = "(" Or OperatorStack(NextStackSlot) = ValueModule.DefaultCode
                            PostfixTokens(NextOutputSlot) = OperatorStack(NextStackSlot)
                            NextOutputSlot = NextOutputSlot + 1
                            NextStackSlot = NextStackSlot - 1
                            If NextStackSlot < 0 Then Error 244
                        Loop
                    End If
                ' A separator flushes the current argument. Unlike ")", it keeps the enclosing "("
                ' on the stack by advancing NextStackSlot again, and the separator itself is
                ' neither output nor pushed.
                Case ValueModule.DefaultCode
                    'to fix range problem
                    NextStackSlot = NextStackSlot - 1
                    If NextStackSlot < 0 Then
                        Error 244
                    Else
                        Do Until OperatorStack(NextStackSlot) = "(" Or OperatorStack(NextStackSlot) = ValueModule.DefaultCode
                            PostfixTokens(NextOutputSlot) = OperatorStack(NextStackSlot)
                            NextOutputSlot = NextOutputSlot + 1
                            NextStackSlot = NextStackSlot - 1
                            If NextStackSlot < 0 Then Error 244
                        Loop
                        NextStackSlot = NextStackSlot + 1
                    End If
                Case Else
                    'occurs with range , or + or any other operator
                    StackedIndex = NextStackSlot - 1
                    If StackedIndex < 1 Then StackedIndex = 1
                    StackedOperator = OperatorStack(StackedIndex)
                    ' Precedence is taken from the position of the operator's first character in
                    ' OperatorChars, so Functions entries must line up with that string. A
                    ' character not in it gives index 0.
                    TokenPrecedence = Tolerances.Functions(InStr(Tolerances.OperatorChars, Left(CurrentToken, 1))).Precedence
                    ' Equal precedence also pops, so operators of one level group left to right.
                    Do While Tolerances.Functions(InStr(Tolerances.OperatorChars, Left(StackedOperator, 1))).Precedence >= TokenPrecedence And NextStackSlot > 1 And StackedOperator <> ")" And StackedOperator <> "(" And StackedOperator <> ValueModule.DefaultCode
                        PostfixTokens(NextOutputSlot) = StackedOperator
                        NextOutputSlot = NextOutputSlot + 1
                        NextStackSlot = NextStackSlot - 1
                        If NextStackSlot < 0 Then
                            Error 244
                        Else
                            StackedOperator = OperatorStack(NextStackSlot)
                            StackedIndex = NextStackSlot - 1
                            If StackedIndex < 1 Then StackedIndex = 1
                            StackedOperator = OperatorStack(StackedIndex)
                        End If
                    Loop
                    OperatorStack(NextStackSlot) = CurrentToken
                    NextStackSlot = NextStackSlot + 1
            End Select
            TokenIndex = TokenIndex + 1
        Loop
        ' Operators left on the stack are emitted, and leftover parens and separators are dropped.
        Do While NextStackSlot > 0
            NextStackSlot = NextStackSlot - 1
            If OperatorStack(NextStackSlot) <> ")" And OperatorStack(NextStackSlot) <> "(" And OperatorStack(NextStackSlot) <> ValueModule.DefaultCode Then
                PostfixTokens(NextOutputSlot) = OperatorStack(NextStackSlot)
                NextOutputSlot = NextOutputSlot + 1
            End If
        Loop
        ' NextOutputSlot is one past the last output, so 3 output tokens give NextOutputSlot 4 and
        ' LastPostfixIndex 2.
        LastPostfixIndex = NextOutputSlot - 2
    End Sub

    ''' <summary>
    ''' This appends to TokenText, so the caller must already have put the operand's first
    ''' character there.
    ''' </summary>
    Private Sub ReadOperand()
        ' in this routine, we parse a constant and put it in our token list
        Dim validChars As String
        validChars = ResourceStrings.GetString(171998) + Tolerances.Separator + ResourceStrings.GetString(523240)
        ScanLimit = Len(Formula)
        NextChar = Mid(Formula, FormulaPos + 1, 1)
        ' Past the end, Mid returns "" and InStr with an empty search string returns 1. The length
        ' check is therefore what ends the loop at the end of the text.
        Do While InStr(validChars, NextChar) > 0 And ScanLimit >= FormulaPos
            TokenText = TokenText + NextChar
            FormulaPos = FormulaPos + 1
            ' This character also pulls the following character into the constant, whether or not
            ' that character is valid.
            If NextChar = ResourceStrings.GetString(276859) Then
                TokenText = TokenText & Mid(Formula, FormulaPos + 1, 1)
                FormulaPos = FormulaPos + 1
            End If
            NextChar = Mid(Formula, FormulaPos + 1, 1)
        Loop
        FormulaPos = FormulaPos + 1
        TokenIndex = TokenIndex + 1
        Tokens(TokenIndex) = TokenText
        ' handle null constant
        If Tokens(TokenIndex) = Tolerances.Separator Then Tokens(TokenIndex) = Format(-1.7E+308)
    End Sub

    ''' <summary>
    ''' Separators and ")" are always single-character tokens. Any other operator absorbs following
    ''' "$", "!" and "&amp;" characters.
    ''' </summary>
    Private Sub ReadOperator()
        If TokenText <> ValueModule.DefaultCode And TokenText <> ")" Then
            NextChar = Mid(Formula, FormulaPos + 1, 1)
            Do While NextChar = "$" Or NextChar = "!" Or NextChar = "&"
                ' The same character twice in a row sets _errorMessage and adds no token.
                If TokenText = NextChar Then
                    _errorMessage = Tolerances.MessageTable(494) + "'" + NextChar + "' cannot precede a space"
                    Exit Sub
                Else
                    TokenText = TokenText + NextChar
                    FormulaPos = FormulaPos + 1
                    NextChar = Mid(Formula, FormulaPos + 1, 1)
                End If
            Loop
            'convert possible multiple operators
            If TokenText = ResourceStrings.GetString(523268) Or TokenText = ">=" Then
                TokenText = ResourceStrings.GetString(523273)
            ElseIf TokenText = ResourceStrings.GetString(523276) Or TokenText = "=>" Then
                TokenText = ResourceStrings.GetString(175841)
                'convert < > to <>
            ElseIf TokenText = ResourceStrings.GetString(523281) Or TokenText = "><" Then
                TokenText = ResourceStrings.GetString(523286)
            ElseIf Len(TokenText) > 1 Then
                _errorMessage = Tolerances.MessageTable(495)
                Exit Sub
            End If
        End If
        FormulaPos = FormulaPos + 1
        TokenIndex = TokenIndex + 1
        Tokens(TokenIndex) = TokenText
    End Sub

End Class
End Namespace

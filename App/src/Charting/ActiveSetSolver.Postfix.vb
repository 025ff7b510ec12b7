' Turns model text into tokens, then rearranges them into postfix order, and clamps solver
' parameters to their bounds. Each Read routine consumes characters of ModelText from
' CharPosition, raises ErrorCount and stores one entry in InfixTokens. On bad input it sets
' Message and returns. ConvertToPostfix then walks InfixTokens(1 To TokenCount) with OperatorStack
' and fills PostfixTokens and PostfixLength. UpdateBounds sets ParameterStatus flags, recounts
' FixedParameterCount and copies each value into StepStartValues.
Namespace Charting
Partial Friend NotInheritable Class ActiveSetSolver

	Private Sub ConvertToPostfix()
		ErrorCount = 1
		Category = 1
		Index = 1
		Level = 1
		' ErrorCount is the read position in InfixTokens, Category the next free slot in
		' PostfixTokens and Index the next free slot in OperatorStack, and each starts at 1.
		Do While ErrorCount <= TokenCount
			CurrentToken = InfixTokens(ErrorCount)
			ClassifyPrefix()
			' Tokens whose classified prefix matches either text are operands and go straight to
			' the output in PostfixTokens.
			If TokenClass = StringTable2.GetText(513502) Or TokenClass = StringTable2.GetText(413405) Then
				PostfixTokens(Category) = CurrentToken
				Category = Category + 1
			ElseIf CurrentToken = StringTable2.GetText(37187) Then
				OperatorStack(Index) = CurrentToken
				Index = Index + 1
			ElseIf CurrentToken = StringTable2.GetText(36886) Then
				Index = Index - 1
				If Index < 0 Then
					' Index is the next free slot in OperatorStack, so after the decrement OperatorStack(Index) is
					' the top of the stack.
					Error 244
				End If
				' The matching opener is left at OperatorStack(Index) and is overwritten by the next push,
				' so it never reaches the output.
				Do While OperatorStack(Index) <> StringTable2.GetText(37187) And OperatorStack(Index) <> ValueModule.DefaultCode
					PostfixTokens(Category) = OperatorStack(Index)
					Category = Category + 1
					Index = Index - 1
					If Index < 0 Then
						Error 244
					End If
				Loop
			Else
				' StackTop is clamped to 1, so an empty stack (Index 1) reads slot 1 rather than
				' slot 0.
				StackTop = Index - 1
				If StackTop < 1 Then
					StackTop = 1
				End If
				TopOperator = OperatorStack(StackTop)
				' A first character missing from OperatorChars makes InStr return 0, so Precedences(0)
				' gives its precedence.
				TokenPrecedence = Precedences(InStr(OperatorChars, Strings.Left(CurrentToken, 1)))
				' Stacked operators move to the output while their precedence is at least that of
				' the incoming token, so equal precedence groups left to right. The walk stops at
				' an opener, a closer, ValueModule.DefaultCode or when Index reaches 1.
				Do While Precedences(InStr(OperatorChars, Strings.Left(TopOperator, 1))) >= TokenPrecedence And Index > 1 _
					And TopOperator <> StringTable2.GetText(36886) And TopOperator <> StringTable2.GetText(37187) And TopOperator <> ValueModule.DefaultCode
					PostfixTokens(Category) = TopOperator
					Category = Category + 1
					Index = Index - 1
					If Index < 0 Then
						Error 244
					End If
					TopOperator = OperatorStack(Index)
					StackTop = Index - 1
					If StackTop < 1 Then
						StackTop = 1
					End If
					TopOperator = OperatorStack(StackTop)
				Loop
				' The incoming operator is pushed only after every higher or equal operator above
				' it has been output.
				OperatorStack(Index) = CurrentToken
				Index = Index + 1
			End If
		ErrorCount = ErrorCount + 1
		Loop

		' Draining goes down to OperatorStack(0), which no push in this routine writes.
		Do While Index > 0
			Index = Index - 1
			PostfixTokens(Category) = OperatorStack(Index)
			Category = Category + 1
		Loop

		' For "a + b", PostfixTokens holds a, b, +, then the OperatorStack(0) copy. Category ends at 5, so PostfixLength is 3
		' and leaves out that last entry.
		PostfixLength = Category - 2
	End Sub

	Private Sub ReadQuotedToken()
		Pass = Len(ModelText)
		NextChar = Mid(ModelText, CharPosition + 1, 1)
		' Mid past the end of ModelText returns an empty string, which InStr reports as found, so
		' the Pass check is what stops the loop at the end of the text.
		Do While InStr(StringTable2.GetText(171998) + ReportSettings.Separator + StringTable2.GetText(826397), NextChar) > 0 And Pass >= CharPosition
			CurrentChar = CurrentChar + NextChar
			CharPosition = CharPosition + 1
			' The character after this one is taken whatever it is, so it cannot end the token.
			If NextChar = StringTable2.GetText(276859) Then
				CurrentChar = CurrentChar + Mid(ModelText, CharPosition + 1, 1)
				CharPosition = CharPosition + 1
			End If
			NextChar = Mid(ModelText, CharPosition + 1, 1)
		Loop

		CharPosition = CharPosition + 1
		ErrorCount = ErrorCount + 1
		InfixTokens(ErrorCount) = CurrentChar
		' A token made of the separator alone is stored as the text of -1.7E+308 instead.
		If InfixTokens(ErrorCount) = ReportSettings.Separator Then
			InfixTokens(ErrorCount) = Trim(CStr(-1.7E+308))
		End If

		' The token is already stored when this check runs, so a rejected token still occupies its
		' InfixTokens entry while Message is set.
		FormatHelpers.CountOccurrences(CurrentChar, StringTable2.GetText(512915), Flags)
		If Flags > 1 Then
			Message = StringTable2.GetText(724573)
			Exit Sub
		End If
	End Sub

	Private Sub ReadLogicalOperator()

		' A closer is stored as a one-character token without reading further.
		If CurrentChar <> StringTable2.GetText(36886) Then
			NextChar = Mid(ModelText, CharPosition + 1, 1)

			' Characters from this set are merged into CurrentChar. A single character followed by
			' itself is rejected through Message.
			Do While NextChar = StringTable2.GetText(180058) Or NextChar = StringTable2.GetText(180519) Or NextChar = StringTable2.GetText(180016)
				If CurrentChar = NextChar Then
					Message = StringTable2.GetText(826650) + NextChar + StringTable2.GetText(523263)
					Exit Sub
				End If
				CurrentChar = CurrentChar + NextChar
				CharPosition = CharPosition + 1
				NextChar = Mid(ModelText, CharPosition + 1, 1)
			Loop

			' Each of three pairs of combined spellings collapses to one token text. Any other
			' combination longer than one character sets Message.
			If CurrentChar = StringTable2.GetText(523268) Or CurrentChar = StringTable2.GetText(185432) Then
				CurrentChar = StringTable2.GetText(523273)
			ElseIf CurrentChar = StringTable2.GetText(523276) Or CurrentChar = StringTable2.GetText(185437) Then
				CurrentChar = StringTable2.GetText(175841)
			ElseIf CurrentChar = StringTable2.GetText(523281) Or CurrentChar = StringTable2.GetText(185442) Then
				CurrentChar = StringTable2.GetText(523286)
			ElseIf Len(CurrentChar) > 1 Then
				Message = StringTable2.GetText(724713)
				Exit Sub
			End If
		End If

		CharPosition = CharPosition + 1
		ErrorCount = ErrorCount + 1
		InfixTokens(ErrorCount) = CurrentChar
	End Sub

	Private Sub ReadLiteral()
		NextChar = Mid(ModelText, CharPosition + 1, 1)

		' As in ReadQuotedToken, the InputLength check ends the loop at the end of the text,
		' because InStr also accepts an empty NextChar.
		Do While InStr(StringTable2.GetText(826422), NextChar) > 0 And CharPosition <= InputLength
			CharPosition = CharPosition + 1
			CurrentChar = CurrentChar + NextChar
			NextChar = Mid(ModelText, CharPosition + 1, 1)
		Loop
		VariableCount = VariableCount + 1

		CharPosition = CharPosition + 1
		ErrorCount = ErrorCount + 1
		InfixTokens(ErrorCount) = CurrentChar
		FormatHelpers.StripChars(CurrentChar, StringTable2.GetText(498776))
		' InfixTokens keeps the raw text; only the stripped copy is range-checked, from 1 to
		' SortColumnIndex.
		VariableColumns(VariableCount) = CInt(MathHelper.ParseIntegerPart(CurrentChar))

		' With SortColumnIndex 4, a parsed 0 or 5 sets Message, while 1 through 4 pass.
		If VariableColumns(VariableCount) < 1 Or VariableColumns(VariableCount) > ReportSettings.SortColumnIndex Then
			Message = StringTable2.GetText(724760) + CStr(VariableColumns(VariableCount)) + StringTable2.GetText(1067652)
			Exit Sub
		End If
	End Sub

	Private Sub ReadFunctionName()
		' The three characters after CharPosition form the name and replace whatever CurrentChar
		' held.
		CurrentChar = Mid(ModelText, CharPosition + 1, 3)
		CharPosition = CharPosition + 4

		For ColumnIndex = 1 To FunctionCount
			If FunctionNames(ColumnIndex) = CurrentChar Then
				CurrentChar = FunctionCodes(ColumnIndex)
				' This sentinel ends the loop. With FunctionCount 5, a miss leaves ColumnIndex at 6
				' and a hit leaves 16.
				ColumnIndex = FunctionCount + 10
			End If
		Next

		' Only a miss leaves ColumnIndex below FunctionCount + 6. On a miss, CurrentChar still
		' holds the three raw characters that Message reports.
		If ColumnIndex < FunctionCount + 6 Then
			Message = StringTable2.GetText(1067681) + CurrentChar + StringTable2.GetText(1067700)
			Exit Sub
		End If
		ErrorCount = ErrorCount + 1
		InfixTokens(ErrorCount) = CurrentChar
	End Sub

	Private Sub UpdateBounds()
		' After the pass, FixedParameterCount counts parameters whose flag is 0.
		FixedParameterCount = ParameterCount

		' Each parameter with a nonzero flag is reset to 1 and counted as free before the bound
		' checks.
		For CharCode = 1 To ParameterCount
			If ParameterStatus(CharCode) <> 0 Then
				ParameterStatus(CharCode) = 1
				FixedParameterCount = FixedParameterCount - 1
				' A value at or below its lower bound is clamped and flagged -2. The optional
				' report line comes first, so it shows the unclamped value.
				If ParameterValues(CharCode) <= LowerBounds(CharCode) Then
					If ShowIterations = 1 Then
						' WriteSummaryTable runs once CurrentCount has reached MaxCount, before
						' the next cell is written.
						If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
							WriteSummaryTable()
						End If
						ReportPrinter.WriteCell(Items(CharCode) + StringTable2.GetText(824062) + CStr(CSng(ParameterValues(CharCode))) + StringTable2.GetText(819697) + CStr(CSng(LowerBounds(CharCode))), 0, HeData)
					End If
					ParameterValues(CharCode) = LowerBounds(CharCode)
					ParameterStatus(CharCode) = -2
				End If
				If ParameterValues(CharCode) >= UpperBounds(CharCode) Then
					If ShowIterations = 1 Then
						If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
							WriteSummaryTable()
						End If
						ReportPrinter.WriteCell(Items(CharCode) + StringTable2.GetText(824062) + CStr(CSng(ParameterValues(CharCode))) + StringTable2.GetText(819697) + CStr(CSng(UpperBounds(CharCode))), 0, HeData)
					End If
					' A -2 flag here means the value was just clamped to a lower bound that is not
					' below the upper bound. For example, with value 2 and both bounds 3, the flag
					' becomes -2 and then 0, and the parameter is counted as fixed again.
					If ParameterStatus(CharCode) > -2 Then
						ParameterValues(CharCode) = UpperBounds(CharCode)
						ParameterStatus(CharCode) = -1
					Else
						ParameterStatus(CharCode) = 0
						FixedParameterCount = FixedParameterCount + 1
						If ShowIterations = 1 Then
							If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
								WriteSummaryTable()
							End If
							ReportPrinter.WriteCell(StringTable2.GetText(824087) + Items(CharCode) + StringTable2.GetText(824120) + CStr(CSng(UpperBounds(CharCode))), 0, HeData)
						End If
					End If
				End If
			End If

			' Each parameter, flagged or not, has its value after clamping copied into
			' StepStartValues.
			StepStartValues(CharCode) = ParameterValues(CharCode)
		Next
	End Sub
End Class
End Namespace

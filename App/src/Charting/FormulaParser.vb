' Turns a formula over report columns into a postfix token list and evaluates it per row, and also
' rewrites condition strings so that date text compared with date-kind columns becomes an OLE
' Automation date number. ParseFormula normalises the text, replaces column labels with column
' codes, records column sections and tokenizes, then calls ToPostfix and keeps a copy of the
' postfix list in SavedPostfix. Evaluate must run after ParseFormula on the same CalcState: it
' restores Postfix from that copy, loads the section values for the current row and feeds the
' tokens to FormulaHelpers. SplitArguments and TryParseCondition take a prefixed string apart into
' 1-based condition and value arrays, and JoinClauses and BuildCriteria assemble such arrays back
' into text.
Option Strict Off
Option Explicit On
Namespace Charting
Module FormulaParser

	''' <summary>
	''' Converts state.Tokens(1..TokenCount) into postfix order in state.Postfix, using state.Stack
	''' as the operator stack. Operands keep their input order, and an operator waits on the stack
	''' until a token of lower priority, or a closing token, flushes it. Example with operands x, y,
	''' z and operators p (priority 1) and q (priority 2): x p y q z gives x y z q p, while x q y p
	''' z gives x y q z p.
	''' </summary>
	Public Sub ToPostfix(ByRef state As ImportSettings.CalcState)
		Dim j As Integer
		Dim outPos As Integer
		Dim stackPos As Integer
		Dim token As String
		Dim kind As String
		Dim below As Integer
		Dim tokenPriority As Integer
		Dim top As String

		' Both indexes start at 1 and point at the next free slot.
		outPos = 1
		stackPos = 1
		For j = 1 To state.TokenCount
			token = state.Tokens(j)
			kind = FormulaHelpers.ClassifyOperator(token)
			Select Case kind
				' Tokens of these three kinds are operands and go straight to the output, so their
				' relative order in Postfix is the same as in Tokens; Evaluate relies on that when
				' it reads state.Values in sequence.
				Case StringTable2.GetText(513502), StringTable2.GetText(413405), StringTable2.GetText(413396)
					state.Postfix(outPos) = token
					outPos += 1
				' An opening token is pushed as a marker that stops the flushing loops below.
				Case StringTable2.GetText(37187)
					state.Stack(stackPos) = token
					stackPos += 1
				' A closing token pops operators to the output until the nearest opening marker or
				' DefaultCode marker. The marker is left at stackPos, which is now the next free
				' slot, so the next push overwrites it and the group is closed.
				Case StringTable2.GetText(36886)
					stackPos -= 1
					' The Error statement raises run-time error 244 when the pops run below slot
					' zero.
					If stackPos < 0 Then
						Error 244
					End If
					While (state.Stack(stackPos) <> StringTable2.GetText(37187)) And (state.Stack(stackPos) <> ValueModule.DefaultCode)
						state.Postfix(outPos) = state.Stack(stackPos)
						outPos += 1
						stackPos -= 1
						If stackPos < 0 Then
							Error 244
						End If
					End While
				' A DefaultCode token flushes the same way as a closing token, but the final
				' stackPos += 1 keeps the marker it stopped at on the stack, so the enclosing
				' group stays open for the next argument.
				Case ValueModule.DefaultCode
					stackPos -= 1
					If stackPos < 0 Then
						Error 244
					End If
					While (state.Stack(stackPos) <> StringTable2.GetText(37187)) And (state.Stack(stackPos) <> ValueModule.DefaultCode)
						state.Postfix(outPos) = state.Stack(stackPos)
						outPos += 1
						stackPos -= 1
						If stackPos < 0 Then
							Error 244
						End If
					End While
					stackPos += 1
				Case Else
					' Any other token is an operator. below is clamped to 1 so an empty stack
					' reads slot 1 instead of slot 0.
					below = stackPos - 1
					If below < 1 Then
						below = 1
					End If
					top = state.Stack(below)
					' Priority comes from ReportSettings.Symbols, indexed by the position of the
					' token's first character in SymbolChars; a character missing from SymbolChars
					' gives InStr 0 and so Symbols(0).
					tokenPriority = ReportSettings.Symbols(InStr(ReportSettings.SymbolChars, Left(token, 1), CompareMethod.Binary)).Priority
					' Pops while the operator on top has equal or higher priority, so operators of
					' equal priority leave in left-to-right order; markers and an empty stack
					' (stackPos = 1) end the loop.
					While (ReportSettings.Symbols(InStr(ReportSettings.SymbolChars, Left(top, 1), CompareMethod.Binary)).Priority >= tokenPriority) And (stackPos > 1) And (top <> StringTable2.GetText(36886)) And (top <> StringTable2.GetText(37187)) And (top <> ValueModule.DefaultCode)
						state.Postfix(outPos) = top
						outPos += 1
						stackPos -= 1
						If stackPos < 0 Then
							Error 244
						End If
						top = state.Stack(stackPos)
						below = stackPos - 1
						If below < 1 Then
							below = 1
						End If
						top = state.Stack(below)
					End While
					state.Stack(stackPos) = token
					stackPos += 1
			End Select
		Next j

		' After the last token the remaining entries are emitted from stackPos - 1 down to slot 0,
		' in reverse push order, with opening, closing and DefaultCode markers skipped.
		While stackPos > 0
			stackPos -= 1
			If (state.Stack(stackPos) <> StringTable2.GetText(36886)) And (state.Stack(stackPos) <> StringTable2.GetText(37187)) And (state.Stack(stackPos) <> ValueModule.DefaultCode) Then
				state.Postfix(outPos) = state.Stack(stackPos)
				outPos += 1
			End If
		End While
		' Evaluate and the SavedPostfix copy in ParseFormula both loop up to PostfixCount.
		state.PostfixCount = outPos - 2
	End Sub

	''' <summary>
	''' Computes state.Result for the current row from the postfix list prepared by ParseFormula.
	''' Section values are copied into state.Values in section order, and the postfix list is
	''' restored from SavedPostfix. Each token either pushes onto state.EvalStack or, for function
	''' tokens, is handed to FormulaHelpers.EvaluateFunction together with that stack. The result is
	''' the entry at stackPos - 1 after the last token. An error from a helper leaves text in
	''' state.ErrorText and returns early without setting Result.
	''' </summary>
	Public Sub Evaluate(ByRef state As ImportSettings.CalcState, ByRef context As ImportSettings.EvalContext, ByRef values As Object())
		Dim valueIndex As Integer
		Dim j As Integer
		Dim stackPos As Integer
		Dim readPos As Integer
		Dim token As String
		Dim kind As String
		Dim rangeText As String
		Dim part As Integer
		Dim rangePos As Integer
		Dim rangeFirst, rangeLast, rangeExtra, rangeEnd As Integer
		Dim funcPos, funcCount, funcFlag As Integer
		Dim arg1, arg2, arg3, arg4 As Object

		' PassCount is reset to 1 here, so the outer loop body runs exactly once per call.
		state.PassCount = 1
		For pass As Integer = 1 To state.PassCount
			valueIndex = 0
			For j = 1 To state.SectionCount
				' A section with EndIndex 0 is a single column and fills one slot; otherwise each
				' column from StartIndex to EndIndex fills one slot. Example: sections 4 and 2..3
				' fill Values(1..3) with values(4), values(2) and values(3).
				If state.Sections(j).EndIndex = 0 Then
					valueIndex += 1
					' Rows past context.RowLimit get -1.7E+308 instead of the column value;
					' ParseFormula gives a token made only of the separator the text of this same
					' number.
					If context.CurrentRow <= context.RowLimit Then
						state.Values(valueIndex) = values(state.Sections(j).StartIndex)
					Else
						state.Values(valueIndex) = -1.7E+308
					End If
				Else
					For i As Integer = state.Sections(j).StartIndex To state.Sections(j).EndIndex
						valueIndex += 1
						If context.CurrentRow <= context.RowLimit Then
							state.Values(valueIndex) = values(i)
						Else
							state.Values(valueIndex) = -1.7E+308
						End If
					Next i
				End If
			Next j
			' Because state.Postfix is passed to EvaluateFunction, it is refilled from the saved
			' copy so that each call starts from the list ParseFormula produced.
			For j = 1 To state.PostfixCount
				state.Postfix(j) = state.SavedPostfix(j)
			Next j
			' readPos walks state.Values in the order the range tokens appear. This matches the
			' fill order above because ToPostfix keeps operands in input order and ParseFormula
			' numbers sections in token order.
			stackPos = 1
			readPos = 0
			For j = 1 To state.PostfixCount
				token = state.Postfix(j)
				kind = FormulaHelpers.ClassifyOperator(token)
				Select Case kind
					Case StringTable2.GetText(513502)
						state.EvalStack(stackPos) = token
						stackPos += 1
					Case StringTable2.GetText(413396)
						' The constant index is read from the second to fourth characters of the
						' token and looks up state.Constants, filled by SplitArgumentList in
						' ParseFormula.
						state.EvalStack(stackPos) = state.Constants(CInt(MathHelper.ParseIntegerPart(Mid(token, 2, 3))))
						stackPos += 1
					Case StringTable2.GetText(413405)
						rangeText = token
						part = 0
						' A range token containing the 318739 marker spans several columns.
						' ParseIntervalBounds returns rangeFirst and rangeLast, and one value is
						' pushed per column, each taken from the next slot of state.Values.
						' Example: bounds 2 and 4 push three consecutive values.
						rangePos = InStr(rangeText, StringTable2.GetText(318739), CompareMethod.Binary)
						If rangePos > 0 Then
							FormulaHelpers.ParseIntervalBounds(rangeText, ReportSettings.SortColumnIndex, rangePos, part, rangeFirst, rangeLast, rangeExtra, rangeEnd, state.ErrorText)
							If state.ErrorText > "" Then Exit Sub
							For i As Integer = rangeFirst To rangeLast
								readPos += 1
								state.EvalStack(stackPos) = state.Values(readPos)
								stackPos += 1
							Next i
						Else
							readPos += 1
							state.EvalStack(stackPos) = state.Values(readPos)
							stackPos += 1
						End If
					Case StringTable2.GetText(498253)
						' EvaluateFunction receives the evaluation stack, stackPos and the loop
						' index j by reference, so the value read at stackPos - 1 after the loop
						' depends on what it leaves there; funcPos, arg1 to arg4, funcCount and
						' funcFlag carry over between its calls in this pass.
						FormulaHelpers.EvaluateFunction(funcPos, arg1, arg2, arg3, arg4, funcCount, j, state.Postfix, state.EvalStack, stackPos, token, state.ErrorText, state.ColumnValues, funcFlag)
						If Len(state.ErrorText) > 0 Then Exit Sub
				End Select
			Next j
			state.Result = state.EvalStack(stackPos - 1)
		Next pass
	End Sub

	''' <summary>
	''' Prepares state for Evaluate from state.Formula. It expands named ranges and argument
	''' constants, marks and lowercases function names, checks some markers and replaces column
	''' labels with column codes. It then sets LastRow and RowLimit, rejects leftover text, and
	''' tokenizes into state.Tokens and state.Sections. Finally it calls ToPostfix and saves the
	''' result in SavedPostfix. Each failing step writes state.ErrorText and exits, so callers must
	''' check ErrorText and StatusCode before calling Evaluate.
	''' </summary>
	Public Sub ParseFormula(ByRef state As ImportSettings.CalcState, ByRef context As ImportSettings.EvalContext)
		Dim lowerName As String
		Dim part As Integer
		Dim ch As String
		Dim termCount As Integer
		Dim formulaCopy As String
		Dim funcName As String
		Dim nameChars As String
		Dim numberChars As String
		Dim startCol, endCol As Double
		Dim pos As Integer
		Dim token As String
		Dim rangeFirst, rangeLast, rangeExtra, rangeEnd As Integer
		Dim scanPos As Integer
		Dim startText, endText As String
		Dim nextChar As String
		Dim found As Integer
		Dim chunk As String
		Dim newChunk As String
		Dim formulaLen As Integer
		Dim quoteOpen As Integer
		Dim k As Integer
		Dim code As Integer
		Dim textLen As Integer
		Dim lastRow As Integer
		Dim labelLen As Integer
		Dim maxCol, minCol As Integer
		Dim listSize As Integer
		Dim maxLabelLen As Integer
		Dim nameLen As Integer
		Dim argCount As Integer
		Dim depth As Integer
		Dim parenPos As Integer
		Dim scanStart As Integer
		Dim mode As Integer
		Dim startLen As Integer
		Dim openPos As Integer
		Dim opChars, funcChars As String
		Dim tokenCount As Integer
		Dim label As String
		Dim columnCode As String
		Dim hasFunction As Boolean
		Dim originalFormula As String

		' The untouched formula is kept for the error message built after tokenizing.
		originalFormula = state.Formula
		FormulaHelpers.ReplaceNamedRanges(state.Formula, state.ErrorText)
		If Len(state.ErrorText) > 0 Then Exit Sub
		' SplitArgumentList fills state.Constants, which Evaluate later indexes from constant
		' tokens.
		FormulaHelpers.SplitArgumentList(state.Formula, state.ArgumentCount, state.Constants, state.ArgumentOffset, state.ErrorText)
		If Len(state.ErrorText) > 0 Then Exit Sub
		FormatHelpers.RemoveText(state.Formula, StringTable2.GetText(50052))
		state.Formula = UCase(state.Formula)
		' Exits with no error text when the cleaned formula does not compare greater than the text
		' removed above.
		If Not (state.Formula > StringTable2.GetText(50052)) Then Exit Sub
		' Initialisiere Matrizen
		ReDim state.EvalStack(context.Capacity)
		ReDim state.Stack(context.Capacity)
		ReDim state.Postfix(context.Capacity)
		' SavedPostfix stays empty until ToPostfix has run; it is sized to PostfixCount at the end
		' of this method.
		ReDim state.SavedPostfix(0)
		ReDim state.Tokens(context.Capacity)
		ReDim state.Values(context.Capacity)
		ReDim state.ColumnList(context.Capacity)
		ReDim state.Sections(context.Capacity)
		state.SectionCount = 0
		If state.ErrorText > StringTable2.GetText(50052) Then Exit Sub
		FormulaHelpers.BuildValidationMessage(1, state.Formula, state.ErrorText)
		If state.ErrorText > StringTable2.GetText(50052) Then Exit Sub
		FormulaHelpers.BuildValidationMessage(2, state.Formula, state.ErrorText)
		If state.ErrorText > StringTable2.GetText(50052) Then Exit Sub
		' Each symbol name, except the one equal to the 312981 text, that appears followed by the
		' opening marker gets the 521985 prefix, so the tokenizer below can tell a function call
		' from other text. The lowercasing is undone by the UCase that follows; only the prefix
		' stays.
		For k = 1 To ReportSettings.SymbolCount
			If ReportSettings.Symbols(k).Name <> StringTable2.GetText(312981) Then
				funcName = ReportSettings.Symbols(k).Name & StringTable2.GetText(37187)
				If InStr(state.Formula, funcName, CompareMethod.Binary) > 0 Then
					lowerName = StringTable2.GetText(521985) & LCase(funcName)
					state.Formula = FormatHelpers.ReplaceText(state.Formula, funcName, lowerName)
				End If
			End If
		Next k
		state.Formula = UCase(state.Formula)
		' Each pass takes the first 522938 occurrence, collects text up to its matching closing
		' marker by depth counting, and rewrites that chunk with 522938 replaced by 522947 and
		' wrapped in opening and closing markers. The temporary 522947 stops the same occurrence
		' from being found again, and it is turned back into 522938 once none are left.
		While InStr(state.Formula, StringTable2.GetText(522938), CompareMethod.Binary) > 0
			openPos = InStr(state.Formula, StringTable2.GetText(522938), CompareMethod.Binary)
			textLen = Len(state.Formula)
			depth = 0
			chunk = ""
			For k = openPos To textLen
				chunk = chunk & Mid(state.Formula, k, 1)
				If Mid(state.Formula, k, 1) = StringTable2.GetText(37187) Then
					depth += 1
				ElseIf Mid(state.Formula, k, 1) = StringTable2.GetText(36886) Then
					depth -= 1
					If depth = 0 Then
						' Setting k to textLen ends the For loop right after the matching closing
						' marker, so chunk ends with it.
						k = textLen
						newChunk = FormatHelpers.ReplaceText(chunk, StringTable2.GetText(522938), StringTable2.GetText(522947))
					End If
				End If
			Next k
			newChunk = StringTable2.GetText(37187) & newChunk & StringTable2.GetText(36886)
			state.Formula = FormatHelpers.ReplaceText(state.Formula, chunk, newChunk)
		End While
		If InStr(state.Formula, StringTable2.GetText(522947), CompareMethod.Binary) > 0 Then
			state.Formula = FormatHelpers.ReplaceText(state.Formula, StringTable2.GetText(522947), StringTable2.GetText(522938))
		End If
		' The 522956 marker may appear at most once; a second occurrence gives Messages(530),
		' otherwise ColumnValues gets one slot per column.
		If InStr(state.Formula, StringTable2.GetText(522956), CompareMethod.Binary) > 0 Then
			k = InStr(state.Formula, StringTable2.GetText(522956), CompareMethod.Binary)
			If InStr(k + 1, state.Formula, StringTable2.GetText(522956), CompareMethod.Binary) <> 0 Then
				state.ErrorText = ReportSettings.Messages(530)
				Exit Sub
			Else
				ReDim state.ColumnValues(ReportSettings.SortColumnIndex)
			End If
		End If
		state.Formula = FormatHelpers.ReplaceText(state.Formula, StringTable2.GetText(522965), StringTable2.GetText(521985))
		textLen = Len(state.Formula)
		pos = 1
		' Each run of capital letters A to Z right after a 521985 prefix is lowercased in place
		' (ASCII 65 to 90 plus 32). This keeps function names out of the capital-letter check
		' further down, and the formula is uppercased again before tokenizing.
		Do
			pos = InStr(pos, state.Formula, StringTable2.GetText(521985), CompareMethod.Binary)
			If pos > 0 Then
				For k = pos + 1 To textLen
					code = Asc(Mid(state.Formula, k, 1))
					If (65 <= code) And (code <= 90) Then
						Mid(state.Formula, k, 1) = Chr(code + 32)
					Else
						Exit For
					End If
				Next k
				pos = pos + 1
			End If
		Loop Until (pos = 0) Or (pos >= textLen)
		' Each character set is a fixed text plus DefaultCode or ReportSettings.Separator, so
		' those two also count as operator or name characters.
		opChars = StringTable2.GetText(525656) & ValueModule.DefaultCode
		funcChars = StringTable2.GetText(522970) & ValueModule.DefaultCode
		nameChars = StringTable2.GetText(525679) & ReportSettings.Separator
		numberChars = StringTable2.GetText(525702) & ReportSettings.Separator
		textLen = Len(state.Formula)
		quoteOpen = 0
		' Walks names: mode 1 is a name at the very start, mode 2 a name right after an operator
		' character. Inside such a name the 171998 character opens and closes a quoted span, and
		' each 276859 is swapped for 313064; every 313064 is turned back into 276859 after the
		' label substitution.
		If textLen > 2 Then
			pos = 1
			Do
				token = Mid(state.Formula, pos, 1)
				nextChar = Mid(state.Formula, pos + 1, 1)
				mode = 0
				If (pos = 1) And (InStr(nameChars, token, CompareMethod.Binary) > 0) Then mode = 1
				If (InStr(opChars, token, CompareMethod.Binary) > 0) And (InStr(nameChars, nextChar, CompareMethod.Binary) > 0) Then mode = 2
				If mode > 0 Then
					For k = pos + 1 To textLen
						token = Mid(state.Formula, k, 1)
						If InStr(nameChars, token, CompareMethod.Binary) > 0 Then
							If token = StringTable2.GetText(171998) Then
								If quoteOpen = 0 Then
									quoteOpen = 1
									pos = pos + 1
								Else
									quoteOpen = 0
									Exit For
								End If
							Else
								pos = pos + 1
							End If
						ElseIf token = StringTable2.GetText(276859) Then
							Mid(state.Formula, k, 1) = StringTable2.GetText(313064)
							pos = pos + 1
						Else
							pos = pos + 1
							Exit For
						End If
					Next k
				Else
					pos = pos + 1
				End If
			Loop While pos < textLen
		End If
		' maxLabelLen is the longest column label. Labels are then tried from that length down to
		' 1, so a long label is replaced before any shorter label contained in it could match
		' inside it.
		maxLabelLen = 0
		For k = 1 To ReportSettings.SortColumnIndex
			labelLen = Len(ReportSettings.ColumnLabels(k))
			If labelLen > maxLabelLen Then
				maxLabelLen = labelLen
			End If
		Next k
		startLen = maxLabelLen
		state.ColumnCount = 0
		listSize = 100
		ReDim state.ColumnList(listSize)
		For nameLen = startLen To 1 Step -1
			If nameLen <= maxLabelLen Then
				For k = 1 To ReportSettings.SortColumnIndex
					label = UCase(ReportSettings.ColumnLabels(k))
					If Len(label) = nameLen Then
						If InStr(state.Formula, label, CompareMethod.Binary) > 0 Then
							' Each matched label becomes the 498776 code followed by its column
							' number, e.g. column 12 gives that code then 12. ColumnList records
							' the columns used and grows in steps of 100.
							columnCode = StringTable2.GetText(498776) & Format(k, "")
							state.Formula = FormatHelpers.ReplaceAllOccurrences(0, state.Formula, label, columnCode)
							state.ColumnCount = state.ColumnCount + 1
							If state.ColumnCount > listSize Then
								listSize = listSize + 100
								ReDim Preserve state.ColumnList(listSize)
							End If
							state.ColumnList(state.ColumnCount) = k
							' LastRow keeps the highest last filled row among all referenced
							' columns, searched up to context.MaxRows.
							lastRow = ExportHelpers.FindLastFilledRow(k, context.MaxRows)
							If state.LastRow < lastRow Then state.LastRow = lastRow
						End If
					End If
				Next k
			End If
		Next nameLen
		' With the 522991 marker present, the column list is widened to every column between the
		' lowest and highest referenced one, and LastRow is recomputed over them. Example:
		' referenced columns 5 and 2 give ColumnCount 4 and the list 2, 3, 4, 5.
		If InStr(state.Formula, StringTable2.GetText(522991), CompareMethod.Binary) > 0 Then
			maxCol = state.ColumnList(1)
			minCol = maxCol
			state.LastRow = 0
			For k = 2 To state.ColumnCount
				If state.ColumnList(k) > maxCol Then maxCol = state.ColumnList(k)
				If state.ColumnList(k) < minCol Then minCol = state.ColumnList(k)
			Next k
			state.ColumnCount = maxCol - minCol + 1
			ReDim state.ColumnList(state.ColumnCount)
			For k = 1 To state.ColumnCount
				state.ColumnList(k) = k + minCol - 1
				lastRow = ExportHelpers.FindLastFilledRow(state.ColumnList(k), context.MaxRows)
				If state.LastRow < lastRow Then state.LastRow = lastRow
			Next k
		End If
		' With AutoRange = 1 and data found, RowLimit is set to the last filled row; otherwise
		' LastRow takes RowLimit, so the two are equal after this block.
		If context.AutoRange = 1 Then
			If state.LastRow > 0 Then
				state.RowLimit = state.LastRow
			Else
				state.LastRow = state.RowLimit
			End If
		Else
			state.LastRow = state.RowLimit
		End If
		state.Formula = FormatHelpers.ReplaceText(state.Formula, StringTable2.GetText(313064), StringTable2.GetText(276859))
		state.Formula = FormatHelpers.ReplaceText(state.Formula, StringTable2.GetText(522996), StringTable2.GetText(523011))
		' After label replacement, and with function names lowercased, any capital letter other
		' than E is treated as unknown text; ConvertStatement builds the error text from the
		' formula and the column list.
		For k = 65 To 90
			If k <> 69 Then
				If InStr(state.Formula, Chr(k), CompareMethod.Binary) > 0 Then
					state.ErrorText = ConditionChecker.ConvertStatement(state.Formula, "", state.ColumnCount, state.ColumnList)
					Exit Sub
				End If
			End If
		Next k
		If InStr(state.Formula, StringTable2.GetText(523016), CompareMethod.Binary) > 0 Then
			state.ErrorText = ConditionChecker.ConvertStatement(state.Formula, "", state.ColumnCount, state.ColumnList)
			Exit Sub
		End If
		' FormatVariableList can set ErrorText, which stops parsing here.
		Call ConditionChecker.FormatVariableList(state.Formula, state.ErrorText)
		If state.ErrorText <> "" Then Exit Sub
		state.Formula = UCase(state.Formula)
		textLen = Len(state.Formula)
		tokenCount = 0
		pos = 1
		' Each branch consumes one token starting at pos and moves pos past it; the loop also
		' stops as soon as ErrorText is set.
		Do While (pos <= textLen) And (state.ErrorText = "")
			token = Mid(state.Formula, pos, 1)
			If token = StringTable2.GetText(521985) Then
				hasFunction = True
				' The function name runs from after the prefix up to the next opening marker; pos
				' is moved onto that marker, which is left for the next iteration to read as its
				' own token.
				parenPos = InStr(pos, state.Formula, StringTable2.GetText(37187), CompareMethod.Binary)
				token = Mid(state.Formula, pos + 1, parenPos - pos - 1)
				pos = pos + Len(token) + 1
				found = 0
				' The name is replaced by the symbol's Code; a name not in ReportSettings.Symbols
				' ends parsing with Messages(533) and Messages(534) around it.
				For k = 1 To ReportSettings.SymbolCount
					If ReportSettings.Symbols(k).Name = token Then
						token = ReportSettings.Symbols(k).Code
						found = k
						Exit For
					End If
				Next k
				If found = 0 Then
					state.ErrorText = ReportSettings.Messages(533) & StringTable2.GetText(50052) & token & StringTable2.GetText(50052) & ReportSettings.Messages(534)
					Exit Sub
				End If

				' Codes found in the 523225 text get an argument count appended. Scanning starts
				' just after the opening marker at depth 1 and counts each DefaultCode at that
				' depth; an interval at that depth adds the term count from ParseIntervalBounds
				' and moves scanPos to its end. Example: two top-level DefaultCode characters and
				' no interval give the suffix 2.
				If InStr(StringTable2.GetText(523225), token, CompareMethod.Binary) > 0 Then
					argCount = 0
					scanPos = pos + 1
					depth = 1
					formulaCopy = state.Formula
					While depth > 0
						ch = Mid(state.Formula, scanPos, 1)
						If ch = StringTable2.GetText(37187) Then
							depth = depth + 1
						End If
						If ch = StringTable2.GetText(36886) Then
							depth = depth - 1
						End If
						If (ch = ValueModule.DefaultCode) And (depth = 1) Then
							argCount = argCount + 1
						End If
						If (ch = StringTable2.GetText(318739)) And (depth = 1) Then
							scanStart = scanPos
							FormulaHelpers.ParseIntervalBounds(formulaCopy, ReportSettings.SortColumnIndex, scanStart, termCount, rangeFirst, rangeLast, rangeExtra, rangeEnd, state.ErrorText)
							If state.ErrorText > "" Then Exit Sub
							argCount = argCount + termCount
							scanPos = rangeEnd - 1
						End If
						scanPos = scanPos + 1
					End While
				End If

				tokenCount = tokenCount + 1
				state.Tokens(tokenCount) = token
				If InStr(StringTable2.GetText(523225), token, CompareMethod.Binary) > 0 Then state.Tokens(tokenCount) = token & CStr(argCount)
			ElseIf token = StringTable2.GetText(498776) Then
				' A column code: characters from the 523046 set are collected; those not in 522991
				' build the start number, or the end number after the 318739 marker. A second
				' 318739 gives Messages(491).
				nextChar = Mid(state.Formula, pos + 1, 1)
				If nextChar = StringTable2.GetText(318739) Then
					part = 1
				Else
					part = 0
				End If
				startText = ""
				endText = ""
				While (InStr(StringTable2.GetText(523046), nextChar, CompareMethod.Binary) > 0) And (pos <= textLen)
					pos = pos + 1
					token = token & nextChar
					If InStr(StringTable2.GetText(522991), nextChar, CompareMethod.Binary) = 0 Then
						If part = 0 Then
							startText = startText & nextChar
						Else
							endText = endText & nextChar
						End If
					End If
					nextChar = Mid(state.Formula, pos + 1, 1)
					If nextChar = StringTable2.GetText(318739) Then
						part = part + 1
						If part > 1 Then
							state.ErrorText = ReportSettings.Messages(491)
							Exit Sub
						End If
					End If
				End While
				' Sections are numbered in token order, which is the order Evaluate fills
				' state.Values.
				state.SectionCount = state.SectionCount + 1
				pos = pos + 1
				tokenCount = tokenCount + 1
				state.Tokens(tokenCount) = token
				startCol = Int(MathHelper.ParseIntegerPart(startText))
				' The start column must lie in 1..SortColumnIndex. An end of 0 means a single
				' column; otherwise it is range-checked too and the pair is swapped if reversed.
				' Example: start 7, end 3 is stored as StartIndex 3, EndIndex 7.
				If (startCol <= 0) Or (startCol > ReportSettings.SortColumnIndex) Then
					state.ErrorText = ConditionChecker.ConvertStatement(state.Formula, token, state.ColumnCount, state.ColumnList)
					Exit Sub
				End If
				endCol = Int(MathHelper.ParseIntegerPart(endText))
				If endCol <> 0 Then
					If (endCol <= 0) Or (endCol > ReportSettings.SortColumnIndex) Then
						state.ErrorText = ConditionChecker.ConvertStatement(state.Formula, token, state.ColumnCount, state.ColumnList)
						Exit Sub
					End If
					If (endCol > 0) AndAlso (startCol > endCol) Then
						MathHelper.Swap(startCol, endCol)
					End If
				End If
				state.Sections(state.SectionCount).StartIndex = CInt(startCol)
				state.Sections(state.SectionCount).EndIndex = CInt(endCol)
			ElseIf StringTable2.GetText(175864) = token Then
				tokenCount = tokenCount + 1
				state.Tokens(tokenCount) = Mid(state.Formula, pos, 4)
				pos = pos + 4
			ElseIf InStr(numberChars, token, CompareMethod.Binary) > 0 Then
				formulaLen = Len(state.Formula)
				nextChar = Mid(state.Formula, pos + 1, 1)
				Do While (InStr(numberChars, nextChar, CompareMethod.Binary) > 0) And (formulaLen >= pos)
					token = token & nextChar
					pos = pos + 1
					If nextChar = StringTable2.GetText(276859) Then
						token = token & Mid(state.Formula, pos + 1, 1)
						pos = pos + 1
					End If
					nextChar = Mid(state.Formula, pos + 1, 1)
				Loop
				pos = pos + 1

				tokenCount = tokenCount + 1
				state.Tokens(tokenCount) = token
				If state.Tokens(tokenCount) = ReportSettings.Separator Then state.Tokens(tokenCount) = Format(-1.7E+308, "")
			ElseIf InStr(funcChars, token, CompareMethod.Binary) > 0 Then
				hasFunction = True
				If (token <> ValueModule.DefaultCode) And (token <> StringTable2.GetText(36886)) Then
					nextChar = Mid(state.Formula, pos + 1, 1)
					While (nextChar = StringTable2.GetText(180058)) Or (nextChar = StringTable2.GetText(180519)) Or (nextChar = StringTable2.GetText(180016))
						If token = nextChar Then
							state.ErrorText = ReportSettings.Messages(494) & StringTable2.GetText(50052) & nextChar & StringTable2.GetText(523263)
							Exit Sub
						End If
						token = token & nextChar
						pos = pos + 1
						nextChar = Mid(state.Formula, pos + 1, 1)
					End While
					If (token = StringTable2.GetText(523268)) Or (token = StringTable2.GetText(185432)) Then
						token = StringTable2.GetText(523273)
					ElseIf (token = StringTable2.GetText(523276)) Or (token = StringTable2.GetText(185437)) Then
						token = StringTable2.GetText(175841)
					ElseIf (token = StringTable2.GetText(523281)) Or (token = StringTable2.GetText(185442)) Then
						token = StringTable2.GetText(523286)
					ElseIf Len(token) > 1 Then
						state.ErrorText = ReportSettings.Messages(495)
						Exit Sub
					End If
				End If
				pos = pos + 1

				tokenCount = tokenCount + 1
				' When the token count passes Capacity, every working array grows by 500 with
				' Preserve, keeping entries already written.
				If tokenCount > context.Capacity Then
					context.Capacity = context.Capacity + 500
					ReDim Preserve state.EvalStack(context.Capacity)
					ReDim Preserve state.Stack(context.Capacity)
					ReDim Preserve state.Postfix(context.Capacity)
					ReDim Preserve state.Tokens(context.Capacity)
					ReDim Preserve state.Values(context.Capacity)
					ReDim Preserve state.ColumnList(context.Capacity)
					ReDim Preserve state.Sections(context.Capacity)
				End If
				state.Tokens(tokenCount) = token
			Else
				state.ErrorText = ConditionChecker.ConvertStatement(state.Formula, token, state.ColumnCount, state.ColumnList)
				Exit Sub
			End If
		Loop
		state.TokenCount = tokenCount
		' More than one column with no function or operator token is rejected, quoting the formula
		' as it was before any rewriting.
		If (Not hasFunction) And (state.ColumnCount > 1) Then
			state.ErrorText = StringTable2.GetText(524106) & FormatHelpers.QuoteFormula(originalFormula, False) & StringTable2.GetText(525727)
			Exit Sub
		End If
		' ToPostfix reports stack underflow through the Error statement, not ErrorText; StatusCode
		' is checked afterwards.
		Call ToPostfix(state)
		If state.StatusCode <> 0 Then Exit Sub
		' Reduziert die array: die Variablen werden nur einmal gerechnet
		ReDim state.SavedPostfix(state.PostfixCount)
		' Evaluate copies this list back into Postfix on every call.
		For tokenCount = 1 To state.PostfixCount
			state.SavedPostfix(tokenCount) = state.Postfix(tokenCount)
		Next tokenCount

	End Sub


	''' <summary>
	''' Rewrites date comparisons in text when at least one column is of kind Date2; otherwise text
	''' is returned unchanged. After ReplaceUnquotedOperators, the text is split on 313064 into
	''' parts and each part on 175692 into items. Each item goes through ExpandTerm, and the pieces
	''' are rejoined with the opening marker between parts and the closing marker between items.
	''' Finally the 517396, 519041 and 402304 characters become 180058, 180519 and 180016.
	''' </summary>
	Public Function ToDisplayText(ByVal text As String) As Object
		Dim found As Boolean
		Dim dateColumns(ReportSettings.SortColumnIndex) As Integer
		Dim count As Integer
		Dim parts(), items() As String
		Dim s, prepared As String
		Dim partCount, itemCount As Integer

		For e As Integer = 1 To ReportSettings.SortColumnIndex
			If ReportSettings.ColumnKinds(e) = ValueModule.DataKind.Date2 Then
				count = count + 1
				dateColumns(count) = e
				found = True
			End If
		Next e

		ReDim Preserve dateColumns(count)

		' Only whether any date column exists decides which path is taken.
		If found Then
			ReDim parts(0)
			ReDim items(0)

			s = ""
			prepared = ExportHelpers.ReplaceUnquotedOperators(text, "")

			partCount = LineParser.GetColumnCount(prepared, StringTable2.GetText(313064), parts)

			For e As Integer = 1 To partCount
				' An empty part, as from two 313064 characters in a row, adds only an opening
				' marker; an empty item in any part but the last adds only a closing marker.
				If parts(e) = "" Then
					s = s & StringTable2.GetText(37187)
				Else
					' quellcode auseinandernehmen
					itemCount = LineParser.GetColumnCount(parts(e), StringTable2.GetText(175692), items)
					For f As Integer = 1 To itemCount
						If (items(f) = "") And (e <> partCount) Then
							s = s & StringTable2.GetText(36886)
						Else
							s = s & ExpandTerm(items(f))
							If f <> itemCount Then s = s & StringTable2.GetText(36886)
						End If
					Next f
					If e <> partCount Then s = s & StringTable2.GetText(37187)
				End If
			Next e

			s = Replace(s, StringTable2.GetText(517396), StringTable2.GetText(180058), 1, -1, CompareMethod.Binary)
			s = Replace(s, StringTable2.GetText(519041), StringTable2.GetText(180519), 1, -1, CompareMethod.Binary)
			s = Replace(s, StringTable2.GetText(402304), StringTable2.GetText(180016), 1, -1, CompareMethod.Binary)
			ToDisplayText = s

			Exit Function
		End If

		ToDisplayText = text

	End Function


	''' <summary>
	''' Works like ToDisplayText, but runs when text holds DefaultCode or names a date column. It
	''' passes ExpandRange only the date columns named in text, and ExpandRange also expands value
	''' lists. Other text is returned unchanged.
	''' </summary>
	Public Function NormalizeFormula(ByVal text As String) As String
		Dim hasCode As Boolean
		Dim dateNames() As String
		Dim count As Integer
		Dim parts(), items() As String
		Dim s, prepared As String
		Dim partCount, itemCount As Integer

		hasCode = InStr(text, ValueModule.DefaultCode, CompareMethod.Binary) <> 0
		ReDim dateNames(ReportSettings.SortColumnIndex)

		For e As Integer = 1 To ReportSettings.SortColumnIndex
			If ReportSettings.ColumnKinds(e) = ValueModule.DataKind.Date2 Then
				' ColumnNames are searched in the uppercased text with a binary compare, so only
				' names stored in upper case can match.
				If InStr(UCase(text), ReportSettings.ColumnNames(e), CompareMethod.Binary) <> 0 Then
					count = count + 1
					dateNames(count) = ReportSettings.ColumnNames(e)
				End If
			End If
		Next e

		ReDim Preserve dateNames(count)

		If hasCode Or (count > 0) Then
			ReDim parts(0)
			ReDim items(0)

			s = ""
			prepared = ExportHelpers.ReplaceUnquotedOperators(text, "")

			partCount = LineParser.GetColumnCount(prepared, StringTable2.GetText(313064), parts)

			For e As Integer = 1 To partCount
				If parts(e) = "" Then
					s = s & StringTable2.GetText(37187)
				Else
					' quellcode auseinandernehmen
					itemCount = LineParser.GetColumnCount(parts(e), StringTable2.GetText(175692), items)
					For f As Integer = 1 To itemCount
						If (items(f) = "") And (e <> partCount) Then
							s = s & StringTable2.GetText(36886)
						Else
							s = s & ExpandRange(items(f), count, dateNames)
							If f <> itemCount Then s = s & StringTable2.GetText(36886)
						End If
					Next f
					If e <> partCount Then s = s & StringTable2.GetText(37187)
				End If
			Next e

			s = Replace(s, StringTable2.GetText(517396), StringTable2.GetText(180058), 1, -1, CompareMethod.Binary)
			s = Replace(s, StringTable2.GetText(519041), StringTable2.GetText(180519), 1, -1, CompareMethod.Binary)
			s = Replace(s, StringTable2.GetText(402304), StringTable2.GetText(180016), 1, -1, CompareMethod.Binary)
			NormalizeFormula = s

			Exit Function
		End If
		NormalizeFormula = text
	End Function

	''' <summary>
	''' Rewrites one comparison term. The first 517396, 519041 or 402304 character found chooses the
	''' operator and the split into two sides; 519041 and 402304 are only recognised before the last
	''' two characters. A term with no operator has each 185261 turned into DefaultCode. A list side
	''' (containing 185261) yields one wrapped comparison per item, joined by joiner. Otherwise a
	''' side naming a date column in names has its partner converted to an OLE date number.
	''' </summary>
	Public Function ExpandRange(ByVal term As String, ByVal count As Integer, ByVal names() As String) As String
		Dim sides(), items() As String
		Dim ch, nextCh, joiner As String
		Dim isList As Boolean
		Dim termLen As Integer
		Dim op As String
		Dim partCount, itemCount As Integer
		Dim work, value As String
		Dim columnName As String = ""
		Dim result As String = ""
		Dim matched As Boolean

		termLen = Len(term)
		ReDim sides(2)
		ReDim items(1)

		op = ""
		joiner = ""

		work = term

		If InStr(work, StringTable2.GetText(185261), CompareMethod.Binary) <> 0 Then isList = True

		For p As Integer = 1 To termLen
			ch = Mid(work, p, 1)
			Select Case ch
				Case StringTable2.GetText(517396)
					partCount = LineParser.GetColumnCount(work, ch, sides)
					op = StringTable2.GetText(180058)
					joiner = StringTable2.GetText(183249)
					Exit For
				Case StringTable2.GetText(519041)
					If p + 1 < termLen Then
						nextCh = Mid(work, p + 1, 1)
						' A 519041 directly followed by 517396 forms one operator: every 517396 is
						' removed before splitting, so the sides are split on 519041 alone and op
						' takes the combined code.
						If nextCh = StringTable2.GetText(517396) Then
							work = Replace(work, StringTable2.GetText(517396), "", 1, -1, CompareMethod.Binary)
							partCount = LineParser.GetColumnCount(work, StringTable2.GetText(519041), sides)
							op = StringTable2.GetText(185437)
							joiner = StringTable2.GetText(413318)
							Exit For
						Else
							partCount = LineParser.GetColumnCount(work, StringTable2.GetText(519041), sides)
							joiner = StringTable2.GetText(413318)
							op = StringTable2.GetText(180519)
							Exit For
						End If
					End If
				Case StringTable2.GetText(402304)
					If p + 1 < termLen Then
						nextCh = Mid(work, p + 1, 1)
						If nextCh = StringTable2.GetText(519041) Then
							work = Replace(work, StringTable2.GetText(519041), "", 1, -1, CompareMethod.Binary)
							partCount = LineParser.GetColumnCount(work, StringTable2.GetText(402304), sides)
							op = StringTable2.GetText(185442)
							joiner = StringTable2.GetText(413318)
							Exit For
						ElseIf nextCh = StringTable2.GetText(517396) Then
							work = Replace(work, StringTable2.GetText(517396), "", 1, -1, CompareMethod.Binary)
							partCount = LineParser.GetColumnCount(work, StringTable2.GetText(402304), sides)
							op = StringTable2.GetText(185432)
							joiner = StringTable2.GetText(413318)
							Exit For
						Else
							partCount = LineParser.GetColumnCount(work, StringTable2.GetText(402304), sides)
							joiner = StringTable2.GetText(413318)
							op = StringTable2.GetText(180016)
							Exit For
						End If
					End If
			End Select
		Next p

		If (joiner = "") And (op = "") Then
			work = Replace(work, StringTable2.GetText(185261), ValueModule.DefaultCode, 1, -1, CompareMethod.Binary)
			ExpandRange = work
			Exit Function
		End If

		' Example: a list side with three items and the other side C give three wrapped
		' comparisons of C with each item, joined by two joiners; date items are converted only
		' when C matches one of the first count names.
		If isList Then
			If InStr(sides(1), StringTable2.GetText(185261), CompareMethod.Binary) <> 0 Then
				itemCount = LineParser.GetColumnCount(sides(1), StringTable2.GetText(185261), items)
				columnName = sides(2)
			ElseIf InStr(sides(2), StringTable2.GetText(185261), CompareMethod.Binary) <> 0 Then
				itemCount = LineParser.GetColumnCount(sides(2), StringTable2.GetText(185261), items)
				columnName = sides(1)
			End If

			If count > 0 Then
				For b As Integer = 1 To count
					If UCase(columnName) = names(b) Then
						For c As Integer = 1 To itemCount
							If ExportHelpers.IsDateText(items(c)) Then
								items(c) = CStr(CDate(items(c)).ToOADate())
							End If
						Next c
					End If
				Next b
			End If

			For c As Integer = 1 To itemCount
				result = result & StringTable2.GetText(37187) & columnName & op & items(c) & StringTable2.GetText(36886)

				If c < itemCount Then
					result = result & joiner
				End If
			Next c
		ElseIf count > 0 Then
			For b As Integer = 1 To count
				If UCase(sides(1)) = names(b) Then
					columnName = sides(1)
					value = sides(2)
					If ExportHelpers.IsDateText(value) Then
						value = CStr(CDate(value).ToOADate())
					End If
					matched = True
					Exit For
				ElseIf UCase(sides(2)) = names(b) Then
					columnName = sides(2)
					value = sides(1)
					If ExportHelpers.IsDateText(value) Then
						value = CStr(CDate(value).ToOADate())
					End If
					matched = True
					Exit For
				End If
			Next b
			If matched Then
				result = columnName & op & value
			Else
				result = term
			End If
		Else
			result = term
		End If

		ExpandRange = result
	End Function

	''' <summary>
	''' Converts one comparison for ToDisplayText. The first operator character splits the term into
	''' two sides, and when the left side names a Date2 column, a right side that IsDateText accepts
	''' becomes its OADate number. The column must be on the left here; a term with no operator is
	''' returned unchanged.
	''' </summary>
	Public Function ExpandTerm(ByVal term As String) As String
		Dim sides() As String
		Dim ch, nextCh As String
		Dim termLen As Integer
		Dim op As String
		Dim partCount As Integer
		Dim leftSide As String
		Dim rightSide As String
		Dim result As String

		termLen = Len(term)
		ReDim sides(2)

		op = ""
		leftSide = ""
		rightSide = ""
		result = ""

		For p As Integer = 1 To termLen
			ch = Mid(term, p, 1)
			Select Case ch
				Case StringTable2.GetText(517396)
					partCount = LineParser.GetColumnCount(term, ch, sides)
					op = StringTable2.GetText(180058)
					Exit For
				Case StringTable2.GetText(519041)
					nextCh = Mid(term, p + 1, 1)
					If nextCh = StringTable2.GetText(517396) Then
						term = Replace(term, StringTable2.GetText(517396), "", 1, -1, CompareMethod.Binary)
						partCount = LineParser.GetColumnCount(term, StringTable2.GetText(519041), sides)
						op = StringTable2.GetText(185437)
					Else
						partCount = LineParser.GetColumnCount(term, StringTable2.GetText(519041), sides)
						op = StringTable2.GetText(180519)
					End If
					Exit For
				Case StringTable2.GetText(402304)
					If p + 1 < termLen Then
						nextCh = Mid(term, p + 1, 1)
						If nextCh = StringTable2.GetText(519041) Then
							term = Replace(term, StringTable2.GetText(519041), "", 1, -1, CompareMethod.Binary)
							partCount = LineParser.GetColumnCount(term, StringTable2.GetText(402304), sides)
							op = StringTable2.GetText(185442)
							Exit For
						Else
							partCount = LineParser.GetColumnCount(term, StringTable2.GetText(402304), sides)
							op = StringTable2.GetText(180016)
							Exit For
						End If
					End If
			End Select
		Next p

		If op = "" Then
			ExpandTerm = term
			Exit Function
		End If

		leftSide = sides(1)
		rightSide = sides(2)

		For k As Integer = 1 To ReportSettings.SortColumnIndex
			If (UCase(leftSide) = ReportSettings.ColumnNames(k)) AndAlso (ReportSettings.ColumnKinds(k) = ValueModule.DataKind.Date2) Then
				If ExportHelpers.IsDateText(rightSide) Then
					rightSide = CStr(CDate(rightSide).ToOADate())
				End If
			End If
		Next k

		result = leftSide & op & rightSide

		ExpandTerm = result

	End Function


	''' <summary>
	''' Joins condition and value pairs 1..count into one string. Each pair becomes the 50052 text,
	''' the condition, DefaultCode, the value and ValueModule.Separator; the trailing separator is
	''' dropped, and the whole is wrapped in the 313033 prefix and a closing marker. A condition
	''' containing DefaultCode but no opening marker is wrapped in markers first, which keeps its
	''' DefaultCode inside a group.
	''' </summary>
	Public Function JoinClauses(ByVal count As Integer, ByRef conditions() As String, ByRef values() As String) As String
		Dim condition As String
		Dim result As String = ""
		Dim value As String
		For n As Integer = 1 To count
			condition = Trim(conditions(n))
			value = Trim(values(n))

			If InStr(condition, ValueModule.DefaultCode, CompareMethod.Binary) <> 0 Then
				If InStr(condition, StringTable2.GetText(37187), CompareMethod.Binary) = 0 Then condition = StringTable2.GetText(37187) & condition & StringTable2.GetText(36886)
			End If
			' Pairs whose condition and value are both blank after trimming are skipped, so fewer
			' than count pairs may be written.
			If (condition.Length > 0) Or (value.Length > 0) Then
				result = result & StringTable2.GetText(50052) & condition & ValueModule.DefaultCode & value & ValueModule.Separator
			End If
		Next n
		If Right(result, 1) = ValueModule.Separator Then result = Trim(Left(result, result.Length - 1))
		JoinClauses = StringTable2.GetText(313033) & result & StringTable2.GetText(36886)
	End Function



	''' <summary>
	''' Splits text into 1-based condition and value arrays and returns their count. If the first
	''' seven characters, with 268981 and 268984 swapped for the opening marker, match 268987 once
	''' uppercased, the rest is split into top-level operands and each operand into top-level parts.
	''' Each condition is then replaced by the Statement that ParseFilterString produces. Any other
	''' non-blank text becomes one pair with an empty condition and the whole text as value; blank
	''' text returns 0.
	''' </summary>
	Public Function SplitArguments(ByVal text As String, ByRef conditions() As String, ByRef values() As String) As Integer
		Dim operands() As String
		Dim pieces() As String
		Dim count As Integer
		Dim prefix As String
		Dim operandCount As Integer
		Dim pieceCount As Integer
		Dim filter As ImportSettings.FilterType
		Dim work As String = text
		prefix = Left(work, 7)
		ReDim operands(0)
		ReDim pieces(0)
		ReDim conditions(0)
		ReDim values(0)


		If Trim(text) <> "" Then
			prefix = Replace(prefix, StringTable2.GetText(268981), StringTable2.GetText(37187), 1, -1, CompareMethod.Binary)
			prefix = Replace(prefix, StringTable2.GetText(268984), StringTable2.GetText(37187), 1, -1, CompareMethod.Binary)
			If UCase(prefix) = StringTable2.GetText(268987) Then
				work = Right(work, work.Length - 7)
				' One trailing character is dropped if it is a closing marker, 175684 or 177008.
				If (Right(work, 1) = StringTable2.GetText(36886)) Or (Right(work, 1) = StringTable2.GetText(175684)) Or (Right(work, 1) = StringTable2.GetText(177008)) Then work = Left(work, work.Length - 1)
				operandCount = ConditionChecker.SplitTopLevelOperands(work, operands)
				If operandCount >= 1 Then
					ReDim conditions(operandCount)
					ReDim values(operandCount)
					count = 0
					For k As Integer = 1 To operandCount
						operands(k) = Trim(operands(k))
						If operands(k) <> "" Then
							pieceCount = CountTopLevelParts(operands(k), pieces)
							' One part is a bare value; with two or more parts the first is the
							' condition and the second the value, and any further parts are
							' ignored. Blank operands add nothing, so the arrays are trimmed to
							' count after the loop.
							If pieceCount = 1 Then
								count = count + 1
								conditions(count) = ""
								values(count) = Trim(pieces(1))
							ElseIf pieceCount >= 2 Then
								count = count + 1
								conditions(count) = Trim(pieces(1))
								values(count) = Trim(pieces(2))
							End If
						End If
					Next k
				End If
				ReDim Preserve conditions(count)
				ReDim Preserve values(count)
				For k As Integer = 1 To count
					ConditionChecker.ParseFilterString(conditions(k), filter)
					conditions(k) = filter.Statement
				Next k
			Else
				count = 1
				ReDim conditions(count)
				ReDim values(count)
				conditions(count) = ""
				values(count) = text
			End If
		End If
		SplitArguments = count
	End Function

	''' <summary>
	''' Splits text on each DefaultCode that lies outside quotes and bracketed groups, returning the
	''' count and parts from LineParser.GetColumnCount. Those separators are swapped for the 313061
	''' marker while brackets and quotes are tracked. Then 313064 and 175692 are removed and the
	''' text is split on 313061. Example: two top-level DefaultCode characters plus one inside a
	''' group give three parts.
	''' </summary>
	Public Function CountTopLevelParts(ByVal text As String, ByRef parts() As String) As Integer
		Dim ch As String
		Dim inBracket, inQuote As Boolean
		Dim length As Integer
		Dim count As Integer
		Dim quoteDepth As Integer
		Dim bracketDepth As Integer
		Dim quoteHasText As Boolean
		Dim result As String
		result = ""

		length = text.Length

		For p As Integer = 1 To length
			ch = Mid(text, p, 1)
			' A quote marker opens a quoted span at depth 1. While no quoted character has been
			' seen yet in this call, another quote marker deepens it; after that, each one closes
			' a level until depth 0.
			If ch = StringTable2.GetText(175864) Then
				If inQuote Then
					If quoteHasText = False Then
						quoteDepth = quoteDepth + 1
					Else
						quoteDepth = quoteDepth - 1
					End If
					If quoteDepth = 0 Then inQuote = False
				Else
					inQuote = True
					quoteDepth = 1
				End If
				result = result & StringTable2.GetText(175864)
			ElseIf ch = ValueModule.DefaultCode Then
				If inQuote Or inBracket Then
					result = result & ch
				Else
					result = result & StringTable2.GetText(313061)
				End If
			ElseIf ch = StringTable2.GetText(37187) Then
				' Only the outermost opening marker sets inBracket; nested ones only raise
				' bracketDepth, and the closing marker at depth 1 clears it.
				If inQuote Then
					result = result & ch
				ElseIf bracketDepth > 0 Then
					bracketDepth = bracketDepth + 1
					result = result & ch
				Else
					bracketDepth = 1
					inBracket = True
					result = result & StringTable2.GetText(37187)
				End If
			ElseIf ch = StringTable2.GetText(36886) Then
				If inQuote Then
					result = result & ch
				ElseIf bracketDepth = 1 Then
					bracketDepth = 0
					result = result & StringTable2.GetText(36886)
					inBracket = False
				Else
					bracketDepth = bracketDepth - 1
					result = result & ch
				End If
			ElseIf inQuote Then
				quoteHasText = True
				result = result & ch
			Else
				result = result & ch
			End If
		Next p

		FormatHelpers.RemoveText(result, StringTable2.GetText(313064))
		FormatHelpers.RemoveText(result, StringTable2.GetText(175692))

		count = LineParser.GetColumnCount(result, StringTable2.GetText(313061), parts)
		CountTopLevelParts = count
	End Function

	''' <summary>
	''' Builds a criteria string from pairs 1..count. Each non-blank pair becomes the 50052 text,
	''' condition, 180058 and value, pairs are joined by DefaultCode, and the last DefaultCode is
	''' dropped. The whole is prefixed by 280142 and field and closed with the closing marker. A
	''' non-empty field is followed by Separator and the 50052 text; an empty field adds nothing.
	''' </summary>
	Public Function BuildCriteria(ByVal field As String, ByVal count As Integer, ByRef conditions() As String, ByRef values() As String) As String
		Dim condition, value As String
		Dim result As String = ""

		For y As Integer = 1 To count
			condition = Trim(conditions(y))
			value = Trim(values(y))
			If (condition.Length > 0) Or (value.Length > 0) Then
				result = result & StringTable2.GetText(50052) & condition & StringTable2.GetText(180058) & value & ValueModule.DefaultCode
			End If
		Next y

		If Right(result, 1) = ValueModule.DefaultCode Then result = Trim(Left(result, result.Length - 1))

		BuildCriteria = StringTable2.GetText(280142) & field & If(field <> "", ValueModule.Separator & StringTable2.GetText(50052), "") & result & StringTable2.GetText(36886)

	End Function

	''' <summary>
	''' Parses text starting with seven characters that match 269002 once uppercased into field,
	''' conditions and values, and returns the pair count. With two or more top-level operands the
	''' first is the field and the second holds the pairs; with one, field is emptied. The pair text
	''' is unwrapped, 523327 becomes DefaultCode, CountTopLevelParts splits it into terms and
	''' CountTerms splits each term into condition and value. Other text, or an exception, yields 0
	''' and empty arrays.
	''' </summary>
	Public Function TryParseCondition(ByVal text As String, ByRef field As String, ByRef conditions() As String, ByRef values() As String) As Integer
		Dim operands(), terms(), pieces() As String
		Dim count As Integer
		Dim prefix As String
		Dim index As Integer
		Dim operandCount As Integer
		Dim termCount As Integer
		Dim pieceCount As Integer
		Dim work As String

		work = text
		prefix = Left(work, 7)

		ReDim operands(0)
		ReDim terms(0)
		ReDim pieces(0)
		ReDim conditions(0)
		ReDim values(0)

		' spalte text auseinander
		Try
			If Trim(text) <> "" Then
				If UCase(prefix) = StringTable2.GetText(269002) Then
					work = Right(work, work.Length - 7)
					If Right(work, 1) = StringTable2.GetText(36886) Then
						work = Left(work, work.Length - 1)
					End If
					operandCount = ConditionChecker.SplitTopLevelOperands(work, operands)
					If operandCount = 1 Then
						field = ""
						index = 1
					ElseIf operandCount >= 2 Then
						field = Trim(operands(1))
						index = 2
					End If
					count = 0
					operands(index) = Trim(operands(index))
					If operands(index) <> "" Then
						' One enclosing pair of markers is removed, and only when both the first
						' and last characters are markers.
						If (Left(operands(index), 1) = StringTable2.GetText(37187)) And (Right(operands(index), 1) = StringTable2.GetText(36886)) Then
							operands(index) = Right(operands(index), operands(index).Length - 1)
							operands(index) = Left(operands(index), operands(index).Length - 1)
						End If
						operands(index) = Replace(operands(index), StringTable2.GetText(523327), ValueModule.DefaultCode, 1, -1, CompareMethod.Binary)

						termCount = CountTopLevelParts(operands(index), terms)

						ReDim conditions(termCount)
						ReDim values(termCount)
						' One term and several terms are handled alike: one piece is a bare value,
						' while two or more give condition and value from the first two pieces.
						If termCount = 1 Then
							pieceCount = CountTerms(terms(1), pieces)
							If pieceCount = 1 Then
								count = count + 1
								conditions(count) = ""
								values(count) = Trim(pieces(1))
							ElseIf pieceCount >= 2 Then
								count = count + 1
								conditions(count) = Trim(pieces(1))
								values(count) = Trim(pieces(2))
							End If
						ElseIf termCount >= 2 Then
							For t As Integer = 1 To termCount
								pieceCount = CountTerms(terms(t), pieces)
								If pieceCount = 1 Then
									count = count + 1
									conditions(count) = ""
									values(count) = Trim(pieces(1))
								ElseIf pieceCount >= 2 Then
									count = count + 1
									conditions(count) = Trim(pieces(1))
									values(count) = Trim(pieces(2))
								End If
							Next t
						End If
					End If
					ReDim Preserve conditions(count)
					ReDim Preserve values(count)
					' A condition or value that starts with the opening marker loses it, and also
					' a trailing closing marker if present; one that only ends with a closing
					' marker keeps it.
					For k As Integer = 1 To count
						If Left(conditions(k), 1) = StringTable2.GetText(37187) Then
							conditions(k) = Right(conditions(k), conditions(k).Length - 1)
							If Right(conditions(k), 1) = StringTable2.GetText(36886) Then
								conditions(k) = Left(conditions(k), conditions(k).Length - 1)
							End If
						End If
						If Left(values(k), 1) = StringTable2.GetText(37187) Then
							values(k) = Right(values(k), values(k).Length - 1)
							If Right(values(k), 1) = StringTable2.GetText(36886) Then
								values(k) = Left(values(k), values(k).Length - 1)
							End If
						End If
					Next k
				Else
					count = 0
					ReDim conditions(count)
					ReDim values(count)
				End If
			End If

		Catch ex As Exception
			count = 0
			ReDim conditions(count)
			ReDim values(count)
		End Try

		TryParseCondition = count

	End Function

	''' <summary>
	''' Scans like CountTopLevelParts, but splits on the 180058 character instead of DefaultCode, so
	''' a term is divided into condition and value outside quotes and groups. Example: a term with
	''' one top-level 180058 gives two parts.
	''' </summary>
	Public Function CountTerms(ByVal text As String, ByRef parts() As String) As Integer
		Dim ch As String
		Dim inBracket, inQuote As Boolean
		Dim length As Integer
		Dim count As Integer
		Dim quoteDepth As Integer
		Dim bracketDepth As Integer
		Dim quoteHasText As Boolean
		Dim result As String

		result = ""
		length = text.Length

		For p As Integer = 1 To length
			ch = Mid(text, p, 1)
			If ch = StringTable2.GetText(175864) Then
				If inQuote Then
					If quoteHasText = False Then
						quoteDepth = quoteDepth + 1
					Else
						quoteDepth = quoteDepth - 1
					End If
					If quoteDepth = 0 Then inQuote = False
				Else
					inQuote = True
					quoteDepth = 1
				End If
				result = result & StringTable2.GetText(175864)
			ElseIf ch = StringTable2.GetText(180058) Then
				If inQuote Or inBracket Then
					result = result & ch
				Else
					result = result & StringTable2.GetText(313061)
				End If
			ElseIf ch = StringTable2.GetText(37187) Then
				If inQuote Then
					result = result & ch
				ElseIf bracketDepth > 0 Then
					bracketDepth = bracketDepth + 1
					result = result & ch
				Else
					bracketDepth = 1
					inBracket = True
					result = result & StringTable2.GetText(37187)
				End If
			ElseIf ch = StringTable2.GetText(36886) Then
				If inQuote Then
					result = result & ch
				ElseIf bracketDepth = 1 Then
					bracketDepth = 0
					result = result & StringTable2.GetText(36886)
					inBracket = False
				Else
					bracketDepth = bracketDepth - 1
					result = result & ch
				End If
			ElseIf inQuote Then
				quoteHasText = True
				result = result & ch
			Else
				result = result & ch
			End If
		Next p

		FormatHelpers.RemoveText(result, StringTable2.GetText(313064))
		FormatHelpers.RemoveText(result, StringTable2.GetText(175692))

		' parts is refilled by GetColumnCount, and its count is returned as is.
		count = LineParser.GetColumnCount(result, StringTable2.GetText(313061), parts)
		CountTerms = count
	End Function
End Module
End Namespace

' Converts the model text into an internal form and then splits it into tokens. ParseInput rejects
' or normalises the raw text and checks that the counts balance. It marks function names, replaces
' column labels and parameters with indexed references, then walks the text and passes each
' character to a reader chosen by that character. All state lives in shared class fields such as
' ModelText, Message, CharPosition and ErrorCount, and the readers must update these. Any failure
' sets Message and stops the parse early.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Friend NotInheritable Class ActiveSetSolver
	
	Private Sub ParseInput()
		
		Dim tokenChars As String
		
		' Message doubles as the error flag, and each early exit below sets it before leaving.
		Message = ""
		VariableCount = 0
		
		If Strings.Left(ModelText, 1) = StringTable2.GetText(171998) Then
			ModelText = StringTable2.GetText(5584) & ModelText
		End If
		
		If InStr(ModelText, StringTable2.GetText(826256)) > 0 Then
			Message = ReportSettings.Messages(591)
			Exit Sub
		End If
		
		ModelText = FormatHelpers.ReplaceAllOccurrences(0, ModelText, StringTable2.GetText(524517), StringTable2.GetText(524522))
		' The next replacement also rewrites what this step produced, so this text and the next
		' search text both end up in one final form. Swapping the two steps would change the
		' result.
		ModelText = FormatHelpers.ReplaceAllOccurrences(0, ModelText, StringTable2.GetText(171998), StringTable2.GetText(524534))
		ModelText = FormatHelpers.ReplaceAllOccurrences(0, ModelText, StringTable2.GetText(524534), StringTable2.GetText(524539))
		
		'** Opening and closing counts must match
		FormatHelpers.CountOccurrences(ModelText, StringTable2.GetText(37187), ColumnIndex)
		FormatHelpers.CountOccurrences(ModelText, StringTable2.GetText(36886), CharCode)
		If ColumnIndex <> CharCode Then
			Message = ReportSettings.Messages(586)
			Exit Sub
		End If
		
		' Rejecting this text now means any later occurrence of it can only come from the
		' parameter references inserted below.
		If InStr(ModelText, StringTable2.GetText(512915)) > 0 Then
			Message = ReportSettings.Messages(586)
			Exit Sub
		End If
		
		For ColumnIndex = 1 To FunctionCount
			' Each function name followed by the opening text gets a marker in front, and the
			' tokenizer dispatches on that marker.
			Suffix = FunctionNames(ColumnIndex) & StringTable2.GetText(37187)
			If InStr(ModelText, Suffix) > 0 Then
				Prefix = StringTable2.GetText(521985) & Suffix
				ModelText = FormatHelpers.ReplaceAllOccurrences(0, ModelText, Suffix, Prefix)
			End If
		Next ColumnIndex
		
		ModelText = FormatHelpers.ReplaceAllOccurrences(0, ModelText, StringTable2.GetText(522965), StringTable2.GetText(521985))
		
		InputLength = Len(ModelText)
		' The loop stops three short of the end, so the three characters read after a marker stay
		' inside the text.
		For CharPosition = 1 To InputLength - 3
			If Mid(ModelText, CharPosition, 1) = StringTable2.GetText(521985) Then
				For ColumnIndex = 1 To 3
					CurrentChar = Mid(ModelText, CharPosition + ColumnIndex, 1)
					CharCode = Asc(CurrentChar)
					' Adding 32 turns an uppercase ASCII letter into lowercase. Marked names
					' therefore pass the uppercase-letter check below, and UCase restores them
					' afterwards.
					Mid(ModelText, CharPosition + ColumnIndex, 1) = Chr(CharCode + 32)
				Next ColumnIndex
			End If
		Next CharPosition
		
		'** Find the longest column label
		LongestItem = 0
		For ColumnIndex = 1 To ReportSettings.SortColumnIndex
			ItemLength = Len(ReportSettings.ColumnLabels(ColumnIndex))
			If ItemLength > LongestItem Then
				LongestItem = ItemLength
			End If
		Next ColumnIndex
		
		' MaxLength is the larger of MinWidth and the longest label. For example, MinWidth 6 with
		' labels of lengths 3 and 4 gives 6.
		If MinWidth > LongestItem Then
			MaxLength = MinWidth
		Else
			MaxLength = LongestItem
		End If
		
		'** Replace the longest names first
		For CurrentLength = MaxLength To 1 Step -1
			' Replacing longer names first stops a short one matching inside a long one. With
			' labels AB and ABC, ABC is replaced first, so AB can no longer match within it.
			If CurrentLength <= LongestItem Then
				For ColumnIndex = 1 To ReportSettings.SortColumnIndex
					LineBuffer = UCase(ReportSettings.ColumnLabels(ColumnIndex))
					If Len(LineBuffer) = CurrentLength Then
						If InStr(ModelText, LineBuffer) > 0 Then
							CellLabel = StringTable2.GetText(498776) & Trim(CStr(ColumnIndex))
							ModelText = FormatHelpers.ReplaceAllOccurrences(0, ModelText, LineBuffer, CellLabel)
						End If
					End If
				Next ColumnIndex
			End If
			
			For ColumnIndex = 1 To ParameterCount
				If Len(Items(ColumnIndex)) = CurrentLength Then
					' A parameter that reaches its length pass but never appears in the text is an
					' error, reported with its index and text.
					If InStr(ModelText, Items(ColumnIndex)) > 0 Then
						CellLabel = StringTable2.GetText(512915) & Trim(CStr(ColumnIndex))
						ModelText = FormatHelpers.ReplaceAllOccurrences(0, ModelText, Items(ColumnIndex), CellLabel)
					Else
						Message = StringTable2.GetText(724394) & CStr(ColumnIndex) & StringTable2.GetText(1067504) & Items(ColumnIndex) & StringTable2.GetText(1067513)
						Exit Sub
					End If
				End If
			Next ColumnIndex
		Next CurrentLength
		
		ModelText = FormatHelpers.ReplaceAllOccurrences(0, ModelText, StringTable2.GetText(522996), StringTable2.GetText(523011))
		
		'** No letters may remain except E
		For ColumnIndex = 65 To 90
			If ColumnIndex <> 69 Then
				If InStr(ModelText, Chr(ColumnIndex)) > 0 Then
					Message = StringTable2.GetText(1067588) & Chr(ColumnIndex) & StringTable2.GetText(1067625) & Suffix2
					Exit Sub
				End If
			End If
		Next ColumnIndex
		
		ModelText = UCase(ModelText)
		
		' Format is a display copy with the substitutions reversed. ModelText keeps the internal
		' references.
		Format = FormatHelpers.ReplaceAllOccurrences(0, ModelText, StringTable2.GetText(524539), StringTable2.GetText(171998))
		Format = FormatHelpers.ReplaceAllOccurrences(0, Format, StringTable2.GetText(524522), StringTable2.GetText(524517))
		FormatHelpers.RemoveAll(Format, StringTable2.GetText(521985))
		
		'** Tokenize
		InputLength = Len(ModelText)
		ErrorCount = 0
		CharPosition = 1
		tokenChars = ReportSettings.Separator & StringTable2.GetText(958239)
		' CharPosition is not advanced in this loop, so each reader must move it on.
		Do While CharPosition <= InputLength And Message = ""
			CurrentChar = Mid(ModelText, CharPosition, 1)
			' The current character picks the reader. Each reader reports failure through Message,
			' which ends the parse at once.
			If CurrentChar = StringTable2.GetText(521985) Then
				ReadFunctionName()
				If Len(Message) > 0 Then
					Exit Sub
				End If
			ElseIf CurrentChar = StringTable2.GetText(498776) Then
				ReadLiteral()
				If Len(Message) > 0 Then
					Exit Sub
				End If
			ElseIf InStr(tokenChars, CurrentChar) > 0 Then
				ReadQuotedToken()
				If Len(Message) > 0 Then
					Exit Sub
				End If
			ElseIf InStr(StringTable2.GetText(522970), CurrentChar) > 0 Then
				ReadLogicalOperator()
				If Len(Message) > 0 Then
					Exit Sub
				End If
			Else
				' A character that no reader accepts is reported together with the character
				' itself.
				Message = StringTable2.GetText(724524) & CurrentChar
				Exit Sub
			End If
		Loop
		
		' ErrorCount was zeroed before the loop, so TokenCount gets whatever value the readers
		' left in it during this parse.
		TokenCount = ErrorCount
		
	End Sub
	
	''' <summary>
	''' Sets TokenClass from the first character of CurrentToken. The column-reference marker gives
	''' one class, the separator or listed prefix characters give a second, and anything else gives
	''' the default.
	''' </summary>
	Private Sub ClassifyPrefix()
		Dim prefixChars As String = ReportSettings.Separator & StringTable2.GetText(958266)
		CurrentPrefix = Strings.Left(CurrentToken, 1)
		If CurrentPrefix = StringTable2.GetText(498776) Then
			TokenClass = StringTable2.GetText(413405)
		ElseIf InStr(prefixChars, CurrentPrefix) > 0 Then
			TokenClass = StringTable2.GetText(513502)
		Else
			TokenClass = StringTable2.GetText(498253)
		End If
		
	End Sub
End Class
End Namespace

' Rewrites Formula into a canonical form and then splits it into tokens, reporting any problem by
' setting _errorMessage and returning early. It first rewrites the three prefix forms (taking
' LagText from them), marks each function name from ReportSettings with the 521985 marker, and
' swaps in the conversion tokens. It then upper-cases the text, brackets each 522938 group, and
' lower-cases the marked function names again. Each used variable name becomes 498776 plus its
' number, and the used variables and their last filled rows are recorded. Finally it scans the
' text one character at a time, passing each token to ReadFunctionCall, ReadQuotedText,
' ReadOperand or ReadOperator, which share Formula, FormulaPos and Tokens with this method.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Friend NotInheritable Class ExpressionParser
	
	''' <summary>
	''' The steps depend on their order: the text is upper-cased after the function names are
	''' marked, and the marked names are lower-cased after that, so that only those names stay
	''' lower-case when the letter check runs below.
	''' </summary>
	Private Sub Normalize()
        Dim prevChar, token As String
        Dim hasFunction As Boolean
		Dim tokenPos As String
		Dim parts() As String
        Dim partCount As Integer
		
		
		' A prefix form must start the formula. Its last argument becomes LagText, and a
		' value of 1 or less falls back to the default.
		If InStr(Formula, StringTable2.GetText(522613)) = 1 Or InStr(Formula, StringTable2.GetText(522622)) = 1 Or InStr(Formula, StringTable2.GetText(522631)) = 1 Then
			
			' The three prefix forms are tested in a fixed order (522613, then 522631, then
			' 522622), and each picks its own CurrentToken.
			If InStr(Formula, StringTable2.GetText(522613)) > 0 Then
				CurrentToken = StringTable2.GetText(313120)
			ElseIf InStr(Formula, StringTable2.GetText(522631)) Then 
				CurrentToken = StringTable2.GetText(313136)
			Else 
				CurrentToken = StringTable2.GetText(313152)
			End If 
			LagText = StringTable2.GetText(28068)
			_searchIndex = InStr(Formula, CurrentToken)
			' ItemCount is the position of the first 37187 at or after the token, so everything
			' after it is the argument list.
			ItemCount = InStr(_searchIndex, Formula, StringTable2.GetText(37187))
			' this is added for invalid position
			If Right(Formula, 1) <> StringTable2.GetText(36886) Then
				_errorMessage = StringTable2.GetText(401048) & CurrentToken & StringTable2.GetText(522640)
				Return
			End If
            ' Right takes the Formula.Length - ItemCount characters after that 37187; for a
            ' 12-character formula with 37187 at position 4, that is the last 8 characters.
            OwnerName = Right(Formula, Formula.Length - ItemCount)
            OwnerName = Left(OwnerName, OwnerName.Length - 1) 'eliminates closed parenthesis
            ' The arguments are split on ValueModule.DefaultCode, and exactly two parts are
            ' required: the first is kept inside the rebuilt call and the second becomes LagText.
            partCount = LineParser.GetColumnCount(OwnerName, ValueModule.DefaultCode, parts)
			If partCount = 2 Then
				Formula = CurrentToken & StringTable2.GetText(37187) & parts(1) & StringTable2.GetText(36886)
				LagText = parts(2)
			Else
				_errorMessage = StringTable2.GetText(522767) & CurrentToken & StringTable2.GetText(522812)
				Return
			End If
			If MathHelper.ParseIntegerPart(LagText) <= 1.0# Then LagText = StringTable2.GetText(28068)
		End If 
		
        ' Each function except the one named 312981 is looked for as its name followed by 37187. A
        ' match gets the 521985 marker and a lower-case copy of its name, and a match on any
        ' function with two or more arguments sets FillCount to 1.
        For _searchIndex = 1 To ReportSettings.FunctionCount
            If ReportSettings.Functions(_searchIndex).Name <> StringTable2.GetText(312981) Then
                OwnerName = ReportSettings.Functions(_searchIndex).Name & StringTable2.GetText(37187)
                If InStr(Formula, OwnerName) > 0 Then
                    If ReportSettings.Functions(_searchIndex).ArgumentCount >= 2 Then FillCount = 1
                    TaggedName = StringTable2.GetText(521985) & LCase(OwnerName)
                    Formula = FormatHelpers.ReplaceText(Formula, OwnerName, TaggedName)
				End If
			End If 
		Next _searchIndex
		
		' This branch runs only when a conversion token occurs after the first character. The
		' checks then prefer 522865, then 522883, then 522874, and each maps to the same
		' CurrentToken as the matching prefix form above.
		If InStr(Formula, StringTable2.GetText(522865)) > 1 Or InStr(Formula, StringTable2.GetText(522874)) > 1 Or InStr(Formula, StringTable2.GetText(522883)) > 1 Then 'Conv
			If InStr(Formula, StringTable2.GetText(522865)) > 0 Then 
				token = StringTable2.GetText(522865)
				CurrentToken = StringTable2.GetText(313120)
			ElseIf InStr(Formula, StringTable2.GetText(522883)) Then 
				token = StringTable2.GetText(522883)
				CurrentToken = StringTable2.GetText(313136)
			Else 
				token = StringTable2.GetText(522874)
				CurrentToken = StringTable2.GetText(313152)
			End If 
			tokenPos = InStr(Formula, token)
			' prevChar is the character just before the token. If it is one of the Comment
			' characters (522892, DefaultCode, 522897 or Separator), the token has no operand on
			' its left.
			prevChar = Mid(Formula, tokenPos - 1, 1)
			Comment = StringTable2.GetText(522892) & ValueModule.DefaultCode & StringTable2.GetText(522897) & ReportSettings.Separator
			Formula = FormatHelpers.ReplaceText(Formula, token, CurrentToken)
			' Formula is already rewritten when this error returns.
			If InStr(Comment, prevChar) Then
				_errorMessage = StringTable2.GetText(401048) & CurrentToken & StringTable2.GetText(522640)
				Return
			End If 
		End If 
		
		Formula = UCase(Formula)
		
		' angle sexagesimal conversion
		While InStr(Formula, StringTable2.GetText(522938))
			AngleStart = InStr(Formula, StringTable2.GetText(522938))
			FormulaLength = Len(Formula)
			' For each 522938, the text is copied from that marker up to the 36886 that brings the
			' bracket depth back to 0.
			ParenDepth = 0
			AngleText = ""
			For _searchIndex = AngleStart To FormulaLength
				AngleText = AngleText & Mid(Formula, _searchIndex, 1)
				If Mid(Formula, _searchIndex, 1) = StringTable2.GetText(37187) Then
					ParenDepth = ParenDepth + 1
				ElseIf Mid(Formula, _searchIndex, 1) = StringTable2.GetText(36886) Then
					ParenDepth = ParenDepth - 1
					If ParenDepth = 0 Then
						' Setting the loop index to FormulaLength ends the For early, once the
						' matching 36886 is found.
						_searchIndex = FormulaLength
						' Inside the copied text, 522938 becomes 522947, so the While finds no
						' marker there on its next pass.
						AngleReplacement = FormatHelpers.ReplaceText(AngleText, StringTable2.GetText(522938), StringTable2.GetText(522947))
					End If 
				End If 
			Next _searchIndex
			' The copy is wrapped in 37187 and 36886 and put in place of the original text
			' everywhere it occurs.
			AngleReplacement = StringTable2.GetText(37187) & AngleReplacement & StringTable2.GetText(36886)
            Formula = FormatHelpers.ReplaceText(Formula, AngleText, AngleReplacement)
		End While 
		
		' Once every group is bracketed, the 522947 placeholders go back to 522938.
		If InStr(Formula, StringTable2.GetText(522947)) > 0 Then Formula = FormatHelpers.ReplaceText(Formula, StringTable2.GetText(522947), StringTable2.GetText(522938)) 'these data are like 2°35°35°°
		' To avoid double remove °°
		If InStr(Formula, StringTable2.GetText(522956)) > 0 Then ' look for two °
            _searchIndex = InStr(Formula, StringTable2.GetText(522956))
			' A second 522956 gives message 530. A single one resets FunctionColumnValues.
			If InStr(_searchIndex + 1, Formula, StringTable2.GetText(522956)) Then _errorMessage = ReportSettings.Messages(530) : Return
			' FunctionColumnValues is emptied and resized to ColumnLimit entries.
			ReDim FunctionColumnValues(ColumnLimit)
		End If 
        ' 522965 is turned into the function marker, so it is handled like a marked function from
        ' here on.
        Formula = FormatHelpers.ReplaceText(Formula, StringTable2.GetText(522965), StringTable2.GetText(521985))
		FormulaLength = Len(Formula)
        FormulaPos = 1
        Do 'Find ( that are not inside functions
            ' Lower-cases the run of A-Z (65-90, +32) after each 521985 marker. FormulaPos + 1 moves
            ' the search past this marker.
            FormulaPos = InStr(FormulaPos, Formula, StringTable2.GetText(521985))
			' Example: a marker followed by three capital letters and then 37187 has those three
			' letters lower-cased, and the scan stops at the first character outside A to Z.
			If FormulaPos > 0 Then
                For _searchIndex = FormulaPos + 1 To FormulaLength
                    ItemCount = Asc(Mid(Formula, _searchIndex, 1))
                    If 65 <= ItemCount And ItemCount <= 90 Then
                        Mid(Formula, _searchIndex, 1) = Chr(ItemCount + 32)
                    Else
                        Exit For
                    End If
                Next _searchIndex
                FormulaPos = FormulaPos + 1
            End If
        Loop Until FormulaPos = 0 Or FormulaPos >= FormulaLength
		' Comment holds the characters that may come before a function, and Description holds the
		' characters that may occur in a function's run, including 171998.
		Comment = StringTable2.GetText(522892) & ValueModule.DefaultCode & StringTable2.GetText(522970)
		Description = StringTable2.GetText(171998) & ReportSettings.Separator & StringTable2.GetText(518331)
		FormulaLength = Len(Formula)
		FirstMarkSeen = 0
		If FormulaLength > 2 Then 'Get positions of sqr,log,exp etc:  
			FormulaPos = 1
			Do 
				TokenText = Mid(Formula, FormulaPos, 1)
				NextChar = Mid(Formula, FormulaPos + 1, 1)
				FunctionStartKind = 0
				' FunctionStartKind 1 means the formula opens with a function character, and 2 means a
				' Comment character followed by one. A second 171998 ends the scan.
				If FormulaPos = 1 And InStr(Description, TokenText) > 0 Then FunctionStartKind = 1
				If InStr(Comment, TokenText) > 0 And InStr(Description, NextChar) > 0 Then FunctionStartKind = 2
				If FunctionStartKind > 0 Then ' function found
					' Within a function run, Description characters are skipped. A 276859 is
					' changed to 313064, and it is changed back only after the variable names have
					' been replaced. Any other character ends the run.
					For _searchIndex = FormulaPos + 1 To FormulaLength
						TokenText = Mid(Formula, _searchIndex, 1)
						If InStr(Description, TokenText) > 0 Then
							If TokenText = StringTable2.GetText(171998) Then
								' FirstMarkSeen toggles: the first 171998 is passed over, and the
								' second resets the flag and ends the run.
								If FirstMarkSeen = 0 Then
									FirstMarkSeen = 1
									FormulaPos = FormulaPos + 1
								Else 
									FirstMarkSeen = 0
									Exit For 
								End If 
							Else 
								FormulaPos = FormulaPos + 1
							End If 
                        ElseIf TokenText = StringTable2.GetText(276859) Then
                            Mid(Formula, _searchIndex, 1) = StringTable2.GetText(313064)
                            FormulaPos = FormulaPos + 1
                        Else
                            FormulaPos = FormulaPos + 1
                            Exit For
                        End If
					Next _searchIndex
				Else 
					FormulaPos = FormulaPos + 1
				End If 
			Loop Until FormulaPos >= FormulaLength
		End If 
		' UsedVarNumbers starts with room for one entry and grows only when UsedVarCount goes past
		' UsedVarCapacity.
		UsedVarCount = 0
		UsedVarCapacity = 1
        ReDim LastFilledRows(ColumnLimit)
		ReDim UsedVarNumbers(UsedVarCapacity)
		FilledRowCount = 0
        ' Variables are checked in ReportSettings.VariableOrder, so that order decides which name
        ' is replaced first when one name is contained in another.
        For _searchIndex = 1 To ColumnLimit
            VarNumber = ReportSettings.VariableOrder(_searchIndex)
            If InStr(Formula, ReportSettings.VariableNames(VarNumber)) > 0 Then 'Variable used is VarNumber

                UsedVarCount = UsedVarCount + 1
                ' UsedVarNumbers grows in steps of 10 and is 1-based, with UsedVarCount as its
                ' count.
                If UsedVarCount > UsedVarCapacity Then
                    UsedVarCapacity = UsedVarCapacity + 10
                    ReDim Preserve UsedVarNumbers(UsedVarCapacity)
                End If
                UsedVarNumbers(UsedVarCount) = VarNumber
                LastFilledRows(VarNumber) = ExportHelpers.FindLastFilledRow(VarNumber, RowLimit)
                ' FilledRowCount holds the largest last-filled row among the used variables.
                If FilledRowCount < LastFilledRows(VarNumber) Then FilledRowCount = LastFilledRows(VarNumber)
                ' Example: variable 3 is written as 498776 followed by "3", the form the
                ' column-reference branch reads below.
                ColumnRefText = StringTable2.GetText(498776) & Format(VarNumber, "")
                Formula = Replace(Formula, ReportSettings.VariableNames(VarNumber), ColumnRefText)
			End If 
		Next _searchIndex
		' With the range marker, every variable between the lowest and highest used one counts as
		' used. Example: used 7 and 3 give UsedVarCount 5 and offsets 3,4,5,6,7.
		If InStr(Formula, StringTable2.GetText(522991)) > 0 Then
			HighestUsedVar = UsedVarNumbers(1)
			LowestUsedVar = HighestUsedVar
			' FilledRowCount is worked out again over the whole range, so it covers variables that
			' are between the used ones but not named in the formula.
			FilledRowCount = 0
            For _searchIndex = 2 To UsedVarCount
                If UsedVarNumbers(_searchIndex) > HighestUsedVar Then HighestUsedVar = UsedVarNumbers(_searchIndex)
				If UsedVarNumbers(_searchIndex) < LowestUsedVar Then LowestUsedVar = UsedVarNumbers(_searchIndex)
			Next _searchIndex
			UsedVarCount = HighestUsedVar - LowestUsedVar + 1
			ReDim UsedVarNumbers(UsedVarCount)
            For _searchIndex = 1 To UsedVarCount
                UsedVarNumbers(_searchIndex) = _searchIndex + LowestUsedVar - 1
                LastFilledRows(UsedVarNumbers(_searchIndex)) = ExportHelpers.FindLastFilledRow(UsedVarNumbers(_searchIndex), RowLimit)
                If FilledRowCount < LastFilledRows(UsedVarNumbers(_searchIndex)) Then FilledRowCount = LastFilledRows(UsedVarNumbers(_searchIndex))
            Next _searchIndex
		End If 
        Formula = FormatHelpers.ReplaceText(Formula, StringTable2.GetText(313064), StringTable2.GetText(276859))
        Formula = FormatHelpers.ReplaceText(Formula, StringTable2.GetText(522996), StringTable2.GetText(523011))
        ' At this point any letter still left, other than E, is text that no function or variable
        ' name accounted for, so ConditionChecker.ConvertStatement builds the error message.
        For _searchIndex = 65 To 90  '  ' 65=A'ASCII; 90=Z'ASCII
            If _searchIndex <> 69 Then ' Letter 'E' are not checked because is used in number
                If InStr(Formula, Chr(_searchIndex)) > 0 Then
                    _errorMessage = ConditionChecker.ConvertStatement(Formula, "", UsedVarCount, UsedVarNumbers)
                    Return
                End If
            End If
        Next
        If InStr(Formula, StringTable2.GetText(523016)) > 0 Then
            _errorMessage = ConditionChecker.ConvertStatement(Formula, "", UsedVarCount, UsedVarNumbers)
            Return
        End If
        ' Upper-casing again turns the lower-cased function names back into capitals before the
        ' scan.
        Formula = UCase(Formula)

        FormulaLength = Len(Formula)
		TokenIndex = 0
        FormulaPos = 1

        Dim operandChars As String
        Dim operatorChars As String
        operandChars = ReportSettings.Separator & StringTable2.GetText(523021)
		operatorChars = ValueModule.DefaultCode & StringTable2.GetText(522970)
		' Each pass reads one token starting at FormulaPos, and the helper that handles it moves
		' FormulaPos past it. The loop stops at the end of the text or as soon as _errorMessage is
		' set.
		Do While FormulaPos <= FormulaLength And _errorMessage = ""
            TokenText = Mid(Formula, FormulaPos, 1)
            If TokenText = StringTable2.GetText(521985) Then
                hasFunction = True
                ReadFunctionCall()
                If Len(_errorMessage) > 0 Then Exit Sub
            ElseIf TokenText = StringTable2.GetText(498776) Then
                ' A column reference is 498776 followed by characters from 523046. Characters
                ' before a 318739 go into FirstColumnText and characters after it into
                ' LastColumnText, while 522991 characters go into neither.
                NextChar = Mid(Formula, FormulaPos + 1, 1)
                If NextChar = StringTable2.GetText(318739) Then RangeMarkCount = 1 Else RangeMarkCount = 0
                FirstColumnText = ""
                LastColumnText = ""
                Do While InStr(StringTable2.GetText(523046), NextChar) > 0 And FormulaPos <= FormulaLength
                    FormulaPos = FormulaPos + 1
                    TokenText = TokenText & NextChar
                    If InStr(StringTable2.GetText(522991), NextChar) = 0 Then
                        If RangeMarkCount = 0 Then
                            FirstColumnText = FirstColumnText & NextChar
                        Else
                            LastColumnText = LastColumnText & NextChar
                        End If
                    End If
                    NextChar = Mid(Formula, FormulaPos + 1, 1)
                    If NextChar = StringTable2.GetText(318739) Then
                        RangeMarkCount = RangeMarkCount + 1
                        If RangeMarkCount > 1 Then _errorMessage = ReportSettings.Messages(491) : Exit Sub
                    End If
                Loop
                ' ColumnRefCount is not reset in this method, so each reference takes the next
                ' SectionRecords slot.
                ColumnRefCount = ColumnRefCount + 1
                FormulaPos = FormulaPos + 1
                TokenIndex = TokenIndex + 1
                Tokens(TokenIndex) = TokenText
                FirstColumn = Int(MathHelper.ParseIntegerPart(FirstColumnText))
                ' The first index must be between 1 and ColumnLimit.
                If FirstColumn <= 0.0# Or FirstColumn > ColumnLimit Then
                    _errorMessage = ConditionChecker.ConvertStatement(Formula, TokenText, UsedVarCount, UsedVarNumbers)
                    Exit Sub
                End If
                ' LastColumn is 0 when there is no range. Otherwise it must also be within 1 to
                ' ColumnLimit, and the two ends are swapped when needed; for example, first 7 and
                ' last 2 become 2 and 7.
                LastColumn = Int(MathHelper.ParseIntegerPart(LastColumnText))
                If LastColumn <> 0.0# Then
                    If LastColumn <= 0.0# Or LastColumn > ColumnLimit Then
                        _errorMessage = ConditionChecker.ConvertStatement(Formula, TokenText, UsedVarCount, UsedVarNumbers)
                        Exit Sub
                    End If
                    If LastColumn > 0.0# Then
                        If FirstColumn > LastColumn Then
                            MathHelper.SwapValues(FirstColumn, LastColumn)
                        End If
                    End If
                End If
                ' HeaderOffset stores the first column and HeaderSize stores the last column,
                ' which is 0 for a single column.
                SectionRecords(ColumnRefCount).HeaderOffset = CInt(FirstColumn)
                SectionRecords(ColumnRefCount).HeaderSize = CInt(LastColumn)
            ElseIf StringTable2.GetText(175864) = TokenText Then
                ReadQuotedText()
            ElseIf InStr(operandChars, TokenText) > 0 Then
                ReadOperand()
            ElseIf InStr(operatorChars, TokenText) > 0 Then
                ' hasFunction is set by operators as well as by function calls, so the check after
                ' the loop fails only when there are neither.
                hasFunction = True
                ReadOperator()
                If Len(_errorMessage) > 0 Then Exit Sub 'error
            Else
                _errorMessage = ConditionChecker.ConvertStatement(Formula, TokenText, UsedVarCount, UsedVarNumbers)
                Exit Sub
            End If
		Loop 
		TokenCount = TokenIndex
		' A formula that names more than one variable but has no function or operator to combine
		' them is rejected with 523071.
		If hasFunction = False And UsedVarCount > 1 Then _errorMessage = StringTable2.GetText(523071) : Exit Sub
    End Sub
End Class
End Namespace

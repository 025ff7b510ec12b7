' Prepares the shared parser state for one formula column and, when ReportSettings.ParseMode is 1,
' checks the expression and evaluates it row by row into the target variables. The formula text
' passes through the FormulaHelpers rewriting and validation steps in a fixed order. Some markers
' found in the uppercased text hand the work to ApplyReplacements, ParseSelection, ProcessAllRows
' or ParseVariableSpec and then return. Otherwise Normalize and ToPostfix build PostfixTokens,
' which are replayed for each row and each target, and ExportHelpers writes the results back. A
' reported error or an exception jumps to Failed, which resumes the grid layout, can show a
' message, and sets status to 1.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Charting

	Partial Friend NotInheritable Class ExpressionParser

		''' <summary>
		''' status is reset to 0 on entry and is set to 1 only at Failed, so the early returns
		''' (empty formula, QuietMode, handed-off branches) all leave 0. Helper calls report failure
		''' only by leaving text in _errorMessage, which is checked after each step.
		''' </summary>
		Friend Sub LoadVariables(ByRef columnIndex As Integer, ByRef expression As String, ByVal firstRow As Integer, ByVal lastRow As Integer, ByRef status As Integer, ByVal quiet As Boolean, ByVal showErrors As Boolean)
			Dim savedNames() As String
			Dim showNotices, showExtraNotice As Boolean
			Dim message As String
			Try
				FormulaColumn = columnIndex
				Formula = expression
				QuietMode = quiet
				status = 0
				' All six working arrays are sized to TokenCapacity, so their indexes run from 0
				' to 2000 for tokens, stack slots, lookup entries and section records alike.
				TokenCapacity = 2000
				ReDim ValueStack(TokenCapacity)
				ReDim OperatorStack(TokenCapacity)
				ReDim PostfixTokens(TokenCapacity)
				ReDim Tokens(TokenCapacity)
				ReDim LookupTable(TokenCapacity)
				ReDim SectionRecords(TokenCapacity)
				RandomSource.Seed(0)
				ReDim ObjectItems(0)
				ColumnLimit = ReportSettings.SortColumnIndex
				' ColumnLimit, RowValues and IndexList share SortColumnIndex as their bound, so
				' variable numbers used to index RowValues must stay within it.
				ReDim RowValues(ReportSettings.SortColumnIndex)
				ReDim IndexList(ReportSettings.SortColumnIndex)
				' Cleared here because every later check treats any non-empty text as a failure.
				_errorMessage = ""
				If ReportSettings.ParseMode = 0 Then
					FormulaHelpers.InitializeTables()
				End If
				If ReportSettings.ExportPending Then
					ExportHelpers.FlushPending()
				End If
				If ReportSettings.ParseMode = 1 Then
					FillCount = 0
					RowLimit = 0
					' A 0 for firstRow or lastRow means "from row 1" or "to the last row". For
					' example, rows 5 to 20 give RangeRowCount 16.
					If firstRow = 0 Then
						StartRow = 1
					Else
						StartRow = firstRow
					End If
					If lastRow = 0 Then
						EndRow = ExportHelpers.GetLastDataRow()
						RangeRowCount = EndRow
					Else
						EndRow = lastRow
						RangeRowCount = EndRow - StartRow + 1
					End If
					RowLimit = EndRow
					' Named ranges are replaced before SplitArgumentList runs. SplitArgumentList
					' fills KeyNames, which the key-name token case reads during evaluation.
					FormulaHelpers.ReplaceNamedRanges(Formula, _errorMessage)
					If Len(_errorMessage) > 0 Then
						GoTo Failed
					End If
					FormulaHelpers.SplitArgumentList(Formula, QuotedTextCount, KeyNames, FillCount, _errorMessage)
					If Len(_errorMessage) > 0 Then
						GoTo Failed
					End If
					' Two different source texts map to each of two target texts, so after these
					' four calls only the target forms remain for the later checks.
					Formula = FormatHelpers.ReplaceText(Formula, StringTable2.GetText(268984), StringTable2.GetText(37187))
					Formula = FormatHelpers.ReplaceText(Formula, StringTable2.GetText(175684), StringTable2.GetText(36886))
					Formula = FormatHelpers.ReplaceText(Formula, StringTable2.GetText(268981), StringTable2.GetText(37187))
					Formula = FormatHelpers.ReplaceText(Formula, StringTable2.GetText(177008), StringTable2.GetText(36886))
					' FormulaAsTyped keeps the user's casing. All later InStr checks run on the
					' uppercased copy.
					FormulaAsTyped = Trim(Formula)
					Formula = UCase(Trim(Formula))
					' If stripping leaves nothing, the method returns with status 0 and evaluates
					' nothing.
					FormatHelpers.RemoveChars(Formula, StringTable2.GetText(50052))
					If Formula = "" Then
						Exit Sub
					End If
					' Validation pass 3 runs before the marker checks. Passes 1 and 2 run only
					' after the replacement and selection branches are ruled out.
					FormulaHelpers.BuildValidationMessage(3, Formula, _errorMessage)
					If _errorMessage <> "" Then
						GoTo Failed
					End If
					ClearExtracts()
					If InStr(Formula, StringTable2.GetText(520613)) > 0 Or InStr(Formula, StringTable2.GetText(520618)) > 0 Then
						_errorMessage = ReportSettings.Messages(528)
						GoTo Failed
					End If
					' Each hand-off branch returns straight after its helper, so validation passes
					' 1 and 2 and the notices below are skipped for it.
					If InStr(Formula, StringTable2.GetText(268987)) > 0 Then
						ApplyReplacements()
						If Len(_errorMessage) > 0 Then
							GoTo Failed
						End If
						Exit Sub
					End If
					If InStr(Formula, StringTable2.GetText(269002)) > 0 Then
						ParseSelection()
						If Len(_errorMessage) > 0 Then
							GoTo Failed
						End If
						Exit Sub
					End If
					FormulaHelpers.BuildValidationMessage(1, Formula, _errorMessage)
					If _errorMessage <> "" Then
						GoTo Failed
					End If
					FormulaHelpers.BuildValidationMessage(2, Formula, _errorMessage)
					If _errorMessage <> "" Then
						GoTo Failed
					End If
					' With a data file open, notices apply only to Standard or Compressed file
					' types. With no data file, both the ordinary notices and the extra one apply.
					showNotices = False
					showExtraNotice = False
					If AppContext.ChartFormFactory.ActiveForm().HasDataFile Then
						Select Case AppContext.ChartFormFactory.ActiveForm().CurrentFile.Type
							Case ValueModule._FileList.Standard, ValueModule._FileList.Compressed
								showNotices = True
						End Select
					Else
						showExtraNotice = True
						showNotices = True
					End If
					' The ElseIf chain shows at most one of these four notices per call. Each
					' notice is shown only once, because its ReportSettings flag is set after the
					' first display.
					If showNotices Then
						If InStr(Formula, StringTable2.GetText(520623)) > 0 Then
							If Not ReportSettings.NoticeShown1 Then
								MessageBox.Show(StringTable2.GetText(520642), StringTable2.GetText(520906), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
								ReportSettings.NoticeShown1 = True
							End If
						ElseIf InStr(Formula, StringTable2.GetText(520949)) > 0 Then
							If Not ReportSettings.NoticeShown2 Then
								MessageBox.Show(StringTable2.GetText(520970), StringTable2.GetText(520906), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
								ReportSettings.NoticeShown2 = True
							End If
						ElseIf InStr(Formula, StringTable2.GetText(521236)) > 0 Then
							If Not ReportSettings.NoticeShown3 Then
								MessageBox.Show(StringTable2.GetText(521251), StringTable2.GetText(520906), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
								ReportSettings.NoticeShown3 = True
							End If
						ElseIf InStr(Formula, StringTable2.GetText(521507)) > 0 AndAlso Not ReportSettings.NoticeShown4 Then
							MessageBox.Show(StringTable2.GetText(521524), StringTable2.GetText(520906), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
							ReportSettings.NoticeShown4 = True
						End If
					End If
					If showExtraNotice Then
						If InStr(Formula, StringTable2.GetText(521782)) > 0 AndAlso Not ReportSettings.NoticeShown5 Then
							MessageBox.Show(StringTable2.GetText(521797), StringTable2.GetText(520906), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
							ReportSettings.NoticeShown5 = True
						End If
					End If
					' This marker overrides firstRow and lastRow and processes rows 1 to the last
					' data row.
					If InStr(Formula, StringTable2.GetText(521961)) > 0 Then
						StartRow = 1
						EndRow = ExportHelpers.GetLastDataRow()
						RangeRowCount = EndRow
						RowLimit = EndRow
						ProcessAllRows()
						If Len(_errorMessage) > 0 Then
							GoTo Failed
						End If
						Exit Sub
					End If
					Normalize()
					If _errorMessage <> "" Then
						' Errors from Normalize get a fixed prefix; errors from the other steps
						' are passed on unchanged.
						_errorMessage = StringTable2.GetText(521978) & _errorMessage
						GoTo Failed
					End If
					' Quiet mode stops after validation and normalization, with no rows evaluated
					' and status left at 0.
					If QuietMode Then
						Exit Sub
					End If
					' Layout is suspended for the row loop and resumed both after it and at
					' Failed.
					AppContext.ChartFormFactory.ActiveForm().FpSpread1.SuspendLayout()
					UsesRangeVariable = 0
					' A variable of Kind 1 or 3 counts as used when its name, after a fixed
					' prefix, appears in the formula. One match sends the whole formula to
					' ParseVariableSpec over all rows.
					For _searchIndex = 1 To ReportSettings.VariableCount
						If ReportSettings.Variables(_searchIndex).Kind = 1 Or ReportSettings.Variables(_searchIndex).Kind = 3 Then
							OwnerName = StringTable2.GetText(521985) & ReportSettings.Variables(_searchIndex).Name
							If InStr(Formula, OwnerName) <> 0 Then
								UsesRangeVariable = 1
							End If
						End If
					Next
					If UsesRangeVariable = 1 Then
						StartRow = 1
						EndRow = ExportHelpers.GetLastDataRow()
						RangeRowCount = EndRow
						RowLimit = EndRow
						ParseVariableSpec()
						If Len(_errorMessage) > 0 Then
							GoTo Failed
						End If
						Exit Sub
					End If
					ToPostfix()
					If _errorMessage <> "" Then
						GoTo Failed
					End If
					' PostfixTokens is restored from this copy before each target is evaluated, so
					' any change made to it during evaluation does not carry over.
					ReDim savedNames(LastPostfixIndex)
					For TokenIndex = 1 To LastPostfixIndex
						savedNames(TokenIndex) = PostfixTokens(TokenIndex)
					Next
					If UsedVarCount > 0 Then
						ReDim RowVars(UsedVarCount)
						For _searchIndex = 1 To UsedVarCount
							RowVars(_searchIndex).VarNo = UsedVarNumbers(_searchIndex)
							RowVars(_searchIndex).InternalType = BRAVATRO.Enums._InternalType.TextOrNumeric
						Next
					End If
					' For example, firstRow 5 with lastRow 4 gives 4 - 5 + 1 = 0. A zero last data
					' row with lastRow 0 also gives 0.
					If RangeRowCount = 0 Then
						_errorMessage = ReportSettings.Messages(524)
						GoTo Failed
					End If
					For TableIndex = StartRow To EndRow
						If UsedVarCount > 0 Then
							' ApplyRowValues loads this row into RowValues and counts the values
							' it could not supply. Each of those is replaced with -1.7E+308.
							ExportHelpers.ApplyRowValues(TableIndex, UsedVarCount, RowVars, RowValues, MissingCount)
							If MissingCount > 0 Then
								For AlignmentPadding = 1 To UsedVarCount
									If RowVars(AlignmentPadding).IsMissing Then
										RowValues(RowVars(AlignmentPadding).VarNo) = -1.7E+308
									End If
								Next
							End If
						End If
						AlignmentPadding = 1
						' This runs once per target variable. The lookup below is rebuilt from
						' RowValues each time, so a later target in the same row sees the
						' values just computed for earlier ones.
						Do While AlignmentPadding <= TargetCount
							LookupCount = 0
							For TokenIndex = 1 To ColumnRefCount
								' A record with HeaderSize 0 adds the single value at
								' HeaderOffset. Otherwise HeaderOffset to HeaderSize is an
								' inclusive index range: offset 3 and size 5 add RowValues(3), (4)
								' and (5).
								If SectionRecords(TokenIndex).HeaderSize = 0 Then
									LookupCount = LookupCount + 1
									If TableIndex <= EndRow Then
										LookupTable(LookupCount) = RowValues(SectionRecords(TokenIndex).HeaderOffset)
									Else
										LookupTable(LookupCount) = -1.7E+308
									End If
								Else
									For _searchIndex = SectionRecords(TokenIndex).HeaderOffset To SectionRecords(TokenIndex).HeaderSize
										LookupCount = LookupCount + 1
										If TableIndex <= EndRow Then
											LookupTable(LookupCount) = RowValues(_searchIndex)
										Else
											LookupTable(LookupCount) = -1.7E+308
										End If
									Next
								End If
							Next
							For TokenIndex = 1 To LastPostfixIndex
								PostfixTokens(TokenIndex) = savedNames(TokenIndex)
							Next
							' NextValueSlot always points one past the top of ValueStack, so the
							' final result sits at NextValueSlot - 1.
							NextValueSlot = 1
							LookupIndex = 0
							TokenIndex = 1
							' Postfix evaluation. Variable tokens take LookupTable entries
							' strictly in order through LookupIndex, so the token order must match
							' the order in which the table was filled.
							Do While TokenIndex <= LastPostfixIndex
								CurrentToken = PostfixTokens(TokenIndex)
								TokenKind = FormulaHelpers.ClassifyOperator(CurrentToken)
								Select Case TokenKind
									Case StringTable2.GetText(513502)
										ValueStack(NextValueSlot) = MathHelper.ParseIntegerPart(CurrentToken)
										NextValueSlot = NextValueSlot + 1
									Case StringTable2.GetText(413396)
										' Characters 2 to 4 of the token give the KeyNames index;
										' for example, digits 012 select KeyNames(12).
										ValueStack(NextValueSlot) = KeyNames(CInt(MathHelper.ParseIntegerPart(Mid(CurrentToken, 2, 3))))
										NextValueSlot = NextValueSlot + 1
									Case StringTable2.GetText(413405)
										RangeText = CurrentToken
										RangeSpan = 0
										' With the marker, ParseIntervalBounds sets RangeFirst and
										' RangeLast, and the loop pushes that many consecutive
										' lookup values. Bounds 2 to 4 push three. Without the
										' marker, exactly one value is pushed.
										MarkerPos = InStr(RangeText, StringTable2.GetText(318739))
										If MarkerPos > 0 Then
											FormulaHelpers.ParseIntervalBounds(RangeText, ColumnLimit, MarkerPos, RangeSpan, RangeFirst, RangeLast, RangeCommaPos, RangeEndPos, _errorMessage)
											If _errorMessage > "" Then
												GoTo Failed
											End If
											For _searchIndex = RangeFirst To RangeLast
												LookupIndex = LookupIndex + 1
												ValueStack(NextValueSlot) = LookupTable(LookupIndex)
												NextValueSlot = NextValueSlot + 1
											Next
										Else
											LookupIndex = LookupIndex + 1
											ValueStack(NextValueSlot) = LookupTable(LookupIndex)
											NextValueSlot = NextValueSlot + 1
										End If
									Case StringTable2.GetText(498253)
										EvaluateFunction()
										If Len(_errorMessage) > 0 Then
											GoTo Failed
										End If
								End Select
								TokenIndex = TokenIndex + 1
							Loop
							' The result goes into RowValues at once, so a later target in the
							' same row reads it through the rebuilt lookup.
							RowValues(TargetVars(AlignmentPadding).VarNo) = ValueStack(NextValueSlot - 1)
							AlignmentPadding = AlignmentPadding + 1
						Loop
						' Values are written only after every target for the row is computed.
						' Progress is shown every 1000 rows, giving the first target's variable
						' number and the row.
						ExportHelpers.WriteRowValues((TableIndex), TargetCount, TargetVars, RowValues)
						If TableIndex Mod 1000 = 0 Then
							ExportHelpers.ShowStatus(StringTable2.GetText(521988) & TargetVars(1).VarNo & StringTable2.GetText(280973) & TableIndex, False, True)
						End If
					Next
				End If
				AppContext.ChartFormFactory.ActiveForm().FpSpread1.ResumeLayout()
				ExportHelpers.ShowStatus("", False, True)
			Catch ex As Exception
				' Any exception replaces the error text with one fixed message.
				_errorMessage = StringTable2.GetText(522057)
				GoTo Failed
			End Try
			Exit Sub
Failed:
			AppContext.ChartFormFactory.ActiveForm().FpSpread1.ResumeLayout()
			Cursor.Current = Cursors.Default
			If showErrors Then
				' The message uses the column label cut to 20 characters, the column number and
				' the expression as passed in, not the rewritten Formula. The variable info panel
				' is opened afterwards if it is not already showing.
				message = StringTable2.GetText(266178) & FormatHelpers.FormatLabel(AppHelpers.Truncate(ReportSettings.ColumnLabels(FormulaColumn), 20), False) & StringTable2.GetText(522251) & FormulaColumn & StringTable2.GetText(522270)
				message &= StringTable2.GetText(522291)
				message &= StringTable2.GetText(269700)
				message = message & StringTable2.GetText(522370) & expression & StringTable2.GetText(278581)
				message = message & StringTable2.GetText(517716) & _errorMessage & StringTable2.GetText(278581)
				message &= StringTable2.GetText(522393)
				message &= StringTable2.GetText(522504)
				message &= StringTable2.GetText(518242)
				MessageBox.Show(message, StringTable2.GetText(263920), MessageBoxButtons.OK, MessageBoxIcon.Hand)
				If Not AppContext.ChartFormFactory.ActiveForm().VarInfoShowingFlag Then
					AppContext.ChartFormFactory.ActiveForm().ShowVarInfo()
				End If
			End If
			' Set whether or not the message was shown.
			status = 1
		End Sub

	End Class
End Namespace

' Turns a filter expression into stored filter conditions, normalizes filter text, and restyles
' grid rows after a filter change. BuildFilterConditions splits the input into top-level operands
' and classifies each as a range, list or advanced condition. It then appends each one to
' FilterBy, building its condition string last. NormalizeFilterText2 rewrites separators and
' collapses delimiter runs outside quoted text. ShowGridRows compares the old and new row maximum
' of the first evaluation context, restyles the affected rows, and resets rows that fell off the
' end.
Namespace Charting
Partial Module ConditionChecker
#Region "Setup Section Procedures"
	''' <summary>
	''' Works in two passes. The first parses each non-empty operand into a local Condition slot.
	''' The second appends one FilterBy entry per slot, so FilterBy grows by exactly the number of
	''' non-empty operands.
	''' </summary>
	Public Sub BuildFilterConditions(ByVal InputString As String, ByVal SheetName As String, ByRef FilterBy As ImportSettings.FilterType)
		Dim cDxCharsPS As Integer
		Dim cDxBlnkPS As Integer
		Dim cTempString As String
		Dim cCt As Integer
		Dim cCt2 As Integer
		Dim cNumber As Integer
		Dim cPosn1 As Integer
		Dim cPosn2 As Integer
		Dim Condition(0) As ImportSettings.ConditionSlot
		Dim cNumConditions As Integer
		Dim cCharsPS(0) As String
		Dim cFldsFnd(0) As String
		Dim cConditionCharsPS(0) As String
		Dim cValuesPS(2) As String
		Dim cFldsFndAdv(0) As String
		cTempString = Trim(InputString)
		' cCharsPS is filled 1-based. cNumber counts only non-empty operands, so slots 1 to
		' cNumber are contiguous even when some operands are blank.
		cNumConditions = SplitTopLevelOperands(cTempString, cCharsPS)
		ReDim Condition(cNumConditions)
		ReDim cFldsFnd(cNumConditions)
		ReDim cFldsFndAdv(cNumConditions)
		cNumber = 0
		For cDxCharsPS = 1 To cNumConditions
			If cCharsPS(cDxCharsPS) <> "" Then
				cTempString = NormalizeParentheses(cCharsPS(cDxCharsPS))
				cTempString = NormalizeFilterText(cTempString)

				cTempString = Replace(cTempString, StringTable2.GetText(313064), StringTable2.GetText(37187), 1, -1)
				cTempString = Replace(cTempString, StringTable2.GetText(175692), StringTable2.GetText(36886), 1, -1)
				cTempString = TrimDelimiters(cTempString)
				cNumber = cNumber + 1
				' The presence of either operator string decides how the operand is split and
				' which Combine type it gets.
				cPosn1 = InStr(cTempString, StringTable2.GetText(519044), CompareMethod.Binary)
				cPosn2 = InStr(cTempString, StringTable2.GetText(328415), CompareMethod.Binary)
				With Condition(cNumber)
					If cPosn1 Then
						If cPosn2 Then
							' When both operators appear, the operand is not split. The value 100
							' exceeds the two-part limit below, so the operand falls through to
							' the advanced (None2) branch.
							cCt = 100
						Else
							.Combine = ImportSettings.CombineType.AndType
							cCt = LineParser.GetColumnCount(cTempString, StringTable2.GetText(519044), cConditionCharsPS)
						End If
					Else
						If cPosn2 Then
							.Combine = ImportSettings.CombineType.OrType
							cCt = LineParser.GetColumnCount(cTempString, StringTable2.GetText(328415), cConditionCharsPS)
						Else
							.Combine = ImportSettings.CombineType.Blank
							cCt = 1
							ReDim cConditionCharsPS(1)
							cConditionCharsPS(1) = cTempString
						End If
					End If
					' At most two parts are supported. The defaults LessThan and GreaterThan
					' remain for a part that is never parsed, such as the second part of a Blank
					' condition.
					If cCt <= 2 Then
						.validRowsCount = cCt
						ReDim .Values(2)
						ReDim .Logics(2)
						.Values(1) = ""
						.Values(2) = ""
						.Logics(1) = ImportSettings.LogicRule.LessThan
						.Logics(2) = ImportSettings.LogicRule.GreaterThan
						ReDim cValuesPS(cCt)
						For cCt2 = 1 To cCt
							' SplitCondition fills the field name, logic and value for each part.
							' Kind is reassigned on every pass, so the last part decides the final
							' Kind.
							SplitCondition(cConditionCharsPS(cCt2), cValuesPS(cCt2), .Logics(cCt2), .Values(cCt2))
							Select Case .Logics(cCt2)
								' These logics always make a range, so the value tests below are
								' skipped.
								Case Is = ImportSettings.LogicRule.SimpleNumbers, ImportSettings.LogicRule.GreaterThan, ImportSettings.LogicRule.LessThan, ImportSettings.LogicRule.NotEqualTo
									.Kind = ImportSettings.ConditionKind.Range
									Continue For
							End Select
							If IsNumeric(.Values(cCt2)) Then
								.Kind = ImportSettings.ConditionKind.List
							ElseIf ExportHelpers.IsDateText(.Values(cCt2)) Then
								.Kind = ImportSettings.ConditionKind.List
							Else
								If Len(.Values(cCt2)) > 0 Then
									' A value containing this marker is a list only when there is
									' no And/Or combine; otherwise it is treated as a range.
									If InStr(.Values(cCt2), StringTable2.GetText(185261)) Then
										If .Combine = ImportSettings.CombineType.Blank Then
											.Kind = ImportSettings.ConditionKind.List
										Else
											.Kind = ImportSettings.ConditionKind.Range
										End If
									ElseIf (Left(.Values(cCt2), 1) = StringTable2.GetText(175864) And Right(.Values(cCt2), 1) = StringTable2.GetText(175864)) Then
										.Kind = ImportSettings.ConditionKind.List
									ElseIf UCase(Trim(.Values(cCt2))) = StringTable2.GetText(185264) Then
										.Kind = ImportSettings.ConditionKind.List
									Else
										.Kind = ImportSettings.ConditionKind.Range
									End If
								Else
									.Kind = ImportSettings.ConditionKind.List
								End If
							End If
						Next cCt2
						' Without a sheet name, the first part's field becomes the variable. An
						' empty field cannot be named, so the raw operand is kept as an advanced
						' condition.
						If SheetName = "" Then
							cFldsFnd(cNumber) = cValuesPS(1)
							If cFldsFnd(cNumber) = "" Then
								.Kind = ImportSettings.ConditionKind.None2
								cFldsFndAdv(cNumber) = cCharsPS(cDxCharsPS)
							End If
						Else
							cFldsFnd(cNumber) = SheetName
						End If
						' Two parts must refer to the same field, compared trimmed and
						' case-insensitively; for example, "Age" and "age " match. Otherwise the
						' operand becomes advanced.
						If cCt > 1 Then
							If UCase(Trim(cValuesPS(1))) <> UCase(Trim(cValuesPS(2))) Then
								.Kind = ImportSettings.ConditionKind.None2
								cFldsFndAdv(cNumber) = cCharsPS(cDxCharsPS)
							End If
						End If
					Else
						' Operands with more than two parts, or with both operators, keep their
						' raw text as an advanced condition.
						.Kind = ImportSettings.ConditionKind.None2
						cFldsFndAdv(cNumber) = cCharsPS(cDxCharsPS)
					End If
				End With
			End If
		Next cDxCharsPS
		For cDxBlnkPS = 1 To cNumber
			' AddCondition appends an entry, and the block then fills the newest one at index
			' NumConditions.
			AddCondition(FilterBy, ImportSettings.ConditionKind.List, "")
			With FilterBy.Conditions(FilterBy.NumConditions)
				If Condition(cDxBlnkPS).Kind = ImportSettings.ConditionKind.Range Then
					.ConditionType = Condition(cDxBlnkPS).Kind
					.RangeLogic1 = Condition(cDxBlnkPS).Logics(1)
					.RangeLogic2 = Condition(cDxBlnkPS).Logics(2)
					If Len(Condition(cDxBlnkPS).Values(1)) > 0 Then
						' Empty values are skipped, so the RangeValue fields keep whatever
						' AddCondition set.
						.RangeValue1 = Replace(Condition(cDxBlnkPS).Values(1), StringTable2.GetText(185261), ValueModule.DefaultCode, 1, -1)
					End If
					If Len(Condition(cDxBlnkPS).Values(2)) > 0 Then
						.RangeValue2 = Replace(Condition(cDxBlnkPS).Values(2), StringTable2.GetText(185261), ValueModule.DefaultCode, 1, -1)
					End If

					If Condition(cDxBlnkPS).Combine = ImportSettings.CombineType.OrType Then
						.RangeCombineType = ImportSettings.CombineType.OrType
					ElseIf Condition(cDxBlnkPS).Combine = ImportSettings.CombineType.AndType Then
						.RangeCombineType = ImportSettings.CombineType.AndType
					Else
						.RangeCombineType = ImportSettings.CombineType.Blank
					End If
					.VarName = cFldsFnd(cDxBlnkPS)
				ElseIf (Condition(cDxBlnkPS).Kind = ImportSettings.ConditionKind.List) Then
					.ConditionType = Condition(cDxBlnkPS).Kind
					' A list condition uses only the first part's logic and value.
					.ListLogic = Condition(cDxBlnkPS).Logics(1)
					.ListValues = Condition(cDxBlnkPS).Values(1)
					.VarName = cFldsFnd(cDxBlnkPS)
				ElseIf Condition(cDxBlnkPS).Kind = ImportSettings.ConditionKind.None2 Then
					.ConditionType = Condition(cDxBlnkPS).Kind
					.AdvancedString = cFldsFndAdv(cDxBlnkPS)
				End If
				.ConditionComplete = True
				' The condition string is built last because BuildFilterCondition reads the
				' entry's completed fields.
				.ConditionString = BuildFilterCondition(FilterBy.Conditions(FilterBy.NumConditions), ImportSettings.ConditionFormat.Standard)
			End With
		Next cDxBlnkPS
	End Sub
	''' <summary>
	''' Joins separator-delimited pieces with DefaultCode. Outside quotes, runs of delimiters
	''' collapse to one DefaultCode; inside quotes they are kept as they are.
	''' </summary>
	Public Function NormalizeFilterText2(ByVal InputString As String) As String
		Dim i As Integer
		Dim cLen As Integer
		Dim cNumFound As Integer
		Dim cFilterStringArray() As String
		Dim cPosn1 As Integer
		Dim cTempString As String = ""
		Dim [cChar] As String
		Dim cQuoteFound As Boolean
		Dim cLastCharSpace As Boolean
		Dim cClosingTarget As Boolean
		Dim cPosn2 As Integer
		cLen = Len(InputString)
		ReDim cFilterStringArray(0)
		InputString = Replace(InputString, StringTable2.GetText(175687), StringTable2.GetText(175692), 1, -1)
		InputString = Replace(InputString, StringTable2.GetText(519325), StringTable2.GetText(175692), 1, -1)
		' The loop is needed because one Replace pass over DefaultCode, DefaultCode, separator
		' leaves DefaultCode, separator behind.
		Do While InStr(InputString, ValueModule.DefaultCode & StringTable2.GetText(175692)) <> 0
			InputString = Replace(InputString, ValueModule.DefaultCode & StringTable2.GetText(175692), StringTable2.GetText(175692), 1, -1)
		Loop

		Do While InStr(InputString, StringTable2.GetText(519330)) <> 0
			InputString = Replace(InputString, StringTable2.GetText(519330), StringTable2.GetText(175692), 1, -1)
		Loop
		' cFilterStringArray is 1-based, and each piece is processed in turn.
		cNumFound = LineParser.GetColumnCount(InputString, StringTable2.GetText(175692), cFilterStringArray)
		If cNumFound > 0 Then
			For i = 1 To cNumFound
				cLen = Len(cFilterStringArray(i))
				If cLen > 0 Then
					For cPosn1 = 1 To cLen
						[cChar] = Mid(cFilterStringArray(i), cPosn1, 1)
						' Consecutive quotes right after an opening quote raise a depth count.
						' After any other character, quotes lower it, and depth zero closes the
						' quote. Example: with four quotes around x, the depth goes 1, 2, then x,
						' then 1, 0.
						If [cChar] = StringTable2.GetText(175864) Then
							If cQuoteFound Then
								If Not cClosingTarget Then
									cPosn2 += 1
								Else
									cPosn2 -= 1
								End If
								If cPosn2 = 0 Then cQuoteFound = False
							Else
								cQuoteFound = True
								cPosn2 = 1
								cClosingTarget = False
							End If
							cTempString = cTempString & StringTable2.GetText(175864)
							cLastCharSpace = False
						ElseIf ([cChar] = StringTable2.GetText(50052) Or [cChar] = ValueModule.DefaultCode) Then
							If cQuoteFound Then
								cTempString = cTempString & [cChar]
							Else
								If Not cLastCharSpace Then
									cTempString = cTempString & ValueModule.DefaultCode
									cLastCharSpace = True
								End If
							End If
						Else
							If cQuoteFound Then cClosingTarget = True
							cTempString = cTempString & [cChar]
							cLastCharSpace = False
						End If
					Next cPosn1
					' Quote state is not reset here, so an unclosed quote carries into the next
					' piece.
					cTempString = cTempString & ValueModule.DefaultCode
					cLastCharSpace = True
				End If
			Next i
		End If
		' Strips the DefaultCode added after the last piece and any other trailing DefaultCode.
		Do While Right(cTempString, 1) = ValueModule.DefaultCode
			cTempString = Left(cTempString, Len(cTempString) - 1)
		Loop
		Return cTempString
	End Function
	''' <summary>
	''' FirstRow and LastRow are 1-based data rows. Sheet rows are addressed as row minus one.
	''' </summary>
	Public Sub ShowGridRows(ByVal ClearOnly As Boolean, Optional ByVal FirstRow As Integer = 1, Optional ByVal LastRow As Integer = 1)
		Dim cFColor As Color
		Dim M As Integer
		Dim cCancel(ReportSettings.SortColumnIndex) As Object
		Dim cx As Integer
		Dim d As Integer
		Try
			With AppContext.ChartFormFactory.ActiveForm()
				AppContext.ChartFormFactory.ActiveForm().FpSpread1().SuspendLayout()
				If .Context.DataLoaded Then
					If .Context.HasFilter Then
						' M keeps the previous row maximum before it is refreshed from the last
						' data row.
						M = .Context.EvalContexts(0).rowNoMax
						.Context.EvalContexts(0).varNoMax = ExportHelpers.GetLastDataRow()
						.Context.EvalContexts(0).rowNoMax = .Context.EvalContexts(0).varNoMax
						If ClearOnly Then
							FirstRow = 1
							LastRow = .Context.EvalContexts(0).rowNoMax
						Else
							' Example: with an old maximum of 50, a new one of 60, and FirstRow
							' and LastRow both 55, the range becomes 51 to 60, so newly added rows
							' are styled.
							FirstRow = MathHelper.MinInteger(FirstRow, M + 1)
							If M < .Context.EvalContexts(0).rowNoMax Then
								LastRow = .Context.EvalContexts(0).rowNoMax
							Else
								LastRow = MathHelper.MinInteger(LastRow, .Context.EvalContexts(0).rowNoMax)
							End If
						End If
						For cx = FirstRow To LastRow
							' A status update is shown every 1000 rows.
							If cx Mod 1000 = 0 Then ExportHelpers.ShowStatus(StringTable2.GetText(519335) & cx, False, False)
							StyleRowStatus(cx)
						Next cx
						EnsureActiveRowVisible()
						' This runs only when the row count shrank. It resets the rows between the
						' new and old maximum to a plain, visible state.
						For d = .Context.EvalContexts(0).rowNoMax + 1 To M
							AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(d - 1).ResetBackColor()
							AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(d - 1).Tag = False
							AppContext.ChartFormFactory.ActiveForm().DataSheet().RowHeader.Rows(d - 1).Font = New Font(AppContext.ChartFormFactory.ActiveForm().FpSpread1().Font, FontStyle.Regular)
							AppContext.ChartFormFactory.ActiveForm().DataSheet().RowHeader.Rows(d - 1).ForeColor = cFColor
							AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(d - 1).ForeColor = cFColor
							AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(d - 1).Visible = True
						Next d
						' The filtered path jumps straight to ResumeLayout, so RefreshReports and
						' SetEditMode are not called.
						GoTo LabelH
					End If
					' Without a filter, reports are refreshed instead of restyling rows.
					RefreshReports()
				End If
			End With
		Catch ex As Exception
			' After an error is reported, execution continues past the Try block.
			AppContext.ChartFormFactory.ActiveForm().FpSpread1().ResumeLayout()
			LineParser.ReportProgramError()
		End Try
		SetEditMode(False, False)
LabelH:
		AppContext.ChartFormFactory.ActiveForm().FpSpread1().ResumeLayout()
	End Sub
#End Region
End Module
End Namespace

Namespace Charting
Partial Friend NotInheritable Class ActiveSetSolver

    Private Sub ComputeSeriesResult()
		Dim transformCodes As String

		' With RowMissing = 1 no formula is evaluated and the predicted value is marked missing with
		' -1.7E+308.
		If RowMissing = 1 Then
			PredictedValue = -1.7E+308
			Exit Sub
		End If

		For ErrorCount = 1 To ParameterTokenCount
			LengthValue = Len(PostfixTemplate(ParameterTokenPositions(ErrorCount)))
			' The first character of the caption is dropped and the leading number of the rest
			' picks the ParameterValues entry, so every caption needs at least one character before that
			' number.
			LengthValue = CInt(MathHelper.ParseLeadingNumber(Right(PostfixTemplate(ParameterTokenPositions(ErrorCount)), LengthValue - 1)))
			SubstitutedTokens(ParameterTokenPositions(ErrorCount)) = Trim(ParameterValues(LengthValue))
		Next ErrorCount

		For ErrorCount = 1 To PostfixLength
			PostfixTokens(ErrorCount) = SubstitutedTokens(ErrorCount)
		Next ErrorCount

		Category = 1
		Level = 1
		VariableCursor = 0
		ErrorCount = 1
		transformCodes = Tolerances.Separator & ResourceStrings.GetString(524767)
		' PostfixTokens is read as a stack program: simple variables and transformation codes push onto
		' ValueStack at Level, and the remaining codes go to Evaluate, so the final value sits
		' at Level - 1.
		Do While ErrorCount <= PostfixLength
			CurrentToken = PostfixTokens(ErrorCount)
			CurrentPrefix = Strings.Left(CurrentToken, 1)
			If CurrentPrefix = ResourceStrings.GetString(498776) Then
				'This is a simple variable.
				TokenClass = ResourceStrings.GetString(413405)
				VariableCursor = VariableCursor + 1
				' Simple variables take VariableValues values strictly in order, so their order in PostfixTokens
				' must match the order of VariableColumns.
				ValueStack(Level) = VariableValues(VariableCursor)
				Level = Level + 1
			Else
				'Is it a transformation variable?
				If InStr(transformCodes, CurrentPrefix) > 0 Then
					'It is a transformation variable. Set it to the
					'transformation variable code.
					TokenClass = ResourceStrings.GetString(513502)
					ValueStack(Level) = MathHelper.ParseLeadingNumber(CurrentToken)
					Level = Level + 1
				Else
					'Otherwise, check for group variables.
					TokenClass = ResourceStrings.GetString(498253)
					'Can it be found in the grouping variables?
					EndIndex = InStr(OperatorChars, Strings.Left(PostfixTokens(ErrorCount), 1))
					Evaluate()
				End If
			End If
			ErrorCount = ErrorCount + 1
		Loop

		PredictedValue = ValueStack(Level - 1)


	End Sub

	Private Sub ProcessRow()
		Dim transformCodes As String


		'This routine is needed because the duplicates may be excluded from the
		'calculations.

		If ConditionChecker.TryAdvance(CurrentIndex) Then
			RowState = 0
			ExportHelpers.ApplyRowValues(CurrentIndex, ArgIndex, ArgumentArray, Cells, Anchor)
			' Y is stored before the checks and is overwritten with the missing marker on any row
			' that is rejected.
			ObservedValues(CurrentIndex) = CDbl(Cells(YColumn))
			If Anchor > 0 Then
				If ArgumentArray(ArgIndex).IsMissing Then
					' With Anchor = 1 the row is flagged 2 but does not exit, so the prediction
					' and residual computed below replace these markers. ObservedValues stays missing.
					If Anchor = 1 Then
						RowState = 2
						PreviousValue = -1.7E+308
						PredictedValue = -1.7E+308
						CurrentResidual = -1.7E+308
						RowResiduals(CurrentIndex) = -1.7E+308
						ObservedValues(CurrentIndex) = -1.7E+308
					Else
						RowState = 1
						PredictedValue = -1.7E+308
						PreviousValue = -1.7E+308
						CurrentResidual = -1.7E+308
						RowResiduals(CurrentIndex) = -1.7E+308
						ObservedValues(CurrentIndex) = -1.7E+308
						If IsCollecting <> 1 Then Exit Sub
						PredictedValues(CurrentIndex) = -1.7E+308
						Exit Sub
					End If
				Else
					' When Anchor > 0, a row whose argument is present is excluded.
					If IsCollecting = 1 Then
						PredictedValues(CurrentIndex) = -1.7E+308
					End If
					RowState = 1
					PreviousValue = -1.7E+308
					PredictedValue = -1.7E+308
					CurrentResidual = -1.7E+308
					RowResiduals(CurrentIndex) = -1.7E+308
					ObservedValues(CurrentIndex) = -1.7E+308
					Exit Sub
				End If
			End If

		Else

			'Excluded duplicate record.
			RowState = 1
			PredictedValue = -1.7E+308
			PreviousValue = -1.7E+308
			CurrentResidual = -1.7E+308
			RowResiduals(CurrentIndex) = -1.7E+308
			ObservedValues(CurrentIndex) = -1.7E+308
			Exit Sub

		End If

		'Simple variables are read directly from the row. Other variables are formulas.

		For ErrorCount = 1 To VariableCount
			' VariableValues must be filled before the formula loop, which consumes it through VariableCursor.
			VariableValues(ErrorCount) = CDbl(Cells(VariableColumns(ErrorCount)))
		Next ErrorCount

		' PostfixTokens is reloaded every row so each row starts from the same formula.
		For ErrorCount = 1 To PostfixLength
			PostfixTokens(ErrorCount) = SubstitutedTokens(ErrorCount)
		Next ErrorCount

		Category = 1
		Level = 1
		VariableCursor = 0
		ErrorCount = 1
		transformCodes = Tolerances.Separator & ResourceStrings.GetString(524767)
		Do While ErrorCount <= PostfixLength
			CurrentToken = PostfixTokens(ErrorCount)
			CurrentPrefix = Strings.Left(CurrentToken, 1)
			If CurrentPrefix = ResourceStrings.GetString(498776) Then
				'This is a simple variable.
				TokenClass = ResourceStrings.GetString(413405)
				VariableCursor = VariableCursor + 1
				ValueStack(Level) = VariableValues(VariableCursor)
				Level = Level + 1
			Else
				'Is it a transformation variable?
				If InStr(transformCodes, CurrentPrefix) > 0 Then
					'It is a transformation variable. Set it to the
					'transformation variable code.
					TokenClass = ResourceStrings.GetString(513502)
					ValueStack(Level) = MathHelper.ParseLeadingNumber(CurrentToken)
					Level = Level + 1
				Else
					'Otherwise, check for group variables.
					TokenClass = ResourceStrings.GetString(498253)
					'Can it be found in the grouping variables?
					EndIndex = InStr(OperatorChars, Strings.Left(PostfixTokens(ErrorCount), 1))
					Evaluate()
				End If
			End If
			ErrorCount = ErrorCount + 1
		Loop

		PredictedValue = ValueStack(Level - 1)

		'Calculate the residual.
		If Cells(YColumn) <> -1.7E+308 Then
			' For example, Y = 10 and a prediction of 7.5 give a residual of 2.5.
			CurrentResidual = CDbl(Cells(YColumn) - PredictedValue)
			PreviousValue = PredictedValue
			RowResiduals(CurrentIndex) = CurrentResidual
		Else
			'Missing Y
			CurrentResidual = -1.7E+308
			PreviousValue = -1.7E+308
			RowResiduals(CurrentIndex) = -1.7E+308
		End If

		' The prediction is recorded even when Y is missing.
		If IsCollecting = 1 Then
			PredictedValues(CurrentIndex) = PredictedValue
		End If

	End Sub

	Private Sub ApplyBands()

		'This subroutine calculates the forecast, lower and upper
		'columns.

		GroupIndex = 0
		If Channel > 0 Then
			GroupIndex = 1
			For CurrentIndex = 1 To LastIndex

				' On multiples of 1000, Tick runs twice, here and in the 500 check.
				If CurrentIndex Mod 1000 = 0 Then
					AppHelpers.Tick()
					RichTextHelper.AppendNote(Panel.RichTextBox_Notes, ResourceStrings.GetString(268331) & CurrentIndex)
				End If

				If CurrentIndex Mod 500 = 0 Then
					AppHelpers.Tick()
				End If

				' ComputePredictionSE runs only when a band column is written, so UpperLimit and
				' LowerLimit are stale otherwise.
				If UpperLimitColumn > 0 Or LowerLimitColumn > 0 Then
					'We need the forecast, lower and upper values to calculate.
					ComputePredictionSE()
					If CenterValue <> -1.7E+308 Then
						' For example, a center of 10, CriticalT 2 and PredictionSE 1.5 give an upper
						' band of 13 and a lower band of 7.
						UpperLimit = CenterValue + CriticalT * PredictionSE
						LowerLimit = CenterValue - CriticalT * PredictionSE
					Else
						UpperLimit = -1.7E+308
						LowerLimit = -1.7E+308
					End If
				End If

				If UpperLimitColumn > 0 Then
					ExportHelpers.SetCellValue(UpperLimit, CurrentIndex, UpperLimitColumn)
				End If

				If LowerLimitColumn > 0 Then
					ExportHelpers.SetCellValue(LowerLimit, CurrentIndex, LowerLimitColumn)
				End If

				If ResidualColumn > 0 Then
					ExportHelpers.SetCellValue(RowResiduals(CurrentIndex), CurrentIndex, ResidualColumn)
				End If

				If PredictedColumn > 0 Then
					ExportHelpers.SetCellValue(PredictedValues(CurrentIndex), CurrentIndex, PredictedColumn)
				End If

			Next CurrentIndex

		End If

	End Sub

	Private Sub ParseLabels()

		For ErrorCount = 1 To ParameterTokenCount
			LengthValue = Len(PostfixTemplate(ParameterTokenPositions(ErrorCount)))
			LengthValue = CInt(MathHelper.ParseLeadingNumber(Right(PostfixTemplate(ParameterTokenPositions(ErrorCount)), LengthValue - 1)))
			SubstitutedTokens(ParameterTokenPositions(ErrorCount)) = Trim(ParameterValues(LengthValue))

		Next ErrorCount

	End Sub

	Private Sub ComputeSummary()


		ResidualSS = 0.0
		DecompositionFailed = 0
		ParseLabels()

		UsedRowCount = 0
		SumOfSquares = 0.0#
		SumY = 0.0#
		' This setting makes ProcessRow fill PredictedValues during this pass. It is cleared
		' afterwards.
		IsCollecting = 1

		For CurrentIndex = 1 To LastIndex

			If CurrentIndex Mod 1000 = 0 Then
				AppHelpers.Tick()
				RichTextHelper.AppendNote(Panel.RichTextBox_Notes, ResourceStrings.GetString(268331) & CurrentIndex)
			End If

			ProcessRow()

			'If everything is OK, add the residual and the Y value to the sums.
			If RowState = 0 And Math.Abs(CurrentResidual) <> Ratio Then

				UsedRowCount = UsedRowCount + 1

				ResidualSS = ResidualSS + CurrentResidual * CurrentResidual

				SumY = CDbl(SumY + Cells(YColumn))


				SumOfSquares = CDbl(SumOfSquares + Cells(YColumn) * Cells(YColumn))

			End If
		Next CurrentIndex
		AppHelpers.Tick()

		IsCollecting = 0
		' This is the corrected sum of squares, Σy² − (Σy)²/n. For y = 1, 2, 3 it gives 14 − 36/3
		' = 2. With no valid rows, CorrectedTotalSS keeps its previous value and no division by zero
		' happens.
		If UsedRowCount > 0 Then
			'Corrected sum of squares.
			CorrectedTotalSS = SumOfSquares - SumY * SumY / UsedRowCount


		End If

	End Sub

End Class
End Namespace

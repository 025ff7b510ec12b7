' Fits a linear model by sweeping a symmetric cross-product matrix. SolveTableau must run first:
' it sizes the shared arrays, makes one pass over the rows to build the running means in
' SeriesArray21 and the corrected cross-products in Matrix04, and copies them into Matrix03.
' InvertBasis then sweeps Matrix03 on pivot IntOption58 and flips that variable's flag in
' IntArray13. BackSubstitute reads coefficients from Matrix02 for variables whose Assignments
' entry is above -1, and rebuilds the intercept from the means.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

	' Accumulate the means and the corrected cross-product sums over all valid rows
	Private Sub SolveTableau()
		MatrixPrinter.ComputeBlockPosition(ColumnCount, ColumnCount, IntOption60, IntOption59)
		MatrixPrinter.ComputeBlockPosition(ColumnCount, ColumnCount, IntOption36, IntOption35)
		ReDim SeriesArray25(ColumnCount)
		ReDim Matrix04(IntOption36, IntOption35)
		ReDim SeriesArray21(ColumnCount)
		ReDim IntArray13(ColumnCount)
		ReDim Matrix03(IntOption36, IntOption35)
		ReDim Matrix02(IntOption36, IntOption35)
		ReDim SeriesArray26(_maxVarNumber)
		RealOption27 = 0
		For IntOption34 = 1 To _rowCount
			If IntOption34 Mod 1000 = 0 Then
				AppHelpers.Tick()
				RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(1174657) & CStr(IntOption34))
			End If
			IntOption75 = _rowNumbers(IntOption34)
			' Rows whose dependent value equals this sentinel are skipped, so they add nothing to
			' the means, the cross-products or the count.
			If _dependentValues(IntOption34) <> -1.7E+308 Then
				ExportHelpers.ApplyRowValues(IntOption75, _slotCount, ValueArray, ObjectArray02, IntOption33)
				' The dependent value goes in the last slot, so it is treated as column
				' ColumnCount in every sum.
				SeriesArray25(ColumnCount) = _dependentValues(IntOption34)
				If _dependentValues(IntOption34) <> -1.7E+308 Then
					CopyVariableValues()
					ParseTermCodes()
					RealOption27 += 1
					For IntOption104 = 1 To ColumnCount
						RealOption26 = SeriesArray25(IntOption104)
						If RealOption27 > 1 Then
							' One-pass update: RealOption25 is the change in the mean. With x
							' values 4 then 6, the second row gives (6-4)/2 = 1, and the
							' cross-product gains (2-1)*1*(6-4) = 2, the squared deviation total
							' of {4, 6}.
							RealOption25 = (RealOption26 - SeriesArray21(IntOption104)) / RealOption27
							RealOption24 = (RealOption27 - 1) * RealOption25
							For IntOption32 = IntOption104 To ColumnCount
								MatrixPrinter.ComputeBlockPosition(IntOption32, IntOption104, IntOption52, IntOption51)
								Matrix04(IntOption52, IntOption51) = Matrix04(IntOption52, IntOption51) + RealOption24 * (SeriesArray25(IntOption32) - SeriesArray21(IntOption32))
							Next
						Else
							' On the first valid row the mean is still 0, so the increment equals
							' the value itself and there is no cross-product to update yet.
							RealOption25 = (RealOption26 - SeriesArray21(IntOption104)) / RealOption27
						End If
						SeriesArray21(IntOption104) = SeriesArray21(IntOption104) + RealOption25
					Next
				End If
			End If
		Next
		AppHelpers.Tick()
		' Number of rows that were actually used.
		IntOption31 = CInt(RealOption27)
		For _rowIndex = 1 To ColumnCount
			For IntOption53 = _rowIndex To ColumnCount
				MatrixPrinter.ComputeBlockPosition(_rowIndex, IntOption53, IntOption52, IntOption51)
				' Entries within tolerance of zero are cleared before the copy, so rounding noise
				' is not later taken for a real pivot.
				If Math.Abs(Matrix04(IntOption52, IntOption51)) < ReportSettings.Tolerance Then
					Matrix04(IntOption52, IntOption51) = 0
				End If
				Matrix03(IntOption52, IntOption51) = Matrix04(IntOption52, IntOption51)
			Next
		Next
		' The diagonal entry for the dependent column, which is its total corrected sum of
		' squares.
		RealOption23 = Matrix03(IntOption60, IntOption59)
	End Sub

	' Back-substitute to get the coefficients and the intercept
	Private Sub BackSubstitute()
		RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _messageTexts(19))
		ReDim SeriesArray16(IntOption72)
		' The intercept starts from the dependent variable's mean.
		SeriesArray16(0) = SeriesArray21(ColumnCount)
		For IntOption104 = IntOption72 To 1 Step -1
			If Assignments(IntOption104) > -1 Then
				MatrixPrinter.ComputeBlockPosition(IntOption104, IntOption104, IntOption30, IntOption29)
				SeriesArray16(IntOption104) = 0
				' A pivot at or below tolerance is set to zero, and that variable's coefficient
				' stays 0.
				If Matrix02(IntOption30, IntOption29) <= ReportSettings.Tolerance Then
					Matrix02(IntOption30, IntOption29) = 0
				Else
					MatrixPrinter.ComputeBlockPosition(ColumnCount, IntOption104, IntOption52, IntOption51)
					SeriesArray16(IntOption104) = Matrix02(IntOption52, IntOption51) / Matrix02(IntOption30, IntOption29)
					If IntOption104 <> IntOption72 Then
						_rowIndex = IntOption104 + 1
						For IntOption38 = _rowIndex To IntOption72
							If Assignments(IntOption38) > -1 Then
								MatrixPrinter.ComputeBlockPosition(IntOption38, IntOption104, IntOption28, IntOption27)
								SeriesArray16(IntOption104) = SeriesArray16(IntOption104) - SeriesArray16(IntOption38) * Matrix02(IntOption28, IntOption27) / Matrix02(IntOption30, IntOption29)
							End If
						Next
					End If
				End If
			End If
		Next
		AppHelpers.Tick()
		' Intercept = mean(y) minus each coefficient times its mean. For example, with mean y 10,
		' coefficient 2 and mean x 3, the result is 4.
		For IntOption104 = 1 To IntOption72
			If Assignments(IntOption104) > -1 Then
				MatrixPrinter.ComputeBlockPosition(ColumnCount, IntOption104, IntOption28, IntOption27)
				SeriesArray16(IntOption104) = Matrix02(IntOption28, IntOption27)
				SeriesArray16(0) = SeriesArray16(0) - SeriesArray16(IntOption104) * SeriesArray21(IntOption104)
			End If
		Next
	End Sub

	' Sweep the matrix on the pivot variable and toggle its state
	Private Sub InvertBasis()
		MatrixPrinter.ComputeBlockPosition(IntOption58, IntOption58, IntOption26, IntOption25)
		RealOption22 = Matrix03(IntOption26, IntOption25)
		' A pivot below tolerance sets the message text and returns, leaving the matrix and the
		' flags unchanged.
		If RealOption22 < ReportSettings.Tolerance Then
			TextOption06 = _messageTexts(30)
			Exit Sub
		End If
		' Scales the pivot column by the pivot before the other entries are eliminated.
		For IntOption104 = 1 To ColumnCount
			If Assignments(IntOption104) > -1 Then
				MatrixPrinter.ComputeBlockPosition(IntOption104, IntOption58, IntOption24, IntOption23)
				Matrix03(IntOption24, IntOption23) = Matrix03(IntOption24, IntOption23) / RealOption22
			End If
		Next
		For IntOption104 = 1 To ColumnCount
			If Assignments(IntOption104) > -1 AndAlso IntOption104 <> IntOption58 Then
				MatrixPrinter.ComputeBlockPosition(IntOption104, IntOption58, IntOption24, IntOption23)
				RealOption21 = Matrix03(IntOption24, IntOption23)
				' The sign is reversed when the two variables' IntArray13 flags differ, depending
				' on which index is lower.
				If IntArray13(IntOption58) <> IntArray13(IntOption104) AndAlso IntOption58 < IntOption104 Then
					RealOption21 = -RealOption21
				End If
				RealOption20 = RealOption22 * RealOption21
				For IntOption38 = IntOption104 To ColumnCount
					If Assignments(IntOption38) > -1 Then
						MatrixPrinter.ComputeBlockPosition(IntOption104, IntOption38, IntOption52, IntOption51)
						If IntOption38 <> IntOption58 Then
							MatrixPrinter.ComputeBlockPosition(IntOption38, IntOption58, IntOption22, IntOption21)
							RealOption19 = Matrix03(IntOption22, IntOption21)
							If IntArray13(IntOption58) <> IntArray13(IntOption38) AndAlso IntOption38 < IntOption58 Then
								RealOption19 = -RealOption19
							End If
							Matrix03(IntOption52, IntOption51) = Matrix03(IntOption52, IntOption51) - RealOption20 * RealOption19
						End If
					End If
				Next
				If IntOption104 < IntOption58 Then
					Matrix03(IntOption24, IntOption23) = -Matrix03(IntOption24, IntOption23)
				End If
			End If
		Next
		' The pivot becomes its reciprocal, so sweeping the same variable again undoes this step.
		Matrix03(IntOption26, IntOption25) = 1 / RealOption22
		If IntArray13(IntOption58) = 0 Then
			IntArray13(IntOption58) = 1
		Else
			IntArray13(IntOption58) = 0
		End If
	End Sub

End Class
End Namespace

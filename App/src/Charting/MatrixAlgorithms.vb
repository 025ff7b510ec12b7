Namespace Charting
Module MatrixAlgorithms

		Public Sub SwapPivot(ByRef c As Double(,), ByRef d As Double(,), ByRef nc As Integer, ByRef ii As Integer, ByRef jj As Integer, ByRef ind As Integer())

			Dim il As Integer

			'INTERCHANGE CORRESPONDING ROWS AND COLUMNS OF MATRIX C
			Call MathHelper.SwapIntegers(ind(ii), ind(jj))
			' Swapping both rows and columns applies the same symmetric permutation to C and D;
			' indices run 1 to NC.
			For ic = 1 To nc
				Call MathHelper.SwapDoubles(c(ii, ic), c(jj, ic))
				Call MathHelper.SwapDoubles(d(ii, ic), d(jj, ic))
			Next ic

			For il = 1 To nc
				Call MathHelper.SwapDoubles(c(il, ii), c(il, jj))
				Call MathHelper.SwapDoubles(d(il, ii), d(il, jj))
			Next il

		End Sub

		' subroutine for finding cholesky factor and
		'tests for positive definiteness

		Public Sub Cholesky(ByRef cr As Double(,), ByRef ncm As Integer, ByRef ip As Integer)
			Dim d As Double, dd As Double, st As Double
			Dim i As Integer, j As Integer, ifo As Integer, ip1 As Integer, k As Integer

			ip = 0
			'COMPLETES THE CHOLESKEY DECOMPOSITION AND TESTS
			'FOR POSITIVE DEFINITENESS AND
			'ALLOWS FOR SINGULARITY OF THE CORRELATION MATRIX
			cr(1, 1) = Math.Sqrt(cr(1, 1))
			For j = 2 To ncm
				If cr(1, 1) < ReportSettings.Tolerance Then
					ip = 1
					Exit Sub
				End If
				cr(1, j) = cr(1, j) / cr(1, 1)
			Next j
			AppHelpers.Tick()
			For i = 2 To ncm
				dd = 0
				ifo = i - 1
				For k = 1 To ifo
					dd = dd + cr(k, i) * cr(k, i)
				Next k
				d = cr(i, i) - dd
				' Tiny or negative remainders mean a singular matrix; setting them to zero avoids
				' the square root of a negative.
				If d < ReportSettings.Tolerance Then d = 0
				cr(i, i) = Math.Sqrt(d)
				ip1 = i + 1
				If ip1 > ncm Then Exit Sub
				For j = ip1 To ncm
					If j Mod 100 = 0 Then AppHelpers.Tick()
					st = 0.0#
					For k = 1 To ifo
						st = st + cr(k, i) * cr(k, j)
					Next k
					' A zero pivot sets the rest of this row to zero instead of dividing by zero.
					If cr(i, i) > 0.0# Then
						cr(i, j) = (cr(i, j) - st) / cr(i, i)
					Else
						cr(i, j) = 0.0#
					End If
				Next j
			Next i
		End Sub

		' FUNCTION GIVES THE APPROPRIATE CHARACTER
		'      CORRESPONDING TO A GIVEN INTEGER

		Function ColumnLabel(ByRef i As Integer) As String
			' 1 gives "A" and 26 "Z"; 27 gives "a" and 52 "z"; 53 gives "0" and 62 "9".
			If i >= 1 AndAlso i <= 26 Then ColumnLabel = Chr(64 + i) : Exit Function
			If i >= 27 AndAlso i <= 52 Then ColumnLabel = Chr(70 + i) : Exit Function
			If i >= 53 AndAlso i <= 62 Then ColumnLabel = Chr(-5 + i) : Exit Function
			ColumnLabel = StringTable2.GetText(413408) & Trim(CStr(i))
		End Function

End Module
End Namespace

' Reads one column iW of the table nX into scalar ByRef outputs, scores a derived statistic with
' DistributionFunctions.CumulativeT, and inverts that function with InverseT. FillRowValues fills
' the values, resets the counters and sets nI and nP to SharedState.NegativeHuge. iC picks a case
' from 1 to 3 in both later routines.
Partial Module GridCalculator
	
	Private Enum ColumnKind
		Level1 = 1
		Level2 = 2
		Level3 = 3
		Level4 = 4
		Level5 = 5
		Level6 = 6
		Level7 = 7
		Level8 = 8
		Level9 = 9
		Level10 = 10
		Level11 = 11
		Level12 = 12
		Level13 = 13
		Level14 = 14
	End Enum
	
	Private Sub FillRowValues(ByRef iC As Integer, ByRef iB As Integer, ByRef iW As Integer, ByRef nI As Double, ByRef nP As Double, ByRef nH As Double, ByRef nD As Double, ByRef nT As Double, ByRef nW As Double, ByRef nL As Double, ByRef nE As Double, ByRef nF As Double, ByRef nA As Double, ByRef nO As Double, ByRef nS As Double, ByRef nK As Double, ByRef iM As Integer, ByRef nX As Double(,))
		
		
		iC = 0 
		iB = 0 
		nH = nX(1, iW) 
		nD = nX(9, iW) 
		nT = nX(10, iW) 
		nW = nX(2, iW) 
		nL = nX(3, iW) 
		nE = nX(4, iW) 
		nF = nX(5, iW) 
		nA = nX(6, iW) 
		nO = 1 - nA 
		' iM picks how nS and nK come from rows 7 and 8. Example for mode 2: row 7 = 50 and row 8
		' = 20 give nS = 10 and nK = 40, if rounding keeps whole numbers.
		Select Case iM
			Case 0
				nS = NumericConverter.RoundValue(nX(7, iW)) 
				If nS < 1 Then nS = 1
				nK = NumericConverter.RoundValue(nX(8, iW)) 
			Case 1
				nS = NumericConverter.RoundValue(nX(7, iW))
                If nS < 1 Then nS = 1
				nK = Math.Abs(NumericConverter.RoundValue(nS * nX(8, iW))) 
			Case 2
				nS = Math.Abs(NumericConverter.RoundValue(NumericConverter.RoundValue(nX(7, iW)) * nX(8, iW) / 100)) 
                If nS < 1 Then nS = 1
                nK = Math.Abs(nX(7, iW) - nS)
		End Select
		' This clamp also runs for iM values outside 0 to 2, which leave nS and nK as passed in.
		If nK < 1 Then nK = 1
		nI = SharedState.NegativeHuge
		nP = SharedState.NegativeHuge
	End Sub
	
	Private Sub ComputeProbability(ByRef iC As Integer, ByRef nI As Double, ByRef nP As Double, ByRef nH As Double, ByRef nL As Double, ByRef nK As Double, ByRef nM As Double, ByRef nO As Double, ByRef nR As Double, ByRef nX As Double, ByRef nY As Double, ByRef nA As Double)
		Dim nB, nE, nF, nS As Double
		
		Dim nG As Double = nI
		If nG = 0 Then nG = 0.0000000001 * (nK + nM)
		Dim nV As Double = nO + nR - 4 
        nE = nO / nR 
        Dim nU As Double
        If nK > 0 Then
            nF = nP / nK
        Else
            nF = 0
        End If
        nF *= nF 
        If nM > 0 Then
            nS = nH / nM
        Else
            nS = 0
        End If
		nS = nS * nS 
		' A zero divisor gives a ratio of 0, so this path also covers nK or nM being zero. It
		' fixes nY to 1 and nA to 0.
		If nF <= 0 Or nS <= 0 Then
			nY = 1 
			nA = 0 
			Return 
		End If
		nU = nL / nE * nL * (1 + nF + nE * (1 + nS)) 
		' Abs avoids a NaN from a negative product. A zero result returns early, which prevents
		' dividing by zero below.
		nU = Math.Sqrt(Math.Abs(nU)) 
		If nU <= 0 Then
			nY = 1 
			nA = 0 
			Return 
		End If
		nB = nI / nU 
		Dim nW As Double = nB * Math.Sqrt(nR) 
		' Any iC other than 1 to 3 leaves nA and nY unchanged.
		Select Case iC
			Case ColumnKind.Level1 
				nA = DistributionFunctions.CumulativeT(nW - nX, nV) 
				nY = 1 - nA 
			Case ColumnKind.Level2 
				nA = DistributionFunctions.CumulativeT(-nW - nX, nV) 
				nY = 1 - nA 
			Case ColumnKind.Level3 
				nA = DistributionFunctions.CumulativeT(nW - nX, nV) + DistributionFunctions.CumulativeT(-nW - nX, nV) 
				nY = 1 - nA 
		End Select
	End Sub
	
	Private Sub ComputeComplement(ByRef iC As Integer, ByRef nI As Double, ByRef nO As Double, ByRef nR As Double, ByRef nU As Double)
		Dim nX As Double
		
		Dim nV As Double = nO + nR - 4 
		Select Case iC
			Case ColumnKind.Level1 
				nX = 1 - nI 
			Case ColumnKind.Level2 
				nX = 1 - nI 
			Case ColumnKind.Level3 
				' Halves nI because case 3 sums both tails. For example, nI = 0.05 gives 0.975
				' here and 0.95 in the other cases.
				nX = 1 - nI / 2 
		End Select
        nU = DistributionFunctions.InverseT(nX, nV)
    End Sub
End Module

Namespace Charting
Partial Friend NotInheritable Class ClusterAnalysis3

	''' <summary>
	''' Orders the pairs by their value: Offsets(1 .. Count) lists the pair numbers from the
	''' smallest PairValues entry to the largest (equal values keep their pair order), so that
	''' Distances, BlockStarts(Offsets(k)) and BlockEnds(Offsets(k)) run in rank order.
	''' </summary>
	Private Sub ComputePairValues()
		ReDim Offsets(Count)
		For k As Integer = 1 To Count
			Offsets(k) = k
		Next
		' Insertion sort keeps ties in pair order.
		For k As Integer = 2 To Count
			Dim pair As Integer = Offsets(k)
			Dim j As Integer = k - 1
			Do While j >= 1 AndAlso PairValues(Offsets(j)) > PairValues(pair)
				Offsets(j + 1) = Offsets(j)
				j -= 1
			Loop
			Offsets(j + 1) = pair
		Next
	End Sub

End Class
End Namespace

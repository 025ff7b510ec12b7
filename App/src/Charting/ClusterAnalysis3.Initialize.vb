' Allocates the shared arrays for a distance-based fit and runs Solve for each row count from
' Pivot to BaseLines, keeping the matrix from the pass whose row count equals Columns. Initialize
' clamps the limits, builds or zeroes _dataMatrix, and records runs of tied distances. Each pass
' can refill the matrix randomly, then stores InitialRadius and Flag for that count.
' CenterAndNormalize and ComputeDistances work on the same class fields, _dataMatrix and Targets.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math


Namespace Charting
Partial Friend NotInheritable Class ClusterAnalysis3

	Private Sub Initialize()
		' These two clamps run in this order so that Pivot <= BaseLines <= ColumnCount holds; for
		' example BaseLines 8, Pivot 7 and ColumnCount 5 become 5 and 5.
		If BaseLines > ColumnCount Then
			BaseLines = ColumnCount
		End If
		If Pivot > BaseLines Then
			Pivot = BaseLines
		End If
		RowCount = BaseLines
		RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(1007999))
		' If Column is not 1, the matrix starts as all zeros, and it is indexed from 1 with row 0
		' and column 0 unused.
		If Column = 1 Then
			BuildMatrices()
		Else
			_dataMatrix = New Double(RowCount, ColumnCount) {}
		End If
		RowCount = BaseLines
		Targets = New Double(Count) {}
		BlockSizes = New Integer(Count) {}
		Centroids = New Double(Count) {}
		Pairs = New Double(RowCount, ColumnCount) {}
		Cache = New Double(RowCount, ColumnCount) {}
		InputBlockSizes = New Integer(Count) {}
		Clusters = New Integer(10) {}
		ClusterMembers = New Integer(10) {}
		ComputePairValues()
		Distances = New Double(Count) {}
		For Level = 1 To Count
			Distances(Level) = PairValues(Offsets(Level))
		Next
		For CurrentRow = 1 To Count
			InputBlockSizes(CurrentRow) = 1
		Next
		' For each position r, InputBlockSizes(r) becomes the length of the run of equal distances
		' that starts at r; Distances 2,2,2,5 give sizes 3,2,1,1.
		CurrentRow = 1
		CurrentColumn = 2
		Do
			If Distances(CurrentRow) = Distances(CurrentColumn) Then
				InputBlockSizes(CurrentRow) += 1
				CurrentColumn += 1
				If CurrentColumn <= Count Then GoTo get7_next
				Exit Do
			End If
			CurrentRow += 1
			If CurrentRow = Count Then Exit Do
			CurrentColumn = CurrentRow + 1
get7_next:
		Loop
		Centers = New Double(ColumnCount) {}
		ClusterSizes = New Integer(ColumnCount) {}
		Loadings = New Double(ColumnCount) {}
		' When Column = 0, each pass fills the first RowCount rows with random values in (-1, 1),
		' with a random sign, before calling Solve.
		For HighlightRow = Pivot To BaseLines
			RowCount = HighlightRow
			AppHelpers.Tick()
			For CurrentRow = 1 To RowCount
				For CurrentColumn = 1 To ColumnCount
					If Column = 0 Then
						_dataMatrix(CurrentRow, CurrentColumn) = RandomSource.NextDouble()
						If RandomSource.NextDouble() > 0.5 Then _dataMatrix(CurrentRow, CurrentColumn) = -_dataMatrix(CurrentRow, CurrentColumn)
					End If
				Next
			Next
			Solve()
			If HighlightRow = Columns Then
				Heights = New Double(HighlightRow, ColumnCount) {}
				Averages = New Double(Count) {}
				For CurrentRow = 1 To Count
					Averages(CurrentRow) = Targets(CurrentRow)
				Next
				For CurrentRow = 1 To HighlightRow
					For CurrentColumn = 1 To ColumnCount
						Heights(CurrentRow, CurrentColumn) = _dataMatrix(CurrentRow, CurrentColumn)
					Next
				Next
			End If
			Centers(RowCount) = InitialRadius
			ClusterSizes(RowCount) = Flag
		Next
		' Copies back the snapshot taken when HighlightRow equalled Columns.
		HighlightRow = Columns
		For CurrentRow = 1 To HighlightRow
			For CurrentColumn = 1 To ColumnCount
				_dataMatrix(CurrentRow, CurrentColumn) = Heights(CurrentRow, CurrentColumn)
			Next
		Next

	End Sub
	Private Sub CenterAndNormalize()
		Index += 1
		Accumulator = 0

		' Each row has its mean removed: row 1,3 has mean 2 and becomes -1,1. The sum of squares
		' then gives one scale factor for the whole matrix.
		For CurrentRow = 1 To RowCount
			Penalty = 0
			For CurrentColumn = 1 To ColumnCount
				Penalty += _dataMatrix(CurrentRow, CurrentColumn)
			Next
			Penalty = Penalty / ColumnCount
			For CurrentColumn = 1 To ColumnCount
				_dataMatrix(CurrentRow, CurrentColumn) -= Penalty
				Accumulator += _dataMatrix(CurrentRow, CurrentColumn) * _dataMatrix(CurrentRow, CurrentColumn)
			Next
		Next
		' A matrix that is all zeros is left unscaled, which avoids dividing by zero.
		If Accumulator > 0 Then
			Accumulator = Sqrt(1 / Accumulator)
			For CurrentRow = 1 To RowCount
				For CurrentColumn = 1 To ColumnCount
					_dataMatrix(CurrentRow, CurrentColumn) = Accumulator * _dataMatrix(CurrentRow, CurrentColumn)
				Next
			Next
		End If
	End Sub
	Private Sub ComputeDistances()
		Degrees = 0
		Choice = 0
		For CurrentColumn = 1 To Count
			Counter = BlockStarts(Offsets(CurrentColumn))
			Total = BlockEnds(Offsets(CurrentColumn))
			PairDistance = 0
			For CurrentRow = 1 To RowCount
				ColumnDifference = _dataMatrix(CurrentRow, Counter) - _dataMatrix(CurrentRow, Total)
				PairDistance += ColumnDifference * ColumnDifference
			Next
			PairDistance = Sqrt(PairDistance)
			Targets(CurrentColumn) = PairDistance
			' Degrees counts the steps where the distance does not decrease, and Choice counts the
			' steps compared, which is Count - 1.
			If CurrentColumn > 1 Then
				If Targets(CurrentColumn) >= Targets(CurrentColumn - 1) Then Degrees += 1
				Choice += 1
			End If
		Next
	End Sub
End Class
End Namespace

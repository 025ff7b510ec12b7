Option Strict Off
Option Explicit On

Namespace Charting

	Partial Module RankUtilities

		''' <summary>
		''' Index(1..N) lists the positions 1..N of v in ascending order of value; ties keep their
		''' original order. v is not changed, and slot 0 is not used.
		''' </summary>
		Public Sub SortIndices2(ByVal N As Integer, ByRef v() As Double, ByRef Index() As Integer)
			ReDim Index(N)
			If N <= 0 Then Return
			Dim keys(N - 1) As Double
			Dim order(N - 1) As Integer
			For I As Integer = 1 To N
				keys(I - 1) = v(I)
				order(I - 1) = I
			Next I
			Dim values() As Double = keys
			Array.Sort(order, Function(a As Integer, b As Integer)
									  Dim c As Integer = values(a - 1).CompareTo(values(b - 1))
									  If c <> 0 Then Return c
									  Return a.CompareTo(b)
								  End Function)
			For I As Integer = 1 To N
				Index(I) = order(I - 1)
			Next I
		End Sub

		''' <summary>Sorts v(1..N) into ascending order in place; slot 0 is not touched.</summary>
		Public Sub SortValues2(ByVal N As Integer, ByRef v() As Double)
			If N <= 1 Then Return
			Array.Sort(v, 1, N)
		End Sub

		''' <summary>Sorts the whole numbers v(1..N) into ascending order in place; slot 0 is not touched.</summary>
		Public Sub SortArray(ByVal N As Integer, ByRef v() As Integer)
			If N <= 1 Then Return
			Array.Sort(v, 1, N)
		End Sub

	End Module

End Namespace

Option Strict Off
Option Explicit On

Namespace Charting
	Partial Module PlotCalculations

		''' <summary>
		''' The two sorted positions whose values average to the p percentile of n values: the
		''' whole positions on either side of p (n + 1), the same when it is whole, kept in 1..n.
		''' </summary>
		Public Sub Percentile(ByVal p As Double, ByVal n As Double, ByRef lower As Integer, ByRef upper As Integer)
			Dim position As Double = p * (n + 1)
			lower = CInt(Math.Floor(position))
			upper = CInt(Math.Ceiling(position))
			If lower < 1 Then lower = 1
			If upper < 1 Then upper = 1
			If lower > n Then lower = CInt(n)
			If upper > n Then upper = CInt(n)
		End Sub

	End Module
End Namespace

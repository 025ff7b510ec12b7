' Loads one column of states into five outputs, clears both counters and sets both lows to a floor
' below ordinary data.
Imports System.Math
Partial Module ColumnStateLoader
    Public Sub LoadState5Rows (ByRef count1 As Integer, ByRef count2 As Integer, ByRef columnIndex As Integer, ByRef low1 as Double, ByRef low2 as Double, ByRef param1 as Double, ByRef param2 as Double, ByRef param3 As Double, ByRef param4 As Double, ByRef param5 As Double, ByRef states(,) As Double)

		Const lowestValue As Double = -1.7e+308

		count1 = 0
		count2 = 0
		param1 = states(1, columnIndex)
		param2 = states(2, columnIndex)
		param3 = states(3, columnIndex)
		param4 = states(4, columnIndex)
		param5 = states(5, columnIndex)
		' Row 3 is floored at 1, so 0.4 or any negative value becomes 1.
		If (param3 < 1) Then
			param3 = 1
		End If
		low1 = lowestValue
		low2 = lowestValue
	End Sub
End Module

' Does the same reset as the five-row loader but reads rows 1 to 6, and returns every result
' through the ByRef arguments.
Imports System.Math
Partial Module ColumnStateLoader
	Public Sub LoadState6Rows (ByRef count1 As Integer, ByRef count2 As Integer, ByRef columnIndex As Integer, ByRef low1 as Double, ByRef low2 as Double, ByRef param1 as Double, ByRef param2 as Double, ByRef param3 As Double, ByRef param4 As Double, ByRef param5 As Double, ByRef param6 As Double, ByRef states(,) As Double)

		Const lowestValue As Double = -1.7e+308

		count1 = 0
		count2 = 0
		param1 = states(1, columnIndex)
		param2 = states(2, columnIndex)
		param3 = states(3, columnIndex)
		param4 = states(4, columnIndex)
		param5 = states(5, columnIndex)
		param6 = states(6, columnIndex)
		If (param3 < 1) Then
			param3 = 1
		End If
		' This value is near the most negative Double, so any ordinary value is greater than it.
		low1 = lowestValue
		low2 = lowestValue
	End Sub
End Module

Namespace Charting
	Partial Module PlotCalculations
		''' <summary>
		''' Replaces an automatically scaled axis end with the limit the user typed (minText,
		''' maxText), where that text is a number, and marks the axis as set by the user. Empty or
		''' non-numeric text leaves that end as it was.
		''' </summary>
		Public Sub ApplyAxisLimits(ByVal minText As String, ByVal maxText As String, ByRef minValue As Double, ByRef maxValue As Double, ByRef axisSet As Integer)
			If IsNumeric(minText) Then
				minValue = CDbl(minText)
				axisSet = 1
			End If
			If IsNumeric(maxText) Then
				maxValue = CDbl(maxText)
				axisSet = 1
			End If
		End Sub
	End Module
End Namespace

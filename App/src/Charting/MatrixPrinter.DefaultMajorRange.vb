Namespace Charting
Partial Module MatrixPrinter

	''' <summary>
	''' The major range (inches) the ruler stops may reach when the settings give none: the
	''' 6.5 inches of a portrait letter page, less half an inch for the text of a column that starts
	''' at its stop; right-aligned stops (both styles 1) end their columns there and take all of it.
	''' </summary>
	Public Function DefaultMajorRange(ByVal rightAligned As Boolean) As Single
		If rightAligned Then Return 6.5F
		Return 6.0F
	End Function

End Module
End Namespace

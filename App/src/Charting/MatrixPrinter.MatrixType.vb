Namespace Charting
Partial Module MatrixPrinter

	''' <summary>One matrix of a table of matrices (the mixed models' Z matrices per subject and effect).</summary>
	Public Structure MatrixType
		Public Values(,) As Double
	End Structure

End Module
End Namespace

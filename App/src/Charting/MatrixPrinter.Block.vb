Namespace Charting
Partial Module MatrixPrinter

	''' <summary>One block of a MatrixTable: a value per cell, the row and column totals and the grand total.</summary>
	Public Structure MatrixBlock
		Public Cells(,) As Object
		Public RowTotals() As Object
		Public ColumnTotals() As Object
		Public GrandTotal As Object
	End Structure

End Module
End Namespace

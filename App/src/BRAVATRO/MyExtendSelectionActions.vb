' Four spreadsheet actions extend the most recent selection to the edge of the next block of
' filled or empty cells, one action for each direction. Each action reads the last selection range
' and compares it with the active cell to decide which edge of the range moves. It then asks
' SelectionNavigation for the boundary in the active cell's column or row and calls
' ExtendSelection with the new corner. Indexes are shifted up by one before the
' SelectionNavigation call and back down by one after it. Each action then scrolls the active
' viewport when the new edge is outside the visible rows or columns.
Option Strict On
Imports Charting
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Namespace BRAVATRO
''' <summary>
''' Extends the selection downward by searching down the active cell's column, with the sheet's
''' NonEmptyRowCount as the limit.
''' </summary>
Public NotInheritable Class MyExtendSelectionDown : Inherits FarPoint.Win.Spread.Action
	Public Overrides Sub PerformAction(ByVal sender As Object)
		Dim spread As SpreadView = Nothing

		If TypeOf sender Is SpreadView Then spread = DirectCast(sender, SpreadView)
		Dim view As SheetView = spread.GetSheetView()
		Dim row As Integer, index As Integer, bottomRow As Integer, topRow As Integer
		With view
			' Only the most recently added selection range is extended, and any earlier ranges of
			' a multiple selection keep their size.
			index = .SelectionCount - 1
            Dim range As CellRange = SpreadHelpers.GetSelectionRange(view, index)
            ' A range that starts at or below the active row has grown downward from the active
            ' cell, so its bottom edge moves, and range.Row + range.RowCount is that bottom row
            ' counted from one. For example, active row 2 and a range over rows 2 to 4 start the
            ' search at 5, and a result of 9 becomes row 8.
            If range.Row >= .ActiveRowIndex Then
                row = SelectionNavigation.FindRowBoundaryDown(view, .ActiveColumnIndex + 1, range.Row + range.RowCount, .NonEmptyRowCount) - 1
            Else
                ' Otherwise the range lies above the active cell, so the search starts from its
                ' top row counted from one.
                row = SelectionNavigation.FindRowBoundaryDown(view, .ActiveColumnIndex + 1, range.Row + 1, .NonEmptyRowCount) - 1
            End If
            ' Passing the left column when the range reaches left of the active cell, and the
            ' right column otherwise, keeps the far side of the range, so the column extent stays
            ' as it was.
            If range.Column < .ActiveColumnIndex Then
                .Models.Selection.ExtendSelection(row, range.Column)
            Else
                .Models.Selection.ExtendSelection(row, range.Column + range.ColumnCount - 1)
            End If

            bottomRow = spread.GetViewportBottomRow(spread.GetActiveRowViewportIndex())
            topRow = spread.GetViewportTopRow(spread.GetActiveRowViewportIndex())

            ' The view scrolls only when the new row lies outside the visible rows of the active
            ' row viewport, and it places that row at the bottom. No scroll happens when the
            ' active row is 0 and the new row is the sheet's last row.
            If (row < topRow) Or (row > bottomRow) Then
                If Not .ActiveRowIndex = 0 Then
                    spread.ShowRow(spread.GetActiveRowViewportIndex, row, VerticalPosition.Bottom)
                Else
                    If Not (row = .RowCount - 1) Then spread.ShowRow(spread.GetActiveRowViewportIndex, row, VerticalPosition.Bottom)
                End If
            End If

        End With

    End Sub

End Class

''' <summary>
''' Works like the downward action in reverse: the top edge moves when the range starts above the
''' active row, and the search climbs toward row 0 with no upper limit.
''' </summary>
Public NotInheritable Class MyExtendSelectionUp : Inherits FarPoint.Win.Spread.Action
	Public Overrides Sub PerformAction(ByVal sender As Object)
		Dim spread As SpreadView = Nothing

		If TypeOf sender Is SpreadView Then spread = DirectCast(sender, SpreadView)
		Dim view As SheetView = spread.GetSheetView()
		Dim row As Integer, index As Integer, bottomRow As Integer, topRow As Integer
		With view
			index = .SelectionCount - 1
            Dim range As CellRange = SpreadHelpers.GetSelectionRange(view, index)
            If range.Row < .ActiveRowIndex Then
                row = SelectionNavigation.FindRowBoundaryUp(view, .ActiveColumnIndex + 1, range.Row + 1) - 1
            Else
                row = SelectionNavigation.FindRowBoundaryUp(view, .ActiveColumnIndex + 1, range.Row + range.RowCount) - 1
            End If
            If range.Column < .ActiveColumnIndex Then
                .Models.Selection.ExtendSelection(row, range.Column)
            Else
                .Models.Selection.ExtendSelection(row, range.Column + range.ColumnCount - 1)
            End If

            bottomRow = spread.GetViewportBottomRow(spread.GetActiveRowViewportIndex())
            topRow = spread.GetViewportTopRow(spread.GetActiveRowViewportIndex())

            ' Scrolling places the new row at the top of the viewport, except when the active row
            ' is the last row and the new row is 0.
            If row < topRow Or row > bottomRow Then
                If Not .ActiveRowIndex = .RowCount - 1 Then
                    spread.ShowRow(spread.GetActiveRowViewportIndex, row, VerticalPosition.Top)
                Else
                    If Not (row = 0) Then spread.ShowRow(spread.GetActiveRowViewportIndex, row, VerticalPosition.Top)
                End If
            End If

        End With
    End Sub
End Class

''' <summary>
''' Works like the upward action along the active row: the left edge moves when the range reaches
''' left of the active column, and the kept row is the range's top or bottom depending on which side
''' of the active row the range lies.
''' </summary>
Public NotInheritable Class MyExtendSelectionLeft : Inherits FarPoint.Win.Spread.Action
	Public Overrides Sub PerformAction(ByVal sender As Object)
		Dim spread As SpreadView = Nothing

		If TypeOf sender Is SpreadView Then spread = DirectCast(sender, SpreadView)
		Dim view As SheetView = spread.GetSheetView()
		Dim column As Integer, index As Integer, leftColumn As Integer, rightColumn As Integer
		With view
			index = .SelectionCount - 1
            Dim range As CellRange = SpreadHelpers.GetSelectionRange(view, index)
            If range.Column < .ActiveColumnIndex Then
                column = SelectionNavigation.FindColumnBoundaryLeft(view, .ActiveRowIndex + 1, range.Column + 1) - 1
            Else
                column = SelectionNavigation.FindColumnBoundaryLeft(view, .ActiveRowIndex + 1, range.Column + range.ColumnCount) - 1
            End If
            If range.Row < .ActiveRowIndex Then
                .Models.Selection.ExtendSelection(range.Row, column)
            Else
                .Models.Selection.ExtendSelection(range.Row + range.RowCount - 1, column)
            End If

            leftColumn = spread.GetViewportLeftColumn(spread.GetActiveColumnViewportIndex())
            rightColumn = spread.GetViewportRightColumn(spread.GetActiveColumnViewportIndex())

            If column < leftColumn Or column > rightColumn Then
                If Not .ActiveColumnIndex = .ColumnCount - 1 Then
                    spread.ShowColumn(spread.GetActiveColumnViewportIndex(), column, HorizontalPosition.Left)
                Else
                    If Not (column = 0) Then spread.ShowColumn(spread.GetActiveColumnViewportIndex(), column, HorizontalPosition.Left)
                End If
            End If

        End With 'view
    End Sub
End Class

''' <summary>
''' Works like the downward action along the active row, with NonEmptyColumnCount as the limit. It
''' scrolls the new edge to the right side of the viewport unless the active column is 0 and the
''' edge is the last column.
''' </summary>
Public NotInheritable Class MyExtendSelectionRight : Inherits FarPoint.Win.Spread.Action
	Public Overrides Sub PerformAction(ByVal sender As Object)
		Dim spread As SpreadView = Nothing

		If TypeOf sender Is SpreadView Then spread = DirectCast(sender, SpreadView)
		Dim view As SheetView = spread.GetSheetView()
		Dim column As Integer, index As Integer, leftColumn As Integer, rightColumn As Integer
		With view
			index = .SelectionCount - 1
            Dim range As CellRange = SpreadHelpers.GetSelectionRange(view, index)
            If range.Column >= .ActiveColumnIndex Then
                column = SelectionNavigation.FindColumnBoundaryRight(view, .ActiveRowIndex + 1, range.Column + range.ColumnCount, .NonEmptyColumnCount) - 1
            Else
                column = SelectionNavigation.FindColumnBoundaryRight(view, .ActiveRowIndex + 1, range.Column + 1, .NonEmptyColumnCount) - 1
            End If
            If range.Row < .ActiveRowIndex Then
                .Models.Selection.ExtendSelection(range.Row, column)
            Else
                .Models.Selection.ExtendSelection(range.Row + range.RowCount - 1, column)
            End If

            leftColumn = spread.GetViewportLeftColumn(spread.GetActiveColumnViewportIndex())
            rightColumn = spread.GetViewportRightColumn(spread.GetActiveColumnViewportIndex())

            If column < leftColumn Or column > rightColumn Then
                If Not .ActiveColumnIndex = 0 Then
                    spread.ShowColumn(spread.GetActiveColumnViewportIndex(), column, HorizontalPosition.Right)
                Else
                    If Not (column = .ColumnCount - 1) Then spread.ShowColumn(spread.GetActiveColumnViewportIndex(), column, HorizontalPosition.Right)
                End If
            End If
        End With
	End Sub

End Class


End Namespace

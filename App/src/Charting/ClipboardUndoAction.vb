' Saves a block of sheet cells so that undoing a clipboard operation can paste them back.
' SaveUndoState works out which range to capture, takes a snapshot of its cells together with row
' and column clip info, and reselects the range. Undo puts that snapshot into a DataObject and
' pastes it back with every paste option, starting at the range's top-left cell. Both methods use
' the same sheet view, range and snapshot fields, so SaveUndoState has to run before Undo can
' restore anything.
Imports FarPoint.Win.Spread.UndoRedo

Namespace Charting
Partial Friend NotInheritable Class ClipboardUndoAction
    Inherits UndoAction

    ''' <summary>
    ''' Sheet that is captured and later pasted into; when it is Nothing, SaveUndoState captures
    ''' nothing and returns False.
    ''' </summary>
    Dim mvarSheetView As FarPoint.Win.Spread.SheetView
    ''' <summary>
    ''' Range to capture; when it is still Nothing at save time, it is taken from the sheet's
    ''' current selection.
    ''' </summary>
    Dim mvarSelection As FarPoint.Win.Spread.Model.CellRange
    ''' <summary>
    ''' Row and column clip info passed to FromCellRange with the range, and added to the pasted
    ''' DataObject whenever it is not Nothing.
    ''' </summary>
    Dim mvarRowClipInfoRange As FarPoint.Win.Spread.RowClipInfoRange
    Dim mvarColumnClipInfoRange As FarPoint.Win.Spread.ColumnClipInfoRange
    ''' <summary>
    ''' Snapshot of the captured cells; whether it exists decides the result of SaveUndoState.
    ''' </summary>
    Dim mvarCellInfoRange As FarPoint.Win.Spread.CellInfoRange

    Protected Overrides Function SaveUndoState() As Boolean
        If mvarSheetView IsNot Nothing Then
            If mvarSelection Is Nothing Then
                ' Falls back to the first selection, then to a 1x1 range at the active cell; for
                ' example, an active cell at row 4, column 2 gives CellRange(4, 2, 1, 1).
                mvarSelection = mvarSheetView.GetSelection(0)
                If mvarSelection Is Nothing Then
                    mvarSelection = New FarPoint.Win.Spread.Model.CellRange(mvarSheetView.ActiveRowIndex, mvarSheetView.ActiveColumnIndex, 1, 1)
                End If
                SpreadHelpers.NormalizeCellRange(mvarSheetView, mvarSelection, True)
            End If

            If Not (mvarSelection Is Nothing) Then

                If (mvarSelection.IsValidRange(mvarSheetView, False)) Then

                    mvarCellInfoRange = FarPoint.Win.Spread.CellInfoRange.FromCellRange(mvarSheetView, mvarSelection, mvarRowClipInfoRange, mvarColumnClipInfoRange)

                    ' Makes the range's top-left cell active, the same anchor that Undo pastes to.
                    mvarSheetView.SetActiveCell(mvarSelection.Row, mvarSelection.Column)

                    mvarSheetView.Models.Selection.ClearSelection()
                    ' A range with a non-positive row or column count is not reselected, so the
                    ' selection stays cleared.
                    If ((mvarSelection.RowCount > 0) And (mvarSelection.ColumnCount > 0)) Then
                        mvarSheetView.Models.Selection.SetSelection(mvarSelection.Row, mvarSelection.Column, mvarSelection.RowCount, mvarSelection.ColumnCount)
                    End If
                End If

            End If
        End If

        Return Not mvarCellInfoRange Is Nothing

    End Function
    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        Dim spreadView As FarPoint.Win.Spread.SpreadView = Nothing
        ' Nothing is pasted unless the sender is a SpreadView.
        If TypeOf (sender) Is FarPoint.Win.Spread.SpreadView Then
            spreadView = CType(sender, FarPoint.Win.Spread.SpreadView)
        Else
            Return False
        End If
        ' The range must still fit the sheet and a snapshot must exist; otherwise Undo returns
        ' False and changes nothing.
        If ((mvarSelection.IsValidRange(mvarSheetView, False)) AndAlso Not mvarCellInfoRange Is Nothing) Then
            Dim data As New DataObject
            data.SetData(mvarCellInfoRange)
            If Not mvarColumnClipInfoRange Is Nothing Then
                data.SetData(mvarColumnClipInfoRange)
            End If
            If Not mvarRowClipInfoRange Is Nothing Then
                data.SetData(mvarRowClipInfoRange)
            End If
            ' The paste lands at the active cell, so the anchor is moved back to the range's
            ' top-left if it has moved.
            If ((Not (mvarSheetView.ActiveRowIndex = mvarSelection.Row) Or Not (mvarSheetView.ActiveColumnIndex = mvarSelection.Column))) Then
                mvarSheetView.SetActiveCell(mvarSelection.Row, mvarSelection.Column)
            End If
            mvarSheetView.ClipboardPaste(FarPoint.Win.Spread.ClipboardPasteOptions.All, data)
            Return True
        End If
        Return False
    End Function

End Class
End Namespace

Namespace Charting
Partial Friend NotInheritable Class ClipboardUndoAction

    ''' <summary>
    ''' The Delete key on a grid: a new action for that grid's sheet goes through the grid's undo
    ''' manager, so each deletion can be undone on its own.
    ''' </summary>
    Public Overrides Sub PerformAction(ByVal sender As Object)
        Dim view As FarPoint.Win.Spread.SpreadView = TryCast(sender, FarPoint.Win.Spread.SpreadView)
        If view Is Nothing Then Return
        Dim action As New ClipboardUndoAction
        action.mvarSheetView = view.GetSheetView()
        view.UndoManager.PerformUndoAction(action)
    End Sub

    ''' <summary>Clears the values of the range SaveUndoState kept.</summary>
    Public Overrides Function PerformUndoAction(ByVal sender As Object) As Boolean
        If mvarSheetView Is Nothing OrElse mvarSelection Is Nothing Then Return False
        mvarSheetView.ClearRange(mvarSelection.Row, mvarSelection.Column, mvarSelection.RowCount, mvarSelection.ColumnCount, True)
        Return True
    End Function

End Class
End Namespace

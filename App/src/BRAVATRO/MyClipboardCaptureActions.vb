Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.UndoRedo

Namespace BRAVATRO
''' <summary>Ctrl+X on the grid: cuts the selection through the grid's undo manager, so that it can be undone.</summary>
Friend NotInheritable Class MyCutCaptureAction
    Inherits FarPoint.Win.Spread.Action
    Public Overrides Sub PerformAction(ByVal sender As Object)
        Dim view As SpreadView = TryCast(sender, SpreadView)
        If view Is Nothing Then Return
        view.UndoManager.PerformUndoAction(New ClipboardCutUndoAction())
    End Sub
End Class

''' <summary>Ctrl+C on the grid: copies the selection to the clipboard.</summary>
Friend NotInheritable Class MyCopyCaptureAction
    Inherits FarPoint.Win.Spread.Action
    Public Overrides Sub PerformAction(ByVal sender As Object)
        Dim view As SpreadView = TryCast(sender, SpreadView)
        If view Is Nothing Then Return
        view.GetSheetView().ClipboardCopy()
    End Sub
End Class

''' <summary>Ctrl+V on the grid: pastes the clipboard at the active cell through the undo manager.</summary>
Friend NotInheritable Class MyPasteCaptureAction
    Inherits FarPoint.Win.Spread.Action
    Public Overrides Sub PerformAction(ByVal sender As Object)
        Dim view As SpreadView = TryCast(sender, SpreadView)
        If view Is Nothing Then Return
        view.UndoManager.PerformUndoAction(New ClipboardPasteUndoAction())
    End Sub
End Class

''' <summary>Ctrl+Z on the grid: undoes the last action.</summary>
Friend NotInheritable Class MyUndoCaptureAction
    Inherits FarPoint.Win.Spread.Action
    Public Overrides Sub PerformAction(ByVal sender As Object)
        Dim view As SpreadView = TryCast(sender, SpreadView)
        If view Is Nothing Then Return
        view.UndoManager.Undo()
    End Sub
End Class

''' <summary>Ctrl+Y on the grid: redoes the last undone action.</summary>
Friend NotInheritable Class MyRedoCaptureAction
    Inherits FarPoint.Win.Spread.Action
    Public Overrides Sub PerformAction(ByVal sender As Object)
        Dim view As SpreadView = TryCast(sender, SpreadView)
        If view Is Nothing Then Return
        view.UndoManager.Redo()
    End Sub
End Class
End Namespace

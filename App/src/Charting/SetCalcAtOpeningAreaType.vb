Imports FarPoint.Win.Spread.UndoRedo

Namespace Charting

''' <summary>The change of the calculate-at-opening setting, as an undoable action of the data sheet.</summary>
Friend NotInheritable Class SetCalcAtOpeningAreaType
    Inherits UndoAction

    Private ReadOnly _state As Boolean

    Friend Sub New(ByVal state As Boolean)
        _state = state
    End Sub

    Public Overrides Sub PerformAction(ByVal sender As Object)
        AppContext.ChartFormFactory.ActiveForm().SetRecalcLocked(_state, False)
    End Sub

    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        AppContext.ChartFormFactory.ActiveForm().SetRecalcLocked(Not _state, False)
        Return True
    End Function

End Class
End Namespace

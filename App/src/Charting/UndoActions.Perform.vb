Namespace Charting

' What the insert and delete commands do; their Undo parts are in the classes' own files.

Partial Friend NotInheritable Class InsertRowsUndoAction
    ''' <summary>Inserts as many rows as are selected, before the selection.</summary>
    Public Overrides Sub PerformAction(ByVal sender As Object)
        AppContext.ChartFormFactory.ActiveForm().AddSpreadRows(rngCurrentSelection.Row + 1, rngCurrentSelection.RowCount)
    End Sub
End Class

Partial Friend NotInheritable Class DeleteRowsUndoAction
    ''' <summary>Deletes the selected rows.</summary>
    Public Overrides Sub PerformAction(ByVal sender As Object)
        AppContext.ChartFormFactory.ActiveForm().DeleteSpreadRows(rngNewSelection.Row, rngNewSelection.RowCount)
    End Sub
End Class

Partial Friend NotInheritable Class InsertColumnsUndoAction
    ''' <summary>Inserts the columns given to the constructor.</summary>
    Public Overrides Sub PerformAction(ByVal sender As Object)
        AppContext.ChartFormFactory.ActiveForm().AddSpreadColumns(m_deletedRange.Column + 1, m_deletedRange.ColumnCount)
    End Sub
End Class

Partial Friend NotInheritable Class DeleteColumnsUndoAction
    ''' <summary>Deletes the selected columns.</summary>
    Public Overrides Sub PerformAction(ByVal sender As Object)
        AppContext.ChartFormFactory.ActiveForm().DeleteSpreadColumns(m_deletedRange.Column + 1, m_deletedRange.ColumnCount)
    End Sub
End Class

End Namespace

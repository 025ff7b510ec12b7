Namespace Charting
    Partial Friend NotInheritable Class SelectionUndoAction

        ''' <summary>Clears the selection of the sheet in the data window's grid that has the focus (Edit > Clear
        ''' hands the action to that grid's undo manager), else in its active pane.</summary>
        Friend Sub New()
            Dim form As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            _sheet = If(form.FpSpread1.ContainsFocus, form.FpSpread1, If(form.FpSpread2.ContainsFocus, form.FpSpread2, form.ActiveSpread())).ActiveSheet
        End Sub

        ''' <summary>
        ''' The Delete key on a grid: a new action for that grid's sheet goes through the grid's undo
        ''' manager, so each deletion can be undone on its own.
        ''' </summary>
        Public Overrides Sub PerformAction(ByVal sender As Object)
            Dim view As FarPoint.Win.Spread.SpreadView = TryCast(sender, FarPoint.Win.Spread.SpreadView)
            If view Is Nothing Then Return
            Dim action As New SelectionUndoAction
            action._sheet = view.GetSheetView()
            view.UndoManager.PerformUndoAction(action)
        End Sub

        ''' <summary>Clears the values of the selected ranges (saved for Undo by SaveUndoState).</summary>
        Public Overrides Function PerformUndoAction(ByVal sender As Object) As Boolean
            For iRange As Integer = 0 To _lastIndex
                If _savedRanges(iRange) IsNot Nothing AndAlso _savedRanges(iRange).IsValidRange(_sheet, False) Then
                    With _savedRanges(iRange)
                        _sheet.ClearRange(.Row, .Column, .RowCount, .ColumnCount, True)
                    End With
                End If
            Next iRange
            Return True
        End Function

    End Class
End Namespace

Namespace Charting
    Partial Friend NotInheritable Class SelectionUndoAction

        ''' <summary>Clears the selection of the sheet in the data window's active pane.</summary>
        Friend Sub New()
            _sheet = AppContext.ChartFormFactory.ActiveForm().ActiveSpread().ActiveSheet
        End Sub

        ''' <summary>Clears the values of the selected ranges (saved for Undo by SaveUndoState).</summary>
        Public Overrides Sub PerformAction(ByVal sender As Object)
            For iRange As Integer = 0 To _lastIndex
                If _savedRanges(iRange) IsNot Nothing AndAlso _savedRanges(iRange).IsValidRange(_sheet, False) Then
                    With _savedRanges(iRange)
                        _sheet.ClearRange(.Row, .Column, .RowCount, .ColumnCount, True)
                    End With
                End If
            Next iRange
        End Sub

    End Class
End Namespace

Namespace Charting
    Partial Friend NotInheritable Class SelectionUndoAction

        ''' <summary>Clears the selection of the sheet in the data window's grid that has the focus (whose Delete key
        ''' or Edit > Clear runs the action), else in its active pane.</summary>
        Friend Sub New()
            Dim form As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
            _sheet = If(form.FpSpread1.ContainsFocus, form.FpSpread1, If(form.FpSpread2.ContainsFocus, form.FpSpread2, form.ActiveSpread())).ActiveSheet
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

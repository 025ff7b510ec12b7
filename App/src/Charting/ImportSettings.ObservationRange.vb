Namespace Charting

Partial Module ImportSettings

#Region "Preferences"
    Structure ObservationRange
        Dim FirstRow As Integer
        Dim FirstColumn As Integer
        Dim LastRow As Integer
        Dim LastColumn As Integer
        ''' <summary>
        ''' Commits the stored block only when the active form's data sheet or cell table is active;
        ''' otherwise nothing happens. Or evaluates both sides, so ActiveForm() is called twice even
        ''' when the data sheet is already active.
        ''' </summary>
        Friend Sub ApplyRange()
            If Charting.AppContext.ActiveForm.ActiveForm().DataSheet.IsActive Or Charting.AppContext.ActiveForm.ActiveForm().TransformTable.IsActive Then
                ' The last row must be below Integer.MaxValue and the last column at least 1. A
                ' range failing either test is skipped with no message.
                If Me.LastRow < Integer.MaxValue And Me.LastColumn > 0 Then
                    ' The same tests for the first cell. Rows are compared only with
                    ' Integer.MaxValue; a row of zero passes.
                    If Me.FirstRow < Integer.MaxValue And Me.FirstColumn > 0 Then
                        Dim hitError As Boolean = ConditionChecker.TryCommitRow(Me.FirstRow, Me.FirstColumn, Me.LastRow, Me.LastColumn, False, True)
                    End If
                End If
            End If
        End Sub
    End Structure
#End Region

End Module

End Namespace

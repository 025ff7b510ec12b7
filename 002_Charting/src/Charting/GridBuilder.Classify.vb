Namespace Charting
Partial Friend NotInheritable Class GridBuilder

    ''' <summary>Reads subject _locusIndex's row and scores it for every group (_scores).</summary>
    Private Sub StartVariables()
        ExportHelpers.ApplyRowValues(_individuals(_locusIndex).obsIndex, _targetIndex, _arguments, _varValues, _missingState)
        ComputeLikelihoods()
    End Sub

    ''' <summary>Scores subject _locusIndex and keeps the group it is classified into (_bestIndex2) in Which2.</summary>
    Private Sub EvaluateRecord()
        StartVariables()
        _individuals(_locusIndex).Which2 = _bestIndex2
    End Sub

    ''' <summary>The group (1 to MaxIndex) whose value (_groupInfo(1, g)) the row's target holds; 0 for none.</summary>
    Private Sub ProcessRecord()
        _alleleIndex = 0
        For g As Integer = 1 To MaxIndex
            If CStr(_groupInfo(1, g)) = CStr(_savedValue) Then
                _alleleIndex = g
                Exit For
            End If
        Next g
    End Sub
End Class
End Namespace

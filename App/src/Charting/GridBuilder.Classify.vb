Namespace Charting
Partial Friend NotInheritable Class GridBuilder

    ''' <summary>Reads subject _subjectIndex's row and scores it for every group (_scores).</summary>
    Private Sub ScoreSubject()
        ExportHelpers.ApplyRowValues(_subjects(_subjectIndex).obsIndex, _targetIndex, _arguments, _varValues, _missingState)
        ComputeLikelihoods()
    End Sub

    ''' <summary>Scores subject _subjectIndex and keeps the group it is classified into (_classifiedGroup) in ClassifiedGroup.</summary>
    Private Sub ClassifySubject()
        ScoreSubject()
        _subjects(_subjectIndex).ClassifiedGroup = _classifiedGroup
    End Sub

    ''' <summary>The group (1 to MaxIndex) whose value (_groupInfo(1, g)) the row's target holds; 0 for none.</summary>
    Private Sub FindActualGroup()
        _actualGroup = 0
        For g As Integer = 1 To MaxIndex
            If CStr(_groupInfo(1, g)) = CStr(_savedValue) Then
                _actualGroup = g
                Exit For
            End If
        Next g
    End Sub
End Class
End Namespace

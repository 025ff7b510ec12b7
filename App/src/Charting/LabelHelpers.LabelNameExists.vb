Namespace Charting
Partial Module LabelHelpers

    ''' <summary>
    ''' True when a saved value label list other than the one at SkipIndex (0: none) has this name;
    ''' names compare without regard to case.
    ''' </summary>
    Public Function LabelNameExists(ByVal SkipIndex As Integer, ByVal LabelName As String) As Boolean
        With AppContext.ChartFormFactory.ActiveForm().WorkbookState
            For I As Integer = 1 To .LabelCount
                If I <> SkipIndex AndAlso String.Compare(.LabelLists(I).Name, LabelName, True) = 0 Then Return True
            Next
        End With
        Return False
    End Function

End Module
End Namespace

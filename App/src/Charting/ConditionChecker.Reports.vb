Namespace Charting
Partial Module ConditionChecker

    ''' <summary>
    ''' The filter's result without the row-by-row marks of the verbose display: the filter is
    ''' switched on (SetEditMode) and the rows it leaves out are hidden, so only the rows it keeps
    ''' are shown.
    ''' </summary>
    Public Sub ShowReport()
        SetEditMode(True, False)
        SetFilterMode(True, True)
    End Sub

    ''' <summary>Without a filter every row is kept: rows an earlier filter hid are shown again.</summary>
    Public Sub RefreshReports()
        SetFilterMode(False, True)
    End Sub

End Module
End Namespace

Namespace BRAVATRO
Partial Public NotInheritable Class VarSelFrm
    ''' <summary>
    ''' Where SyncListSelection puts the chosen variables: One at the top, Selected at the current
    ''' selection, All (and Variables, the selection itself) at the end.
    ''' </summary>
    Private Enum SelectMode
        One = 0
        Selected = 1
        All = 2
        Variables = 2
    End Enum
End Class
End Namespace

Namespace BRAVATRO
Partial Public NotInheritable Class GridForm

    ''' <summary>The observation list's state: DataModified turns its OnEdit handling off while it is set.</summary>
    Friend NotInheritable Class ObservationListState
        Friend DataModified As Boolean
    End Class

    Friend ReadOnly ObsWindow As New ObservationListState

End Class
End Namespace

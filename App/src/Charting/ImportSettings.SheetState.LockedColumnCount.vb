Namespace Charting
Partial Module ImportSettings

    Partial Structure SheetState
        ''' <summary>Set while an edited variable is a user-defined one (its errors are counted, not shown).</summary>
        Dim IsUserDefined As Boolean
        ''' <summary>After a value edit, asks for a check whether any variable of the grid is still in error.</summary>
        Dim ErrorCheckPending As Boolean

        ''' <summary>The rows of the table in use: its transformations (Count).</summary>
        ReadOnly Property UsedRows As Integer
            Get
                Return Count
            End Get
        End Property

        ''' <summary>The count of locked columns that selections skip (kept in UnProtectedColCount).</summary>
        Property LockedColumnCount As Integer
            Get
                Return UnProtectedColCount
            End Get
            Set(value As Integer)
                UnProtectedColCount = value
            End Set
        End Property
    End Structure

End Module
End Namespace

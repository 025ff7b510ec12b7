Namespace Charting
Partial Module ImportSettings

    ''' <summary>
    ''' The data window's transformation table: Count transformed variables in Items (slots 1 to
    ''' Count), their calculation order and the table's state flags. The callers reach the same list
    ''' and count as Transforms, Columns and Variables, and TransformCount, NumTransforms, NumColumns
    ''' and VariableCount.
    ''' </summary>
    Structure SheetState
        Dim Count As Integer
        Dim Items() As VariableSelection
        Dim CurrentIndex As Integer
        Dim Order() As Integer
        Dim SortedVarNumbers() As Integer
        Dim UnProtectedColCount As Integer
        Dim IsDirty As Boolean
        Dim DataEdited As Boolean
        Dim IsSorted As Boolean
        Dim IsFiltered As Boolean
        Dim IsCalculated As Boolean
        Dim NeedsRecalc As Boolean
        Dim RecalcPending As Boolean
        Dim NeedsRefresh As Boolean
        Dim ManualRecalc As Boolean
        Dim CalcAtOpening As Boolean
        Dim HasValid As Boolean
        Dim HasInvalid As Boolean
        Dim HasCircular As Boolean
        Dim IsHistorical As Boolean
        Dim UseAllColumns As Boolean
        Dim UseVarNames As Boolean
        Dim VariableRowsChanged As Boolean
        Dim CommandLinePending As Boolean

        ''' <summary>The table has transformations to check and calculate.</summary>
        ReadOnly Property IsActive As Boolean
            Get
                Return Count > 0
            End Get
        End Property

        Property Modified As Boolean
            Get
                Return IsDirty
            End Get
            Set(value As Boolean)
                IsDirty = value
            End Set
        End Property

        Property IsModified As Boolean
            Get
                Return IsDirty
            End Get
            Set(value As Boolean)
                IsDirty = value
            End Set
        End Property

        Property TransformCount As Integer
            Get
                Return Count
            End Get
            Set(value As Integer)
                Count = value
            End Set
        End Property

        Property NumTransforms As Integer
            Get
                Return Count
            End Get
            Set(value As Integer)
                Count = value
            End Set
        End Property

        Property NumColumns As Integer
            Get
                Return Count
            End Get
            Set(value As Integer)
                Count = value
            End Set
        End Property

        Property VariableCount As Integer
            Get
                Return Count
            End Get
            Set(value As Integer)
                Count = value
            End Set
        End Property

        Property Transforms As VariableSelection()
            Get
                Return Items
            End Get
            Set(value As VariableSelection())
                Items = value
            End Set
        End Property

        Property Columns As VariableSelection()
            Get
                Return Items
            End Get
            Set(value As VariableSelection())
                Items = value
            End Set
        End Property

        Property Variables As VariableSelection()
            Get
                Return Items
            End Get
            Set(value As VariableSelection())
                Items = value
            End Set
        End Property
    End Structure

End Module
End Namespace

Namespace Charting
Partial Module ImportSettings

    ''' <summary>
    ''' The data window's filter and state flags: the include/exclude filter (Filter), the filter by
    ''' condition of the column filters (FilterByCond, also reached as FilterConditions), the second
    ''' filter of an import (Filter2) and the filter statement, with what is switched on and changed.
    ''' </summary>
    Partial Structure SavData
        Dim Filter As FilterType
        Dim Filter2 As FilterType
        Dim FilterByCond As FilterType
        Dim FilterStatement As FilterType
        Dim FilterActive As Boolean
        Dim FilterOn As Boolean
        Dim RowFilterOn As Boolean
        Dim HasFilter As Boolean
        Dim HasStatement As Boolean
        Dim StatementActive As Boolean
        Dim FilterChanged As Boolean
        Dim FilterHasError As Boolean
        Dim ConditionsValid As Boolean
        Dim HideExcluded As Boolean
        Dim IncludeColumnFilters As Boolean
        Dim CopyWithFilterEnabled As Boolean
        Dim SubItemsChanged As Boolean
        Dim DataLoaded As Boolean
        Dim DataChanged As Boolean
        Dim IsModified As Boolean
        Dim IsComplete As Boolean
        Dim RecalcOnOpen As Boolean
        Dim ProcessRefreshFlag As Boolean
        Dim ProcOptionsParsed As Boolean
        Dim ValidationPending As Boolean
        Dim EditPending As Boolean
        Dim UsesVariable As Boolean
        Dim VariableFormat As Boolean
        Dim ShowOutput As Boolean
        Dim Verbose As Boolean
        Dim bOKtoCompute As Boolean
        ' The parsed filter statement and the row context it is evaluated in (element 0).
        Dim CalcStates() As CalcState
        Dim EvalContexts() As EvalContext

        Property FilterConditions As FilterType
            Get
                Return FilterByCond
            End Get
            Set(value As FilterType)
                FilterByCond = value
            End Set
        End Property

        ''' <summary>Clears the error marks of the filters; True when one was set.</summary>
        Function ResetError() As Boolean
            ResetError = Filter.HasError Or FilterStatement.HasError Or FilterHasError
            Filter.HasError = False
            FilterStatement.HasError = False
            FilterHasError = False
        End Function
    End Structure

End Module
End Namespace

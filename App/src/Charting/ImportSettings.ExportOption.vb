Namespace Charting
Partial Module ImportSettings

    ''' <summary>
    ''' Which rows or columns of the data sheet an export or subset takes.
    ''' </summary>
    Enum ExportOption
        All = 0
        Original
        Filtered
        Range
        IncludeRows
        ColumnFilteredRows
        ActiveCellsOnlyInRows
    End Enum

End Module
End Namespace

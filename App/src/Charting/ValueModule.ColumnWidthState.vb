Namespace Charting
Partial Public Module ValueModule

    ''' <summary>A run of columns, first to last, with their widths (0-based within the run).</summary>
    Structure ColumnWidthEntry
        Public FirstColumn As Integer
        Public LastColumn As Integer
        Public Widths() As Integer
        Public FitWidths() As Integer
    End Structure

    ''' <summary>Column widths kept for an undo: runs 1 to RangeCount and the width they were given.</summary>
    Structure ColumnWidthState
        Public NewWidth As Integer
        Public RangeCount As Integer
        Public Entries() As ColumnWidthEntry
    End Structure

End Module
End Namespace

Namespace Charting
Partial Module ImportSettings

    ''' <summary>A block of rows (FirstRow, RowCount; 1-based) in several columns, kept for an undo.</summary>
    Structure ColumnBlockSnapshot
        Public FirstRow As Integer
        Public RowCount As Integer
        Public RequiredRows As Integer
        Public ColumnCount As Integer
        ''' <summary>1-based column numbers, from 1 to ColumnCount.</summary>
        Public Columns() As Integer
    End Structure

    ''' <summary>A block of columns written from row 1, with its name (first) and format (last) header rows.</summary>
    Structure HeaderBlockSnapshot
        Public FirstColumn As Integer
        Public ColumnCount As Integer
        Public RowCount As Integer
        Public OriginalRowCount As Integer
        Public HasFirstHeaderRow As Boolean
        Public HasLastHeaderRow As Boolean
    End Structure

    ''' <summary>A pasted block of columns, with whether names and formats were pasted too.</summary>
    Structure SheetSnapshot
        Public FirstColumn As Integer
        Public ColumnCount As Integer
        Public ColumnsNeeded As Integer
        Public RowCount As Integer
        Public PastedRowCount As Integer
        Public IncludeNames As Boolean
        Public IncludeFormats As Boolean
    End Structure

    ''' <summary>A block of columns pasted from the clipboard.</summary>
    Structure ClipboardSnapshot
        Public FirstColumn As Integer
        Public ColumnCount As Integer
        Public ColumnsNeeded As Integer
        Public RowCount As Integer
        Public PastedRowCount As Integer
        Public IncludeNames As Boolean
        Public IncludeFormats As Boolean
    End Structure

    ''' <summary>One cell of a replace: its row and column, the original value and the replacement.</summary>
    Structure CellSnapshot
        Public erow As Integer
        Public ecol As Integer
        Public orig As Object
        Public Rep As Object
    End Structure

End Module
End Namespace

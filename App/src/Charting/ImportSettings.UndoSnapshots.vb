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

    ''' <summary>
    ''' One stacking of columns (the stack-data window), kept for its undo: the result block is
    ''' ReplicateColumn columns wide from FirstResultColIndex and TotalNumColumns rows deep; the old
    ''' data of those columns reached MaxNumStackBlankCells rows. RenameStackedColumns and WriteNotes
    ''' say whether the block's name and note header rows change too.
    ''' </summary>
    Structure HeaderBlockSnapshot
        Public StackType As StackRows
        Public TotalNumStackColumns As Integer
        Public StackingColumns() As Integer
        Public MaxRowCount As Integer
        Public RemoveMissingVals As Boolean
        Public TotalNumLabelColumns As Integer
        Public LabelColumns() As Integer
        Public StoreColNamesAsLabels As Boolean
        Public LabelOrderType As LabelDeterminesOrder
        Public NumberOfReplicates As Integer
        Public WriteNotes As Boolean
        Public RenameStackedColumns As Boolean
        Public ReplicateColumn As Integer
        Public FirstResultColIndex As Integer
        Public LowestColAfterStack As Integer
        Public TotalNumColumns As Integer
        Public MaxNumStackBlankCells As Integer
        Public NumStackBlankCells As Integer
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

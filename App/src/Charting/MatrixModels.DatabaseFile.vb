Namespace Charting
Partial Module MatrixModels

    ''' <summary>
    ''' The header at byte 1 of a data file: version, variable count, row count, cell size, format,
    ''' options, settings and the size of one header record (the header and each variable's record).
    ''' </summary>
    Public Structure FileHeader
        Public Version As Integer
        Public VariableCount As Integer
        Public RowCount As Integer
        Public CellSize As Integer
        Public Format As Integer
        Public Options As Integer
        Public Settings As Integer
        Public HeaderRecordSize As Integer
    End Structure

    ''' <summary>
    ''' An open data file: its name and file number, the header's values, where the rows start
    ''' (DataOffset) and how long one row is (RowSize), and the position reading starts from.
    ''' </summary>
    Public Structure DatabaseFile
        Public FileName As String
        Public FileNumber As Integer
        Public FileId As Integer
        Public OpenMode As Integer
        Public IsOpen As Integer
        Public Locked As Integer
        Public Version As Integer
        Public VariableCount As Integer
        Public RowCount As Integer
        Public CellSize As Integer
        Public Format As Integer
        Public Options As Integer
        Public Settings As Integer
        Public HeaderRecordSize As Integer
        Public DataOffset As Integer
        Public RowSize As Integer
        Public GapSize As Integer
        Public CurrentRow As Integer
        Public CurrentColumn As Integer
    End Structure

End Module
End Namespace

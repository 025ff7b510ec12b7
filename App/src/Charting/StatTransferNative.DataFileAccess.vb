Namespace Charting
Partial Module StatTransferNative

    ''' <summary>
    ''' Opens dataFile.FileName for binary reading and writing under a free file number, unless it
    ''' is open already (IsOpen 1). Positions given to FileGet and FilePut are then byte offsets
    ''' from 1.
    ''' </summary>
    Public Sub OpenDataFile(ByRef dataFile As MatrixModels.DatabaseFile)
        If dataFile.IsOpen <> 0 AndAlso dataFile.FileNumber <> 0 Then Exit Sub
        dataFile.FileNumber = FreeFile()
        FileOpen(dataFile.FileNumber, dataFile.FileName, OpenMode.Binary)
        dataFile.IsOpen = 1
    End Sub

    ''' <summary>The text before the last occurrence of mark; the whole text when mark does not occur.</summary>
    Public Function SplitAtLast(ByVal text As String, ByVal mark As String) As String
        Dim pos As Integer = InStrRev(text, mark)
        If pos = 0 Then Return text
        Return Left(text, pos - 1)
    End Function

    ''' <summary>
    ''' Reads row row (1-based) of the open data file into values(1 To count): each entry's Value
    ''' from the cell of its variable number VarNo. status is 0, or 1 when the file has no such row
    ''' (the values are then left as they were).
    ''' </summary>
    Public Sub FillValueArray(ByRef dataFile As MatrixModels.DatabaseFile, ByVal row As Integer, ByVal count As Integer, ByRef values() As ValueModule.ValueType, ByRef status As Integer)
        If row < 1 OrElse row > dataFile.RowCount Then
            status = 1
            Exit Sub
        End If
        Dim rowStart As Integer = dataFile.DataOffset + (row - 1) * dataFile.RowSize + 1
        For i As Integer = 1 To count
            FileGetObject(dataFile.FileNumber, values(i).Value, rowStart + (values(i).VarNo - 1) * dataFile.CellSize)
        Next i
        status = 0
    End Sub

    ''' <summary>text as the DLL takes a file name or value: ANSI bytes ending in a null byte.</summary>
    Public Function ToCString(ByVal text As String) As Byte()
        Dim bytes As Byte() = System.Text.Encoding.Default.GetBytes(If(text, ""))
        ReDim Preserve bytes(bytes.Length)
        Return bytes
    End Function

    ''' <summary>The text in a buffer the DLL filled: ANSI bytes up to the first null byte.</summary>
    Public Function FromCString(ByVal bytes As Byte()) As String
        If bytes Is Nothing Then Return ""
        Dim length As Integer = Array.IndexOf(bytes, CByte(0))
        If length < 0 Then length = bytes.Length
        Return System.Text.Encoding.Default.GetString(bytes, 0, length)
    End Function

    ''' <summary>The encoding name in an item of the encoding list: the text in its last parentheses, else the whole item.</summary>
    Public Function GetEncodingName(ByVal item As String) As String
        Dim open As Integer = InStrRev(item, "(")
        Dim close As Integer = InStrRev(item, ")")
        If open > 0 AndAlso close > open Then Return Trim(Mid(item, open + 1, close - open - 1))
        Return Trim(item)
    End Function

End Module
End Namespace

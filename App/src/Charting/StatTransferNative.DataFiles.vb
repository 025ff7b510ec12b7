Namespace Charting
Partial Module StatTransferNative
    ''' <summary>
    ''' Action 0 copies fileName to backupName. Action 1 copies backupName back over fileName. Any
    ''' other action sets status 9. status becomes 1 when the source is missing and 0 after a
    ''' restore; a successful backup leaves status as the caller set it.
    ''' </summary>
    Public Sub CopyOrReplaceFile(ByVal action As Integer, ByVal fileName As String, ByVal backupName As String, ByRef status As Integer)
        Dim pos, length As Integer
        Dim folder, shortName As String
        Dim errorCode As Integer

        Select Case action
            Case 0 'Create a back-up copy of the StatTransfer file.
                If FileHelpers.FileExists(fileName) <> 0 Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    ' Any earlier backup is removed before copying.
                    If FileHelpers.FileExists(backupName) <> 0 Then FileHelpers.DeleteFile(backupName)
                    FileCopy(fileName, backupName)
                Else
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    MsgBox(StringTable2.GetText(520340) & fileName & StringTable2.GetText(520411))
                    status = 1
                End If
            Case 1
                If FileHelpers.FileExists(backupName) <> 0 Then
                    ' The current file is deleted before the copy, so from here on the backup
                    ' holds the only copy of the data.
                    If FileHelpers.FileExists(fileName) <> 0 Then FileHelpers.DeleteFile(fileName)
                    length = Len(fileName) : folder = ""
                    For pos = length To 1 Step -1
                        If Mid(fileName, pos, 1) = StringTable2.GetText(148695) Or Mid(fileName, pos, 1) = StringTable2.GetText(175667) Then
                            folder = Mid(fileName, 1, pos - 1)
                            shortName = Mid(fileName, pos + 1, length - pos)
                            Exit For
                        End If
                    Next pos
                    Try
                        FileCopy(backupName, fileName)
                    Catch
                        errorCode = 1
                    End Try
                    If errorCode = 0 Then
                        status = 0
                    Else
                        MsgBox(StringTable2.GetText(520444) & backupName)
                        status = 2
                    End If
                Else
                    MsgBox(StringTable2.GetText(520499) & fileName & StringTable2.GetText(520411))
                    status = 1
                End If
            Case Else
                status = 9
        End Select
    End Sub

    ''' <summary>
    ''' Scans path from the end. The first match of StringTable2 text 172067 found before a match of
    ''' 148695 or 175667 ends the stem. Example: length 20, mark at 15, separator at 8 gives
    ''' Mid(path, 9, 6), which is characters 9 to 14.
    ''' </summary>
    Public Function GetFileStem(ByRef path As String) As String
        Dim stem As String
        Dim separatorPos, pos As Integer
        Dim length, dotPos As Integer
        length = Len(path) : dotPos = 0 : separatorPos = 0
        For pos = length To 1 Step -1
            ' Only the right-most mark counts, so earlier marks in the name stay in the stem.
            If dotPos = 0 Then
                If Mid(path, pos, 1) = StringTable2.GetText(172067) Then dotPos = pos
            End If
            If Mid(path, pos, 1) = StringTable2.GetText(148695) Then
                separatorPos = pos
                Exit For
            ElseIf Mid(path, pos, 1) = StringTable2.GetText(175667) Then
                separatorPos = pos
                Exit For
            End If
        Next pos

        If separatorPos > 0 Then
            If dotPos > 0 Then
                stem = Mid(path, separatorPos + 1, dotPos - separatorPos - 1)
            Else
                stem = Mid(path, separatorPos + 1, length - separatorPos)
            End If
        Else
            ' Without a separator the whole path is returned, mark and trailing part included.
            stem = path
        End If

        GetFileStem = stem
    End Function

    ''' <summary>
    ''' row and column are 1-based. Example: DataOffset 100, RowSize 80, CellSize 8, row 3,
    ''' column 2 gives rowStart 100 + 2*80 + 1 = 261 and a cell offset of 261 + 8 = 269.
    ''' </summary>
    Public Sub WriteCellValue(ByRef dataFile As MatrixModels.DatabaseFile, ByRef row As Integer, ByRef column As Integer, ByRef value As Object)
        Dim rowStart, position As Integer

        rowStart = dataFile.DataOffset + (row - 1) * dataFile.RowSize + 1
        If dataFile.IsOpen = 0 Then OpenDataFile(dataFile)

        ' Only the target row is blanked. Rows between the old count and row are not written here.
        If row > dataFile.RowCount Then WriteEmptyRecords(dataFile, row)
        position = rowStart + (column - 1) * dataFile.CellSize

        ' write the data
        Select Case VarType(value)
            Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Date, VariantType.Long
                FilePutObject(dataFile.FileNumber, value, rowStart + (column - 1) * dataFile.CellSize)
            Case VariantType.String
                If IsNumeric(value) = True Then
                    FilePutObject(dataFile.FileNumber, value, rowStart + (column - 1) * dataFile.CellSize)
                ElseIf value = "" Then
                    FilePutObject(dataFile.FileNumber, ReportSettings.MissingValue, rowStart + (column - 1) * dataFile.CellSize)
                Else
                    ' Text is cut to CellSize - 4 characters; for example, CellSize 12 keeps 8.
                    If Len(value) > dataFile.CellSize - 4 Then value = Left(value, dataFile.CellSize - 4)
                    FilePutObject(dataFile.FileNumber, value, rowStart + (column - 1) * dataFile.CellSize)
                End If
            ' Every other type, including Nothing, Boolean and Decimal, is stored as the missing
            ' value.
            Case Else
                FilePutObject(dataFile.FileNumber, ReportSettings.MissingValue, rowStart + (column - 1) * dataFile.CellSize)
        End Select
    End Sub

    ''' <summary>
    ''' Modes 1 and 3 rewrite the header at the start of the file and close it. Mode 2 only closes
    ''' it. Any other mode leaves the file open.
    ''' </summary>
    Public Sub CloseDataFile(ByRef dataFile As MatrixModels.DatabaseFile, ByRef mode As Integer)
        Dim header As MatrixModels.FileHeader
        Select Case mode
            Case 1 'normal usage - called at the end of the file
                ' update org info > 
                header.Version = 2
                ' Values are copied before the close so the header carries the counts reached
                ' while writing, such as a RowCount raised by WriteEmptyRecords.
                header.VariableCount = dataFile.VariableCount
                header.RowCount = dataFile.RowCount
                header.Format = dataFile.Format
                header.CellSize = dataFile.CellSize
                header.Options = dataFile.Options
                header.Settings = dataFile.Settings
                header.HeaderRecordSize = dataFile.HeaderRecordSize
                FileClose(dataFile.FileNumber)

                dataFile.IsOpen = 0 'this is to say that write is necessary
                ' After reopening, the header is written at offset 1 while cells start after
                ' DataOffset. It must fit in DataOffset bytes or it overwrites the first record.
                OpenDataFile(dataFile)

                'update the org info
                FilePut(dataFile.FileNumber, header, 1)
                dataFile.IsOpen = 0 ' need further write
                FileClose(dataFile.FileNumber)
                dataFile.FileNumber = 0 'reset file handle
                dataFile.FileId = 0 'reset file name

            Case 2
                dataFile.IsOpen = 0  '' we do not need this with the new write statement
                FileClose(dataFile.FileNumber)
                dataFile.FileNumber = 0 'reset file handle
                dataFile.FileId = 0 'reset file name

            Case 3
                '----------------------------------------------------------------
                ' this is the exact same code as above - trying to save the file
                '----------------------------------------------------------------
                ' update org info > 
                header.Version = 2
                header.VariableCount = dataFile.VariableCount
                header.RowCount = dataFile.RowCount
                header.Format = dataFile.Format
                header.CellSize = dataFile.CellSize
                header.Options = dataFile.Options
                header.Settings = dataFile.Settings
                header.HeaderRecordSize = dataFile.HeaderRecordSize
                FileClose(dataFile.FileNumber)

                dataFile.IsOpen = 0 'this is to say that write is necessary
                OpenDataFile(dataFile)

                ' update the org info
                FilePut(dataFile.FileNumber, header, 1)

                dataFile.IsOpen = 0 ' need further write
                FileClose(dataFile.FileNumber)

                dataFile.FileNumber = 0 'reset file handle
                dataFile.FileId = 0 'reset file name
                '----------------------------------------------------------------
        End Select
    End Sub

    ''' <summary>
    ''' Writes the missing value into every cell of the given 1-based row, variables first, then
    ''' extra columns.
    ''' </summary>
    Public Sub WriteEmptyRecords(ByRef dataFile As MatrixModels.DatabaseFile, ByRef row As Integer)
        Dim position, varIndex, columnIndex As Integer  'the row location of the variables

        'we just add blank variables
        position = dataFile.DataOffset + (row - 1) * dataFile.RowSize + 1
        For varIndex = 1 To dataFile.VariableCount
            FilePutObject(dataFile.FileNumber, ReportSettings.MissingValue, position + (varIndex - 1) * dataFile.CellSize)
        Next varIndex

        ' The gap is added to the record start, not to the end of the variable cells, so GapSize
        ' has to cover them. Extra columns are Settings + 4 apart; width 10 puts them 14
        ' apart.
        position = position + dataFile.GapSize 'jumps in case there is a gap between vars and obs
        For columnIndex = 1 To dataFile.Options
            FilePutObject(dataFile.FileNumber, ReportSettings.MissingValue, position + (columnIndex - 1) * (dataFile.Settings + 4))
        Next columnIndex

        ' RowCount only grows here, so writing an earlier row never lowers it.
        If dataFile.OpenMode = 0 Then
            'only do that if not due to read-only open mode or just a rewind read
            If row > dataFile.RowCount Then dataFile.RowCount = row
        End If

    End Sub

End Module
End Namespace

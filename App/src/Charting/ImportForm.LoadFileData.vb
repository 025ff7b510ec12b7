' Reads a delimited or blank-separated text file for import into the chart grid, making two passes
' over the same reader. LoadFileData scans the whole file to find the widest record and builds the
' variable names, taking them from a header record or generating them. ReadInputRows then reads
' the file again and either fills a fixed-size preview table or writes the chosen columns into the
' active chart form's spread. Both methods take the header position, lines per record and
' delimiter from ImportInfo, and they share _dataReader, _filePath, _columnCount and HasError, so
' LoadFileData must run before ReadInputRows.
Namespace Charting
Partial Friend NotInheritable Class ImportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the encoding list with 65 table entries and selects the stored one.
    ''' ReportSettings.EncodingIndex must fall in 0 to 64, or setting SelectedIndex throws.
    ''' </summary>
    Private Sub LoadComboItems()
        Dim nameOptions As String() = New String(64) {StringTable2.GetText(281007), StringTable2.GetText(281068), StringTable2.GetText(281109), StringTable2.GetText(281152), StringTable2.GetText(281187), StringTable2.GetText(281224), StringTable2.GetText(281269), StringTable2.GetText(281310), StringTable2.GetText(281347), StringTable2.GetText(281380), _
            StringTable2.GetText(281421), StringTable2.GetText(281470), StringTable2.GetText(281511), StringTable2.GetText(281572), StringTable2.GetText(281615), StringTable2.GetText(281668), StringTable2.GetText(281727), StringTable2.GetText(281776), StringTable2.GetText(281839), StringTable2.GetText(281884), _
            StringTable2.GetText(281921), StringTable2.GetText(281964), StringTable2.GetText(281999), StringTable2.GetText(282044), StringTable2.GetText(282091), StringTable2.GetText(282142), StringTable2.GetText(282195), StringTable2.GetText(282240), StringTable2.GetText(282295), StringTable2.GetText(282344), _
            StringTable2.GetText(282401), StringTable2.GetText(282448), StringTable2.GetText(282513), StringTable2.GetText(282566), StringTable2.GetText(282631), StringTable2.GetText(282688), StringTable2.GetText(282723), StringTable2.GetText(282768), StringTable2.GetText(282809), StringTable2.GetText(282840), _
            StringTable2.GetText(282865), StringTable2.GetText(282894), StringTable2.GetText(282935), StringTable2.GetText(282976), StringTable2.GetText(283031), StringTable2.GetText(283060), StringTable2.GetText(283097), StringTable2.GetText(283132), StringTable2.GetText(283173), StringTable2.GetText(283214), _
            StringTable2.GetText(283259), StringTable2.GetText(283294), StringTable2.GetText(283333), StringTable2.GetText(283384), StringTable2.GetText(283427), StringTable2.GetText(283460), StringTable2.GetText(283497), StringTable2.GetText(283536), StringTable2.GetText(283579), StringTable2.GetText(283612), _
            StringTable2.GetText(283649), StringTable2.GetText(283680), StringTable2.GetText(283741), StringTable2.GetText(283796), StringTable2.GetText(283857)}

        EncodingComboBox.Items.AddRange(nameOptions)
        EncodingComboBox.SelectedIndex = ReportSettings.EncodingIndex
    End Sub

    ''' <summary>
    ''' Scans every record to set _columnCount to the largest total field count of any record, and
    ''' sizes and names _variables from it. One record spans ImportInfo.LinesPerObs physical lines,
    ''' and the arrays indexed by line within a record start at 1. If no record has fields, HasError
    ''' is set and the method returns early.
    ''' </summary>
    Private Sub LoadFileData()
        Dim lineText As String
        Dim firstLines() As String
        Dim namesRead As Boolean = False
        ReDim firstLines(ImportInfo.LinesPerObs)
        Dim fieldCount, varIndex As Integer
        Dim maxFields(ImportInfo.LinesPerObs) As Integer
        Dim foundData As Boolean = False
        Dim fields() As String
        Dim totalFields As Double
        Try
            _dataReader.Open(FileHelpers.StorageFormat.TextFile, _filePath, False)
            totalFields = 0
            ReDim _variables(1)
            ' Skips the VarNamesRow - 1 records before the header, so the first record the main
            ' loop reads is the names record and lands in firstLines. When VarNamesRow is 0 or 1,
            ' nothing is skipped.
            If ImportInfo.VarNamesRow > 1 Then
                For lineIndex = 1 To ImportInfo.VarNamesRow - 1
                    For itemIndex = 1 To ImportInfo.LinesPerObs
                        _dataReader.ReadLine(lineText)
                    Next
                Next
            End If
            ReDim fields(1)
            ' Each pass reads one record, and the header record is measured along with the data.
            ' For example, with two lines per record that split into 3 and 4 fields, totalFields
            ' is 7, maxFields becomes {3, 4}, and _columnCount rises to 7 unless an earlier record
            ' was wider.
            Do
                totalFields = 0
                For lineIndex = 1 To ImportInfo.LinesPerObs
                    If Not _dataReader.AtEndOfFile() Then
                        ' Blank lines are skipped only until the first non-blank line. After that,
                        ' a blank line is passed to the parser like any other, so the record
                        ' boundaries after it stay fixed.
                        If Not foundData Then
                            Do
                                _dataReader.ReadLine(lineText)
                            Loop Until Not lineText = "" Or _dataReader.AtEndOfFile()
                            If Not lineText = "" Then
                                foundData = True
                            End If
                        Else
                            _dataReader.ReadLine(lineText)
                        End If
                        If Not namesRead Then firstLines(lineIndex) = lineText
                        ' When the delimiter equals table entry 50052, the blank-column parser
                        ' splits the line. Any other delimiter goes to GetColumnCount.
                        If Not ImportInfo.Delimiter = StringTable2.GetText(50052) Then
                            fieldCount = LineParser.GetColumnCount(lineText, ImportInfo.Delimiter, fields)
                        Else
                            fieldCount = LineParser.GetBlankColumnCount(lineText, fields)
                        End If
                        If fieldCount > maxFields(lineIndex) Then
                            maxFields(lineIndex) = fieldCount
                        End If
                        totalFields = totalFields + fieldCount
                    End If
                Next
                ' totalFields is a Double, so it is converted back to an integer before it is
                ' stored.
                If totalFields > _columnCount Then
                    _columnCount = CInt(totalFields)
                End If

                namesRead = True
            Loop Until _dataReader.AtEndOfFile()
            ' _variables is used from index 1 to _columnCount. The ReDim Preserve keeps the two
            ' slots allocated earlier.
            If _columnCount > 0 Then
                varIndex = 0
                ReDim Preserve _variables(_columnCount)

                ' Header names are assigned in record order, and each line contributes maxFields
                ' for that line. For example, with maxFields {3, 4} and a header whose first line
                ' has only 2 fields, variables 1 and 2 take the header text, variable 3 gets the
                ' generated name ending in 3, and variables 4 to 7 come from the second header
                ' line.
                If ImportInfo.VarNamesRow > 0 Then
                    For lineIndex = 1 To ImportInfo.LinesPerObs
                        If Not ImportInfo.Delimiter = StringTable2.GetText(50052) Then
                            fieldCount = LineParser.GetColumnCount(firstLines(lineIndex), ImportInfo.Delimiter, fields)
                        Else
                            fieldCount = LineParser.GetBlankColumnCount(firstLines(lineIndex), fields)
                        End If
                        For itemIndex = 1 To maxFields(lineIndex)
                            ' Stops once all _columnCount variables have names, because the
                            ' per-line maxima can add up to more than the widest single record.
                            If varIndex >= _columnCount Then Exit For
                            varIndex = varIndex + 1
                            If itemIndex <= fieldCount Then
                                FormatHelpers.StripCharacters(fields(itemIndex), StringTable2.GetText(175864))
                                _variables(varIndex).Name = Trim(fields(itemIndex))
                            Else
                                _variables(varIndex).Name = StringTable2.GetText(2584) & varIndex
                            End If
                        Next
                    Next
                Else
                    ' Without a header row, every column gets the generated prefix followed by its
                    ' 1-based number.
                    For itemIndex = 1 To _columnCount
                        _variables(itemIndex).Name = StringTable2.GetText(2584) & itemIndex
                    Next
                End If
            Else
                ' Reached when the file holds no fields at all. The reader is closed here because
                ' Exit Sub leaves before the Close at the end.
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                HasError = True
                _dataReader.Close()
                MsgBox(ReportSettings.Messages(481))
                Exit Sub
            End If
        Catch ex As Exception
            ' Any failure while reading is reported with the Err number and message, and HasError
            ' is set. Execution then falls through to close the reader.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox(ReportSettings.Messages(484) & StringTable2.GetText(175664) & Format(Err.Number, "") & StringTable2.GetText(50052) & ErrorToString(Err.Number))
            HasError = True
        End Try
        _dataReader.Close()
    End Sub

    ''' <summary>
    ''' Reads the file again with the layout worked out by LoadFileData. When preview is True, it
    ''' fills _cellData with at most MaxPreviewRows rows and sets _dataRows. Otherwise it writes
    ''' every record into the active chart form and sets _rowCount.
    ''' </summary>
    Private Sub ReadInputRows(ByVal preview As Boolean)
        Dim lineText As String
        Dim foundData As Boolean
        Dim values() As String
        Dim rowIndex As Integer
        Dim outerIndex As Integer
        Dim lineIndex As Integer
        Dim fields() As String
        Dim columnIndex, fieldCount, importIndex As Integer
        Try
            If Not preview Then
                ' Lets the spread finish any pending layout and gives the application a tick, then
                ' suspends layout while many cells are written.
                AppContext.ChartFormFactory.ActiveForm().FpSpread1.ResumeLayout()
                AppHelpers.Tick()
                AppContext.ChartFormFactory.ActiveForm().FpSpread1.SuspendLayout()
                _dataReader.Open(FileHelpers.StorageFormat.TextFile, _filePath, False)
                AppContext.ChartFormFactory.ActiveForm().EnsureColumnCount(_columnCount, 256)
                ' This skips VarNamesRow whole records, the header included, so reading starts at
                ' the first data record. LoadFileData skips one record fewer.
                For outerIndex = 1 To ImportInfo.VarNamesRow
                    For lineIndex = 1 To ImportInfo.LinesPerObs
                        _dataReader.ReadLine(lineText)
                    Next
                Next
                rowIndex = 0
                ReDim fields(1)
                Do
                    rowIndex = rowIndex + 1
                    ' Rows and columns in the target sheet are grown as needed before each record
                    ' is written. The status line is updated every 20 rows.
                    AppContext.ChartFormFactory.ActiveForm().EnsureRowCount(rowIndex, 1000)
                    If rowIndex Mod 20 = 0 Then ShowStatus(_statusPrefix & StringTable2.GetText(283912) & rowIndex)
                    columnIndex = 0
                    ' values is rebuilt for each record, so any column a short record does not
                    ' reach stays Nothing instead of keeping the previous row's value.
                    ReDim values(_columnCount)
                    For lineIndex = 1 To ImportInfo.LinesPerObs
                        If Not foundData Then
                            Do
                                _dataReader.ReadLine(lineText)
                            Loop Until Not lineText = "" Or _dataReader.AtEndOfFile()
                            If Not lineText = "" Then
                                foundData = True
                            End If
                        Else
                            _dataReader.ReadLine(lineText)
                        End If
                        If ImportInfo.Delimiter = StringTable2.GetText(50052) Then
                            fieldCount = LineParser.GetBlankColumnCount(lineText, fields)
                        Else
                            fieldCount = LineParser.GetColumnCount(lineText, ImportInfo.Delimiter, fields)
                        End If
                        For fieldIndex = 1 To fieldCount
                            columnIndex = columnIndex + 1
                            ' A record wider than anything seen in the first pass widens
                            ' _columnCount and values by one per extra field.
                            If columnIndex > _columnCount Then
                                _columnCount = _columnCount + 1
                                ReDim Preserve values(columnIndex)
                            End If
                            FormatHelpers.StripCharacters(fields(fieldIndex), StringTable2.GetText(175864))
                            values(columnIndex) = Trim(fields(fieldIndex))
                        Next
                        ' If the file ends in the middle of a record, the fields read so far are
                        ' still stored as the last row.
                        If _dataReader.AtEndOfFile() Then Exit For
                    Next
                    ' Only source columns listed in ImportInfo.ImportVar are written, and each one
                    ' goes to the position where it appears in that array. For example, with
                    ' ImportVar {0, 2, 5}, column 2 goes to target index 1, column 5 to index 2,
                    ' and column 4 is dropped.
                    For outerIndex = 1 To _columnCount
                        If ImportInfo.ImportVar.Contains(outerIndex) Then
                            importIndex = Array.IndexOf(ImportInfo.ImportVar, outerIndex)
                            ExportHelpers.SetCellValue(values(outerIndex), rowIndex, importIndex)
                        End If
                    Next
                Loop Until _dataReader.AtEndOfFile()
                _rowCount = rowIndex
            Else
                _dataReader.Open(FileHelpers.StorageFormat.TextFile, _filePath, False) ' Reset stream
                ' The preview table is indexed from 1 to MaxPreviewRows in rows and from 1 to
                ' _columnCount in columns.
                ReDim _cellData(MaxPreviewRows, _columnCount)
                For outerIndex = 1 To ImportInfo.VarNamesRow
                    For lineIndex = 1 To ImportInfo.LinesPerObs
                        _dataReader.ReadLine(lineText)
                    Next
                Next
                rowIndex = 0
                ReDim fields(1)
                Do
                    rowIndex = rowIndex + 1
                    columnIndex = 0
                    ReDim values(_columnCount)
                    For lineIndex = 1 To ImportInfo.LinesPerObs
                        If Not foundData Then
                            Do
                                _dataReader.ReadLine(lineText)
                            Loop Until Not lineText = "" Or _dataReader.AtEndOfFile()
                            If Not lineText = "" Then
                                foundData = True
                            End If
                        Else
                            _dataReader.ReadLine(lineText)
                        End If
                        If ImportInfo.Delimiter = StringTable2.GetText(50052) Then
                            fieldCount = LineParser.GetBlankColumnCount(lineText, fields)
                        Else
                            fieldCount = LineParser.GetColumnCount(lineText, ImportInfo.Delimiter, fields)
                        End If
                        For fieldIndex = 1 To fieldCount
                            columnIndex = columnIndex + 1
                            If columnIndex > _columnCount Then
                                _columnCount = _columnCount + 1
                                ReDim Preserve values(columnIndex)
                                ' ReDim Preserve can only resize the last dimension, and that
                                ' dimension holds the columns here, so the preview table can widen
                                ' without losing rows already stored.
                                ReDim Preserve _cellData(MaxPreviewRows, _columnCount)
                            End If
                            FormatHelpers.StripCharacters(fields(fieldIndex), StringTable2.GetText(175864))
                            values(columnIndex) = Trim(fields(fieldIndex))
                        Next
                        If _dataReader.AtEndOfFile() Then Exit For
                    Next
                    For outerIndex = 1 To _columnCount
                        _cellData(rowIndex, outerIndex) = values(outerIndex)
                    Next
                Loop Until _dataReader.AtEndOfFile() Or rowIndex = MaxPreviewRows
                _dataRows = rowIndex
            End If
        Catch ex As Exception
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' Errors are reported as in LoadFileData, and the reader is closed afterwards in every
            ' case.
            MsgBox(ReportSettings.Messages(484) & StringTable2.GetText(175664) & Format(Err.Number, "") & ErrorToString(Err.Number))
            HasError = True
        End Try
        _dataReader.Close()
    End Sub

End Class
End Namespace

' Saves and loads a list of plot variables to and from a binary data file. ExportRecords writes a
' header (a count, then the current file name, a default code and the current time), then the
' variable count, then each variable's length and its values. ImportRecords reads that layout back
' into the caller's array, using each existing entry's Kind to decide how its values are read. It
' then renumbers placeholders when the saved file name differs and derives each placed entry's
' TextType. IsBlank is a small text check.
Namespace Charting
Partial Module ButtonFactory
    ''' <summary>
    ''' Returns nothing on failure: a missing file clears fileName through ByRef, and any exception
    ''' shows a message and leaves the array partly filled. Kinds are not stored in the file, so
    ''' variables must already hold entries whose Kind matches the saved order.
    ''' </summary>
    Public Sub ImportRecords(ByRef fileName As String, ByRef fileFlag As Integer, ByRef layoutIndex As Integer, ByRef variables() As PlotData.VariableInfo)
        Dim filePath As String

        Dim symbolFile As New DataFile
        Dim recordCount, valueCount, headerCount, packetCount As Integer
        Dim packedText As String

        Dim text, packet As String
        Dim headerIndex As Integer, recordIndex As Integer, valueIndex As Integer, packetIndex As Integer, itemIndex As Integer, entryIndex As Integer

        Try

            If Len(fileName) > 0 Then

                Select Case False
                    ' Select Case False picks the first Case whose test is False, so this branch
                    ' runs only when the upper-cased name equals the table text. The path is then
                    ' built in the data folder with layoutIndex as suffix; any other name is used
                    ' as the path itself.
                    Case UCase(fileName) <> StringTable2.GetText(498489)
                        filePath = ReportSettings.DataFolder & StringTable2.GetText(148695) & fileName & StringTable2.GetText(148813) & Trim(layoutIndex)
                    Case Else
                        filePath = fileName
                End Select

                'Open .dat file

                If FileHelpers.FileExists(filePath) <> 0 Then
                    System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

                    symbolFile.Open(FileHelpers.StorageFormat.ReadBinary, filePath, False)

                    ' The header count comes first, and the header values go into
                    ' variables(0).Values(1..headerCount); element 0 of the array holds no record.
                    FileHelpers.ReadDataFileVariant(symbolFile, headerCount)
                    ReDim variables(0).Values(headerCount)
                    For headerIndex = 1 To headerCount
                        FileHelpers.ReadDataFileVariant(symbolFile, variables(0).Values(headerIndex))
                    Next
                    ' fileFlag acts as the caller's current record capacity here, so the array
                    ' only grows when the file holds more records than that.
                    FileHelpers.ReadDataFileVariant(symbolFile, recordCount)

                    If recordCount > fileFlag Then ReDim Preserve variables(recordCount)

                    ' Each record starts with its stored length, which export takes from Length;
                    ' it bounds the value loops below.
                    For recordIndex = 1 To recordCount
                        FileHelpers.ReadDataFileVariant(symbolFile, valueCount)
                        With variables(recordIndex)
                            Select Case .Kind
                                ' Keyword text is trimmed after reading, so leading and trailing
                                ' spaces saved in Values(0) are not kept.
                                Case 45  'keyword
                                    FileHelpers.ReadDataFileVariant(symbolFile, .Values(0))
                                    text = Trim(.Values(0))
                                    .Values(0) = text
                                    For valueIndex = 1 To valueCount
                                        FileHelpers.ReadDataFileVariant(symbolFile, .Values(valueIndex))
                                    Next
                                Case 46, 47, 50, 52, 53, 54, 56, 57, 58, 59, 60, 61, 62, 63, 64, 65, 66, _
                                    67, 68, 69, 70, 71, 72, 73, 77, 78, 79, 80, 81, 82, 83, 84, 85, 86, 94, 95, 96   'compressed value
                                    ' Compressed values were written in packets of at most 10000
                                    ' characters. They are joined in order before one Decompress
                                    ' call, and zero packets decode an empty join.
                                    FileHelpers.ReadDataFileVariant(symbolFile, packetCount)
                                    packedText = ""
                                    For packetIndex = 1 To packetCount
                                        FileHelpers.ReadDataFileVariant(symbolFile, packet)
                                        packedText = packedText & packet
                                        packet = ""
                                    Next
                                    .Values(0) = SymbolFileCodec.Decompress(packedText)
                                    packedText = ""
                                Case 48 'name
                                    FileHelpers.ReadDataFileVariant(symbolFile, text)
                                    .Values(0) = SymbolFileCodec.Decompress(text)
                                Case 101  'expression
                                    ' Reading an expression record first gives this layout's panel
                                    ' a new, cleared Grid.
                                    ReportSettings.Panels(layoutIndex).Grid = New ButtonFactory.ClearedValue
                                    FileHelpers.ReadDataFileVariant(symbolFile, text)
                                    .Values(0) = SymbolFileCodec.Decompress(text)
                                Case 102   'template line
                                    FileHelpers.ReadDataFileVariant(symbolFile, text)
                                    .Values(0) = SymbolFileCodec.Decompress(text)
                                Case Else
                                    ' Default kinds store Values(0) through Values(valueCount),
                                    ' one more value than the count, matching the export loop.
                                    For itemIndex = 0 To valueCount
                                        FileHelpers.ReadDataFileVariant(symbolFile, .Values(itemIndex))
                                    Next
                            End Select
                        End With
                    Next

                    ' Values(1) is the file name written first among the header values at export;
                    ' a differing name means the records came from another file.
                    If ReportSettings.CurrentFileName <> variables(0).Values(1) Then
                        RenumberPlaceholders(recordCount, variables)
                    End If

                    'fill <editor-name> text.0
                    For entryIndex = 1 To recordCount
                        With variables(entryIndex)
                            ' Only entries with a positive Position get a TextType, and Kind -1
                            ' keeps its existing value.
                            If .Position > 0 Then
                                'fill texttype
                                Select Case .Kind
                                    Case -1  'column label
                                    Case 0, 3, 5, 8, 9, 10, 11, 12, 13, 15, 30, 31, 32, 33, 49, 98, 99, 102
                                        ' Text kinds get 2 when Values(0) holds non-blank text and
                                        ' 1 when it is blank or only spaces.
                                        If Len(Trim(.Values(0))) > 0 Then
                                            .TextType = 2
                                        Else
                                            .TextType = 1
                                        End If
                                    Case 1, 2, 14, 21, 25, 29, 38, 40, 42, 100
                                        ' Numeric kinds shift the stored value by one, so a saved
                                        ' 0 gives TextType 1 and a saved 2 gives 3.
                                        .TextType = .Values(0) + 1
                                    Case 4, 41, 43, 44, 45
                                        FrameNavigator.UpdateEntryState(variables(entryIndex))
                                End Select
                            End If
                        End With
                    Next
                Else
                    ' Clearing the ByRef name tells the caller that nothing was loaded.
                    fileName = ""
                End If
            End If

        Catch ex As Exception
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            MsgBox(StringTable2.GetText(1227351), MsgBoxStyle.OkOnly)
        End Try

        ' Closing runs after the Try block, so the file is closed on success, on a missing file
        ' and after an exception.
        Dim closed As Boolean = symbolFile.Close()


        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes the same layout that ImportRecords reads. On return, written is 1 only when every
    ''' variable was written without an exception.
    ''' </summary>
    Public Sub ExportRecords(ByRef written As Integer, ByRef fileFlag As Integer, ByRef fileName As String, ByRef variableCount As Integer, ByRef variables() As PlotData.VariableInfo, ByRef passFlag As Integer)
        '   fileFlag = file flag
        '   written = file written flag
        '   fileName is file name
        '   variableCount is number of variables
        Dim filePath As String

        Dim symbolFile As New DataFile
        Dim lastLength, objectCount, packetCount As Integer
        Dim ratio As Double
        Dim packetSize As Integer
        Dim packet, encoded As String
        Dim variableIndex As Integer, packetIndex As Integer, valueIndex As Integer

        Try
            written = 0
            If fileFlag = 0 Then System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            If Len(fileName) > 0 Then 'filename field specified
                'add .dat bugfix 28 april 2005
                If fileFlag = 0 Or fileFlag = 2 Then
                    ' Flags 0 and 2 treat fileName as a full path. Other flags build the path in
                    ' the data folder with passFlag as suffix, as import does with layoutIndex.
                    filePath = fileName
                Else
                    filePath = ReportSettings.DataFolder & StringTable2.GetText(148695) & fileName & StringTable2.GetText(148813) & Trim(passFlag) 'pass file flag
                End If

                symbolFile.Open(FileHelpers.StorageFormat.WriteBinary, filePath, False)

                ' The count of header values must equal the three writes that follow, because
                ' import reads exactly that many.
                objectCount = 3
                FileHelpers.WriteDataFileVariant(symbolFile, objectCount) 'add number of objects
                FileHelpers.WriteDataFileVariant(symbolFile, ReportSettings.CurrentFileName) 'add current_filename
                FileHelpers.WriteDataFileVariant(symbolFile, ValueModule.DefaultCode) 'add current_save_name
                FileHelpers.WriteDataFileVariant(symbolFile, System.DateTime.Now) 'add current_datetime
                FileHelpers.WriteDataFileVariant(symbolFile, variableCount) 'total number of variables
                For variableIndex = 1 To variableCount 'get each variable
                    ' Length is written as the record's value count; import uses it for the value
                    ' loops of default and keyword kinds.
                    FileHelpers.WriteDataFileVariant(symbolFile, variables(variableIndex).Length) 'length of variable
                    Select Case variables(variableIndex).Kind
                        Case 46, 47, 50, 52, 53, 54, 56, 57, 58, 59, 60, 61, 62, 63, 64, 65, 66, _
                            67, 68, 69, 70, 71, 72, 73, 77, 78, 79, 80, 81, 82, 83, 84, 85, 86, 94, 95, 96   'compressed value
                            packetSize = 10000
                            encoded = SymbolFileCodec.Compress(variables(variableIndex).Values(0))
                            ratio = encoded.Length / packetSize
                            ' The packet count rounds the length up. For a 25000-character
                            ' encoding, the ratio 2.5 gives 3 packets, lastLength is 25000 -
                            ' 2*10000 = 5000, and the packets start at positions 1, 10001 and
                            ' 20001. An empty encoding gives 0 packets, so the loop writes
                            ' nothing.
                            packetCount = Math.Ceiling(ratio)
                            lastLength = encoded.Length - (packetCount - 1) * packetSize
                            FileHelpers.WriteDataFileVariant(symbolFile, packetCount) 'number of packets
                            For packetIndex = 1 To packetCount 'save in packets
                                ' Only the last packet uses lastLength; an exact multiple such as
                                ' 20000 gives 2 full packets of 10000.
                                If packetIndex = packetCount Then
                                    packet = Mid(encoded, (packetIndex - 1) * packetSize + 1, lastLength)
                                Else
                                    packet = Mid(encoded, (packetIndex - 1) * packetSize + 1, packetSize)
                                End If
                                FileHelpers.WriteDataFileVariant(symbolFile, packet) 'save
                            Next
                            encoded = ""
                            packet = ""
                        Case 48 'name
                            encoded = variables(variableIndex).Values(0)
                            encoded = SymbolFileCodec.Compress(encoded)
                            FileHelpers.WriteDataFileVariant(symbolFile, encoded)
                        Case 101  'expression
                            'if it is 0 then zero length expression but there will still be 1 f$()
                            encoded = variables(variableIndex).Values(0)
                            encoded = SymbolFileCodec.Compress(encoded)
                            FileHelpers.WriteDataFileVariant(symbolFile, encoded)
                        Case 102   'template line
                            encoded = variables(variableIndex).Values(0)
                            encoded = SymbolFileCodec.Compress(encoded)
                            FileHelpers.WriteDataFileVariant(symbolFile, encoded)
                        Case Else
                            ' Values(0) through Values(Length) are written, so every default
                            ' record stores Length + 1 values.
                            For valueIndex = 0 To variables(variableIndex).Length
                                FileHelpers.WriteDataFileVariant(symbolFile, variables(variableIndex).Values(valueIndex))
                            Next

                    End Select
                Next
                written = 1
            Else
                System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                ' The missing-name message appears only for flag 0; other flags return silently
                ' with written still 0.
                If fileFlag = 0 Then MsgBox(StringTable2.GetText(1227410), MsgBoxStyle.OkOnly)
            End If
        Catch ex As Exception
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            MsgBox(StringTable2.GetText(1227463), MsgBoxStyle.OkOnly)
        End Try

        Dim closed As Boolean = symbolFile.Close()

        ' The wait cursor was set only for flag 0, so only that case restores it here; the error
        ' path restores it for every flag.
        If fileFlag = 0 Then
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        End If

    End Sub

    ''' <summary>True when a setting's text holds nothing but blanks.</summary>
    Public Function IsBlank(ByVal text As String) As Boolean
        ' Trim strips only spaces, so a text holding a tab is not blank; a Nothing text counts as
        ' blank because Len returns 0.
        Return Len(Trim(text)) = 0
    End Function

End Module
End Namespace

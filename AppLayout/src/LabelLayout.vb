' Saves a set of panel objects to a sequential item file, loads it back, and lists and labels the
' recently used files for a panel. WritePanelObjects writes a version header, the panel count, and
' then each panel's object count followed by values laid out by the panel's Type. ReadPanelObjects
' reads the same sequence back, but it picks each layout from the Type already held in the
' caller's array, so both sides must keep the same panel order. After loading, values are adjusted
' when the saved level mode or source file differs from the current one, and each panel's
' CurrentOption is derived. ListPanelFiles collects up to 20 existing paths recorded in the
' settings file, and ApplyFileLabels shows them on the panel form using FormatFileLabel.
Partial Module LabelLayout


    ''' <summary>
    ''' fileName tells the caller whether loading worked: it is cleared when the file is missing or
    ''' reading throws, and is left as given otherwise. panelObjects(0) receives the header values,
    ''' and entries 1 to panelCount receive the panel values.
    ''' </summary>
    Public Sub ReadPanelObjects(ByRef fileName As String, ByRef maxPanels As Integer, ByRef procedureId As Integer, ByRef panelObjects() As SharedTypes.PanelObjType)
        Dim filePath As String

        Dim template As New DbSession
        Dim panelCount As Integer
        Dim objectCount As Integer
        Dim headerCount As Integer
        Dim chunkCount As Integer
        Dim text As String
        Dim itemText As String
        Dim chunk As String
        Dim headerIdx, panelIdx, valueIdx, chunkIdx, bitmapChunkIdx, childIdx, optionIdx As Integer

        Try

            ' An empty name skips loading entirely. The template is still closed and the cursor
            ' reset below.
            If Len(fileName) > 0 Then
                ' Only the one reserved name, compared in upper case, becomes a template-folder
                ' path with the procedure id appended, in the same form as WritePanelObjects'
                ' default saveMode path. Any other name is used as a full path.
                Select Case True
                    Case UCase(fileName) = ResourceStrings.Lookup(297415)
                        filePath = SharedState.TemplateFolder & ResourceStrings.Lookup(21931) & fileName & ResourceStrings.Lookup(21951) & Trim(Str(procedureId))
                    Case Else
                        filePath = fileName
                End Select

                If FileChecker.FileExists(filePath) Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    Dim blnOK As Boolean = template.Open(FileChecker.AccessMode.Read, filePath, False)
                    ' The leading count is the formatVersion value that WritePanelObjects writes
                    ' (4). It doubles as the number of header values that follow: LevelMode,
                    ' SourceFileName, the list separator and the save date land in V(1) to V(4) of entry
                    ' 0.
                    FileChecker.ReadItem(template, headerCount)
                    ReDim panelObjects(0).V(headerCount)  'Numero di servizi aggiuntivi presenti nel modello
                    For headerIdx = 1 To headerCount
                        FileChecker.ReadItem(template, panelObjects(0).V(headerIdx))
                    Next
                    FileChecker.ReadItem(template, panelCount) 'Numero di pannelli presenti nel modello
                    ' The array only grows: when the file holds more panels than maxPanels, it is
                    ' extended with ReDim Preserve and existing entries are kept. It is never
                    ' shrunk, so entries past panelCount keep whatever they held.
                    If panelCount > maxPanels Then
                        ReDim Preserve panelObjects(panelCount)
                    End If
                    For panelIdx = 1 To panelCount
                        ' objectCount is the Nd value the writer puts before each panel. The Type
                        ' switched on below is not read from the file but taken from the caller's
                        ' entry, so entry order must match the order used when saving.
                        FileChecker.ReadItem(template, objectCount) 'Numero di oggetti nel pannello
                        With panelObjects(panelIdx)
                            Select Case .Type
                                Case 45 'fABSLEVEL
                                    ' V(0) is read on its own so it can go through
                                    ' ComplementFormula when the level mode saved in the header
                                    ' differs from the current one. V(1) to V(objectCount) follow
                                    ' unchanged. The writer saves this type through its generic
                                    ' case, so the layout is the same V(0) to V(Nd).
                                    FileChecker.ReadItem(template, .V(0)) 'Legge e posiziona il puntatore sulla variabile Absolute Level
                                    itemText = Trim(CStr(.V(0)))
                                    If SharedState.LevelMode <> panelObjects(0).V(1) Then
                                        ComplementFormula(itemText)
                                    End If
                                    .V(0) = itemText
                                    For valueIdx = 1 To objectCount
                                        FileChecker.ReadItem(template, .V(valueIdx))
                                    Next
                                Case 46, 47, 50, 61
                                    ' These types arrive as chunkCount pieces of at most 10000
                                    ' characters. The pieces are joined in order and decoded once,
                                    ' so a single piece is never decoded alone. A count of 0
                                    ' passes an empty string to Decode.
                                    FileChecker.ReadItem(template, chunkCount)
                                    text = ""
                                    For chunkIdx = 1 To chunkCount
                                        FileChecker.ReadItem(template, chunk)
                                        text = text & chunk
                                        chunk = ""
                                    Next
                                    .V(0) = PanelTextCodec.Decode(text)
                                    text = ""
                                Case 60 'fBITMAPFILE
                                    ' Same chunk joining and decoding as the text types above,
                                    ' kept as a separate case.
                                    FileChecker.ReadItem(template, chunkCount)
                                    text = ""
                                    For bitmapChunkIdx = 1 To chunkCount
                                        FileChecker.ReadItem(template, chunk)
                                        text = text & chunk
                                        chunk = ""
                                    Next
                                    .V(0) = PanelTextCodec.Decode(text)
                                    text = ""
                                Case 48 'fTextFILE
                                    ' A single encoded item, matching the one WriteItem call the
                                    ' writer makes for this type.
                                    FileChecker.ReadItem(template, itemText)
                                    .V(0) = PanelTextCodec.Decode(itemText)
                                Case Else
                                    ' The generic layout is objectCount+1 values, V(0) to
                                    ' V(objectCount). V is not resized here, so it must already be
                                    ' large enough. ApplyTrialDefault runs only for panels handled
                                    ' by this case.
                                    For childIdx = 0 To objectCount
                                        FileChecker.ReadItem(template, .V(childIdx))
                                    Next
                                    Call ApplyTrialDefault(panelObjects(panelIdx), CType(procedureId, PASS_15.Enums.ProcedureId))
                            End Select
                        End With
                    Next

                    ' The header's V(2) holds the source file name at save time, so
                    ' ReplaceIndexedTokens is called only when the current source file differs.
                    If SharedState.SourceFileName <> panelObjects(0).V(2) Then
                        Call ReplaceIndexedTokens(panelCount, panelObjects)
                    End If

                    ' CurrentOption is set after all values, including any token replacement, are
                    ' in place, and only for panels with children. Text-like types get 2 when V(0)
                    ' has non-blank text and 1 otherwise. Index types get V(0)+1, so V(0)=2 gives
                    ' 3. Dependent types go to ResolveDependence. Type -1 and unlisted types keep
                    ' their option.
                    For optionIdx = 1 To panelCount
                        With panelObjects(optionIdx)
                            If .NChild > 0 Then
                                Select Case .Type
                                    Case -1 '-1 = fTemplateFile

                                    Case 0, 3, 5, 8, 9, 10, 11, 12, 13, 15, 30, 31, 32, 33, 43, 44, 45, 80, 83
                                        If Len(Trim(CStr(.V(0)))) > 0 Then
                                            .CurrentOption = 2
                                        Else
                                            .CurrentOption = 1
                                        End If
                                    Case 1, 2, 14, 21, 25, 38, 40, 42, 70
                                        .CurrentOption = .V(0) + 1
                                    Case 4, 41, 81, 82
                                        Call ParameterParser.ResolveDependence(panelObjects(optionIdx))
                                    Case Else

                                End Select
                            End If
                        End With
                    Next
                Else
                    ' A missing file is reported only by clearing fileName; no message is shown.
                    fileName = ""
                End If
            End If

        Catch ex As Exception
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' Any exception while reading lands here, and entries filled before the failure keep
            ' their new values.
            MsgBox(ResourceStrings.Lookup(319674))
            fileName = ""

        End Try
        ' This runs after the Try, so the template is closed whether loading succeeded or failed.
        template.Close()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' result stays 0 unless every item is written; an empty name or an exception leaves it at 0.
    ''' saveMode 0 writes to fileName with the wait cursor and the empty-name message, and 2 writes
    ''' to fileName quietly. Mode 3 appends the procedure id and records LastSavedFile. Any other
    ''' value builds the template-folder path in the form ReadPanelObjects uses for its reserved
    ''' name.
    ''' </summary>
    Public Sub WritePanelObjects(ByRef result As Integer, ByRef saveMode As Integer, ByRef fileName As String, ByRef panelCount As Integer, ByRef panelObjects() As SharedTypes.PanelObjType, ByRef procedureId As Integer)
        Dim filePath As String
        Dim template As New DbSession
        Dim lastLength, formatVersion, chunkCount As Integer
        Dim ratio As Double
        Dim chunkSize As Integer
        Dim chunk As String
        Dim encoded As String
        Dim panelIdx, chunkIdx, bitmapChunkIdx, childIdx As Integer
        Try
            result = 0
            If saveMode = 0 Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            End If
            If Len(fileName) > 0 Then
                If saveMode = 0 Or saveMode = 2 Then
                    filePath = fileName
                ElseIf saveMode = 3 Then
                    filePath = fileName & ResourceStrings.Lookup(21951) & Trim(Str(procedureId))
                    SharedState.LastSavedFile = filePath
                Else
                    filePath = SharedState.TemplateFolder & ResourceStrings.Lookup(21931) & fileName & ResourceStrings.Lookup(21951) & Trim(Str(procedureId))
                End If
                Dim blnOK As Boolean = template.Open(FileChecker.AccessMode.Write, filePath, False)
                ' The header is formatVersion followed by exactly that many values, because the
                ' reader uses the first number as the header count. Adding a header value
                ' therefore means raising formatVersion to match.
                formatVersion = 4
                FileChecker.WriteItem(template, formatVersion)
                FileChecker.WriteItem(template, SharedState.LevelMode)
                FileChecker.WriteItem(template, SharedState.SourceFileName)
                FileChecker.WriteItem(template, Markers.ListSeparator)
                FileChecker.WriteItem(template, Date.Now)
                FileChecker.WriteItem(template, panelCount)
                For panelIdx = 1 To panelCount
                    With panelObjects(panelIdx)
                        ' Nd precedes every panel's values and becomes objectCount on reading. For
                        ' the chunked and text-file types, it is read back but not otherwise used.
                        FileChecker.WriteItem(template, .Nd)
                        Select Case panelObjects(panelIdx).Type
                            Case 46, 47, 50, 61
                                chunkSize = 10000
                                encoded = PanelTextCodec.Encode(CStr(.V(0)))
                                ' chunkCount is the encoded length over 10000 rounded up, and
                                ' lastLength is what remains for the final piece. For example,
                                ' 25000 characters give 2.5, so 3 chunks start at 1, 10001 and
                                ' 20001, the last one 5000 long. 20000 characters give 2 chunks
                                ' with lastLength 10000. An empty string gives chunkCount 0, so
                                ' only the count is written.
                                ratio = encoded.Length / chunkSize
                                chunkCount = Math.Ceiling(ratio)
                                lastLength = encoded.Length - ((chunkCount - 1) * chunkSize)
                                FileChecker.WriteItem(template, chunkCount)
                                For chunkIdx = 1 To chunkCount
                                    If chunkIdx = chunkCount Then
                                        chunk = Mid(encoded, (chunkIdx - 1) * chunkSize + 1, lastLength)
                                    Else
                                        chunk = Mid(encoded, (chunkIdx - 1) * chunkSize + 1, chunkSize)
                                    End If
                                    FileChecker.WriteItem(template, chunk)
                                Next
                                encoded = ""
                                chunk = ""
                            Case 60 'fBITMAPFILE
                                ' Identical chunking to the text types above, which the reader
                                ' joins and decodes the same way.
                                chunkSize = 10000
                                encoded = PanelTextCodec.Encode(CStr(.V(0)))
                                ratio = encoded.Length / chunkSize
                                chunkCount = Math.Ceiling(ratio)
                                lastLength = encoded.Length - ((chunkCount - 1) * chunkSize)
                                FileChecker.WriteItem(template, chunkCount)
                                For bitmapChunkIdx = 1 To chunkCount
                                    If bitmapChunkIdx = chunkCount Then
                                        chunk = Mid(encoded, (bitmapChunkIdx - 1) * chunkSize + 1, lastLength)
                                    Else
                                        chunk = Mid(encoded, (bitmapChunkIdx - 1) * chunkSize + 1, chunkSize)
                                    End If
                                    FileChecker.WriteItem(template, chunk)
                                Next
                                encoded = ""
                                chunk = ""
                            Case 48 'fTextFILE
                                encoded = .V(0)
                                encoded = PanelTextCodec.Encode(encoded)
                                FileChecker.WriteItem(template, encoded)
                            Case Else
                                ' Writes Nd+1 values, V(0) to V(Nd), which is what the reader's
                                ' generic and absolute-level cases expect after reading Nd.
                                For childIdx = 0 To .Nd
                                    FileChecker.WriteItem(template, .V(childIdx))
                                Next
                        End Select
                    End With

                Next
                ' Only mode 0 and mode 3 saves go into the recent-file list, using the final
                ' resolved path.
                If saveMode = 0 Or saveMode = 3 Then
                    AddRecentFile(filePath, procedureId)
                End If
                result = 1
            Else
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                ' Without a name nothing is opened, and only an interactive save tells the user.
                If saveMode = 0 Then
                    MsgBox(ResourceStrings.Lookup(319733))
                End If
            End If
        Catch ex As Exception
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' Unlike the empty-name case, a failed write is reported in every saveMode. result
            ' stays 0 because it is set to 1 only as the last step of the Try.
            MsgBox(ResourceStrings.Lookup(319786))
        End Try
        template.Close()
        If saveMode = 0 Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Fills files(1..fileCount) with the recorded paths for panelIndex that still exist on disk.
    ''' files is reallocated with index 0 unused. fileCount is not reset and counts up from the
    ''' value passed in, so it must start at 0 for the list to begin at files(1). Missing files
    ''' leave no gaps: if entries 1 and 3 exist but 2 does not, they land in files(1) and files(2)
    ''' and fileCount ends at 2.
    ''' </summary>
    Public Sub ListPanelFiles(ByRef fileCount As Integer, ByRef files() As String, ByVal panelIndex As Integer)
        ReDim files(20)
        Const bufferSize As Integer = 500
        Dim filePath As String
        Dim entryCount As Integer
        Dim entryIdx As Integer
        Dim section As IniFile.IniSections = IniFile.IniSections.Main
        Dim groupName As String = ResourceStrings.Lookup(319988) & CStr(panelIndex)
        Dim keyName As String = ResourceStrings.Lookup(319997)
        Dim defaultValue As String = ResourceStrings.Lookup(1976)
        ' Read through Val like the program's other counts: a panel not yet saved has no entry (0).
        entryCount = Val(IniFile.ReadString(section, groupName, keyName, defaultValue, bufferSize))
        ' At most 20 entries are read, matching the slots of files and the 20 file items
        ' ApplyFileLabels manages.
        If entryCount > 20 Then
            entryCount = 20
        End If
        For entryIdx = 1 To entryCount
            section = IniFile.IniSections.Main
            groupName = ResourceStrings.Lookup(319988) & CStr(panelIndex)
            keyName = ResourceStrings.Lookup(105664) & CStr(entryIdx)
            defaultValue = ""
            filePath = IniFile.ReadString(section, groupName, keyName, defaultValue, bufferSize)
            ' Entries whose file no longer exists are skipped and not counted.
            If FileChecker.FileExists(filePath) Then
                fileCount = fileCount + 1
                section = IniFile.IniSections.Main
                groupName = ResourceStrings.Lookup(319988) & CStr(panelIndex)
                keyName = ResourceStrings.Lookup(105664) & CStr(entryIdx)
                defaultValue = ""
                files(fileCount) = IniFile.ReadString(section, groupName, keyName, defaultValue, bufferSize)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the display text for a recent file. A name outside the panel record's data folder
    ''' shows its file name without extension, in original case. A name inside it whose stem splits
    ''' into date and time parts shows as a prefix plus the short date and long time. A stem inside
    ''' the folder that doesn't fit that shape shows upper-cased.
    ''' </summary>
    Public Function FormatFileLabel(ByVal fileName As String, ByVal panelIndex As Integer) As String
        Dim label As String
        Dim original As String
        original = fileName
        Try
            fileName = UCase(fileName)
            label = System.IO.Path.GetFileNameWithoutExtension(original)
            Dim folder As String = UCase(IO.Path.Combine(SharedState.DataFolder, SharedState.RecordTable(panelIndex).Name & ResourceStrings.Lookup(320000)))
            ' Matching is case-insensitive because both name and folder are upper-cased. InStr
            ' finds the folder anywhere in the name, and Replace removes every occurrence of it.
            If InStr(fileName, folder) > 0 Then
                label = Trim(Replace(fileName, folder, ""))
                label = System.IO.Path.GetFileNameWithoutExtension(label)
                Dim parts(0) As String
                Dim fields(0) As String
                Dim partCount As Integer = ColumnParser.SplitFields(label, ResourceStrings.Lookup(220665), parts)
                ' SplitFields returns the piece count and the pieces are read from index 1. The
                ' stem needs exactly 2 parts, and each part needs exactly 3 fields: year, month,
                ' day, then hour, minute, second.
                If partCount = 2 Then
                    Dim fieldCount As Integer = ColumnParser.SplitFields(parts(1), ResourceStrings.Lookup(34625), fields)
                    If fieldCount = 3 Then
                        Dim secondValue As Integer
                        Dim hourValue, monthValue, dayValue, minuteValue As Integer
                        ' The fields are strings converted implicitly to Integer. A non-numeric
                        ' field throws, as does an impossible date such as month 13, and both fall
                        ' to the Catch.
                        Dim yearValue As Integer = fields(1)
                        monthValue = fields(2)
                        dayValue = fields(3)
                        fieldCount = ColumnParser.SplitFields(parts(2), ResourceStrings.Lookup(34625), fields)
                        If fieldCount = 3 Then
                            hourValue = fields(1)
                            minuteValue = fields(2)
                            secondValue = fields(3)
                            Dim stamp As New Date(yearValue, monthValue, dayValue, hourValue, minuteValue, secondValue)
                            label = ResourceStrings.Lookup(320025) & stamp.ToShortDateString & ResourceStrings.Lookup(87012) & stamp.ToLongTimeString
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure returns the full original name, not the stem, so the label then includes
            ' folder and extension.
            label = original
        End Try
        Return label
    End Function

    ''' <summary>
    ''' Shows entries 1 to fileCount of files, as filled by ListPanelFiles, in the matching file
    ''' items of the panel's form, with the formatted label as text and the full path as tool tip.
    ''' Items from fileCount+1 to 20 are hidden. The separator shows only when at least one file is
    ''' listed, so a fileCount of 0 hides everything.
    ''' </summary>
    Public Sub ApplyFileLabels(ByVal fileCount As Integer, ByVal files() As String, ByVal panelIndex As Integer)
        Dim itemIdx, hiddenIdx As Integer
        Dim form As BRAVATRO.PanelFrm = SharedState.PanelForms(panelIndex)
        For itemIdx = 1 To fileCount
            form.FileItems(itemIdx).Text = FormatFileLabel(files(itemIdx), panelIndex)
            form.FileItems(itemIdx).ToolTipText = files(itemIdx)
            form.FileItems(itemIdx).Visible = True
        Next
        For hiddenIdx = fileCount + 1 To 20
            form.FileItems(hiddenIdx).Visible = False
        Next
        form.RecentSeparator().Visible = fileCount > 0
        form = Nothing
    End Sub

End Module

' Reads one sheet or table of a data file through StatTransferNative and either loads every
' record, with value labels, into the active chart form's grid, or fills the _cellData preview
' array with a limited number of rows. Both modes make their calls in the same order: open an
' environment, set read options, open the input file, pick the sheet or member, read the
' dictionary, select all variables, initialise reading, then loop over records. The FileOpen and
' EnvOpen flags decide what the shared cleanup after the Try closes. _columnCount accumulates
' across calls, so the columns of successive sheets are numbered after the earlier ones.
Namespace Charting
Partial Friend NotInheritable Class ImportForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Start is a 1-based sheet or table index. GetValues False does the full grid import; True
    ''' fills the preview. Failures are recorded in HasError instead of being thrown to the caller.
    ''' </summary>
    Private Sub ImportData(ByVal Start As Integer, ByVal GetValues As Boolean)
        Dim FileDir As String
        Dim FileTitle As String
        Dim VLabel As String
        Dim LabelName As String
        Dim LabelText As String
        Dim ValueText As String
        Dim varinfo As ImportSettings.VarInfoType
        Dim Num1 As Integer
        Dim NumVar As Integer
        Dim iRc As Integer
        Dim EnvOpen As Integer
        Dim FileOpen As Integer
        Dim ReadRc As Integer
        Dim NumCols As Integer
        Dim IX As Integer
        Dim LabelIdx As Integer
        Dim MaxLenName As Integer
        Dim MySS As Integer
        Dim CaseRename As Integer
        Dim X1 As Integer
        Dim CaseValue As Double
        Dim Cb() As Byte
        Dim DataRead As Boolean
        Dim VLL As ImportSettings.ValueLabelListType
        Dim SaveGrdFrmLoadedFlag As Boolean

        ' Saved before the Try so that the flag can be restored at the end even after an exception
        ' or an early Exit Try.
        SaveGrdFrmLoadedFlag = AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag

        Try

            If GetValues = False Then

                ShowStatus(_statusPrefix & StringTable2.GetText(280439))
                AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = False

                ' EnvOpen becomes 1 only after OpenEnvironment returns, so the cleanup never
                ' closes an environment that failed to open. iRc is the handle passed to every
                ' later library call.
                EnvOpen = 0
                iRc = StatTransferNative.OpenEnvironment()
                EnvOpen = 1

                StatTransferNative.UseGFormat(iRc, 1)
                StatTransferNative.SetWksReadMode(iRc, 2)
                ' The custom encoding option is set only when all three conditions hold; an empty
                ' encoding name leaves the library default in place.
                If ImportInfo.NeedsEncoding Then
                    If ImportInfo.UseCustomEncoding Then
                        If ImportInfo.CustomEncoding <> "" Then
                            StatTransferNative.SetOption(iRc, 25, 0, ImportInfo.CustomEncoding)
                        End If
                    End If
                End If
                FileOpen = 0
                ' A nonzero return means the open failed. Exit Try jumps to the cleanup with
                ' FileOpen still 0, so only the environment gets closed.
                If StatTransferNative.OpenInputFile(iRc, ImportInfo.Type, StatTransferNative.ToCString(_filePath)) <> 0 Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    MsgBox(StringTable2.GetText(280193))
                    HasError = True
                    Exit Try
                End If

                ' Start is converted to 0-based here, so Start 1 selects page 0 and
                ' _tableNames(0).
                If ImportInfo.HasSheets Then
                    StatTransferNative.SetWksPage(iRc, Start - 1)
                End If
                If ImportInfo.HasTables Then
                    StatTransferNative.SetMember(iRc, _tableNames(Start - 1))
                End If

                ' From here on the cleanup calls CloseFiles.
                FileOpen = 1
                StatTransferNative.SetWksUseNullCol(iRc, 1)
                StatTransferNative.SetWksMinStrWidth(iRc, 255)
                ' ReadDict returns the column count. Zero or less jumps to the label at the end of
                ' the Try, which skips all reading but still runs the cleanup.
                NumCols = StatTransferNative.ReadDict(iRc)
                If NumCols <= 0 Then
                    GoTo bserrxit
                End If
                For Num1 = 1 To NumCols
                    IX = Num1 - 1
                    StatTransferNative.SetVarSelect(iRc, IX, 1)
                Next Num1
                Select Case ImportInfo.Type
                    ' For spreadsheet formats, null rows are returned and every column is forced
                    ' to a 255-wide string, so cells come back as text.
                    Case ValueModule._FileList.Excel_XLS, ValueModule._FileList.Excel_XLSX, ValueModule._FileList.Lotus123, ValueModule._FileList.Quattro
                        StatTransferNative.SetWksRetNullRows(iRc, 1)
                        For Num1 = 1 To NumCols
                            IX = Num1 - 1
                            StatTransferNative.SetDictVarToString(iRc, IX, 255)
                        Next Num1
                    Case Else
                End Select
                StatTransferNative.InitReadOnly(iRc)
                ' Sets the starting row number, and each record then adds one. For XLS, Quattro
                ' and Lotus, one is subtracted when _hasDuplicate is True, because CInt(True) is
                ' -1 and Abs turns it into 1. Example: a start row of 3 with _hasDuplicate True
                ' gives 2, and after 10 records gives 12.
                If ImportInfo.Type = ValueModule._FileList.Excel_XLS Or ImportInfo.Type = ValueModule._FileList.Quattro Or ImportInfo.Type = ValueModule._FileList.Lotus123 Then
                    _rowCount = StatTransferNative.GetWksStartRow(iRc) - Math.Abs(CInt(_hasDuplicate))
                ElseIf ImportInfo.Type = ValueModule._FileList.Excel_XLSX Then
                    _rowCount = (StatTransferNative.GetWksStartRow(iRc))
                Else
                    _rowCount = 0
                End If

                ' CDate throws when the text is not a date, and that ends in the Catch. The
                ' resulting flag is passed to ReadCell for each cell.
                If CDate(StringTable2.GetText(280484)).ToOADate = 36436 Then
                    CaseRename = 1
                Else
                    CaseRename = 0
                End If

                ShowStatus(_statusPrefix & StringTable2.GetText(280505))
                AppContext.ChartFormFactory.ActiveForm().FpSpread1.SuspendLayout()

                Dim RowsRead As Integer
                RowsRead = 0

                Dim rows As Integer
                ' Status refresh interval: every 1000 rows when there are fewer than 100 columns,
                ' otherwise every 100 rows.
                rows = If(NumCols < 100, 1000, 100)
                Do While StatTransferNative.ReadRecord(iRc) = 0
                    _rowCount += 1
                    RowsRead += 1
                    ' Grows the grid before the row is written, so that row RowsRead exists.
                    AppContext.ChartFormFactory.ActiveForm().EnsureRowCount(RowsRead, 1000)
                    If RowsRead Mod rows = 0 Then
                        ShowStatus(_statusPrefix & StringTable2.GetText(279899) & CStr(RowsRead))
                    End If
                    For Num1 = 1 To NumCols
                        ' ImportVar holds 1-based column numbers counted across all sheets read so
                        ' far. A column's position within ImportVar is its destination grid
                        ' column. Example: with _columnCount 5 and Num1 2, the global number is 7,
                        ' and with ImportVar {3, 7} the cell goes to column 1.
                        If ImportInfo.ImportVar.Contains(_columnCount + Num1) Then
                            IX = Num1 - 1
                            VLabel = ReadCell(iRc, IX, CaseRename)
                            ' Empty cells are not written.
                            If VLabel <> "" Then
                                Dim iv As Integer
                                iv = System.Array.IndexOf(ImportInfo.ImportVar, _columnCount + Num1)
                                ExportHelpers.SetCellValue(VLabel, RowsRead, iv)
                            End If
                        End If
                    Next Num1
                Loop

                ' Advanced only after the record loop, so the label pass below has to subtract
                ' NumCols to recover each column's global number.
                _columnCount = _columnCount + NumCols
                MySS = 255

                ' Get the (possibly) Encoded Filename for the title
                FileHelpers.SplitPath(_filePath, FileDir, FileTitle)

                Dim aCB() As Byte
                ReDim aCB(255)
                ReDim Cb(255)

                ' Second pass over the columns: builds each column's value-label list and either
                ' reuses a matching workbook list or adds a new one.
                For X1 = 1 To NumCols
                    IX = X1 - 1
                    NumVar = StatTransferNative.GetNValueLabels(iRc, IX)
                    If NumVar < 1 Then Continue For

                    ShowStatus(_statusPrefix & StringTable2.GetText(280536) & CStr(X1))
                    With VLL
                        .NumValueLabels = NumVar
                        ' Both arrays are sized NumVar + 1 and filled from index 1. Slot 0 stays
                        ' unused, which matches the 1-based comparison loop below.
                        ReDim .Values(NumVar)
                        ReDim .Labels(NumVar)
                        For LabelIdx = 0 To NumVar - 1
                            ' The buffers and the size are reset before every call so that text
                            ' from the previous label does not remain.
                            MySS = 255
                            ReDim aCB(MySS)
                            ReDim Cb(MySS)
                            ' The return code decides how the pair is stored: 1 stores the numeric
                            ' CaseValue as text, 2 stores the string value returned in aCB, and
                            ' any other code leaves that slot empty.
                            Num1 = StatTransferNative.GetValueLabelExt(iRc, LabelIdx, CaseValue, aCB, Cb, MySS)
                            LabelText = StatTransferNative.FromCString(Cb)
                            ValueText = StatTransferNative.FromCString(aCB)
                            ' Every occurrence of the localized text is removed before trimming,
                            ' for both the label and the value.
                            LabelText = Trim(Replace(LabelText, StringTable2.GetText(280605), ""))
                            ValueText = Trim(Replace(ValueText, StringTable2.GetText(280605), ""))
                            Select Case Num1
                                Case 1
                                    .Values(LabelIdx + 1) = CStr(CaseValue)
                                    .Labels(LabelIdx + 1) = LabelText
                                Case 2
                                    .Values(LabelIdx + 1) = ValueText
                                    .Labels(LabelIdx + 1) = LabelText
                            End Select
                        Next LabelIdx
                        LabelName = ""
                        ' Looks for an existing workbook list with the same count and identical
                        ' values and labels at every index. The first full match supplies
                        ' LabelName and ends the search.
                        For MaxLenName = 1 To AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelCount

                            DataRead = True
                            With AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelLists(MaxLenName)

                                ' A list with a different count is a non-match, and the search
                                ' moves on to the next list.
                                If .NumValueLabels = VLL.NumValueLabels Then
                                    For IX = 1 To .NumValueLabels
                                        If .Values(IX) <> VLL.Values(IX) Or .Labels(IX) <> VLL.Labels(IX) Then
                                            DataRead = False
                                            Exit For
                                        End If
                                    Next IX
                                    If DataRead Then
                                        LabelName = .Name
                                        Exit For
                                    End If
                                Else
                                    DataRead = False
                                End If
                            End With
                        Next MaxLenName

                        ' With no match, a new list holding a clone of VLL is appended and named
                        ' with the prefix plus the new count, so the third list is named prefix &
                        ' "3".
                        If Not DataRead Then
                            LabelHelpers.AddValueLabelList("")
                            AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelLists(AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelCount) = CType(VLL.Clone, ImportSettings.ValueLabelListType)
                            LabelName = StringTable2.GetText(280608) & CStr(AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelCount)
                            AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelLists(AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelCount).Name = LabelName
                        End If
                    End With

                    ' The label name is wrapped between two localized texts and written into row 2
                    ' of the variable fields.
                    varinfo.ValueLabel = StringTable2.GetText(175446) & LabelName & StringTable2.GetText(36886)
                    ' The label goes to the column that holds this variable's data, as above.
                    If ImportInfo.ImportVar.Contains(_columnCount - NumCols + X1) Then
                        ExportHelpers.WriteVariableField(ImportSettings.VariableField.Row2, System.Array.IndexOf(ImportInfo.ImportVar, _columnCount - NumCols + X1), varinfo)
                    End If
                Next X1

                If ImportInfo.NeedsEncoding Then
                    ' Stores the library's count of encoding errors in
                    ' ImportInfo.NumEncodingErrors.
                    StatTransferNative.GetDatasetInfo(iRc, 103, ImportInfo.NumEncodingErrors, Nothing)
                End If


            Else

                ' Preview path: it uses the same setup steps but reads at most MaxPreviewRows
                ' records into _cellData and does no value-label work.
                ExportHelpers.ShowStatus(StringTable2.GetText(280637), False, True)

                EnvOpen = 0
                iRc = StatTransferNative.OpenEnvironment()

                StatTransferNative.UseGFormat(iRc, 1)
                StatTransferNative.SetWksReadMode(iRc, 2)
                If ImportInfo.NeedsEncoding Then
                    If ImportInfo.UseCustomEncoding Then
                        If ImportInfo.CustomEncoding <> "" Then
                            StatTransferNative.SetOption(iRc, 25, 0, ImportInfo.CustomEncoding)
                        End If
                    End If
                End If

                EnvOpen = 1
                FileOpen = 0
                If StatTransferNative.OpenInputFile(iRc, ImportInfo.Type, StatTransferNative.ToCString(_filePath)) <> 0 Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    MsgBox(StringTable2.GetText(280193))
                    HasError = True
                    Exit Try
                End If

                If ImportInfo.HasSheets Then
                    StatTransferNative.SetWksPage(iRc, Start - 1)
                End If
                If ImportInfo.HasTables Then
                    StatTransferNative.SetMember(iRc, _tableNames(Start - 1))
                End If

                FileOpen = 1
                StatTransferNative.SetWksUseNullCol(iRc, 1)
                StatTransferNative.SetWksMinStrWidth(iRc, 255)
                ' Unlike the grid path, a zero count does not jump away. The If below skips the
                ' reading, so _columnCount is left unchanged.
                NumCols = StatTransferNative.ReadDict(iRc)

                ExportHelpers.ShowStatus(StringTable2.GetText(280690), False, True)

                Dim CaseIndex As Integer
                If NumCols > 0 Then
                    For Num1 = 1 To NumCols
                        IX = Num1 - 1
                        StatTransferNative.SetVarSelect(iRc, IX, 1)
                    Next Num1
                    Select Case ImportInfo.Type
                        Case ValueModule._FileList.Excel_XLS, ValueModule._FileList.Excel_XLSX, ValueModule._FileList.Lotus123, ValueModule._FileList.Quattro
                            StatTransferNative.SetWksRetNullRows(iRc, 1)
                            For Num1 = 1 To NumCols
                                IX = Num1 - 1
                                StatTransferNative.SetDictVarToString(iRc, IX, 255)
                            Next Num1
                        Case Else
                    End Select

                    StatTransferNative.InitReadOnly(iRc)
                    If ImportInfo.Type = ValueModule._FileList.Excel_XLS Or ImportInfo.Type = ValueModule._FileList.Quattro Or ImportInfo.Type = ValueModule._FileList.Lotus123 Then
                        _rowCount = StatTransferNative.GetWksStartRow(iRc) - Math.Abs(CInt(_hasDuplicate))
                    ElseIf ImportInfo.Type = ValueModule._FileList.Excel_XLSX Then
                        _rowCount = (StatTransferNative.GetWksStartRow(iRc))
                    Else
                        _rowCount = 0
                    End If
                    If CDate(StringTable2.GetText(280484)).ToOADate = 36436 Then
                        CaseRename = 1
                    Else
                        CaseRename = 0
                    End If

                    CaseIndex = 0
                    ' The test comes after the body, so ReadRecord is called at least once. The
                    ' loop stops at the first nonzero return or when CaseIndex reaches
                    ' MaxPreviewRows. With a limit of 50, reading stops after the 50th record even
                    ' if more remain.
                    Do
                        ReadRc = StatTransferNative.ReadRecord(iRc)
                        If ReadRc = 0 Then
                            _rowCount += 1

                            CaseIndex += 1
                            ' The preview stores every column, whether or not it is in ImportVar,
                            ' at its global column number.
                            For Num1 = 1 To NumCols
                                IX = Num1 - 1
                                VLabel = ReadCell(iRc, IX, CaseRename)
                                If VLabel <> "" Then
                                    If IsNumeric(VLabel) Then
                                        _cellData(CaseIndex, _columnCount + Num1) = VLabel
                                    Else
                                        _cellData(CaseIndex, _columnCount + Num1) = VLabel
                                    End If
                                End If
                            Next Num1
                        End If
                    Loop While ReadRc = 0 And CaseIndex < MaxPreviewRows

                    ' _dataRows keeps the largest preview row count seen across all sheets read.
                    _dataRows = MathHelper.Max(CaseIndex, _dataRows)
                    _columnCount = _columnCount + NumCols
                    If ImportInfo.NeedsEncoding Then StatTransferNative.GetDatasetInfo(iRc, 103, ImportInfo.NumEncodingErrors, Nothing)
                End If
            End If

bserrxit:

        Catch exc As Exception
            ' Any exception is reported and the status line updated. Execution then falls through
            ' to the cleanup instead of rethrowing.
            ReportMissingLibrary(exc)
            ExportHelpers.ShowStatus(_statusPrefix & StringTable2.GetText(280733), False, True)
            HasError = True
        End Try

        ' Files are closed only if the open succeeded. A return of -1 marks the import as failed
        ' and shows a message.
        If FileOpen = 1 Then
            If StatTransferNative.CloseFiles(iRc) = -1 Then
                HasError = True
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                MsgBox(ReportSettings.Messages(485))
            End If

        End If
        ' The environment is closed after the files, and only if it was opened.
        If EnvOpen = 1 Then
            StatTransferNative.CloseEnvironment(iRc)
            EnvOpen = 0
        End If

        ' Puts back the value saved on entry, undoing the False set during the grid import.
        AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = SaveGrdFrmLoadedFlag
    End Sub
End Class
End Namespace

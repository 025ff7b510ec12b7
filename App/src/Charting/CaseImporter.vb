' CaseImporter loads tabular datasets into memory and merges two of them on their leading key
' columns into the active chart form's grid. spectrOpenFileOnly fills a dataset's Data matrix cell
' by cell. Setup_file2 reads both filled matrices and copies value labels, variable definitions
' and filters into the form. It then joins the rows and writes them to the grid, saves the sheet
' and appends summary notes to the panel. Run supplies the panel and records, so it has to be
' called before Setup_file2 writes its notes. Failures are reported through errorMessage and the
' two flag fields instead of being raised.
Namespace Charting
Friend NotInheritable Class CaseImporter

#Region "Module Variables"

    ''' <summary>
    ''' Set to True when spectrOpenFileOnly cannot read a dataset; errorMessage then holds text
    ''' naming that file.
    ''' </summary>
    Private mblnError_Renamed As Boolean
    ''' <summary>
    ''' Set to True when Setup_file2 fails anywhere in the merge, so the caller can abandon the
    ''' operation.
    ''' </summary>
    Private mblnNeedsCancel As Boolean
    Private maxObsIndex As Integer
    Private mstrOutputFile1 As String
    Private errorMessage As String
    Private mSpectr1 As MatrixModels.DataSet
    Private mSpectr2 As MatrixModels.DataSet
    Private mSpectr1_2 As MatrixModels.DataSet
    Private mstrName1() As String
    Private mstrName2() As String
    ''' <summary>
    ''' Only AdvancedFilter is used, to carry the combined filter of both files to
    ''' WriteVariableField.
    ''' </summary>
    Private mVarInfo As ImportSettings.VarInfoType
    Private maryFactors() As StatisticalTypes.FactorType
    ''' <summary>
    ''' Assigned by Run; it refers to the caller's array rather than a private copy.
    ''' </summary>
    Private dataRecords() As PlotData.VariableInfo
    ''' <summary>
    ''' Assigned by Run; Setup_file2 appends its notes to this panel's notes box, so it must be set
    ''' first.
    ''' </summary>
    Private panel As BRAVATRO.PanelFrm

#End Region

    ''' <summary>
    ''' Arrays are 1-based and index 0 is unused. Each UsedVars entry maps an in-memory column to
    ''' its source VarNo, and then every cell is read through GetRowValue. If an error occurs, the
    ''' method stops, leaves Data partly filled and sets the error fields.
    ''' </summary>
    Public Sub spectrOpenFileOnly(ByRef spectr As MatrixModels.DataSet)

        Dim row As Integer
        Dim col As Integer

        Try

            'reorder variables and select needed files
            ReDim spectr.UsedVars(spectr.VarCount)
            For col = 1 To spectr.VarCount
                spectr.UsedVars(col).VarNo = spectr.VarInfo(col).Var.VarNo
                spectr.UsedVars(col).InternalType = BRAVATRO.Enums._InternalType.TextOrNumeric
            Next col

            'setup variables and reorder
            ReDim spectr.Data(spectr.MaxRows, spectr.VarCount)
            For row = 1 To spectr.MaxRows
                ' Keeps the UI responsive on long files: with 250 rows, messages are pumped at
                ' rows 100, 200 and 250.
                If (row Mod 100 = 0) Or (row = spectr.MaxRows) Then System.Windows.Forms.Application.DoEvents()
                For col = 1 To spectr.VarCount
                    ' GetRowValue reads the row named in the entry it is given, so Row must be set
                    ' before each read.
                    spectr.UsedVars(col).Row = row
                    spectr.Data(row, col) = ExportHelpers.GetRowValue(spectr.UsedVars(col))
                Next col
            Next row

        Catch ex As Exception
            errorMessage = StringTable2.GetText(1012893) & spectr.FileName & StringTable2.GetText(172067)
            mblnError_Renamed = True
        End Try

    End Sub

    ''' <summary>
    ''' Runs in a fixed order: set up columns, merge value labels, write variable definitions and
    ''' filters, recalculate, join the rows, add unmatched file-2 rows, save, count and write notes.
    ''' The join compares every file-1 row with every file-2 row, so its cost grows with the product
    ''' of the two row counts.
    ''' </summary>
    Public Sub Setup_file2(ByRef spectr1 As MatrixModels.DataSet, ByRef spectr2 As MatrixModels.DataSet, ByRef spectr1_2 As MatrixModels.DataSet)
        ' Combine file 1 and file 2 into file 1_2

        Dim intMatched1 As Integer
        Dim intMatched2 As Integer
        Dim usedVar As ValueModule.ValueType
        Dim intNullCount As Integer
        Dim aryMatched1() As Integer
        Dim aryMatched2() As Integer
        Dim aryKeys1() As Object
        Dim aryKeys2() As Object
        Dim intRowOut1 As Integer
        Dim blnEqual As Boolean
        Dim intKeyMatches As Integer
        Dim intOutCols As Integer
        Dim intFound As Integer
        Dim strNotes As String
        Dim intBlank1 As Integer
        Dim intBlank2 As Integer
        Dim aryRow1() As Object
        Dim aryRow2() As Object
        Dim aryRowOut() As Object
        Dim strTemp As String
        Dim strLabelName As String
        Dim strOrigLabelName As String
        Dim blnValid As Boolean
        Dim intResult As Short

        Dim col As Integer
        Dim col1 As Integer
        Dim col2 As Integer
        Dim col1_2 As Integer
        Dim intKey As Integer
        Dim intLabel As Integer
        Dim intLabel2 As Integer
        Dim intOldLabelCount As Integer
        Dim row1 As Integer
        Dim row2 As Integer

        Try

            ' Per-row flags: 1 means the row matched or was written. File 2 also uses 2 for a
            ' blank key. Only rows still at 0 are candidates for the unmatched file-2 pass.
            ReDim aryMatched1(spectr1.MaxRows)
            ReDim aryMatched2(spectr2.MaxRows)

            'reorder variables and select needed files
            ReDim spectr1_2.UsedVars(spectr1_2.VarCount)
            For col = 1 To spectr1_2.VarCount
                spectr1_2.UsedVars(col).VarNo = spectr1_2.VarInfo(col).Var.VarNo
                spectr1_2.UsedVars(col).InternalType = BRAVATRO.Enums._InternalType.TextOrNumeric
            Next col

            AppContext.ChartFormFactory.ActiveForm().PrepareSheet(spectr1_2.VarCount, 256)
            ReDim aryKeys1(spectr1.KeyCount)
            ' Output layout is every file-1 column followed by file 2's non-key columns. For
            ' example, 5 file-1 columns plus 2 non-key file-2 columns give 7. File 2's keys are
            ' taken to be its first KeyCount columns.
            intOutCols = spectr1.VarCount + spectr2.NonKeyCount
            usedVar.InternalType = BRAVATRO.Enums._InternalType.TextOrNumeric
            intRowOut1 = 0

            'value labels
            If spectr1.ValueLabels.LabelCount > 0 Then
                ' A clone of file 1's label set replaces the workbook's set, so file 2's lists are
                ' appended to it below.
                AppContext.ChartFormFactory.ActiveForm().WorkbookState = CType(spectr1.ValueLabels.Clone(), ImportSettings.ValueLabelSet)
            End If
            If spectr2.ValueLabels.LabelCount > 0 Then
                For intLabel = 1 To spectr2.ValueLabels.LabelCount
                    strOrigLabelName = spectr2.ValueLabels.LabelLists(intLabel).Name
                    ' While the name clashes, a suffix is appended and the check repeats until the
                    ' name is unique. File-2 variables whose ValueLabel names the original list
                    ' are repointed to the new name. The name is compared after a 5-character
                    ' prefix and one trailing character are removed. Their combined column sits at
                    ' spectr1.VarCount + col2.
                    Do While LabelHelpers.LabelNameExists(0, spectr2.ValueLabels.LabelLists(intLabel).Name)
                        strTemp = spectr2.ValueLabels.LabelLists(intLabel).Name & StringTable2.GetText(175841)
                        For col2 = 1 To spectr2.NonKeyCount
                            If InStr(spectr2.Variables(col2).ValueLabel, strOrigLabelName, CompareMethod.Binary) <> 0 Then
                                If UCase(Left(spectr2.Variables(col2).ValueLabel, 5)) = StringTable2.GetText(322182) Then
                                    strLabelName = Right(spectr2.Variables(col2).ValueLabel, spectr2.Variables(col2).ValueLabel.Length - 5)
                                    If Right(strLabelName, 1) = StringTable2.GetText(36886) Then
                                        strLabelName = Left(strLabelName, strLabelName.Length - 1)
                                    End If
                                    If UCase(strLabelName) = UCase(strOrigLabelName) Then
                                        spectr1_2.Variables(spectr1.VarCount + col2).ValueLabel = StringTable2.GetText(175446) & strTemp & StringTable2.GetText(36886)
                                    End If
                                End If
                            End If
                        Next col2
                        spectr2.ValueLabels.LabelLists(intLabel).Name = strTemp
                    Loop
                Next intLabel
                ' Taken before LabelCount grows, so the new lists land after the existing ones.
                intOldLabelCount = AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelCount
                AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelCount += spectr2.ValueLabels.LabelCount
                ' Preserve keeps the lists already in the workbook while the array is enlarged.
                ReDim Preserve AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelLists(AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelCount)
                For intLabel2 = 1 To spectr2.ValueLabels.LabelCount
                    ' File-2 label lists are placed after the lists already in the workbook, in
                    ' the slots just added.
                    AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelLists(intOldLabelCount + intLabel2) = CType(spectr2.ValueLabels.LabelLists(intLabel2).Clone(), ImportSettings.ValueLabelListType)
                Next intLabel2
            End If

            ' The loaded flag stays False while definitions are written and becomes True after
            ' validation. PendingSync stays True until the save, or until the error handler clears
            ' it.
            AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = False
            AppContext.ChartFormFactory.ActiveForm().PendingSync = True
            ' The Column2 field is written for all columns before the second pass writes label
            ' sets, cell types and per-column filters.
            For col = 1 To spectr1_2.VarCount
                ExportHelpers.WriteVariableField(ImportSettings.VariableField.Column2, col, spectr1_2.Variables(col))
            Next col
            For col = 1 To spectr1_2.VarCount
                ExportHelpers.WriteVariableField(ImportSettings.VariableField.LabelSet, col, spectr1_2.Variables(col))
                ExportHelpers.ApplyColumnCellType(col)
                ExportHelpers.WriteVariableField(ImportSettings.VariableField.Filter2, col, spectr1_2.Variables(col))
                ConditionChecker.LoadFilterConditions(col, AppContext.ChartFormFactory.ActiveForm().Context.Filter2, False)
            Next col

            'filters
            mVarInfo.AdvancedFilter = spectr1.AdvancedFilter
            ' The combined filter is file 1's filter, a separator, then file 2's. If file 1 has
            ' none, file 2's filter is used alone.
            If mVarInfo.AdvancedFilter <> "" Then
                mVarInfo.AdvancedFilter = mVarInfo.AdvancedFilter & ValueModule.Separator & spectr2.AdvancedFilter
            Else
                mVarInfo.AdvancedFilter = spectr2.AdvancedFilter
            End If
            If mVarInfo.AdvancedFilter <> "" Then
                ExportHelpers.WriteVariableField(ImportSettings.VariableField.AdvancedFilter, 1, mVarInfo)
                ConditionChecker.LoadFilterConditions(1, AppContext.ChartFormFactory.ActiveForm().Context.Filter2, True)
                AppContext.ChartFormFactory.ActiveForm().SetExtraRowVisible(True)
            End If
            ' Variable definitions are discarded once written to the form; the rest of the method
            ' uses only VarCount.
            ReDim spectr1_2.Variables(0)
            FormulaHelpers.RecalculateGrid(True)
            AppContext.ChartFormFactory.ActiveForm().Context.IsModified = False
            AppContext.ChartFormFactory.ActiveForm().Context.IsComplete = False
            AppContext.ChartFormFactory.ActiveForm().Context.Filter2.ConditionCombineType = spectr1.CombineType
            blnValid = ConditionChecker.ValidateConditions(False, True)
            AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag = True

            'match rows of file 1 with file 2
            For row1 = 1 To spectr1.MaxRows
                ' Status appears at rows 1, 101, 201 and so on, plus the last row.
                If (row1 Mod 100 = 1) Or (row1 = spectr1.MaxRows) Then
                    ExportHelpers.ShowStatus(StringTable2.GetText(1012922) & CStr(row1), False, True)
                End If
                ' Only indices 1..VarCount are filled; the array is sized by MaxObsIndex.
                ReDim aryRow1(spectr1.MaxObsIndex)
                ReDim aryRowOut(intOutCols)
                intNullCount = 0
                intFound = 0
                usedVar.Row = row1
                For col1 = 1 To spectr1.VarCount
                    usedVar.VarNo = col1
                    aryRow1(col1) = spectr1.Data(row1, col1)
                    ' A file-1 row whose cells are all Nothing is skipped entirely, including from
                    ' the unmatched output.
                    If aryRow1(col1) Is Nothing Then
                        intNullCount += 1
                    End If
                    aryRowOut(col1) = aryRow1(col1)
                Next col1
                If intNullCount < spectr1.VarCount Then
                    ' File 1's keys are its first KeyCount columns, in the same order as file 2's
                    ' keys.
                    For col = 1 To spectr1.KeyCount
                        aryKeys1(col) = aryRow1(col)
                    Next col
                    ' Every matching file-2 row produces its own output row. One file-1 row that
                    ' matches three file-2 rows yields three rows.
                    For row2 = 1 To spectr2.MaxRows
                        ReDim aryRow2(spectr2.MaxObsIndex)
                        ReDim aryKeys2(spectr2.KeyCount)
                        usedVar.Row = row2
                        For col2 = 1 To spectr2.VarCount
                            usedVar.VarNo = col2
                            aryRow2(col2) = spectr2.Data(row2, col2)
                            If aryRow2(col2) Is Nothing Then
                                intNullCount += 1
                            End If
                        Next col2
                        ' Comparison stops at the first unequal key, so intKeyMatches reaches
                        ' KeyCount only when all keys are equal.
                        intKeyMatches = 0
                        For intKey = 1 To spectr2.KeyCount
                            aryKeys2(intKey) = aryRow2(intKey)
                            intBlank1 = 0
                            ' A file-1 key that is an empty string, or a non-string whose CStr
                            ' compares equal to vbNullString (such as Nothing), counts as blank.
                            If VarType(aryKeys1(intKey)) = VariantType.String Then
                                If Len(aryKeys1(intKey)) = 0 Then
                                    intBlank1 = 1
                                End If
                            ElseIf CStr(aryKeys1(intKey)) = vbNullString Then
                                intBlank1 = 1
                            End If
                            intBlank2 = 0
                            If VarType(aryKeys2(intKey)) = VariantType.String Then
                                If Len(aryKeys2(intKey)) = 0 Then
                                    intBlank2 = 1
                                    ' Marking the row with 2 keeps it out of the unmatched file-2
                                    ' pass, even if it never matched.
                                    aryMatched2(row2) = 2
                                End If
                            ElseIf aryKeys2(intKey) = -1.7E+308 Then
                                intBlank2 = 1
                                aryMatched2(row2) = 2
                            End If
                            If (intBlank1 = 0) And (intBlank2 = 0) Then
                                ' Equality uses file 2's key DataType. A blank on either side is
                                ' never equal, so blank keys never join.
                                blnEqual = StatisticsFunctions.AreVariantsEqual(spectr2.KeyVars(intKey).Var.DataType, aryKeys1(intKey), aryKeys2(intKey))
                            Else
                                blnEqual = False
                            End If
                            If Not blnEqual Then
                                Exit For
                            End If
                            intKeyMatches += 1
                        Next intKey
                        ' With KeyCount 0, the key loop does not run, 0 equals 0, and every pair
                        ' of rows matches.
                        If intKeyMatches = spectr2.KeyCount Then
                            intFound = 1
                            aryMatched1(row1) = 1
                            aryMatched2(row2) = 1
                            intRowOut1 += 1
                            For col = 1 To spectr2.NonKeyCount
                                ' aryRowOut keeps the file-1 values across matches; only the
                                ' file-2 columns are overwritten for each match.
                                aryRowOut(spectr1.VarCount + col) = aryRow2(spectr2.KeyCount + col)
                            Next col
                            ' Grid rows are grown before cells are written to the new output row.
                            AppContext.ChartFormFactory.ActiveForm().EnsureRowCount(intRowOut1, 1000)
                            For col1_2 = 1 To intOutCols
                                ExportHelpers.SetCellValue(aryRowOut(col1_2), intRowOut1, col1_2)
                            Next col1_2
                        End If
                    Next row2
                    ' When KeepUnmatched1 is non-zero, an unmatched row is written with its file-2
                    ' columns empty. Marking it 1 makes it count as matched in the totals below.
                    If (intFound = 0) And Not (spectr1_2.KeepUnmatched1 = 0) Then
                        intRowOut1 += 1
                        AppContext.ChartFormFactory.ActiveForm().EnsureRowCount(intRowOut1, 1000)
                        For col1_2 = 1 To intOutCols
                            ExportHelpers.SetCellValue(aryRowOut(col1_2), intRowOut1, col1_2)
                        Next col1_2
                        aryMatched1(row1) = 1
                    End If
                End If
            Next row1

            'unmatched rows of file 2
            If spectr1_2.KeepUnmatched2 <> 0 Then
                ' Allocated once for the whole pass. File 2's keys go into the first KeyCount
                ' columns. File-1 columns after the keys are never set here, so they stay empty.
                ReDim aryRowOut(intOutCols)
                For row2 = 1 To spectr2.MaxRows
                    If aryMatched2(row2) = 0 Then
                        ReDim aryRow2(spectr2.MaxObsIndex)
                        ReDim aryKeys2(spectr2.KeyCount)
                        usedVar.Row = row2
                        intNullCount = 0
                        For col2 = 1 To spectr2.VarCount
                            usedVar.VarNo = col2
                            aryRow2(col2) = spectr2.Data(row2, col2)
                            If aryRow2(col2) Is Nothing Then
                                intNullCount += 1
                            End If
                        Next col2
                        ' A file-2 row whose every column is Nothing is skipped.
                        If intNullCount < spectr2.KeyCount + spectr2.NonKeyCount Then
                            intRowOut1 += 1
                            For col = 1 To spectr2.KeyCount
                                aryRowOut(col) = aryRow2(col)
                            Next col
                            For col = 1 To spectr2.NonKeyCount
                                aryRowOut(spectr1.VarCount + col) = aryRow2(spectr2.KeyCount + col)
                            Next col
                            AppContext.ChartFormFactory.ActiveForm().EnsureRowCount(intRowOut1, 1000)
                            For col1_2 = 1 To intOutCols
                                ExportHelpers.SetCellValue(aryRowOut(col1_2), intRowOut1, col1_2)
                            Next col1_2
                            aryMatched2(row2) = 1
                        End If
                    End If
                Next row2
            End If

            ' After the grid is sized and named, the sheet is marked unsaved and saved before
            ' PendingSync is cleared.
            AppContext.ChartFormFactory.ActiveForm().ResizeRowsColsAuto(1, False)
            ReportSettings.ReportLayout.Name(0) = spectr1_2.FileName
            ReportSettings.SheetState.Saved = False
            intResult = AppContext.ChartFormFactory.ActiveForm().SaveFileAs(ImportSettings.DataSection.Standard)
            AppContext.ChartFormFactory.ActiveForm().PendingSync = False

            ' Counts rows flagged 1, which includes unmatched file-1 rows written under
            ' KeepUnmatched1 and file-2 rows written in the unmatched pass.
            For row1 = 1 To spectr1.MaxRows
                If aryMatched1(row1) = 1 Then
                    intMatched1 += 1
                End If
            Next row1
            For row2 = 1 To spectr2.MaxRows
                If aryMatched2(row2) = 1 Then
                    intMatched2 += 1
                End If
            Next row2

            'Input notes
            strNotes = StringTable2.GetText(1012955)
            strNotes &= StringTable2.GetText(1013038)
            strNotes &= StringTable2.GetText(1013067) & spectr1.FileName & StringTable2.GetText(175687)
            strNotes &= StringTable2.GetText(1013074) & CStr(spectr1.KeyCount) & StringTable2.GetText(175687)
            strNotes &= StringTable2.GetText(1013113) & CStr(spectr1.NonKeyCount) & StringTable2.GetText(175687)
            strNotes &= StringTable2.GetText(1013150) & CStr(intMatched1) & StringTable2.GetText(175687)
            strNotes &= StringTable2.GetText(1013173)
            strNotes &= StringTable2.GetText(1013067) & spectr2.FileName & StringTable2.GetText(175687)
            strNotes &= StringTable2.GetText(1013074) & CStr(spectr2.KeyCount) & StringTable2.GetText(175687)
            strNotes &= StringTable2.GetText(1013113) & CStr(spectr2.NonKeyCount) & StringTable2.GetText(175687)
            strNotes &= StringTable2.GetText(1013150) & CStr(intMatched2) & StringTable2.GetText(175687)
            strNotes &= StringTable2.GetText(1013206)
            strNotes &= StringTable2.GetText(1013067) & spectr1_2.FileName & StringTable2.GetText(175687)
            strNotes &= StringTable2.GetText(1013249) & CStr(spectr1_2.VarCount) & StringTable2.GetText(175687)
            strNotes &= StringTable2.GetText(1013284) & CStr(ExportHelpers.GetLastDataRow()) & StringTable2.GetText(175687)

            ' panel must already be set by Run, or this line fails and the error handler runs.
            RichTextHelper.AppendNote(panel.RichTextBox_Notes, strNotes)
            ExportHelpers.ShowStatus(StringTable2.GetText(1013309), False, False)

        Catch ex As Exception
            ' Clearing PendingSync here stops the form from being left waiting on a merge that did
            ' not finish.
            errorMessage = StringTable2.GetText(1013384)
            mblnNeedsCancel = True
            AppContext.ChartFormFactory.ActiveForm().PendingSync = False
        End Try

    End Sub


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold.
    ''' The steps that build this procedure's input for the parts below are not in the files, so
    ''' after taking its inputs it starts nothing, like an id with no case.
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Records is an array, so dataRecords shares it with the caller instead of holding a
        ' separate copy.
        dataRecords = Records
        panel = Frm
    End Sub
End Class
End Namespace

' Imports data files into the active chart form's grid, for either of the two file kinds in
' ImportInfo.Type, and reports failure only through HasError, which callers must check. Standard
' files go through ImportTable, first for the main file and then for each numbered companion name
' that BuildNumberedNames puts in _lines. The other kind is first copied with the native helpers.
' Its header record is then read, followed by one definition record per variable, and ReadSheet
' loads the rows. The flag d switches both kinds to a lighter pass that fills _cellData and
' _variables instead of rebuilding the grid.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports System.Math
Imports System.Double
Namespace Charting
Partial Friend NotInheritable Class ImportForm
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' When d is False the grid is suspended and rewritten, and when True no grid sizing, status
    ''' text or variable saving is done here.
    ''' </summary>
    Private Sub LoadFile(ByVal d As Boolean)

        Dim stage, i As Integer
        Dim header As MatrixModels.FileHeader
        Dim result As Integer
        Dim index As Integer
        Dim varInfos() As StatTransferNative.NDBVarInfoType
        Dim copyResult As Integer
        Dim varInfo As StatTransferNative.NDBVarInfoType

        Try

            If (ImportInfo.Type = ValueModule._FileList.Standard) Then

                If (Not d) Then
                    AppContext.ChartFormFactory.ActiveForm().FpSpread1.SuspendLayout()
                    ImportTable(ImportInfo.Name(0), 0, 0, False)
                    ' A failed main import stops here, so no companion files are read and no
                    ' labels or transforms are built.
                    If (HasError) Then Exit Sub
                    ' Variable info is saved and the grid recalculated only when the transform
                    ' table already holds rows.
                    If (AppContext.ChartFormFactory.ActiveForm().TransformTable.UsedRows > 0) Then
                        ExportHelpers.SaveVariableInfo(True)
                        FormulaHelpers.RecalculateGrid(True)
                    End If
                    ' BuildNumberedNames fills _blockCount and _lines(1) to _lines(_blockCount),
                    ' and each of these is imported in turn with its own index.
                    BuildNumberedNames(ImportInfo.Name(0), _blockCount, _lines)
                    For i = 1 To _blockCount
                        ImportTable(_lines(i), i, 1, False)
                    Next i
                    BuildValueLabels()
                    CollectTransforms()
                    AppContext.ChartFormFactory.ActiveForm().CompatibilityFlag = 1
                Else
                    ImportTable(ImportInfo.Name(0), 0, 0, True)
                    If (HasError) Then Exit Sub
                    BuildNumberedNames(_filePath, _blockCount, _lines)
                    ' _cellData holds rows 0 to 50 for columns 0 to _columnCount, using
                    ' _columnCount as it stands when this line runs.
                    ReDim _cellData(50, _columnCount)
                    For i = 1 To _blockCount
                        ImportTable(_lines(i), i, 1, True)
                    Next i
                End If

            ElseIf (ImportInfo.Type = ValueModule._FileList.Compressed) Then
                If (Not d) Then

                    ShowStatus(_statusPrefix & StringTable2.GetText(279928))

                    Sheet.OpenMode = 1
                    ' _lines(1) holds the trimmed path and _lines(0) the name split from it; the
                    ' copy call reports through result, and any nonzero value aborts the import.
                    _lines(1) = Trim(_filePath)
                    _lines(0) = StatTransferNative.SplitAtLast(_lines(1), StringTable2.GetText(175657))
                    StatTransferNative.CopyOrReplaceFile(1, _lines(0), _lines(1), result)
                    AppContext.ChartFormFactory.ActiveForm().FpSpread1.SuspendLayout()

                    If (result <> 0) Then
                        HasError = True
                        Exit Sub
                    End If
                    Sheet.FileName = _lines(0)
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                    stage = 0
                    StatTransferNative.OpenDataFile(Sheet)
                    stage = 1
                    ' The header sits in slot 0 at position 1, and variable i's definition record
                    ' sits at i * HeaderRecordSize + 1.
                    FileGet(Sheet.FileNumber, header, 1)
                    StatTransferNative.CloseDataFile(Sheet, 2)
                    stage = 0
                    Sheet.Version = header.Version
                    Sheet.VariableCount = header.VariableCount
                    Sheet.RowCount = header.RowCount
                    Sheet.CellSize = header.CellSize
                    Sheet.Format = header.Format
                    Sheet.Options = header.Options
                    Sheet.Settings = header.Settings
                    Sheet.HeaderRecordSize = header.HeaderRecordSize
                    ' Rows start after the header slot and one slot per variable, so 3 variables
                    ' with a record size of 128 give an offset of 4 * 128 = 512. With a cell size
                    ' of 8, each row is then 3 * 8 = 24 long.
                    Sheet.DataOffset = (Sheet.VariableCount + 1) * Sheet.HeaderRecordSize
                    Sheet.RowSize = Sheet.VariableCount * Sheet.CellSize
                    AppContext.ChartFormFactory.ActiveForm().EnsureColumnCount(Sheet.VariableCount, 256)
                    AppContext.ChartFormFactory.ActiveForm().EnsureRowCount(Sheet.RowCount, 1000)
                    StatTransferNative.OpenDataFile(Sheet)
                    ReDim varInfos(0 To Sheet.VariableCount)

                    ' A count of zero means every variable is imported. For 3 variables, ImportVar
                    ' becomes {0, 1, 2, 3}, with slot 0 unused.
                    If (ImportInfo.NumVarsToImport = 0) Then
                        ImportInfo.NumVarsToImport = Sheet.VariableCount
                        ReDim ImportInfo.ImportVar(ImportInfo.NumVarsToImport)
                        For i = 1 To ImportInfo.NumVarsToImport
                            ImportInfo.ImportVar(i) = i
                        Next i
                    End If


                    For i = 1 To Sheet.VariableCount
                        ' The progress text is refreshed once every MaxPreviewRows variables
                        ' instead of on every one.
                        If (i Mod MaxPreviewRows) = 0 Then
                            ShowStatus(_statusPrefix & StringTable2.GetText(279985) & i & StringTable2.GetText(268544) & Sheet.VariableCount)
                        End If
                        ' Unselected variables keep a default varInfos entry and are skipped again
                        ' in the second pass below. The selection slot found by IndexOf decides
                        ' both the column kind and where the definition is written.
                        If ImportInfo.ImportVar.Contains(i) Then
                            FileGet(Sheet.FileNumber, varInfos(i), (i * Sheet.HeaderRecordSize) + 1)
                            index = Array.IndexOf(ImportInfo.ImportVar, i)
                            varInfos(i).DataType = GetColumnKind(index)
                            WriteVarInfo(index, varInfos(i), True)
                        End If
                    Next i
                    StatTransferNative.CloseDataFile(Sheet, 2)

                    ExportHelpers.SaveVariableInfo(True)
                    ' The definitions are written again, now that SaveVariableInfo has read the names of the first
                    ' pass.
                    For i = 1 To Sheet.VariableCount
                        If ImportInfo.ImportVar.Contains(i) Then
                            index = Array.IndexOf(ImportInfo.ImportVar, i)
                            WriteVarInfo(index, varInfos(i), False)
                        End If
                    Next i
                    ReDim varInfos(0)

                    ' The read position is reset so that ReadSheet starts from the first row and
                    ' column.
                    Sheet.CurrentRow = 1
                    Sheet.CurrentColumn = 1

                    ' The grid layout is resumed and ticked once with the new definitions, then
                    ' suspended again for the row read.
                    AppContext.ChartFormFactory.ActiveForm().FpSpread1.ResumeLayout()

                    AppHelpers.Tick()
                    AppContext.ChartFormFactory.ActiveForm().FpSpread1.SuspendLayout()
                    ReadSheet(False)

                    ' The flag is set before the error check, so a failed row read still leaves it
                    ' at 2. The standard path sets 1 instead.
                    AppContext.ChartFormFactory.ActiveForm().CompatibilityFlag = 2

                    If (HasError) Then
                        MsgBox(StringTable2.GetText(280026), MsgBoxStyle.OkOnly)
                        Exit Sub
                    End If
                    BuildValueLabels()
                    CollectTransforms()
                Else

                    ' This pass repeats the copy and header read but does not check ImportInfo's
                    ' selection, so it reads every variable's definition.
                    Sheet.OpenMode = 1
                    _lines(1) = Trim(_filePath)
                    _lines(0) = StatTransferNative.SplitAtLast(_lines(1), StringTable2.GetText(175657))
                    StatTransferNative.CopyOrReplaceFile(1, _lines(0), _lines(1), copyResult)
                    If (copyResult <> 0) Then
                        HasError = True
                        Exit Sub
                    End If
                    Sheet.FileName = _lines(0)
                    stage = 0
                    StatTransferNative.OpenDataFile(Sheet)
                    stage = 1
                    FileGet(Sheet.FileNumber, header, 1)
                    StatTransferNative.CloseDataFile(Sheet, 2)
                    stage = 0
                    Sheet.Version = header.Version
                    Sheet.VariableCount = header.VariableCount
                    Sheet.RowCount = header.RowCount
                    Sheet.CellSize = header.CellSize
                    Sheet.Format = header.Format
                    Sheet.Options = header.Options
                    Sheet.Settings = header.Settings
                    Sheet.HeaderRecordSize = header.HeaderRecordSize
                    Sheet.DataOffset = (Sheet.VariableCount + 1) * Sheet.HeaderRecordSize
                    Sheet.RowSize = Sheet.VariableCount * Sheet.CellSize
                    StatTransferNative.OpenDataFile(Sheet)
                    _columnCount = Sheet.VariableCount

                    ReDim _variables(_columnCount)
                    ReDim _cellData(50, _columnCount)

                    For i = 1 To Sheet.VariableCount
                        FileGet(Sheet.FileNumber, varInfo, (i * Sheet.HeaderRecordSize) + 1)
                        _variables(i).Name = varInfo.Name
                        ' The file's data type code is stored shifted up by 10 in _variables.
                        _variables(i).DataType = varInfo.DataType + 10
                    Next i

                    StatTransferNative.CloseDataFile(Sheet, 2)
                    Sheet.CurrentRow = 1
                    Sheet.CurrentColumn = 1

                    ReadSheet(True)
                End If
            End If

        Catch ex As Exception
            ' Any exception in either branch restores the normal cursor and is reported only
            ' through HasError.
            System.Windows.Forms.Cursor.Current = Cursors.Default
            HasError = True

        End Try
    End Sub

End Class
End Namespace

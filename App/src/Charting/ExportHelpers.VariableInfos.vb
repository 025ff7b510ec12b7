' Moves a workbook's variable definitions, value labels, cell data and column styles to and from a
' DataFile. Writers and readers come in pairs that must read and write the same fields in the same
' order, because the file has no field tags. ReadVariableInfos and WriteVariableInfo share one
' per-variable record layout. WriteCellValues and WriteGridCells share a row-major cell block
' preceded by column and row counts. WriteColumnStyle and ReadColumnStyles share a per-column
' style record followed by the summary sheet's widths. In summary mode (UseSummary without
' ExportMode All), the writers export only the summary columns plus ExtraCount blank extra
' columns, so every section stays the same length.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Namespace Charting
Partial Module ExportHelpers
    Public Sub WriteValueLabels(ByVal file As DataFile)
        Dim setIndex, labelIndex As Integer
        ' The layout is the label set count, then for each set its name, its entry count and that
        ' many value and label pairs. Values are written as strings through CStr, and sets are
        ' indexed from 1.
        Dim form As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm
        file.Write(form.WorkbookState.LabelCount)
        For setIndex = 1 To form.WorkbookState.LabelCount
            file.Write(form.WorkbookState.LabelLists(setIndex).Name)
            file.Write(form.WorkbookState.LabelLists(setIndex).NumValueLabels)
            For labelIndex = 1 To form.WorkbookState.LabelLists(setIndex).NumValueLabels
                file.Write(CStr(form.WorkbookState.LabelLists(setIndex).Values(labelIndex)))
                file.Write(form.WorkbookState.LabelLists(setIndex).Labels(labelIndex))
            Next labelIndex
        Next setIndex
    End Sub

    Public Sub SyncSheetSize(ByRef newColumns As Integer, ByRef newRows As Integer, ByVal file As DataFile, ByVal skipSheet As Boolean)
        ' Both counts are read even when skipSheet is set, so the file position stays correct for
        ' the next section.
        newColumns = file.ReadInteger
        newRows = file.ReadInteger
        If Not skipSheet Then
            Dim form As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm
            'Set spreadsheet
            If (newRows > ReportSettings.RowCount) Then
                form.AddSpreadRows(CType(ReportSettings.RowCount + 1, Integer), CType(newRows - ReportSettings.RowCount, Integer))
            ElseIf (newRows < ReportSettings.RowCount) Then
                form.DeleteSpreadRows(newRows, CType(ReportSettings.RowCount - newRows, Integer))
            End If
            ' Columns are compared with SortColumnIndex, which acts as the current column count
            ' here, using the same add-after or delete-from pattern as rows.
            If (newColumns > ReportSettings.SortColumnIndex) Then
                form.AddSpreadColumns(CType(ReportSettings.SortColumnIndex + 1, Integer), CType(newColumns - ReportSettings.SortColumnIndex, Integer))
            ElseIf (newColumns < ReportSettings.SortColumnIndex) Then
                form.DeleteSpreadColumns(newColumns, CType(ReportSettings.SortColumnIndex - newColumns, Integer))
            End If
            ' Workbook state is reinitialised only after both dimensions have been adjusted.
            form.WorkBooks_Init()
            form = Nothing
        End If
    End Sub

    Public Sub ReadVariableInfos(ByRef infos() As ImportSettings.VarInfoType, ByVal count As Integer, ByVal file As DataFile, ByVal skipSheet As Boolean)
        Dim varIndex, textIndex, valueIndex, posIndex, flagIndex As Integer
        Dim nameIndex, fieldIndex As Integer
        ' The array is given count + 1 slots and slot 0 is left unused, because variables are
        ' numbered from 1.
        ReDim infos(count)
        For varIndex = 1 To count
            infos(varIndex).Name = file.ReadString
            infos(varIndex).Label = file.ReadString
            infos(varIndex).DataType = file.ReadShort
            infos(varIndex).Format = file.ReadString
            infos(varIndex).ValueLabel = ReplaceDelimiters(file.ReadString, False, False)
            infos(varIndex).ValueOrder = ReplaceDelimiters(file.ReadString, False, False)
            infos(varIndex).Transform = ReplaceDelimiters(file.ReadString, False, False)
            infos(varIndex).Note = file.ReadString
            ' The fixed tail of each record is 10 strings, 5 doubles, 5 integers and 5 booleans.
            ' It is read and discarded here, but it must still be consumed to stay aligned with
            ' what WriteVariableInfo emits.
            For textIndex = 1 To 10
                Dim unusedText As String = file.ReadString
            Next textIndex
            For valueIndex = 1 To 5
                Dim arrMinMaxValue As Double = file.ReadDouble
            Next valueIndex
            For posIndex = 1 To 5
                Dim arrRowPos As Integer = file.ReadInteger
            Next posIndex
            For flagIndex = 1 To 5
                Dim arrGroup As Boolean = file.ReadBoolean
            Next flagIndex
        Next varIndex
        ' The sheet is updated only after every record has been read. When skipSheet is set, the
        ' caller keeps the filled array.
        If Not skipSheet Then
            ' _isApplyingFilter stays True while names, fields and cell types are pushed into the
            ' sheet, and is reset at the end of this block.
            AppContext.ChartFormFactory.ActiveForm._isApplyingFilter = True
            For nameIndex = 1 To count
                SetVariableName(nameIndex, True, True, infos(nameIndex).Name, False)
            Next nameIndex
            For fieldIndex = 1 To count
                WriteVariableField(ImportSettings.VariableField.LabelSet, fieldIndex, infos(fieldIndex))
                ApplyColumnCellType(fieldIndex)
            Next fieldIndex
            ' Because infos is ByRef, this empties the caller's array once it has been applied to
            ' the sheet.
            ReDim infos(0)
            AppContext.ChartFormFactory.ActiveForm._isApplyingFilter = False
        End If
    End Sub

    Public Sub WriteVariableInfos(ByVal file As DataFile)
        Dim info As New ImportSettings.VarInfoType
        Dim column As Integer
        Dim names() As String
        Dim summaryIndex, extraIndex As Integer
        ' This condition is repeated in WriteColumnStyles and governs WriteSelectedColumns too, so
        ' all three emit columns in the same order and number.
        If Not ReportSettings.SheetState.UseSummary Or ReportSettings.SheetState.ExportMode = ImportSettings.ExportOption.All Then
            'Use active sheet
            For column = 1 To ReportSettings.SortColumnIndex
                ReadVarInfoField(ImportSettings.VariableField.All, column, info)
                WriteVariableInfo(info, file)
            Next column
        Else
            'Use summary sheet
            ReDim names(ReportSettings.SortColumnIndex)
            For summaryIndex = 1 To ReportSettings.SheetState.ColumnCount
                ReadVarInfoField(ImportSettings.VariableField.All, ReportSettings.SheetState.ColumnIndices(summaryIndex), info)
                WriteVariableInfo(info, file)
                names(summaryIndex) = ReportSettings.ColumnNames(CInt(ReportSettings.SheetState.ColumnIndices(summaryIndex)))
            Next summaryIndex
            'Append the variables from summary sheet that are not in active sheet.
            info = New ImportSettings.VarInfoType()
            info.Label = ""
            info.DataType = ValueModule.DataKind.Ascending2
            info.Format = ""
            info.ValueLabel = ""
            info.ValueOrder = ""
            info.Transform = ""
            info.Note = ""
            For extraIndex = 1 To ReportSettings.SheetState.ExtraCount
                info.Name = ""
                ' The extra variable's position, ColumnCount + extraIndex, is passed with the
                ' names gathered so far. It is stored in upper case afterwards, so later extras
                ' are built against it too.
                Call MakeUniqueName(info.Name, ReportSettings.SheetState.ColumnCount + extraIndex, False, ReportSettings.SheetState.ColumnCount + extraIndex, names, False)
                WriteVariableInfo(info, file)
                names(ReportSettings.SheetState.ColumnCount + extraIndex) = UCase(info.Name)
            Next extraIndex
            ReDim names(0)
        End If
    End Sub
    ''' <summary>
    ''' Writes one variable record in exactly the order ReadVariableInfos reads it. The reader calls
    ''' ReplaceDelimiters with False on the same three fields that are written here with True.
    ''' </summary>
    Public Sub WriteVariableInfo(ByRef info As ImportSettings.VarInfoType, ByVal file As DataFile)
        Dim textIndex, valueIndex, posIndex, flagIndex As Integer
        file.Write(info.Name)
        file.Write(info.Label)
        file.Write(CShort(info.DataType))
        file.Write(info.Format)
        file.Write(ReplaceDelimiters(info.ValueLabel, True, False))
        file.Write(ReplaceDelimiters(info.ValueOrder, True, False))
        file.Write(ReplaceDelimiters(info.Transform, True, False))
        file.Write(info.Note)
        ' The trailing block is written with fixed values (empty strings, -1.7E+308, 0 and False)
        ' so the record length matches what the reader consumes.
        For textIndex = 1 To 10
            file.Write("")
        Next textIndex
        For valueIndex = 1 To 5
            file.Write(-1.7E+308)
        Next valueIndex
        For posIndex = 1 To 5
            file.Write(0)
        Next posIndex
        For flagIndex = 1 To 5
            file.Write(False)
        Next flagIndex
    End Sub

    Public Sub WriteSelectedColumns(ByVal file As DataFile)
        Dim count, indices(), kept As Integer
        Dim mapped() As Integer
        Dim selIndex, colIndex, outIndex As Integer
        Dim form As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm
        ' The UseAllColumns flag is always written. The count and index list follow only when it
        ' is False.
        file.Write(form.TransformTable.UseAllColumns)
        If Not form.TransformTable.UseAllColumns Then
            FormulaHelpers.CollectSelectedIndices(count, indices)
            ' In summary mode, selected sheet column numbers are translated into positions within
            ' ColumnIndices, and selections that fail IsIncludedColumn are dropped. For example,
            ' with ColumnIndices {4,7,9} and selections {7,2} where 2 is not included, kept
            ' becomes 1 and mapped(1) becomes 2.
            If ReportSettings.SheetState.UseSummary And ReportSettings.SheetState.ExportMode <> ImportSettings.ExportOption.All And count > 0 Then
                'make sure only return RENLEVO variables
                ReDim mapped(count)
                For selIndex = 1 To count
                    If ConditionChecker.IsIncludedColumn(indices(selIndex)) Then
                        kept = kept + 1
                        For colIndex = 1 To ReportSettings.SheetState.ColumnCount
                            If indices(selIndex) = ReportSettings.SheetState.ColumnIndices(colIndex) Then
                                mapped(kept) = colIndex
                            End If
                        Next colIndex
                    End If
                Next selIndex
                count = kept
                ' When nothing is kept, indices is left unchanged, but count is 0, so only the
                ' zero count is written.
                If count > 0 Then indices = CType(mapped.Clone(), Integer())
            End If
            file.Write(count)
            For outIndex = 1 To count
                file.Write(indices(outIndex))
            Next outIndex
        End If
    End Sub

    ''' <summary>
    ''' Despite its name, this reads a cell block from the file into DataSheet: a column count, a
    ''' row count, then the cells row by row, as written by WriteCellValues.
    ''' </summary>
    Public Sub WriteGridCells(ByVal file As DataFile)
        Dim interval, row, column As Integer
        Dim columnCount As Integer = file.ReadInteger
        Dim rowCount As Integer = file.ReadInteger
        Dim batchCount As Integer = 0
        ' Wider rows mean more work per row, so progress is reported more often. For example, 120
        ' columns gives one report every 200 rows.
        If columnCount < 50 Then
            interval = 1000
        ElseIf columnCount < 100 Then
            interval = 500
        ElseIf columnCount < 250 Then
            interval = 200
        Else
            interval = 100
        End If
        AppContext.ChartFormFactory.ActiveForm.FpSpread1.SuspendLayout()
        For row = 1 To rowCount
            If row Mod interval = 0 Then
                batchCount = batchCount + 1
                ' Layout is resumed to repaint at the first interval and then every 20th interval.
                ' With an interval of 200, that is rows 200, 4200, 8200 and so on; other multiples
                ' only update the status text.
                If row = interval Or batchCount = 20 Then
                    AppContext.ChartFormFactory.ActiveForm.FpSpread1.ResumeLayout()
                    ShowStatus(StringTable2.GetText(1228391) & row, True, True)
                    AppContext.ChartFormFactory.ActiveForm.FpSpread1.SuspendLayout()
                    batchCount = 0
                Else
                    ShowStatus(StringTable2.GetText(1228391) & row, False, True)
                End If
            End If
            For column = 1 To columnCount
                ReadVariantToCell(file, row, column, AppContext.ChartFormFactory.ActiveForm.DataSheet)
            Next column
        Next row
        ' Layout is resumed at the end, so the sheet never stays suspended after the loop, even
        ' when rowCount is below the interval.
        AppContext.ChartFormFactory.ActiveForm.FpSpread1.ResumeLayout()
    End Sub

    Public Sub WriteCellValues(ByVal file As DataFile)
        Dim columnCount, rowCount, row, column, summaryRow, summaryColumn As Integer
        Dim sheet As FarPoint.Win.Spread.SheetView = AppContext.ChartFormFactory.ActiveForm.DataSheet
        columnCount = AppContext.ChartFormFactory.ActiveForm.DataSheet.NonEmptyColumnCount
        rowCount = AppContext.ChartFormFactory.ActiveForm.DataSheet.NonEmptyRowCount
        ' The reader takes exactly OutputColumnCount × OutputRowCount cells, so the number of
        ' cells written below must match these counts.
        file.Write(ReportSettings.SheetState.OutputColumnCount)
        file.Write(ReportSettings.SheetState.OutputRowCount)
        If Not ReportSettings.SheetState.UseSummary Then
            ' As many cells as the counts above say, which is what the reader takes.
            For row = 1 To ReportSettings.SheetState.OutputRowCount
                For column = 1 To ReportSettings.SheetState.OutputColumnCount
                    WriteVariant(file, GetCellValue(AppContext.ChartFormFactory.ActiveForm.DataSheet, row, column))
                Next column
            Next row
        Else
            ' In summary mode, every non-empty row is tested with PassesFilter. Only passing rows
            ' are written, with their columns taken through ColumnIndices in output order.
            For summaryRow = 1 To rowCount
                If ConditionChecker.PassesFilter(summaryRow) Then
                    For summaryColumn = 1 To ReportSettings.SheetState.OutputColumnCount
                        WriteVariant(file, GetCellValue(AppContext.ChartFormFactory.ActiveForm.DataSheet, summaryRow, ReportSettings.SheetState.ColumnIndices(summaryColumn)))
                    Next summaryColumn
                End If
            Next summaryRow
        End If
        sheet = Nothing
    End Sub

    Public Sub ReadColumnStyles(ByVal file As DataFile)
        Dim isBold As Boolean
        Dim colorText As String
        Dim width As Single
        Dim style As FontStyle
        Dim isItalic As Boolean
        Dim fontName As String
        ' Sheet columns are zero-based here, so 0 to SortColumnIndex - 1 matches the writer's
        ' columns 1 to SortColumnIndex after its "column - 1".
        Dim lastColumn As Integer = ReportSettings.SortColumnIndex - 1
        Dim fontSize As Single
        Dim isStrikeout, isUnderline As Boolean
        Dim column, lastStat, statColumn As Integer
        Dim sheet As FarPoint.Win.Spread.SheetView = AppContext.ChartFormFactory.ActiveForm.DataSheet
        For column = 0 To lastColumn
            width = file.ReadSingle
            ' Widths are stored without DPI scaling and are scaled to the current DPI on load. The
            ' same width is applied to both DataSheet and VarInfoSheet.
            sheet.SetColumnWidth(column, CType(DpiScaler.ScaleByDpi(CDbl(width)), Integer))
            AppContext.ChartFormFactory.ActiveForm.VarInfoSheet.SetColumnWidth(column, CType(DpiScaler.ScaleByDpi(CDbl(width)), Integer))
            ' A True flag means the column used the spread's default font, and no further style
            ' fields follow for it.
            If Not file.ReadBoolean() Then
                style = FontStyle.Regular
                isBold = file.ReadBoolean()
                isItalic = file.ReadBoolean()
                fontName = file.ReadString
                fontSize = file.ReadSingle
                isUnderline = file.ReadBoolean()
                isStrikeout = file.ReadBoolean()
                ' The colour is stored as an ARGB integer. It passes through a string here and is
                ' converted back to Integer before Color.FromArgb.
                colorText = CStr(file.ReadInteger)
                If isBold Then style = style Or FontStyle.Bold
                If isItalic Then style = style Or FontStyle.Italic
                If isUnderline Then style = style Or FontStyle.Underline
                If isStrikeout Then style = style Or FontStyle.Strikeout
                sheet.Columns(column).Font = New Font(fontName, fontSize, style)
                sheet.Columns(column).ForeColor = Color.FromArgb(CType(colorText, Integer))
            End If
        Next column
        sheet = Nothing
        Dim summarySheet As FarPoint.Win.Spread.SheetView = AppContext.ChartFormFactory.ActiveForm.VarInfoSheetVertical
        ' Files with FileVersion 1.0 carry 7 summary-sheet widths (columns 0 to 6), and others
        ' carry 9. WriteColumnStyles always writes 9.
        If AppContext.ChartFormFactory.ActiveForm.CurrentFile.Header.FileVersion = 1.0# Then
            lastStat = 6
        Else
            lastStat = 8
        End If
        For statColumn = 0 To lastStat
            width = file.ReadSingle
            summarySheet.SetColumnWidth(statColumn, CType(DpiScaler.ScaleByDpi(CDbl(width)), Integer))
        Next statColumn
        summarySheet = Nothing
    End Sub

    Public Sub WriteColumnStyles(ByVal file As DataFile)
        Dim summaryIndex, column, statColumn, extraIndex As Integer
        Dim sheet As FarPoint.Win.Spread.SheetView = AppContext.ChartFormFactory.ActiveForm.DataSheet
        If Not ReportSettings.SheetState.UseSummary Or ReportSettings.SheetState.ExportMode = ImportSettings.ExportOption.All Then
            For column = 1 To ReportSettings.SortColumnIndex
                WriteColumnStyle(sheet.Columns(column - 1), file)
            Next column
        Else
            For summaryIndex = 1 To ReportSettings.SheetState.ColumnCount
                WriteColumnStyle(sheet.Columns(ReportSettings.SheetState.ColumnIndices(summaryIndex) - 1), file)
            Next summaryIndex
            For extraIndex = 1 To ReportSettings.SheetState.ExtraCount
                ' Extra summary variables have no sheet column, so the default column style stands
                ' in for each one, keeping the style count equal to the variable count.
                WriteColumnStyle(AppContext.ChartFormFactory.ActiveForm.DataSheet.Columns.Default, file)
            Next extraIndex
        End If
        sheet = Nothing
        Dim summarySheet As FarPoint.Win.Spread.SheetView = AppContext.ChartFormFactory.ActiveForm.VarInfoSheetVertical
        For statColumn = 0 To 8
            ' Nine widths are written for summary-sheet columns 0 to 8, unscaled from the current
            ' DPI.
            file.Write(CSng(DpiScaler.UnscaleByDpi(CDbl(summarySheet.Columns(statColumn).Width))))
        Next statColumn
        summarySheet = Nothing
    End Sub

    Public Sub WriteColumnStyle(ByVal column As FarPoint.Win.Spread.Column, ByVal file As DataFile)
        ' The width is unscaled so ReadColumnStyles can rescale it for the DPI in use when the
        ' file is loaded.
        file.Write(CSng(DpiScaler.UnscaleByDpi(CDbl(column.Width))))
        If column.Font IsNot Nothing Then
            ' IsNot compares object references. Only a font that is the very object of
            ' FpSpread1.Font counts as default, and any other font, even an equal one, is written
            ' in full.
            If column.Font IsNot AppContext.ChartFormFactory.ActiveForm.FpSpread1.Font Then
                file.Write(False)
                file.Write(column.Font.Bold)
                file.Write(column.Font.Italic)
                file.Write(column.Font.Name)
                file.Write(column.Font.Size)
                file.Write(column.Font.Underline)
                file.Write(column.Font.Strikeout)
                file.Write(column.ForeColor.ToArgb)
            Else
                file.Write(True)
            End If
        Else
            file.Write(True)
        End If
    End Sub
End Module
End Namespace

' Runs the import dialog's preview interaction and the final import into the active chart form's
' spreadsheet. The event handlers keep ImportInfo in step with the user's choices: selected
' columns are reconfigured, a delimiter change re-reads the preview, and a table selection
' rebuilds the list of tables to import. RunImport is the entry point. It calls LoadImportSource
' unless a previous load succeeded (_isLoading) and then calls ImportData. HasError is passed
' between them, so a failed load stops the write. LoadImportSource fills _variables and
' _columnCount and trims ImportInfo.ImportVar, and ImportData writes those variables and their
' rows into the active form.
Imports FarPoint.Win.Spread
Namespace Charting
Partial Friend NotInheritable Class ImportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One handler serves both buttons. r is True only when the sender is RowHeaderButton, and it
    ''' is passed to ConfigureColumn for every column in every selected range. Selection ranges are
    ''' 0-based, so a range starting at column 2 with ColumnCount 3 covers columns 2 to 4, and
    ''' ConfigureColumn receives 3 to 5. Each column's type comes from the string held in that
    ''' preview column's Tag.
    ''' </summary>
    Private Sub AddSelectedColumns(ByVal d As Object, ByVal e As System.EventArgs) Handles RowHeaderButton.Click, Button_DoNotImportSelection.Click
        Dim r As Boolean, stC As Integer, enC As Integer
        r = (CType(d, Button).Name = RowHeaderButton.Name)
        With PreviewSheet

            For i As Integer = 1 To .Models.Selection.Count
                stC = .Models.Selection(i - 1).Column
                enC = stC + .Models.Selection(i - 1).ColumnCount - 1
                For j As Integer = stC To enC
                    ConfigureColumn(j + 1, r, ExportHelpers.FileColumnStringTypes(CStr(.Columns(j).Tag)), True)
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the radio button being cleared and for the one being set. The
    ''' Checked test keeps only the newly set one, so the file reloads once per change. Changes are
    ''' ignored while the grid is not editable.
    ''' </summary>
    Private Sub OnDelimiterChanged(ByVal d As Object, ByVal e As System.EventArgs) Handles Delim0.CheckedChanged, Delim1.CheckedChanged, Delim2.CheckedChanged, Delim3.CheckedChanged, Delim4.CheckedChanged, Delim5.CheckedChanged

        If _isGridEditable Then
            If CType(d, RadioButton).Checked Then
                Dim tmpChar As String
                tmpChar = CType(d, RadioButton).Name
                Select Case tmpChar
                    Case Delim0.Name
                        ImportInfo.Delimiter = StringTable2.GetText(37146)
                    Case Delim1.Name
                        ImportInfo.Delimiter = StringTable2.GetText(76844)
                    Case Delim2.Name
                        ' The Other option takes the text of DelimOtherText as it is at this
                        ' moment.
                        ImportInfo.Delimiter = DelimOtherText.Text
                    Case Delim3.Name
                        ImportInfo.Delimiter = StringTable2.GetText(171779)
                    Case Delim4.Name
                        ImportInfo.Delimiter = StringTable2.GetText(50052)
                    Case Delim5.Name
                        ImportInfo.Delimiter = StringTable2.GetText(279460)
                End Select
                ' The source is re-read with the new delimiter first, and only then is the layout
                ' applied to the result.
                LoadFile()
                ApplyLayout(False)
            End If
        End If
    End Sub


    ''' <summary>
    ''' TablesImportedName is rebuilt from the listbox selection on every change. _hasPendingChanges
    ''' and btnViewData change only while the grid is editable.
    ''' </summary>
    Private Sub OnTableSelectionChanged(ByVal d As Object, ByVal e As System.EventArgs) Handles lstSheets.SelectedIndexChanged
        If _isGridEditable Then
            _hasPendingChanges = True
            btnViewData.Enabled = True
        End If

        ImportInfo.NumTablesImported = lstSheets.SelectedIndices.Count
        ' With nothing selected the count is 0, and the ReDim to -1 leaves an empty array.
        ReDim ImportInfo.TablesImportedName(ImportInfo.NumTablesImported - 1)
        Dim i2, i As Integer
        For i = 1 To ImportInfo.NumTablesImported
            i2 = lstSheets.SelectedIndices(i - 1)
            ' Two lookups map a listbox index to a name. _importColumnIndexes is read 1-based, and
            ' its value is a 1-based index into _tableNames. For example, listbox index 0 reads
            ' _importColumnIndexes(1), and if that holds 4 the name is _tableNames(3).
            ImportInfo.TablesImportedName(i - 1) = _tableNames(_importColumnIndexes(i2 + 1) - 1)
        Next i
        BuildTableList()
    End Sub


    ''' <summary>
    ''' Key handling is changed only while the preview grid has focus. In pane 3, Left and Right
    ''' move the active column by one, add it to the selection, scroll it into view and refresh the
    ''' column info and type. At the first or last column these keys fall through to the base
    ''' handler. Tab and Shift+Tab move focus to fixed controls, and those controls differ between
    ''' pane 3 and the other panes.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Return True to acknowledge the keystroke
        ' process cursor keys
        If PreviewSpread.Focused Then
            If _activePane = 3 Then
                If keyData = Keys.Left Then
                    If PreviewSheet.ActiveColumnIndex > 0 Then
                        PreviewSheet.ActiveColumnIndex -= 1
                        PreviewSheet.Models.Selection.AddSelection(-1, PreviewSheet.ActiveColumnIndex, -1, 1)
                        PreviewSpread.ShowColumn(0, PreviewSheet.ActiveColumnIndex, HorizontalPosition.Nearest)
                        ShowColumnInfo(PreviewSheet.ActiveColumnIndex)
                        SelectColumnType(PreviewSheet.ActiveColumnIndex)
                        Return True
                    End If
                ElseIf keyData = Keys.Right Then
                    ' Column indices are 0-based, so the last column is ColumnCount - 1.
                    If PreviewSheet.ActiveColumnIndex < PreviewSheet.ColumnCount - 1 Then
                        PreviewSheet.ActiveColumnIndex += 1
                        PreviewSheet.Models.Selection.AddSelection(-1, PreviewSheet.ActiveColumnIndex, -1, 1)
                        PreviewSpread.ShowColumn(0, PreviewSheet.ActiveColumnIndex, HorizontalPosition.Nearest)
                        ShowColumnInfo(PreviewSheet.ActiveColumnIndex)
                        SelectColumnType(PreviewSheet.ActiveColumnIndex)
                        Return True
                    End If
                Else
                    If keyData = (Keys.Shift Or Keys.Tab) Then
                        DataFileTextBox.Focus()
                        Return True
                    End If
                    If keyData = Keys.Tab Then
                        RowHeaderButton.Focus()
                        Return True
                    End If
                    Return MyBase.ProcessCmdKey(msg, keyData)
                End If
            Else
                If keyData = (Keys.Shift Or Keys.Tab) Then
                    btnBack.Focus()
                    Return True
                End If
                If keyData = Keys.Tab Then
                    btnNext.Focus()
                    Return True
                End If
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function

    ''' <summary>
    ''' The d argument chooses the status wording: True uses ImportInfo.Name(3) and one suffix,
    ''' False uses Name(6) and another. The Catch absorbs all exceptions, so layout is resumed and
    ''' IsLoadingFile is cleared on every path. HasError then holds the outcome for callers.
    ''' </summary>
    Friend Sub RunImport(Optional ByVal d As Boolean = False)
        AppContext.ChartFormFactory.ActiveForm().IsLoadingFile = True
        _isUpdating = d

        If _isUpdating Then
            _statusPrefix = StringTable2.GetText(279465) & FormatHelpers.FormatName(ImportInfo.Name(3), False) & StringTable2.GetText(1741)
        Else
            _statusPrefix = StringTable2.GetText(279465) & FormatHelpers.FormatName(ImportInfo.Name(6), False) & StringTable2.GetText(279486)
        End If
        HasError = False

        AppContext.ChartFormFactory.ActiveForm().FpSpread1.SuspendLayout()
        Try
            ShowStatus(_statusPrefix & StringTable2.GetText(279491))
            ' A successful LoadImportSource sets _isLoading, so a source that is already loaded is
            ' not read again. A failed load clears it, so the next run reloads.
            If Not _isLoading Then LoadImportSource()

            ' ImportData checks HasError itself, so after a failed load it writes nothing, but the
            ' failure status below is still shown.
            ImportData()

            If Not HasError Then
                ExportHelpers.ShowStatus(_statusPrefix & StringTable2.GetText(279516), False, True)
            Else
                ExportHelpers.ShowStatus(_statusPrefix & StringTable2.GetText(267634), False, True)
            End If
        Catch ex As Exception
            ExportHelpers.ShowStatus(_statusPrefix & StringTable2.GetText(267634), False, True)
            HasError = True
        End Try

        AppContext.ChartFormFactory.ActiveForm().FpSpread1.ResumeLayout()
        AppContext.ChartFormFactory.ActiveForm().FpSpread2.ResumeLayout()
        Cursor.Current = Cursors.Default
        AppContext.ChartFormFactory.ActiveForm().IsLoadingFile = False
    End Sub

    ''' <summary>
    ''' The source is read according to ImportInfo.Type, then ImportInfo.ImportVar is reconciled
    ''' with the columns found. Standard and Compressed skip both steps, because ImportData handles
    ''' them through LoadFile.
    ''' </summary>
    Private Sub LoadImportSource()
        Dim i As Integer, n As Integer, k As Integer, j As Integer, m As Integer

        Try
            HasError = False
            ' The reconcile step below compares against the _columnCount the loaders leave, so it
            ' is reset before loading.
            _columnCount = 0
            ShowStatus(_statusPrefix & StringTable2.GetText(279559))

            Select Case ImportInfo.Type
                Case ValueModule._FileList.ASCII_Fixed
                    LoadFixedWidthFile()
                Case ValueModule._FileList.ASCII_Delimited, ValueModule._FileList.ASCII_CSV
                    LoadFileData()
                Case ValueModule._FileList.Standard, ValueModule._FileList.Compressed
                Case Else
                    If ImportInfo.HasTables Or ImportInfo.HasSheets Then
                        LoadFileContents()
                        If HasError Then Exit Sub
                        ' With a single lookup entry, only the table at _importColumnIndexes(1) is
                        ' loaded. Otherwise each table in TablesImported is loaded in order, with
                        ' a status line naming it.
                        If _lookupCount = 1 Then
                            ImportInfo.NumTablesImported = 1

                            ReDim ImportInfo.TablesImported(0)
                            ImportInfo.TablesImported(0) = _importColumnIndexes(1)
                            LoadSheet(ImportInfo.TablesImported(0))
                        Else

                            BuildTableList() 'update the placeholder listbox
                            For i = 1 To ImportInfo.NumTablesImported
                                ShowStatus(_statusPrefix & StringTable2.GetText(279592) & ImportInfo.TablesImportedName(i - 1))
                                LoadSheet(ImportInfo.TablesImported(i - 1))
                            Next i

                        End If
                    Else
                        ' Sources without tables or sheets are read as table 1.
                        LoadSheet(1)
                    End If
            End Select

            Select Case ImportInfo.Type
                Case ValueModule._FileList.Standard, ValueModule._FileList.Compressed
                Case Else
                    ' ImportVar is used from index 1 upward. When no variables were chosen, every
                    ' column is imported: for example, _columnCount 3 gives entries 1, 2, 3.
                    If ImportInfo.NumVarsToImport = 0 Then
                        ImportInfo.NumVarsToImport = _columnCount
                        ReDim ImportInfo.ImportVar(_columnCount)
                        For i = 1 To ImportInfo.NumVarsToImport
                            ImportInfo.ImportVar(i) = i
                        Next
                    Else
                        ' Entries beyond the columns found are dropped in place and the rest shift
                        ' down in order. For example, with _columnCount 4 and entries 2, 6, 3, the
                        ' result is NumVarsToImport 2 with entries 2, 3. k never passes i, so no
                        ' entry is overwritten before it is read.
                        n = ImportInfo.NumVarsToImport
                        k = 0
                        For i = 1 To n
                            If ImportInfo.ImportVar(i) > _columnCount Then
                                ImportInfo.NumVarsToImport -= 1
                                ImportInfo.ImportVar(i) = 0
                            Else
                                k += 1
                                ImportInfo.ImportVar(k) = ImportInfo.ImportVar(i)
                            End If
                        Next
                        ReDim Preserve ImportInfo.ImportVar(ImportInfo.NumVarsToImport)
                    End If
                    ' _variables is compacted to the kept columns in column order, not in
                    ' ImportVar order. For example, entries 3, 2 put _variables(2) in slot 1 and
                    ' _variables(3) in slot 2. j starts at 0.
                    If _columnCount <> ImportInfo.NumVarsToImport Then
                        For m = 1 To _columnCount
                            If ImportInfo.ImportVar.Contains(m) Then
                                j += 1
                                _variables(j) = _variables(m)
                            End If
                        Next m
                        ReDim Preserve _variables(ImportInfo.NumVarsToImport)
                    End If

            End Select
            _isLoading = True
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            ' HasError is set so ImportData writes nothing. _isLoading is cleared so the next
            ' RunImport reloads the source.
            MsgBox(ReportSettings.Messages(484) & StringTable2.GetText(175664) & Format(Err.Number, "") & StringTable2.GetText(50052) & ErrorToString(Err.Number))
            HasError = True
            _isLoading = False
        End Try
    End Sub

    ''' <summary>
    ''' The active form's workbook is reset first. Standard and Compressed sources are then written
    ''' entirely through LoadFile(False). Other types get each variable's name, label, kind and
    ''' NValue written to columns 1 to _columnCount, and then the row reader matching the type runs.
    ''' A successful write is followed by CheckDataEntry with True and then False, a column autofit,
    ''' and CompatibilityFlag set to 1.
    ''' </summary>
    Private Sub ImportData()
        Dim i As Integer, k As Integer

        Try
            If Not HasError Then
                AppContext.ChartFormFactory.ActiveForm().ResetWorkbook()
                ExportHelpers.ShowStatus(_statusPrefix & StringTable2.GetText(279609), False, True)
                ShowStatus(_statusPrefix & StringTable2.GetText(279609))
                AppContext.ChartFormFactory.ActiveForm().FpSpread1.SuspendLayout()

                ' NumVarsToImport was already reconciled with the columns found, so _variables(1
                ' to _columnCount) are exactly the kept variables.
                _columnCount = ImportInfo.NumVarsToImport
                If ImportInfo.Type = ValueModule._FileList.Standard Or ImportInfo.Type = ValueModule._FileList.Compressed Then

                    LoadFile(False)

                Else

                    ' Having no columns to import is reported as an error. Exit Try skips straight
                    ' to the ResumeLayout at the end.
                    If _columnCount <= 0 Then
                        Cursor.Current = Cursors.Default
                        MsgBox(StringTable2.GetText(279638))
                        HasError = True
                        Exit Try
                    End If

                    AppContext.ChartFormFactory.ActiveForm().EnsureColumnCount(_columnCount, 256)
                    ShowStatus(_statusPrefix & StringTable2.GetText(279792))

                    For i = 1 To _columnCount
                        ExportHelpers.ApplyCellChange(Trim(_variables(i).Name), ImportSettings.VariableField.Column2, i)
                        ExportHelpers.ApplyCellChange(Trim(_variables(i).Label), ImportSettings.VariableField.ColumnHeader2, i)
                        ExportHelpers.ApplyCellChange(GetColumnKind(i), ImportSettings.VariableField.ColumnSpan, i)
                        ExportHelpers.ApplyCellChange(Trim(_variables(i).NValue), ImportSettings.VariableField.Row2, i)
                    Next i
                    AppContext.ChartFormFactory.ActiveForm().FpSpread1.SuspendLayout()

                    Select Case ImportInfo.Type
                        Case ValueModule._FileList.ASCII_Fixed
                            ImportData(False)
                        Case ValueModule._FileList.ASCII_CSV, ValueModule._FileList.ASCII_Delimited
                            ReadInputRows(False)
                        Case Else
                            _columnCount = 0

                            If ImportInfo.HasTables Or ImportInfo.HasSheets Then
                                ' Tables are read in the order stored in TablesImported.
                                For k = 1 To ImportInfo.NumTablesImported
                                    ImportData(ImportInfo.TablesImported(k - 1), False)
                                Next k
                            Else
                                ImportData(1, False)
                            End If
                    End Select
                End If

                ' An error from any reader stops here, so the data-entry checks, autofit and
                ' CompatibilityFlag are not applied to a partial import.
                If HasError Then Exit Try

                Dim b As Boolean
                b = True
                ExportHelpers.CheckDataEntry(b)
                b = False
                ExportHelpers.CheckDataEntry(b)

                ShowStatus(_statusPrefix & StringTable2.GetText(279835))
                AutoFitColumns()
                AppContext.ChartFormFactory.ActiveForm().CompatibilityFlag = 1
            End If

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox(ReportSettings.Messages(484) & StringTable2.GetText(175664) & Format(Err.Number, "") & ErrorToString(Err.Number))
            HasError = True
        End Try

        ' This runs on every path out of the Try, including Exit Try and caught exceptions.
        AppContext.ChartFormFactory.ActiveForm().FpSpread1.ResumeLayout()
    End Sub

End Class
End Namespace

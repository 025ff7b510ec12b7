' Runs a multi-pane import wizard whose Cancel, Next, Back, Finish, Select All, Refresh and View
' Data buttons all feed one click handler. That handler moves the shared _activePane counter,
' hides every option panel, then shows only the panels for the new pane. Settings changes are
' tracked in _hasPendingChanges so the preview is reloaded through LoadFile and ApplyLayout before
' it is shown again. Pane 4 reads the selected columns and their data types from the preview
' grid's column tags into ImportInfo, runs the import and reports the outcome. Combo and checkbox
' edits in the grid's top two rows go back into each column's tag through ConfigureColumn, which
' the pane 4 step later reads.
Namespace Charting
Partial Friend NotInheritable Class ImportForm
    Inherits Form

#Region "Common Dialog Button Clicks"

    ''' <summary>
    ''' Dispatches on the sender's Name. Cancel, Select All, Refresh and View Data each return early
    ''' without changing the pane, while Next, Back and Finish fall through to the pane setup below.
    ''' The new pane value is not range-checked here; only the Back/Next enabling below limits how
    ''' far navigation can go.
    ''' </summary>
    Private Sub NavigationButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click, btnNext.Click, btnBack.Click, btnFinish.Click, btnSelectAll.Click, btnRefresh.Click, btnViewData.Click
        Dim g, j As Integer
        Dim holdstring As String
        Dim FieldNames() As String
        Dim FieldWidths() As Integer
        Dim o, r As Integer
        Dim x As Integer
        Dim s As String
        Dim hs As String
        Dim buttonname As String

        ' DirectCast throws InvalidCastException if the sender is not a Button, so only buttons
        ' may be wired to this handler.
        buttonname = DirectCast(sender, Button).Name
        Select Case buttonname
            Case btnCancel.Name
                DialogResult = Windows.Forms.DialogResult.Cancel
                Close()
                Exit Sub
            Case btnNext.Name
                _activePane += 1
            Case btnBack.Name
                _activePane -= 1
            Case btnFinish.Name
                DialogResult = Windows.Forms.DialogResult.OK
                ' Finish jumps straight to pane 4 from whatever pane is showing, so the import
                ' runs with the settings chosen so far, and DialogResult is already OK before it
                ' starts.
                _activePane = 4
            Case btnSelectAll.Name
                With lstSheets
                    For g = 0 To .Items.Count - 1
                        .SetSelected(g, True)
                    Next
                    ' Scrolls the list back to its top after every item has been selected.
                    .TopIndex = 0
                End With
                Exit Sub
            Case btnRefresh.Name
                ' Refresh and View Data do the same work: rebuild the preview, lay it out, disable
                ' the clicked button and clear the pending flag until a setting changes again.
                LoadFile()
                ApplyLayout(False)
                btnRefresh.Enabled = False
                _hasPendingChanges = False
                Exit Sub
            Case btnViewData.Name
                LoadFile()
                ApplyLayout(False)
                btnViewData.Enabled = False
                _hasPendingChanges = False
                Exit Sub
        End Select
        ' Back is enabled only while the pane number exceeds _firstDataRow, and Next only while it
        ' is below _columnCount2; these fields act as the navigation bounds here.
        If _activePane > _firstDataRow Then
            btnBack.Enabled = True
        Else
            btnBack.Enabled = False
        End If
        If _activePane < _columnCount2 Then
            btnNext.Enabled = True
        Else
            btnNext.Enabled = False
        End If
        ' Hiding all ten panels first means each pane case only has to switch on what it needs;
        ' pnlLabelOptions and pnlTextOptions are handled separately inside panes 2 and 3.
        pnlDataTypes.Visible = False
        pnlColumnNames.Visible = False
        pnlFieldWidths.Visible = False
        pnlDelimiter.Visible = False
        pnlFirstLine.Visible = False
        pnlMissingCodes.Visible = False
        pnlPreview.Visible = False
        pnlSheets.Visible = False
        pnlSelectColumns.Visible = False
        pnlEncoding.Visible = False

        Select Case _activePane
            Case 1 'specify data type/column name
                With ImportInfo
                    Select Case .Type
                        Case ValueModule._FileList.ASCII_Fixed, ValueModule._FileList.ASCII_Delimited
                            pnlInstructions.LabelText = "Please specify the data type for each column."
                            pnlDataTypes.Visible = True
                        Case ValueModule._FileList.ASCII_CSV
                            pnlInstructions.LabelText = "Please specify the column name (variable name) of the first column."
                            ' For CSV files Back is disabled on this pane even if the bounds check
                            ' above enabled it.
                            btnBack.Enabled = False
                            pnlColumnNames.LabelText = "The rest of the columns use the same column name with C1, C2, ..., CN appended to it."
                    End Select
                End With
                ' The column-name and preview panels show for every file type; for types not
                ' matched above, the instruction text is left as it was.
                pnlColumnNames.Visible = True
                pnlPreview.Visible = True
                pnlPreview.Dock = DockStyle.Fill
                AcceptButton = btnNext

            Case 2 'encoding and checklists
                pnlFirstLine.LabelText = "Is the first line in this " & FormatHelpers.FormatName(ImportInfo.Name(6), False) & " a list of column names (variable names)?"
                pnlLabelOptions.Visible = False
                pnlTextOptions.Visible = False
                Select Case ImportInfo.Type
                    Case ValueModule._FileList.ASCII_CSV, ValueModule._FileList.ASCII_Fixed, ValueModule._FileList.ASCII_Delimited
                        pnlInstructions.LabelText = "Specify the delimiter and field lengths."

                        If ImportInfo.Type = ValueModule._FileList.ASCII_Delimited Then
                            pnlDelimiter.Visible = True
                            pnlPreview.Visible = True
                            ' Sizes the preview for the screen DPI and docks it at the top,
                            ' leaving room for the delimiter or field-width panel.
                            pnlPreview.Height = DpiScaler.ScaleHeight(200)
                            pnlPreview.Dock = DockStyle.Top
                            pnlFirstLine.LabelText = "Specify the delimiter character below."
                        ElseIf ImportInfo.Type = ValueModule._FileList.ASCII_Fixed Then
                            btnRefresh.Enabled = False
                            pnlFieldWidths.Visible = True
                            pnlPreview.Visible = True
                            pnlPreview.Height = DpiScaler.ScaleHeight(200)
                            pnlPreview.Dock = DockStyle.Top
                            pnlFirstLine.LabelText = "Select the column widths (field lengths) below."
                        Else
                            pnlInstructions.LabelText = "Data will be read beginning with the first column."
                        End If
                        ' The pending flag is not cleared here, so pane 3 reloads again and clears
                        ' it there.
                        If _hasPendingChanges Then LoadFile()

                    Case Else 'Is there more than 1 sheet (table) to use
                        ' The sheet list appears only when more than one lookup entry exists, but
                        ' View Data is disabled for any file with tables or sheets.
                        If ImportInfo.HasTables Or ImportInfo.HasSheets Then
                            If _lookupCount > 1 Then
                                pnlSheets.Visible = True
                            End If
                            btnViewData.Enabled = False 'can't view data on multiple sheets
                        End If
                        pnlInstructions.LabelText = "Click Next to read.  If multiple sheets are to be imported, then Back will return to this point."
                End Select
                ' The encoding panel follows ImportInfo.NeedsEncoding on this pane and is hidden
                ' again on every other pane.
                pnlEncoding.Visible = ImportInfo.NeedsEncoding
                pnlFirstLine.Visible = True
                AcceptButton = btnNext
                ApplyLayout(False)
            Case 3 'delimiters and labels
                Select Case ImportInfo.Type
                    Case ValueModule._FileList.ASCII_CSV, ValueModule._FileList.ASCII_Fixed, ValueModule._FileList.ASCII_Delimited
                        pnlInstructions.LabelText = "Specify missing value codes for each column.  Leave blank if no missing code is allowed."
                    Case Else
                        pnlInstructions.LabelText = "Specify missing value codes for each column. Leave a column blank if that column is numeric and has no missing code."
                End Select

                ' Any settings changed on earlier panes are applied to the preview before the
                ' final layout with ApplyLayout(True).
                If _hasPendingChanges Then
                    LoadFile()
                    ApplyLayout(False)
                    _hasPendingChanges = False
                End If
                pnlFirstLine.LabelText = "Is the first line in this " & FormatHelpers.FormatName(ImportInfo.Name(6), False) & " a list of column names (variable names)?"
                pnlLabelOptions.Visible = True
                pnlTextOptions.Visible = True
                pnlFirstLine.Visible = True
                pnlMissingCodes.Visible = True
                ' Enter now triggers Finish, which starts the import.
                AcceptButton = btnFinish
                ApplyLayout(True)
            Case 4
                pnlInstructions.LabelText = "Select the columns from the spreadsheet which will be imported."
                pnlSelectColumns.Dock = DockStyle.Fill
                pnlSelectColumns.Visible = True
                pnlFormBack.Padding = New Padding(5)
                pnlOptions.Visible = False
                Height = DpiScaler.ScaleHeight(250)
                'Set list of Columns (variables) to import
                'Selection is stored in the column tag
                With ImportInfo
                    ' ImportVar is 1-based, and slot 0 is unused. For example, with _columnCount 5
                    ' and columns 2 and 4 ticked, NumVarsToImport ends at 2 and ImportVar holds
                    ' {unused, 2, 4} after the trim below.
                    ReDim .ImportVar(_columnCount)
                    .NumVarsToImport = 0
                    For j = 1 To _columnCount
                        ' Columns past the preview grid's column count are never counted as
                        ' selected.
                        If j <= PreviewSheet.ColumnCount Then
                            If ExportHelpers.IsColumnSelected(CStr(PreviewSheet.Columns(j - 1).Tag)) Then
                                .NumVarsToImport += 1
                                .ImportVar(.NumVarsToImport) = j
                            End If
                        End If
                    Next j
                    ReDim Preserve .ImportVar(.NumVarsToImport)

                    ' When every column is selected, ImportListString stays empty. Otherwise
                    ' FieldNames holds "1" to "N" and FieldWidths holds the zero-based indices of
                    ' the chosen columns; with ImportVar {2, 4}, FieldWidths(0) is 1 and
                    ' FieldWidths(1) is 3, and its extra last slot stays 0.
                    If .NumVarsToImport <> _columnCount Then
                        ReDim FieldNames(_columnCount)
                        For o = 1 To _columnCount
                            FieldNames(o) = CStr(o)
                        Next o
                        ReDim FieldWidths(.NumVarsToImport)
                        For r = 1 To .NumVarsToImport
                            FieldWidths(r - 1) = .ImportVar(r) - 1
                        Next r
                        .ImportListString = FormatHelpers.BuildRangeString(.NumVarsToImport, FieldNames, FieldWidths, False, False)
                    Else
                        .ImportListString = ""
                    End If

                    ' From here on _columnCount holds the selected count rather than the file's
                    ' column count.
                    _columnCount = .NumVarsToImport
                    ReDim .SDTNewVarNo(_columnCount)
                    ReDim .SDTOrigVarNo(_columnCount)
                    ReDim .SDTDataType(_columnCount)
                    .NumSpecialDataTypes = 0
                    ' Records every selected column whose type is not Ascending2. If column 4 is
                    ' such a column and is the second one selected, NumSpecialDataTypes becomes 1,
                    ' SDTNewVarNo(1) is 2, SDTOrigVarNo(1) is 4 and SDTDataType(1) is its type.
                    ' When nothing is selected, the loop does not run.
                    For x = 1 To _columnCount
                        If .ImportVar(x) > PreviewSheet.ColumnCount Then
                            Exit For
                        End If
                        If ExportHelpers.FileColumnStringTypes(CStr(PreviewSheet.Columns(.ImportVar(x) - 1).Tag)) <> ValueModule.DataKind.Ascending2 Then
                            .NumSpecialDataTypes += 1
                            .SDTNewVarNo(.NumSpecialDataTypes) = x
                            .SDTOrigVarNo(.NumSpecialDataTypes) = .ImportVar(x)
                            .SDTDataType(.NumSpecialDataTypes) = ExportHelpers.FileColumnStringTypes(CStr(PreviewSheet.Columns(.ImportVar(x) - 1).Tag))
                        End If
                    Next x
                    ' Trims the three parallel arrays to the count actually used, keeping slot 0
                    ' unused as with ImportVar.
                    ReDim Preserve .SDTNewVarNo(.NumSpecialDataTypes)
                    ReDim Preserve .SDTOrigVarNo(.NumSpecialDataTypes)
                    ReDim Preserve .SDTDataType(.NumSpecialDataTypes)
                End With

                AppHelpers.Tick()
                Call RunImport(False)
                ' The form is hidden right after the import, so the result message below appears
                ' without the wizard behind it.
                Hide()
                AppHelpers.Tick()

                ' The message is chosen by outcome. On success with encoding, encoding errors
                ' produce an error box and a clean read produces an information box with a note.
                ' On success without encoding, a note about _delimiterText is added when it is not
                ' empty. On failure, the box reports only the saved configuration.
                If Not HasError Then
                    holdstring = "The input configuration was saved in " & Chr(34) & FormatHelpers.FormatName(ImportInfo.Name(3), False) & Chr(34) & " and the spreadsheet has been linked to it. "
                    s = "A spreadsheet has been created and data loaded.  This data replaces any other data in the spreadsheet."
                    If ImportInfo.NeedsEncoding Then
                        If ImportInfo.NumEncodingErrors > 0 Then
                            hs = "There were problems reading your data using the configuration saved in " & Chr(34) & FormatHelpers.FormatName(ImportInfo.Name(3), False) & Chr(34) & "." & vbCrLf
                            hs = hs & "See the imported spreadsheet for more information. "
                            hs = hs & "File and Configuration names are stored in Lines 1 and 1 (due to an error) "
                            hs = hs & "and the original data begins on row 1."
                            MessageBox.Show(Charting.AppContext.ActiveForm.ActiveForm(), hs, "Incorrect Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            hs = holdstring
                            hs = hs & vbCrLf & s
                            hs = hs & vbCrLf & "Note: "
                            hs = hs & "File and Configuration names are stored in Lines 1 and 1 (due to error) "
                            hs = hs & "and the original data begins on row 1."
                            MessageBox.Show(Charting.AppContext.ActiveForm.ActiveForm(), hs, "Spreadsheet has been created.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        hs = holdstring
                        If _delimiterText <> "" Then
                            hs = hs & "The " & Chr(34) & _delimiterText & Chr(34) & " variables have missing values coded with 'C'. "
                        End If
                        hs = hs & vbCrLf & s
                        MessageBox.Show(Charting.AppContext.ActiveForm.ActiveForm(), hs, "Spreadsheet has been created.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    hs = "The input configuration was saved in " & Chr(34) & FormatHelpers.FormatName(ImportInfo.Name(3), False) & Chr(34) & " and the spreadsheet has been linked to it."
                    MessageBox.Show(Charting.AppContext.ActiveForm.ActiveForm(), hs, "Configuration has been created.", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                ' Every pane 4 path closes the form; DialogResult is OK only if Finish set it
                ' earlier.
                Close()
        End Select
    End Sub

    ''' <summary>
    ''' Acts only while the grid is editable and only on rows 0 and 1. The combo's SelectedIndex is
    ''' cast directly to DataKind, so the combo items must be listed in the enum's order. The
    ''' column's current selection is read back from its tag, and the zero-based e.Column is passed
    ''' as a 1-based column number.
    ''' </summary>
    Private Sub ComboEditorNotify(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles PreviewSpread.ComboSelChange
        Dim m As Integer
        If _isGridEditable Then
            If e.Row <= 1 Then 'In the first two rows
                If TypeOf e.EditingControl Is FarPoint.Win.FpCombo Then
                    m = CType(e.EditingControl, FarPoint.Win.FpCombo).SelectedIndex
                    ConfigureColumn(e.Column + 1, ExportHelpers.IsColumnSelected(CStr(PreviewSheet.Columns(e.Column).Tag)), CType(m, ValueModule.DataKind), True)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the combo handler: the new checked state is applied, and the column's existing data
    ''' type is kept from its tag.
    ''' </summary>
    Private Sub CheckBoxEditorNotify(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles PreviewSpread.ButtonClicked
        Dim m As Boolean
        If _isGridEditable Then
            If e.Row <= 1 Then 'In the first two rows
                If TypeOf e.EditingControl Is FarPoint.Win.FpCheckBox Then
                    m = CType(e.EditingControl, FarPoint.Win.FpCheckBox).Checked
                    ConfigureColumn(e.Column + 1, m, ExportHelpers.FileColumnStringTypes(CStr(PreviewSheet.Columns(e.Column).Tag)), True)
                End If
            End If
        End If
    End Sub

#End Region 'Common Dialog Button Clicks


End Class
End Namespace

' Runs a variable-selection dialog. An options menu toggles label display and the IncludeAll flag,
' and key handling acts on the two list boxes. BuildSheet fills a read-only spread sheet whose
' layout, styling and values come from the main form's DataSheet. SyncListSelection copies
' variables chosen in VarsListBox into SelectedVarsListBox, detaching its SelectedIndexChanged
' handler and raising _isUpdating meanwhile, then refreshes the buttons. LoadVariableFile reads
' names and labels into 1-based arrays, and GetSelectedIndices turns the current list selection
' into zero-based column indices.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports FarPoint.Win.Spread
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class VarSelFrm
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs each time the menu opens, so the checks always follow the current
    ''' ReportSettings.ShowLabels and IncludeAll. When UseItemListBox is false, the label pair and
    ''' its separator are hidden and the IncludeAll pair gets other captions.
    ''' </summary>
    Private Sub RefreshOptionMenu(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuStrip6Item.DropDownOpening
        If UseItemListBox Then
            MenuStrip6Item1.Checked = Not ReportSettings.ShowLabels
            MenuStrip6Item2.Checked = ReportSettings.ShowLabels
            MenuStrip6Item3.Text = StringTable2.GetText(327979)
            MenuStrip6Item4.Text = StringTable2.GetText(328048)
        Else
            MenuStrip6Item1.Text = ""
            MenuStrip6Item2.Text = ""
            MenuStrip6Item1.Visible = False
            MenuStrip6Item2.Visible = False
            ToolStripSeparator10.Visible = False
            MenuStrip6Item3.Text = StringTable2.GetText(328115)
            MenuStrip6Item4.Text = StringTable2.GetText(328166)
        End If
        ' In both modes items 3 and 4 act as an exclusive pair: exactly one is checked, chosen by
        ' IncludeAll.
        MenuStrip6Item3.Checked = Not IncludeAll
        MenuStrip6Item4.Checked = IncludeAll
    End Sub
    ''' <summary>
    ''' One handler serves all four items and dispatches on the sender's Name, so each item needs a
    ''' distinct name. Only the IncludeAll choices repaint SelectedVarsListBox; the label choices
    ''' change the setting without a refresh here.
    ''' </summary>
    Private Sub OnOptionMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuStrip6Item1.Click, MenuStrip6Item2.Click, MenuStrip6Item3.Click, MenuStrip6Item4.Click
        Select Case CType(sender, ToolStripMenuItem).Name
            Case MenuStrip6Item1.Name
                ReportSettings.ShowLabels = False
            Case MenuStrip6Item2.Name
                ReportSettings.ShowLabels = True
            Case MenuStrip6Item3.Name
                IncludeAll = False
                SelectedVarsListBox.Refresh()
            Case MenuStrip6Item4.Name
                IncludeAll = True
                SelectedVarsListBox.Refresh()
        End Select
    End Sub
    ''' <summary>
    ''' Catches keys before normal control handling. Delete in SelectedVarsListBox removes its
    ''' selected entries. Space in VarsListBox scrolls to the selection or clicks OK, depending on
    ''' UseItemListBox. Returning True marks the key as handled; every other key goes to the base
    ''' implementation.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If SelectedVarsListBox.Focused Then
            If keyData = Keys.Delete Then
                RemoveSelectedItems()
                ' Focus is put back on the list after removal so that later Delete presses still
                ' reach this branch.
                Dim focusOK As Boolean = SelectedVarsListBox.Focus()
                Return True
            Else
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If
        ElseIf VarsListBox.Focused Then
            If keyData = Keys.Space Then
                If UseItemListBox Then
                    ScrollToSelection()
                Else
                    btnOK.PerformClick()
                End If
                Return True
            Else
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function

    ''' <summary>
    ''' Rebuilds fpunit_Sheet2 from scratch as a read-only mirror of the main form's DataSheet. It
    ''' applies defaults and sizing, removes one action-map entry, copies header, font, width and
    ''' alignment settings from the main sheet, then fills labels and values. It does nothing while
    ''' _hasFilter is set.
    ''' </summary>
    Private Sub BuildSheet()
        Dim actions As ActionMap
        Dim MaxRows, J, Col, ColLen, CurRow As Integer

        If _hasFilter Then Exit Sub
        ' Clear and size the Sheet.
        Dim spread As FpSpread = fpUnit
        ExportHelpers.ApplySpreadDefaults(spread, False)
        SetSomeWidths(spread)
        actions = fpUnit.GetActionMap()
        actions.Remove(StringTable2.GetText(328219))

        ' With block selection off and the default cursor over locked cells, the grid is not
        ' presented as editable.
        fpUnit.SelectionBlockOptions = SelectionBlockOptions.None
        fpUnit.SetCursor(CursorType.LockedCell, Cursors.Default)
        Dim sheet As SheetView = fpunit_Sheet2
        ExportHelpers.ClearSheet(sheet)
        SizeThisSheet(sheet)
        ' We want to start with a blank page
        With fpunit_Sheet2
            .OperationMode = OperationMode.ReadOnly
            .DefaultStyle.BackColor = System.Drawing.Color.WhiteSmoke
            .RowCount = DefaultRowCount
            CType(.Rows.Default, Row).Height = CType(AppContext.ChartFormFactory.GetMainForm().DataSheet.Rows.Default, Row).Height
            ' Now size the row headers (which appear at the extreme left (that's "column 0")).
            .RowHeader.DefaultStyle.Renderer = AppContext.ChartFormFactory.GetMainForm().ECRHR2
            .RowHeader.Columns(0).Font = New Font(AppContext.ChartFormFactory.GetMainForm().FpSpread1.Font, FontStyle.Regular)
            .RowHeader.Columns(0).Width = CSng(AppContext.ChartFormFactory.GetMainForm().FindRowLabelWidth())

            ' Now let's set the columns, one by one.
            .ColumnCount = _variableCount
            CType(.Columns.Default, Column).Width = CType(AppContext.ChartFormFactory.GetMainForm().DataSheet.Columns.Default, Column).Width

            ' There are two header rows. Row 0 holds the 1-based column number and is hidden
            ' unless ShowColumnNumbers is set. Row 1 holds the trimmed variable name from
            ' ItemValues.
            .ColumnHeader.RowCount = 2
            .ColumnHeader.Rows(0).Height = AppContext.ChartFormFactory.GetMainForm().DataSheet.ColumnHeader.Rows(0).Height
            .ColumnHeader.Rows(0).Font = New Font(AppContext.ChartFormFactory.GetMainForm().DataSheet.ColumnHeader.Rows(0).Font, FontStyle.Regular)
            .ColumnHeader.Rows(0).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Rows(0).Visible = ReportSettings.ShowColumnNumbers

            .ColumnHeader.Rows(1).Height = AppContext.ChartFormFactory.GetMainForm().DataSheet.ColumnHeader.Rows(0).Height
            .ColumnHeader.Rows(1).Font = AppContext.ChartFormFactory.GetMainForm().DataSheet.ColumnHeader.Rows(0).Font
            .ColumnHeader.DefaultStyle.Renderer = AppContext.ChartFormFactory.GetMainForm().ECRHR2
            .ColumnHeader.DefaultStyle.HorizontalAlignment = AppContext.ChartFormFactory.GetMainForm().DataSheet.ColumnHeader.DefaultStyle.HorizontalAlignment
            .DefaultStyle.VerticalAlignment = AppContext.ChartFormFactory.GetMainForm().DataSheet.DefaultStyle.VerticalAlignment
            .SelectionPolicy = AppContext.ChartFormFactory.GetMainForm().DataSheet.SelectionPolicy
            .DefaultStyle.Font = AppContext.ChartFormFactory.GetMainForm().DataSheet.DefaultStyle.Font
            .DefaultStyle.ForeColor = AppContext.ChartFormFactory.GetMainForm().DataSheet.DefaultStyle.ForeColor
            ' Variables are numbered from 1 but sheet columns from 0, so every sheet index here is
            ' Col - 1; e.g. variable 3 fills column 2 and gets the label "3".
            For Col = 1 To _variableCount
                ApplyColumnType(Col)
                .SetColumnLabel(0, Col - 1, CStr(Col))
                .SetColumnLabel(1, Col - 1, Trim(ItemValues(Col)))
                ' Each width comes from the main sheet's column at the same index, passed through
                ' CalcColWidth with HighlightTone.
                .SetColumnWidth((Col - 1), MathHelper.CalcColWidth(CInt(AppContext.ChartFormFactory.GetMainForm().DataSheet.Columns(Col - 1).Width), HighlightTone))
                .Columns(Col - 1).Locked = True
            Next

            ' J runs over data columns up to the value from GetLastDataRow. For each one, rows 1
            ' to ColLen are copied from the main DataSheet into row CurRow - 1 and column J - 1
            ' here; e.g. main cell (2, 3) lands at sheet cell (1, 2).
            MaxRows = ExportHelpers.GetLastDataRow()
            For J = 1 To MaxRows
                ' Let's lay down a whole grid of numbers
                ColLen = ExportHelpers.FindLastFilledRow(J, DefaultRowCount)
                For CurRow = 1 To ColLen
                    .SetValue(CurRow - 1, J - 1, ExportHelpers.GetCellValue(AppContext.ChartFormFactory.GetMainForm().DataSheet, CurRow, J))
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Picks a cell type and editor for one column from its data kind. Ascending2, Text2 and Date2
    ''' each get their own cell type, built with the column number and, for two of them, the Format2
    ''' field text. Each also gets an editor owned by the main form. Any other kind keeps the
    ''' default cell type.
    ''' </summary>
    Private Sub ApplyColumnType(ByVal CurrCol As Integer)
        Dim cellLabel As String = CStr(ExportHelpers.GetFieldValue(ImportSettings.VariableField.Format2, CurrCol))
        Select Case ExportHelpers.GetVarType(CurrCol)
            Case ValueModule.DataKind.Ascending2
                Dim CellType As New ValueModule.ComboCellType(cellLabel, CurrCol)
                fpunit_Sheet2.Columns(CurrCol - 1).CellType = CellType
                fpunit_Sheet2.Columns(CurrCol - 1).Editor = AppContext.ChartFormFactory.GetMainForm().ColumnEditor
            Case ValueModule.DataKind.Text2
                Dim CellType As New ImportSettings.ImportState(CurrCol)
                fpunit_Sheet2.Columns(CurrCol - 1).CellType = CellType
                fpunit_Sheet2.Columns(CurrCol - 1).Editor = AppContext.ChartFormFactory.GetMainForm().ExportOptions
            Case ValueModule.DataKind.Date2
                Dim CellType As New ImportSettings.CheckCellType(cellLabel, CurrCol)
                fpunit_Sheet2.Columns(CurrCol - 1).CellType = CellType
                fpunit_Sheet2.Columns(CurrCol - 1).Editor = AppContext.ChartFormFactory.GetMainForm().RowFilterState
        End Select

    End Sub
    ' Read in the data from the disk
    Private Function LoadVariableFile(ByVal FName As String, ByRef VarNames() As String, ByRef VarLabels() As String) As Integer
        ' Returns the variable count and fills VarNames and VarLabels at indices 1 to that count,
        ' leaving index 0 unset. A wrong extension or a missing file shows a message and returns
        ' 0, because NumVar starts at 0.
        Dim NumVar As Integer
        Dim flag As Boolean
        Dim varinfo() As ImportSettings.VarInfoType
        Dim J As Integer

        Try
            ' The path is normalised before the extension test, so the test sees the final name.
            FName = PathHelpers.NormalizePathPrefix(0, FName)
            ' The last four characters are upper-cased before they are compared with a fixed
            ' StringTable2 text, so the extension match ignores case.
            If Microsoft.VisualBasic.Strings.Right(UCase(FName), 4) = StringTable2.GetText(173115) Then
                If System.IO.File.Exists(FName) Then
                    ExportHelpers.ReadInData(varinfo, FName, flag)
                    If flag Then
                        NumVar = 0
                    End If
                    ' The upper bound of varinfo is used as the count, so the data is read as
                    ' 1-based; e.g. a bound of 5 gives arrays of 6 slots with names in 1 to 5.
                    NumVar = varinfo.GetUpperBound(0)
                    ReDim VarNames(NumVar)
                    ReDim VarLabels(NumVar)
                    For J = 1 To NumVar
                        VarNames(J) = LineParser.CleanText(varinfo(J).Name)
                        VarLabels(J) = LineParser.CleanText(varinfo(J).Label)
                    Next
                Else
                    MessageBox.Show(StringTable2.GetText(328240) + FName + StringTable2.GetText(328261))
                End If
            Else
                MessageBox.Show(StringTable2.GetText(328304) + FName + StringTable2.GetText(328325))
            End If
        Catch exception As Exception
            ' Any exception while reading or cleaning returns 0 without a message.
            NumVar = 0
        End Try
        Return NumVar
    End Function
    ''' <summary>
    ''' Fills VarSub with the zero-based variable indices of the selected items and returns how many
    ''' there are. ReDim makes NumSelected + 1 slots, so only the first NumSelected are filled.
    ''' </summary>
    Private Function GetSelectedIndices(ByRef VarSub() As Integer) As Integer
        Dim NumSelected As Integer
        NumSelected = VarsListBox.SelectedItems.Count
        ReDim VarSub(NumSelected)
        Dim test As Object
        ' Without IsAscending, list positions are used directly as indices. Otherwise each
        ' selected item's text has a fixed substring stripped and is matched, ignoring case,
        ' against ItemValues to find its variable number.
        If Not ReportSettings.IsAscending Then
            Dim i As Integer
            For i = 0 To NumSelected - 1
                VarSub(i) = VarsListBox.SelectedIndices.Item(i)
            Next
        Else
            Dim j As Integer
            Dim curvar As Integer
            For j = 0 To NumSelected - 1
                For curvar = 1 To _variableCount
                    test = VarsListBox.SelectedItems.Item(j)
                    test = Replace(CStr(test), StringTable2.GetText(181313), "")
                    If UCase(test) = UCase(ItemValues(curvar)) Then
                        ' A match on ItemValues(4) stores 3. If no variable matches, the slot
                        ' keeps its default 0.
                        VarSub(j) = curvar - 1
                        Exit For
                    End If
                Next
            Next
            ' Only the filled entries are sorted, so the result comes out in column order and the
            ' spare last slot is left alone.
            Array.Sort(VarSub, 0, NumSelected)
        End If
        Return NumSelected
    End Function
    ' User wants to see this column, add it 
    Private Sub SyncListSelection(ByVal ramount As SelectMode)
        ' Does nothing when VarsListBox has no selection.
        If VarsListBox.SelectedIndex <> -1 Then
            Me.Cursor = Cursors.WaitCursor ' while there's many selected

            ' _isUpdating stays True for the whole rebuild and is reset only after the handler is
            ' reattached and the view is refreshed.
            _isUpdating = True
            Dim index As Integer
            index = 0
            ' One inserts at the top, Selected inserts at the current selection in
            ' SelectedVarsListBox, All appends at the end.
            If ramount = SelectMode.Selected Then
                If SelectedVarsListBox.SelectedItems.Count > 0 Then
                    index = SelectedVarsListBox.SelectedIndex
                End If
            End If
            SelectedVarsListBox.BeginUpdate()
            SelectedVarsListBox.SelectedItems.Clear()
            ' Detaching the handler stops ListBoxVariablesSelectedIndexChanged from firing for
            ' each insert and reselection. It is reattached before EndUpdate.
            RemoveHandler SelectedVarsListBox.SelectedIndexChanged, AddressOf ListBoxVariablesSelectedIndexChanged
            Dim item As String
            For Each item In VarsListBox.SelectedItems
                ' Items already present are skipped, so there are no duplicates. E.g. inserting A,
                ' B, C at index 2 when B is already listed puts A at 2 and C at 3. Each new item
                ' is also selected.
                If Not SelectedVarsListBox.Items.Contains(item) Then
                    Select Case ramount
                        Case SelectMode.One, SelectMode.Selected
                            SelectedVarsListBox.Items.Insert(index, item)
                            index = index + 1
                            SelectedVarsListBox.SelectedItems.Add(item)
                        Case SelectMode.All
                            SelectedVarsListBox.Items.Add(item)
                            SelectedVarsListBox.SelectedItems.Add(item)
                    End Select
                End If
            Next item
            AddHandler SelectedVarsListBox.SelectedIndexChanged, AddressOf ListBoxVariablesSelectedIndexChanged
            SelectedVarsListBox.EndUpdate()
            If IsPreviewEnabled Then
                SetVarListBoxViewState(ReportSettings.IsAscending, KeepSelection, ShowHidden, IsPreviewEnabled)
            End If

            _isUpdating = False
            Dim focusOK As Boolean = SelectedVarsListBox.Focus()

            ' Both UpdateButtonState and UpdateButtonStates run after the lists change.
            UpdateButtonState()
            UpdateButtonStates()
            Me.Cursor = Cursors.Default


        End If

    End Sub

    ''' <summary>
    ''' Removes from the sheet selection every column whose name is not among the list's selected
    ''' items. This runs only when the two selection counts differ and no filter is active. A column
    ''' counts as selected if row 0 is selected, and RemoveSelection(-1, col - 1, -1, 1) clears that
    ''' whole column.
    ''' </summary>
    Private Sub SyncSheetSelection(ByVal varList As ListBox)
        If Not (varList.SelectedItems.Count = fpunit_Sheet2.Models.Selection.Count) And Not _hasFilter Then
            Dim col As Integer
            For col = 1 To fpunit_Sheet2.Columns.Count
                If fpunit_Sheet2.Models.Selection.IsSelected(0, col - 1) Then
                    'Since column 0 not there, col is offset by one
                    If Not varList.SelectedItems.Contains(ColumnNames(col)) Then
                        fpunit_Sheet2.Models.Selection.RemoveSelection(-1, col - 1, -1, 1)
                    End If
                End If
            Next col

        End If
    End Sub

    ''' <summary>
    ''' Acts only in item-list-box mode. cmdSelRemove is enabled whenever VarsListBox has a
    ''' selection. cmdSelSelect is enabled when VarsListBox has a selection and either
    ''' SelectedVarsListBox is empty or at least one selected variable is not yet in it.
    ''' </summary>
    Private Sub UpdateButtonState()
        If Not UseItemListBox Then Exit Sub
        Dim btn_remove_enabled As Boolean = False
        Dim btn_clear_enabled As Boolean = False
        If SelectedVarsListBox.Items.Count > 0 Then
            Dim item As String
            For Each item In VarsListBox.SelectedItems
                ' Remove is enabled as soon as one selected variable is not yet in
                ' SelectedVarsListBox.
                If Not SelectedVarsListBox.Items.Contains(item) Then
                    btn_remove_enabled = True
                    Exit For
                End If
            Next item
        Else
            If VarsListBox.SelectedItems.Count > 0 Then
                btn_remove_enabled = True
            End If
        End If
        If VarsListBox.SelectedItems.Count > 0 Then
            btn_clear_enabled = True
        End If
        cmdSelSelect.Enabled = btn_remove_enabled
        cmdSelRemove.Enabled = btn_clear_enabled
        ' cmdSelRemove is shown only while SelectedVarsListBox holds items, so Clear disappears
        ' once the list is empty.
        If SelectedVarsListBox.Items.Count > 0 Then
            ' With items, Remove sits just above the middle of panVarSelBottom and Clear below it; e.g. Add
            ' 60, Remove 24, unscaled: Remove.Top = 30 - 24 - 2 = 4, Clear.Top = 4 + 24 + 4 = 32.
            cmdSelSelect.Top = panVarSelBottom.Height / 2 - cmdSelSelect.Height - DpiScaler.ScaleHeight(2)
            cmdSelRemove.Top = cmdSelSelect.Top + cmdSelSelect.Height + DpiScaler.ScaleHeight(4)
            cmdSelRemove.Visible = True
        Else
            ' With no items, Remove is centred on panVarSelBottom's height; "/" gives a Double that is
            ' rounded to even when assigned, e.g. (61 - 24) / 2 = 18.5 becomes 18.
            cmdSelSelect.Top = (panVarSelBottom.Height - cmdSelSelect.Height) / 2
            cmdSelRemove.Visible = False
        End If

    End Sub

End Class
End Namespace

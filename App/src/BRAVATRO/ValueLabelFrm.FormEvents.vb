' Drives a dialog that edits value labels in a two-column spreadsheet grid and sends the result
' back to a variable or to a label list. On load the form may rescale for DPI, copies the skin of
' the main form's active spread, and then sets up the grid. Three radio buttons pick the label
' source; each one switches the screen state, sets _inputKind and fills or clears the grid. OK
' turns the grid or the chosen source into a label, depending on _formMode and _inputKind. The
' edit menu sends commands to the in-cell editor while a cell is being edited, and to the grid's
' undo manager otherwise.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.UndoRedo
Imports Charting
Namespace BRAVATRO
Partial Public NotInheritable Class ValueLabelFrm
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Gathers the controls of every tab page into ControlsBackPanel, hidden. The inner loop walks
    ''' a copied ArrayList because adding a control to another parent removes it from p.Controls,
    ''' and changing the live collection during For Each would break the enumeration.
    ''' </summary>
    Private Sub MoveTabPageControls()
        Dim p As TabPage
        For Each p In SourceTabControl.TabPages
            For Each ctl As Control In New System.Collections.ArrayList(p.Controls)
                ' Moved controls start hidden in ControlsBackPanel.
                ctl.Visible = False
                ControlsBackPanel.Controls.Add(ctl)
            Next
        Next
        ' SendToBack puts the panel at the back of its parent's z-order, so controls sharing that
        ' parent draw over it; it is then made visible.
        ValueLabelTypePanel.SendToBack()
        ValueLabelTypePanel.Visible = True
    End Sub

	''' <summary>
	''' OnFormLoad calls this after any DPI scaling, so the column widths below are based on the
	''' scaled viewport size.
	''' </summary>
	Private Sub ConfigureSpread()
		
		With Me.SpreadControl
			
			.AllowCellOverflow = False
			.HorizontalScrollBarPolicy = ScrollBarPolicy.AsNeeded
			.VerticalScrollBarPolicy = ScrollBarPolicy.AsNeeded
			.AllowDragDrop = True
			.AllowDragFill = True
			.AllowEditOverflow = True
			.AllowUserFormulas = False
			.AllowUserZoom = False
			.ClipboardPasteToFill = True
			.EditModeReplace = True
			.ScrollBarShowMax = False
            .ScrollBarMaxAlign = True
            .ScrollTipPolicy = ScrollTipPolicy.Off
			.ScrollBarTrackPolicy = ScrollBarTrackPolicy.Both
			.BorderStyle = BorderStyle.None
			.ColumnSplitBoxPolicy = SplitBoxPolicy.Never
			.RowSplitBoxPolicy = SplitBoxPolicy.Never
			.SuspendAnimations = True
		End With

		With Me.SpreadSheet
            ' The grid has a fixed 500 rows and two columns; entries past row 500 cannot be typed
            ' in this grid.
            .RowCount = 500
            .ColumnCount = 2

            ' Heights are given at 100% scale and passed through DpiScaler, so 22 and 25 grow on
            ' high-DPI screens.
            .Rows.Default.Height = DpiScaler.ScaleHeight(22)
            .ColumnHeader.Rows(0).Height = DpiScaler.ScaleHeight(25)
            .ColumnHeader.Rows(0).Font = New Font(Me.SpreadControl.Font, FontStyle.Bold)

            'Code level
            .SetColumnLabel(0, 0, StringTable2.GetText(318728))
            ' The first column takes a third of the visible viewport. For a 600-pixel viewport
            ' that gives 200, and the next line gives column 1 the remaining 400.
            .SetColumnWidth(0, 1 / 3 * Me.SpreadControl.GetViewportRectangle(0, 0).Width)

            .SetColumnLabel(0, 1, StringTable2.GetText(260853))
            .SetColumnWidth(1, Me.SpreadControl.GetViewportRectangle(0, 0).Width - .Columns(0).Width)

            .DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center

            ' Header renderers come from the main form, so both headers look like those of the
            ' main spread.
            .ColumnHeader.DefaultStyle.Renderer = Charting.AppContext.ChartFormFactory.GetMainForm().ECRHR2
            .RowHeader.DefaultStyle.Renderer = Charting.AppContext.ChartFormFactory.GetMainForm().ECRHR2

            .ColumnHeader.DefaultStyle.HorizontalAlignment = CellHorizontalAlignment.Left
            .SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
            .DefaultStyle.ForeColor = Color.Black

            ' Together with AllowUserFormulas = False above, this keeps the grid as plain entered
            ' text with no calculation.
            .AutoCalculation = False
            .AutoUpdateNotes = False
            .DefaultStyle.CellType = Charting.AppContext.ChartFormFactory.GetMainForm().ColumnCell
        End With
        ExportHelpers.ConfigureKeyBindings(Me.SpreadControl, False)
		
	End Sub
	
    ''' <summary>
    ''' Scaling must run before ConfigureSpread, because column widths are read from the viewport
    ''' rectangle. After scaling, each bottom button is raised by one pixel.
    ''' </summary>
    Private Sub OnFormLoad(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If ReportSettings.PlatformFlags.ScaleForDpi Then
            DpiScaler.ScaleForm(Me, False)
            Me.VideoButton.Image = DpiScaler.ResizeImage(Me.VideoButton.Image, 1.0, True)
            Me.OKButton.Top = Me.OKButton.Top - 1
            Me.CancelButton.Top = Me.CancelButton.Top - 1
            Me.EditFileButton.Top = Me.EditFileButton.Top - 1
            Me.SaveAsListButton.Top = Me.SaveAsListButton.Top - 1
            Me.InsertValuesButton.Top = Me.InsertValuesButton.Top - 1
            Me.ImportListButton2.Top = Me.ImportListButton2.Top - 1
        End If
        SpreadControl.Skin = Charting.AppContext.ChartFormFactory.GetMainForm().ActiveSpread().Skin
        ConfigureSpread()
    End Sub

    ''' <summary>
    ''' One handler serves all six edit items and picks the action by the sender's Name. In edit
    ''' mode only Cut, Copy, Paste and Undo reach the editor; Delete and Redo do nothing there,
    ''' which matches their being hidden by OnContextMenuOpening.
    ''' </summary>
    Private Sub OnEditMenuClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCut.Click, MenuCopy.Click, MenuPaste.Click, MenuDelete.Click, MenuUndo.Click, MenuRedo.Click
        Dim cancel As Boolean
        Dim SpreadEdit As GeneralEditor
        Dim UndoFrmt As ClipboardCutUndoAction
        Dim UndoC As ClipboardPasteUndoAction
        Dim UndoF As Charting.ClipboardUndoAction
        If Me.SpreadControl.EditMode Then
            SpreadEdit = Me.SpreadControl.EditingControl
            Select Case CType(eventSender, ToolStripMenuItem).Name
                Case Me.MenuCut.Name
                    SpreadEdit.Cut()
                Case Me.MenuCopy.Name
                    SpreadEdit.Copy()
                Case Me.MenuPaste.Name
                    SpreadEdit.Paste()
                Case Me.MenuUndo.Name
                    SpreadEdit.Undo()
                    ' After one editor undo, Undo stays disabled; the Opening handler only turns
                    ' it back on outside edit mode.
                    Me.MenuUndo.Enabled = False
            End Select
        Else
            ' Outside edit mode, Cut, Paste and Delete run as undo actions on the grid's
            ' UndoManager, so Undo and Redo can reverse them; Copy changes nothing and is called
            ' directly.
            Select Case CType(eventSender, ToolStripMenuItem).Name
                Case Me.MenuCut.Name
                    UndoFrmt = New ClipboardCutUndoAction
                    cancel = Me.SpreadControl.UndoManager.PerformUndoAction(UndoFrmt)
                Case Me.MenuCopy.Name
                    Me.SpreadSheet.ClipboardCopy()
                Case Me.MenuPaste.Name
                    UndoC = New ClipboardPasteUndoAction
                    cancel = Me.SpreadControl.UndoManager.PerformUndoAction(UndoC)
                Case Me.MenuDelete.Name
                    UndoF = New Charting.ClipboardUndoAction
                    cancel = Me.SpreadControl.UndoManager.PerformUndoAction(UndoF)
                Case Me.MenuUndo.Name
                    cancel = Me.SpreadControl.UndoManager.Undo()
                Case Me.MenuRedo.Name
                    cancel = Me.SpreadControl.UndoManager.Redo()
            End Select
        End If

    End Sub
	
    ''' <summary>
    ''' Rebuilds the menu every time it opens. In edit mode Redo, Delete and the separator are
    ''' hidden and Undo gets the editor's caption. Otherwise Undo and Redo are enabled only when the
    ''' grid's undo manager can perform them.
    ''' </summary>
    Private Sub OnContextMenuOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles EditContextMenu.Opening
        If Me.SpreadControl.EditMode Then
            Me.MenuRedo.Visible = False
            Me.MenuUndo.Text = StringTable2.GetText(261174)
            Me.MenuDelete.Visible = False
            Me.ContextMenuSeparator1.Visible = False
        Else
            Me.MenuDelete.Visible = True
            Me.MenuRedo.Visible = True
            Me.ContextMenuSeparator1.Visible = True
            Me.MenuUndo.Text = StringTable2.GetText(120213)
            If Me.SpreadControl.UndoManager.CanUndo Then
                Me.MenuUndo.Enabled = True
            Else
                Me.MenuUndo.Enabled = False
            End If
            If Me.SpreadControl.UndoManager.CanRedo Then
                Me.MenuRedo.Enabled = True
            Else
                Me.MenuRedo.Enabled = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' DialogResult is set before any work, so the dialog reports OK even when no label changes.
    ''' Mode 0 builds a label string for _varInfo, mode 1 only reads the grid into _valueLabelList,
    ''' and any other mode just closes.
    ''' </summary>
    Private Sub OnOkClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkButton.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Dim NewLabel, VLs_VarName, VLs_VarName_Quoted As String

        If _formMode = 0 Then
            Select Case _inputKind
                Case ImportSettings.LabelSource.NamedList
                    ReadSheetIntoLabelList(_valueLabelList)
                    NewLabel = BuildValueLabelString()

                Case ImportSettings.LabelSource.ListColumn
                    ' Uses the same test as OnInputModeChanged: index 0 of ListNamesBox never
                    ' names a list, so it produces an empty label.
                    If Charting.AppContext.ChartFormFactory.GetMainForm().WorkbookState.LabelCount >= 1 And Me.ListNamesBox.SelectedIndex >= 1 Then
                        NewLabel = StringTable2.GetText(175446) & Charting.AppContext.ChartFormFactory.GetMainForm().WorkbookState.LabelLists(Me.ListNamesBox.SelectedIndex).Name & StringTable2.GetText(36886)
                    Else
                        NewLabel = ""
                    End If

                Case ImportSettings.LabelSource.FileSource
                    ' A name that is empty or only spaces gives an empty label, whichever radio is
                    ' checked.
                    If Trim(_currentLabelName) <> "" Then
                        ' With FileNameOnlyRadio checked, the quoted form from VLs_To_String is used
                        ' instead of the name as typed.
                        If FileNameOnlyRadio.Checked Then
                            FileHelpers.VLs_To_String(_currentLabelName, VLs_VarName, VLs_VarName_Quoted)
                            NewLabel = StringTable2.GetText(280113) & VLs_VarName_Quoted & StringTable2.GetText(36886) 'provide it in quotes even if user entered info in quotes
                        Else
                            NewLabel = StringTable2.GetText(280113) & _currentLabelName & StringTable2.GetText(36886)
                        End If
                    Else
                        NewLabel = ""
                    End If

            End Select

            ' A change is recorded only when the new label differs. It is written through the main
            ' form's active spread UndoManager as a CellRangeUndoAction, so the edit can be undone
            ' from the main sheet.
            If NewLabel <> _varInfo.ValueLabel Then
                _varInfo.ValueLabel = NewLabel
                Charting.AppContext.ChartFormFactory.GetMainForm().ActiveSpread().UndoManager.PerformUndoAction(New Charting.CellRangeUndoAction(ImportSettings.VariableField.Row2, _currentIndex, _varInfo))
            End If

        ElseIf _formMode = 1 Then
            ReadSheetIntoLabelList(_valueLabelList)
        End If

        Me.Close()

    End Sub
	
	
	''' <summary>
	''' CheckedChanged fires both for the button being checked and for the one losing its check.
	''' Only the checked button changes the screen state and the grid contents.
	''' </summary>
	Private Sub OnInputModeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListRadio.CheckedChanged, NamedListRadio.CheckedChanged, FileRadio.CheckedChanged
        If CType(sender, System.Windows.Forms.RadioButton).Checked Then
            Select Case CType(sender, System.Windows.Forms.RadioButton).Name
                Case Me.ListRadio.Name
                    SetScreenInputState(0)
                    _inputKind = ImportSettings.LabelSource.NamedList
                    ' Puts the saved _valueLabelList back on the grid, so edits made under
                    ' ListRadio reappear when it is checked again.
                    PutListOnSheet(_valueLabelList)

                Case Me.NamedListRadio.Name
                    SetScreenInputState(1)
                    _inputKind = ImportSettings.LabelSource.ListColumn
                    ' Index 0 of ListNamesBox is never used as a source column. The same index is used
                    ' directly into WorkbookState.LabelLists.
                    If Charting.AppContext.ChartFormFactory.GetMainForm().WorkbookState.LabelCount >= 1 And Me.ListNamesBox.SelectedIndex >= 1 Then
                        PutListOnSheet(Charting.AppContext.ChartFormFactory.GetMainForm().WorkbookState.LabelLists(Me.ListNamesBox.SelectedIndex))
                        ListLabel.Text = StringTable2.GetText(275789) & FormatHelpers.StripQuotes(CStr(Me.ListNamesBox.SelectedItem), False) & StringTable2.GetText(318739)
                    Else
                        ListLabel.Text = StringTable2.GetText(317775)
                        ' With no list selected, the whole 500-row, 2-column grid is emptied so
                        ' that labels from an earlier source do not remain.
                        Me.SpreadSheet.ClearRange(0, 0, Me.SpreadSheet.RowCount, Me.SpreadSheet.ColumnCount, True)
                    End If
                    UpdateButtonsEnabled()

                Case Me.FileRadio.Name
                    SetScreenInputState(2)
                    _inputKind = ImportSettings.LabelSource.FileSource
            End Select

        ElseIf CType(sender, System.Windows.Forms.RadioButton).Name = Me.ListRadio.Name Then
            ' When ListRadio loses its check, the grid is first read into _valueLabelList, so
            ' switching to another source keeps those list edits.
            ReadSheetIntoLabelList(_valueLabelList)
        End If

    End Sub
	

    ''' <summary>
    ''' While the grid has focus, Tab jumps to OK and Shift+Tab jumps to whichever source radio is
    ''' checked, instead of moving between cells. Returning True marks the key as handled; other
    ''' keys and other focus cases go to the base class.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Tab
                If Me.SpreadControl.Focused Then
                    Me.OkButton.Focus()
                    Return (True)
                End If
            Case Keys.Shift Or Keys.Tab
                If Me.SpreadControl.Focused Then
                    If Me.NamedListRadio.Checked Then
                        Me.NamedListRadio.Focus()
                    ElseIf Me.ListRadio.Checked Then
                        Me.ListRadio.Focus()
                    ElseIf Me.FileRadio.Checked Then
                        Me.FileRadio.Focus()
                    End If
                    Return True
                End If
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

	Private Sub OnApplyClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InsertValuesButton.Click
        Dim GetUserChoice As Boolean
        Dim ImmediateChoice As Integer
        Dim LocalChoice As String

        GetUserChoice = True
        ImmediateChoice = _currentIndex
        ' If the grid already has content, the user is asked to confirm; any answer other than Yes
        ' cancels loading.
        If ExportHelpers.GetMaxNonEmptyRowExtent(Me.SpreadSheet, 0, 1) > 0 Then
            If MessageBox.Show(StringTable2.GetText(318742), StringTable2.GetText(314869), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> Windows.Forms.DialogResult.Yes Then
                GetUserChoice = False
            End If
        End If

        If GetUserChoice Then
            ' In mode 1 the user picks the source variable, starting from the current one's name;
            ' cancelling the picker ends the click without loading.
            If _formMode = 1 Then
                LocalChoice = ReportSettings.VarNames(ImmediateChoice)
                If Not VarSelFrm.SelectVariable(LocalChoice, False, True, StringTable2.GetText(319012), "", Me) Then
                    Exit Sub
                End If
                ' A numeric reply is used directly as the variable index. A name is upper-cased
                ' and compared with UpperVarNames from 1 to SortColumnIndex, and the first match
                ' wins. For example, "age" becomes "AGE", and if UpperVarNames(3) is "AGE" the
                ' index becomes 3. With no match, the earlier _currentIndex is kept.
                If IsNumeric(LocalChoice) Then
                    ImmediateChoice = CInt(LocalChoice)
                Else
                    LocalChoice = UCase(LocalChoice)
                    If LocalChoice <> "" Then
                        For ctr As Integer = 1 To ReportSettings.SortColumnIndex
                            If LocalChoice = ReportSettings.UpperVarNames(ctr) Then
                                ImmediateChoice = ctr
                                Exit For
                            End If
                        Next
                    End If
                End If
                _currentIndex = ImmediateChoice
            End If
            ' In mode 0 the labels always come from _currentIndex. In mode 1 the chosen index has
            ' also just been stored in _currentIndex.
            LoadLabelsIntoSheet(ImmediateChoice)
        End If
    End Sub
	
	
End Class
End Namespace

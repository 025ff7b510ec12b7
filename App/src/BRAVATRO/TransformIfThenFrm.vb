' Edits a variable's conditional (if-then) transformation as a two-column grid of conditions and
' values. It has a plain mode and a recode mode, and the recode mode also names a result variable.
' A caller opens it with ShowForTransform or ShowForVariable, which read the variable's info,
' strip the active mark from the formula, parse the formula into the Variables and Descriptions
' arrays, and then show the form modally. Load lays out the controls for the chosen mode and fills
' the grid from those arrays, so the mode flag, result name and arrays must be set before
' ShowDialog. On OK, UpdateFromResultsDataTable_IfThen reads the grid back and rebuilds the
' formula; if the formula or the active check box changed, it posts the new transform through the
' main form's spreadsheet undo manager.
Imports Charting

Namespace BRAVATRO
Public NotInheritable Class TransformIfThenFrm

    ''' <summary>
    ''' Read by SpreadProperties as the grid's default cell type in the plain mode; this class only
    ''' reads it and never assigns it.
    ''' </summary>
    Friend _defaultCellType As ImportSettings.ValidationRules
    ''' <summary>
    ''' The grid's default cell type in recode mode; this class only reads it, like
    ''' _defaultCellType.
    ''' </summary>
    Friend _transformCellType As ImportSettings.ImportState

    ''' <summary>
    ''' This stays False until Load has finished. That stops TB_ResultVar_LostFocus from rewriting
    ''' Temp_ResultVarName and the headers while the form is still being built.
    ''' </summary>
    ''' <summary>The leading mark of an active transformation (the same mark as in TransformEditFrm).</summary>
    Private ReadOnly Tag_New_Transform As String = StringTable2.GetText(175867)

    Dim Form_Loaded_First_Time As Boolean
    ''' <summary>
    ''' True only when the form is opened through ShowForVariable. It selects the recode layout, the
    ''' help tags, the column split and the formula builder.
    ''' </summary>
    Dim Recode_Transformation As Boolean
    ''' <summary>
    ''' Whether the formula carried the active mark when it was opened; compared with the check box
    ''' on OK to detect a change.
    ''' </summary>
    Dim Trans_Active As Boolean
    Dim Transformation_Formula As String
    Dim New_Transformation_Formula As String
    ''' <summary>
    ''' Index of the variable being transformed. It is used to read its info, to fall back on in
    ''' Btn_Clear_Click and as the target of the undo action.
    ''' </summary>
    Dim VariableIndex As Integer
    Dim Selected_Variable_Transformed As String
    Dim ResultVariableIndex As Integer
    ''' <summary>
    ''' Working result-variable name in recode mode. The headers and the OK button follow it, and it
    ''' is the name BuildCriteria uses.
    ''' </summary>
    Dim Temp_ResultVarName As String
    Dim Transformation_Parse_Var As String
    ''' <summary>
    ''' Number of condition/value rows: set by the parser when the form opens and recounted from the
    ''' grid on OK.
    ''' </summary>
    Dim DialogRow_ResultVarName As Integer

    ''' <summary>
    ''' Parallel 1-based arrays: Variables holds the condition column (grid column 1) and
    ''' Descriptions holds the value column (grid column 2); the loops here never use index 0.
    ''' </summary>
    Dim Variables As String()
    Dim Descriptions As String()

    Dim CurrentVar As ImportSettings.VarInfoType
    ''' <summary>
    ''' Last grid column that updated the help text, so the help changes only when the user moves to
    ''' another column.
    ''' </summary>
    Dim temp_Last_Column_Clicked_On As Integer

    Private Sub TransformIfThenFrm_Load(ByVal sender As Object, _
                                        ByVal e As System.EventArgs) Handles MyBase.Load
        ' On this platform flag the form is scaled for DPI. The recode button is then aligned to
        ' its text box, one pixel above and two pixels taller, and the Clear button is made square
        ' at the same height.
        If ReportSettings.PlatformFlags.AvoidCursorUpdateBug = True Then
            DpiScaler.ScaleForm(Me, True)

            Btn_RecodeVar.Top = TB_RecodeVar.Top - 1
            Btn_RecodeVar.Height = TB_RecodeVar.Height + 2
            Btn_Clear.Height = Btn_RecodeVar.Height
            Btn_Clear.Width = Btn_Clear.Height
        End If

        ' SizeControls configures the sheet (1000 rows, cell type, headers) before
        ' LoadSpreadsheetValues writes the parsed rows into it.
        SizeControls()
        LoadSpreadsheetValues()
        ' Splitter position is scaled so the same layout holds at any DPI.
        SplitContainer1.SplitterDistance = DpiScaler.ScaleByDpi(645)
        SplitContainer1.IsSplitterFixed = False

        Form_Loaded_First_Time = True


    End Sub
    ''' <summary>
    ''' Entry point for the plain mode. It leaves Recode_Transformation False, so no result variable
    ''' is asked for or shown.
    ''' </summary>
    Friend Sub ShowForTransform(ByVal owner As Form, ByVal TransformLabel As String, _
                          ByVal IDval As Integer)
        Dim result As System.Windows.Forms.DialogResult
        AppHelpers.PositionForm(AppHelpers.FormPosition.CenterOwner, owner, Me)

        VariableIndex = IDval

        ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.All, VariableIndex, CurrentVar)

        Selected_Variable_Transformed = CurrentVar.Name
        ' An empty label means "edit the stored transform"; any other label is edited instead.
        If TransformLabel = "" Then
            Transformation_Formula = CurrentVar.Transform
        Else
            Transformation_Formula = TransformLabel
        End If

        ' A leading active mark is stripped so the parser and grid see only the formula; the check
        ' box restores it on OK.
        If Microsoft.VisualBasic.Left(Transformation_Formula, 1) = Tag_New_Transform Then
            Trans_Active = True
            Transformation_Formula = Transformation_Formula.Remove(0, 1)
        Else
            Trans_Active = False
        End If

        ' The parser fills Variables and Descriptions and returns the row count that
        ' LoadSpreadsheetValues loops over.
        DialogRow_ResultVarName = FormulaParser.SplitArguments(Transformation_Formula, Variables, Descriptions)

        ' Load runs inside ShowDialog and uses all the state set above.
        result = Me.ShowDialog
        AppHelpers.Tick()
        ' Only OK writes anything back; Cancel discards the grid edits.
        If result = DialogResult.OK Then
            UpdateFromResultsDataTable_IfThen()
        End If
        ' The form is disposed here, so each instance serves one edit.
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Entry point for recode mode. It also needs a result variable that differs from the recoded
    ''' one before the form is shown.
    ''' </summary>
    Friend Sub ShowForVariable(ByVal owner As Form, ByVal TransformLabel As String, _
                           ByVal IDval As Integer)
        ' Set first so that Load, during ShowDialog, builds the recode layout.
        Recode_Transformation = True
        Dim result As System.Windows.Forms.DialogResult
        AppHelpers.PositionForm(AppHelpers.FormPosition.CenterOwner, owner, Me)

        VariableIndex = IDval

        ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.All, VariableIndex, CurrentVar)

        Selected_Variable_Transformed = CurrentVar.Name
        If TransformLabel = "" Then
            Transformation_Formula = CurrentVar.Transform
        Else
            Transformation_Formula = TransformLabel
        End If

        If Microsoft.VisualBasic.Left(Transformation_Formula, 1) = Tag_New_Transform Then
            Trans_Active = True
            Transformation_Formula = Transformation_Formula.Remove(0, 1)
        Else
            Trans_Active = False
        End If

        ' Besides the row arrays, this parse returns the result variable named in the formula,
        ' which can be empty.
        DialogRow_ResultVarName = FormulaParser.TryParseCondition(Transformation_Formula, Temp_ResultVarName, _
                                                     Variables, Descriptions)

        Dim Need_Variable_Name As Boolean = True
        ' A parsed name that is different from the recoded variable is accepted at once. A name
        ' equal to it disables OK and still goes to the picker below.
        If Temp_ResultVarName <> "" Then
            ResultVariableIndex = ExportHelpers.FindVariableIndex(Temp_ResultVarName)
            If UCase(Temp_ResultVarName) = UCase(Selected_Variable_Transformed) Then
                Btn_OK.Enabled = False
            Else
                Need_Variable_Name = False
            End If
        End If

        ' Keeps prompting until the user picks a variable other than the recoded one; each prompt
        ' starts with ResultVariableIndex at 0.
        Do While Need_Variable_Name
            ResultVariableIndex = 0
            Dim temp_result = VarSelFrm.PromptForVariable(ResultVariableIndex, _
                                                         ImportSettings.VariableField.Hidden, _
                                                         False, _
                                                         "Select variable", _
                                                         owner)
            ' Cancelling the picker disposes the form without showing it, so nothing is written.
            If temp_result <> DialogResult.OK Then
                Me.Dispose()
                Exit Sub
            End If
            Temp_ResultVarName = ReportSettings.VarNames(ResultVariableIndex)

            If UCase(Temp_ResultVarName) = UCase(Selected_Variable_Transformed) Then
                Btn_OK.Enabled = False
                MsgBox("Recode variable is the same as the result variable, " & vbCrLf & _
                "   double click the result variable text box to give a different name.", MsgBoxStyle.OkOnly, "Warning Message")
            Else
                Btn_OK.Enabled = True
                Need_Variable_Name = False
            End If
        Loop
        Transformation_Parse_Var = Temp_ResultVarName


        result = Me.ShowDialog
        AppHelpers.Tick()
        If result = DialogResult.OK Then
            UpdateFromResultsDataTable_IfThen()
        End If
        Me.Dispose()
    End Sub


    Private Sub Context_Edit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_Cut.Click, Menu_Copy.Click, Menu_Paste.Click, Menu_Delete.Click, Menu_Undo.Click, Menu_Redo.Click

        ' While a cell is being edited, the commands go to the cell's editor. Only cut, copy,
        ' paste and undo act here; the Opening handler hides Delete and Redo in this state.
        If FpSpread1.EditMode Then
            Dim EI As FarPoint.Win.Spread.CellType.GeneralEditor = _
                    CType(FpSpread1.EditingControl, FarPoint.Win.Spread.CellType.GeneralEditor)
            With EI
                Select Case CType(sender, ToolStripMenuItem).Name
                    Case Is = Menu_Cut.Name : .Cut()
                    Case Is = Menu_Copy.Name : .Copy()
                    Case Is = Menu_Paste.Name : .Paste()
                    ' The editor's undo is offered once; the item is disabled until the menu is
                    ' opened again.
                    Case Is = Menu_Undo.Name : .Undo() : Menu_Undo.Enabled = False
                End Select
            End With
        Else
            ' Outside edit mode, cut, paste and delete go through the sheet's UndoManager so they
            ' can be undone and redone from the same menu.
            With FpSpread1
                Select Case CType(sender, ToolStripMenuItem).Name
                    Case Is = Menu_Cut.Name
                        Dim ClipCutAction = New FarPoint.Win.Spread.UndoRedo.ClipboardCutUndoAction
                        Dim res = .UndoManager.PerformUndoAction(ClipCutAction)
                    Case Is = Menu_Copy.Name
                        FpSpread1_Sheet1.ClipboardCopy()
                    Case Is = Menu_Paste.Name
                        Dim ClipPasteAction = New FarPoint.Win.Spread.UndoRedo.ClipboardPasteUndoAction
                        Dim res = .UndoManager.PerformUndoAction(ClipPasteAction)
                    Case Is = Menu_Delete.Name : Dim res = .UndoManager.PerformUndoAction(New ClipboardUndoAction)
                    Case Is = Menu_Undo.Name : Dim res = .UndoManager.Undo
                    Case Is = Menu_Redo.Name : Dim res = .UndoManager.Redo
                End Select

            End With
        End If

    End Sub

    ''' <summary>
    ''' Matches the menu to the two paths in Context_Edit_Click. Delete and Redo show only outside
    ''' edit mode, and there Undo and Redo are enabled from the sheet's undo manager.
    ''' </summary>
    Private Sub ContextMenu_EditingControlStrip_Opening(ByVal sender As Object, _
                                            ByVal e As _
                                           System.ComponentModel.CancelEventArgs) Handles Context_Edit.Opening
        If FpSpread1.EditMode Then
            Menu_Redo.Visible = False
            Menu_Undo.Text = "Undo"
            Menu_Delete.Visible = False
            Context_Menu_Separator1.Visible = False
        Else
            Menu_Delete.Visible = True
            Menu_Redo.Visible = True
            Context_Menu_Separator1.Visible = True
            Menu_Undo.Text = "Undo"
            If FpSpread1.UndoManager.CanUndo Then _
                Menu_Undo.Enabled = True Else Menu_Undo.Enabled = False
            If FpSpread1.UndoManager.CanRedo Then _
                    Menu_Redo.Enabled = True Else Menu_Redo.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Picks a new result variable, starting from the current one, and keeps re-prompting while the
    ''' pick equals the recoded variable.
    ''' </summary>
    Private Sub Btn_RenameResultVar_Click(ByVal sender As Object, _
                                          ByVal e As System.EventArgs) Handles Btn_RenameResultVar.Click
        ResultVariableIndex = ExportHelpers.FindVariableIndex(Temp_ResultVarName)
        Dim result_var = VarSelFrm.PromptForVariable(ResultVariableIndex, _
              ImportSettings.VariableField.Hidden, _
              False, _
              "Select variable", _
              Me)
        ' If the user cancels after choosing the recoded variable, that name stays in the text
        ' box, and the LostFocus call below then disables OK.
        While result_var = DialogResult.OK
            TB_ResultVar.Text = ReportSettings.VarNames(ResultVariableIndex)
            If UCase(Trim(TB_ResultVar.Text)) = UCase(Selected_Variable_Transformed) Then
                MsgBox("Recode variable is the same as the result variable, " & vbCrLf & _
                            "   double click the result variable text box to give a different name.", _
                                 MsgBoxStyle.OkOnly, "Warning Message")
                result_var = VarSelFrm.PromptForVariable(ResultVariableIndex, _
                       ImportSettings.VariableField.Hidden, _
                       False, _
                       "Select variable", _
                       Me)
            Else
                Exit While
            End If

        End While
        ' Called directly because focus may never leave the text box. This keeps
        ' Temp_ResultVarName, the column header and the OK button in step with the new text.
        TB_ResultVar_LostFocus(TB_ResultVar, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Opens a full editor for the active cell. Column 1 gets the filter statement editor and
    ''' column 2 gets the transform editor for a value.
    ''' </summary>
    Private Sub Btn_EditTransInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_EditTransInfo.Click
        FpSpread1.Focus()
        Dim Active_Col As Integer
        Dim Old_Text, New_Text As String
        Dim Active_Row As Integer
        Dim Filter_Editor As FilterEditFrmNew
        Dim Transform_Editor As TransformEditFrm
        With FpSpread1_Sheet1
            ' Active indices are 0-based, and ExportHelpers takes 1-based row and column numbers.
            Active_Row = .ActiveRowIndex + 1
            Active_Col = .ActiveColumnIndex + 1
            Old_Text = CStr(ExportHelpers.GetCellValue(FpSpread1_Sheet1, Active_Row, Active_Col))
            If Active_Col = 1 Then
                Filter_Editor = New FilterEditFrmNew
                New_Text = Filter_Editor.EditStatement(Me, Old_Text)
            Else
                Transform_Editor = New TransformEditFrm
                New_Text = Transform_Editor.ShowTransformEditor(Me, Old_Text, "Value", "Value", _
                                                                 "Enter the value")
            End If
            ' The cell is written only when the editor returned different text, so cancelling the
            ' editor leaves it untouched.
            If New_Text <> Old_Text Then
                ExportHelpers.SetCellValueSafe(FpSpread1_Sheet1, Active_Row, Active_Col, New_Text)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Refills the first grid column with the distinct values of a variable, after confirming if
    ''' the grid already holds data.
    ''' </summary>
    Private Sub Btn_Clear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Clear.Click
        'See if the user really wants to
        Dim result_flag As Boolean
        result_flag = True
        If ExportHelpers.GetMaxNonEmptyRowExtent(FpSpread1_Sheet1, 0, 1) > 0 Then
            Dim result = System.Windows.Forms.MessageBox.Show( _
                         "Clear Results Spreadsheet?" & vbCrLf & _
                         "   No undo action for multiple cells.", _
                         "Warning Message", _
                       MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If result <> Windows.Forms.DialogResult.Yes Then
                result_flag = False
            End If
        End If

        If result_flag Then
            ' The text box may hold a variable name or number; when it is empty, the recoded
            ' variable itself is used.
            If Trim(TB_ResultVar.Text) <> "" Then
                'Check if there is a variable number or name  
                'If a number then convert
                ResultVariableIndex = _
                        ExportHelpers.FindVariableIndex(TB_ResultVar.Text)
            Else
                ResultVariableIndex = VariableIndex
            End If

            ' Only an index above 0 is loaded; otherwise the user is sent back to the text box.
            If ResultVariableIndex > 0 Then
                LoadVariableValues(ResultVariableIndex)
            Else
                Dim result = System.Windows.Forms.MessageBox.Show( _
                            "Variable Values not Available" & vbCrLf & _
                            "    Look at the variable data", "Warning Message", _
                              MessageBoxButtons.OK, MessageBoxIcon.Warning)
                TB_ResultVar.Focus()
                TB_ResultVar.SelectAll()
            End If
        End If
    End Sub

    Private Sub FpSpread1_EnterCell(ByVal sender As Object, _
                                    ByVal e As FarPoint.Win.Spread.EnterCellEventArgs) _
        Handles FpSpread1.EnterCell
        ' Reacts only to a change of column. The Tag is the key RichTextHelper uses to show the
        ' help for that column in the current mode.
        If FpSpread1_Sheet1.ActiveColumnIndex <> temp_Last_Column_Clicked_On Then
            temp_Last_Column_Clicked_On = FpSpread1_Sheet1.ActiveColumnIndex
            If Recode_Transformation = True Then
                If temp_Last_Column_Clicked_On = 0 Then
                    FpSpread1.Tag = "TransParse1Col"
                Else
                    FpSpread1.Tag = "TransParse2Col"
                End If
            Else
                If temp_Last_Column_Clicked_On = 0 Then
                    FpSpread1.Tag = "TransOldValCol"
                Else
                    FpSpread1.Tag = "TransNewValCol"
                End If
            End If
            RichTextHelper.Help_GotFocus(FpSpread1, New System.EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Tab and Shift+Tab inside the grid would otherwise move between cells. Returning True moves
    ''' focus to the next or previous control of the current layout instead.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, _
                            ByVal keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Tab
                If FpSpread1.Focused = True Then
                    If Btn_RenameResultVar.Visible = True Then _
                        Btn_RenameResultVar.Focus() Else Btn_InsertValues.Focus()
                    Return True
                End If
            Case Keys.Shift Or Keys.Tab
                If FpSpread1.Focused = True Then
                    If Panel_ResultVar.Visible = True Then _
                        Btn_Clear.Focus() Else CheckBox_TransActive.Focus()
                    Return True
                End If
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' After Load, a changed name updates Temp_ResultVarName and the grid headers; the OK button is
    ''' then enabled only if the result name differs, ignoring case, from the recoded variable.
    ''' </summary>
    Private Sub TB_ResultVar_LostFocus(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles TB_ResultVar.LostFocus

        If Form_Loaded_First_Time Then
            If Temp_ResultVarName <> Trim(TB_ResultVar.Text) Then
                Temp_ResultVarName = Trim(TB_ResultVar.Text)
                UpdateSpreadsheet_IfThen()
            End If
        End If

        If UCase(Temp_ResultVarName) = UCase(Selected_Variable_Transformed) Then
            Btn_OK.Enabled = False
        Else
            Btn_OK.Enabled = True
        End If
    End Sub

    Private Sub TB_ResultVar_DoubleClick(ByVal sender As Object, _
                                         ByVal e As System.EventArgs) Handles TB_ResultVar.DoubleClick
        ' Warns when the text box still names the recoded variable, but not while Cancel or Clear
        ' has focus.
        If ((UCase(Trim(TB_ResultVar.Text)) = (UCase(Selected_Variable_Transformed)))) Then
            If Not (Btn_Cancel.Focused) And Not (Btn_Clear.Focused) Then
                MsgBox("Recode variable is the same as the result variable, " & _
                                    vbCrLf & _
                           "   double click the result variable text box to give a different name.", _
                             MsgBoxStyle.OkOnly, "Warning Message")
                TB_ResultVar.SelectAll()
                TB_ResultVar.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lays out the form for the mode chosen by ShowForTransform or ShowForVariable, so it must run
    ''' after one of them has set the state. SpreadProperties runs before the help box is filled
    ''' from the labels set here.
    ''' </summary>
    Private Sub SizeControls()
        ' The text box is passed to the helper through a Control variable, and the field is
        ' reassigned from that variable afterwards, so it must still be a TextBoxNC when the call
        ' returns.
        Dim sender As Control = Me.TB_RecodeVar
        AppHelpers.LabelNCToTextBox(sender, AppHelpers.Enum_Groupbox.ResultVariableText)
        Me.TB_RecodeVar = CType(sender, RENLEVO1.TextBoxNC)

        SpreadProperties()
        Btn_EditTransInfo.BackColor = Color.White
        If Recode_Transformation Then

            Me.Text = "Select Recoded Records"
            Label_Spreadsheet.Text = "Click on the Value column and type in the values "
            Label_Title.Text = "Click on the Conditions column and type your values or use the "
            TB_ResultVar.Text = Temp_ResultVarName
            Panel_ResultVar.Visible = True
            Btn_RenameResultVar.Visible = True
            TB_RecodeVar.Left = TB_ResultVar.Left
            Btn_RecodeVar.Left = Btn_Clear.Left

            ' In recode mode the check box is placed 10 scaled pixels to the right of the moved
            ' recode button.
            CheckBox_TransActive.Left = Btn_RecodeVar.Right + DpiScaler.ScaleByDpi(10)

        Else
            Me.Text = "Enter Conditional Values"
            Label_Spreadsheet.Text = "Click on the Values or Labels column and type your values or use the "
            Label_Title.Text = "Enter the conditional value in the RecodeVar text box and press the 'Enter' key"
            Panel_ResultVar.Visible = False
            Btn_RenameResultVar.Visible = False
        End If

        LoadHelpTextbox()
        LoadResultTextBox()
        If Trans_Active Then
            CheckBox_TransActive.Checked = True
        Else
            CheckBox_TransActive.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Sets up the grid's behaviour and look. The skin and header renderers are taken from the main
    ''' form's spreadsheet so both grids look alike.
    ''' </summary>
    Private Sub SpreadProperties()
        With FpSpread1
            .AllowCellOverflow = False
            .HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            .VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            .AllowDragDrop = True
            .AllowDragFill = True
            .AllowEditOverflow = True
            .AllowUserFormulas = False
            .AllowUserZoom = False
            .ClipboardPasteToFill = True
            .ClipboardOptions = FarPoint.Win.Spread.ClipboardOptions.NoHeaders
            .EditModeReplace = True
            .ScrollBarShowMax = False
            .ScrollBarMaxAlign = True
            .ScrollTipPolicy = FarPoint.Win.Spread.ScrollTipPolicy.Off
            .ScrollBarTrackPolicy = FarPoint.Win.Spread.ScrollBarTrackPolicy.Both
            .BorderStyle = BorderStyle.None
            .ColumnSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
            .RowSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
            .SuspendAnimations = True
            .Skin = Charting.AppContext.ChartFormFactory.GetMainForm().FpSpread1.Skin
        End With

        With FpSpread1_Sheet1
            ' Starts with 1000 rows; the loading loops add 100 more whenever a row goes past this
            ' count.
            .RowCount = 1000
            .ColumnCount = 2
            .Rows.Default.Height = DpiScaler.ScaleHeight(22)
            .ColumnHeader.Rows(0).Height = DpiScaler.ScaleHeight(25)
            .ColumnHeader.Rows(0).Font = New Font(FpSpread1.Font, FontStyle.Bold)
            .DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .ColumnHeader.DefaultStyle.Renderer = Charting.AppContext.ChartFormFactory.GetMainForm().ECRHR2
            .RowHeader.DefaultStyle.Renderer = Charting.AppContext.ChartFormFactory.GetMainForm().ECRHR2
            .ColumnHeader.DefaultStyle.HorizontalAlignment = _
                FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
            .DefaultStyle.ForeColor = Color.Black
            ' No formulas are calculated in the grid; cells hold plain condition and value text.
            .AutoCalculation = False
            .AutoUpdateNotes = False

            ' The cell type depends on the mode. The external edit button exists only in the plain
            ' mode.
            If Recode_Transformation Then
                .DefaultStyle.CellType = _transformCellType
                Btn_EditTransInfo.Visible = False
            Else
                .DefaultStyle.CellType = _defaultCellType
            End If
        End With
        SizeSpreadColumns()
        UpdateSpreadsheet_IfThen()

        ExportHelpers.ConfigureKeyBindings(FpSpread1, False)
    End Sub

    ''' <summary>
    ''' Reads the variable's column from the main data sheet (rows 1 to its last filled row), sorts
    ''' the values ascending and writes each distinct value once into grid column 1. For example, 3,
    ''' 1, 3 and 2 become the rows 1, 2 and 3.
    ''' </summary>
    Private Sub LoadVariableValues(ByVal Var_Column As Integer)
        Dim Last_Row, Value_Count As Integer
        Dim Row_Count As Integer
        Dim Var_Values(0) As Object
        Dim currentrow, valuerow As Integer
        Try
            Dim Main_Rows As Integer = Charting.AppContext.ChartFormFactory.GetMainForm().DataSheet.NonEmptyRowCount
            Last_Row = ExportHelpers.FindLastFilledRow(Var_Column, Main_Rows)
            ReDim Var_Values(Last_Row)
            Value_Count = Last_Row
            For currentrow = 1 To Last_Row
                Var_Values(currentrow) = ExportHelpers.GetCellValue( _
                        Charting.AppContext.ChartFormFactory.GetMainForm().DataSheet, currentrow, Var_Column)
            Next currentrow

            RankUtilities.SortValues(ValueModule.DataKind.Ascending2, Value_Count, Var_Values)
            ' Only the first column is cleared (data only), so the value column typed by the user
            ' is kept.
            FpSpread1_Sheet1.ClearRange(0, 0, FpSpread1_Sheet1.NonEmptyRowCount, 1, True)

            For valuerow = 1 To Value_Count
                ' Duplicates are adjacent after sorting, so a value is written only if its text
                ' differs from the one before it and it is not Nothing.
                If CStr(Var_Values(valuerow)) <> CStr(Var_Values(valuerow - 1)) AndAlso _
                   Var_Values(valuerow) IsNot Nothing Then
                    Row_Count += 1
                    If Row_Count > FpSpread1_Sheet1.RowCount Then
                        FpSpread1_Sheet1.RowCount += 100
                    End If
                    ' String values are formatted for display; other values are stored as they
                    ' are.
                    If VarType(Var_Values(valuerow)) = VariantType.String Then
                        ExportHelpers.SetCellValueSafe(FpSpread1_Sheet1, Row_Count, 1, _
                                FormatHelpers.FormatValueText(CStr(Var_Values(valuerow)), False))
                    Else
                        ExportHelpers.SetCellValueSafe(FpSpread1_Sheet1, Row_Count, 1, Var_Values(valuerow))
                    End If
                End If
            Next valuerow
        Catch ex As Exception
            ' Any failure while reading or sorting leaves the first column empty rather than half
            ' filled.
            Dim result = System.Windows.Forms.MessageBox.Show( _
                        "The values of this variable could not be loaded.", "Insert Values", _
                          MessageBoxButtons.OK, MessageBoxIcon.Warning)
            FpSpread1_Sheet1.ClearRange(0, 0, FpSpread1_Sheet1.NonEmptyRowCount, 1, True)
            TB_ResultVar.Focus()
        End Try
    End Sub

    ''' <summary>Puts the parsed condition/value rows (1 to DialogRow_ResultVarName) into the grid's two columns.</summary>
    Private Sub LoadSpreadsheetValues()
        Dim currentrow As Integer
        For currentrow = 1 To DialogRow_ResultVarName
            ' Grows the sheet in steps of 100 when the parsed formula has more rows than the
            ' sheet.
            If currentrow > FpSpread1_Sheet1.RowCount Then FpSpread1_Sheet1.RowCount += 100
            ExportHelpers.SetCellValueSafe(FpSpread1_Sheet1, currentrow, 1, Variables(currentrow))
            ExportHelpers.SetCellValueSafe(FpSpread1_Sheet1, currentrow, 2, Descriptions(currentrow))
        Next currentrow
    End Sub

    ''' <summary>The help box starts with the instructions of the mode that SizeControls has just set.</summary>
    Private Sub LoadHelpTextbox()
        RichTextBox_Notes.Text = Label_Title.Text & vbCrLf & Label_Spreadsheet.Text
    End Sub

    ''' <summary>Shows the result variable's name.</summary>
    Private Sub LoadResultTextBox()
        TB_ResultVar.Text = Temp_ResultVarName
    End Sub

    ''' <summary>
    ''' Sets the column headers. In recode mode the first header names the result variable, and the
    ''' rename button is enabled only when there is a name to show.
    ''' </summary>
    Private Sub UpdateSpreadsheet_IfThen()
        With FpSpread1_Sheet1
            If Recode_Transformation Then
                If Trim(Temp_ResultVarName) = "" Then
                    .SetColumnLabel(0, 0, "Recoded Values")
                    Btn_RenameResultVar.Enabled = False
                Else
                    ' Long names are shortened by AppHelpers.Column_MiddleEllipses with a limit of
                    ' 20 so the header stays readable.
                    .SetColumnLabel(0, 0, "Recoded Values for " & _
                                       AppHelpers.Column_MiddleEllipses(Temp_ResultVarName, 20) & _
                                       " when condition is true")
                    Btn_RenameResultVar.Enabled = True
                End If
            Else
                .SetColumnLabel(0, 0, "Values for the result variable" & _
                                " when the recode variable value" & _
                                " equals a value in the table below")
            End If

            .SetColumnLabel(0, 1, "Labels for " & _
                               AppHelpers.Column_MiddleEllipses(Selected_Variable_Transformed, 20) & _
                               " when condition is true")
        End With
    End Sub

    ''' <summary>
    ''' Splits the visible grid width between the two columns: half and half in recode mode, or 60
    ''' and 40 percent otherwise. For example, a width of 600 gives 299 and 300, or 360 and 240.
    ''' Nothing is set while the viewport width is still 0.
    ''' </summary>
    Private Sub SizeSpreadColumns()
        With FpSpread1_Sheet1
            If FpSpread1.GetViewportRectangle(0, 0).Width > 0 Then
                If Recode_Transformation Then
                    .SetColumnWidth(0, CInt(0.5 * FpSpread1.GetViewportRectangle(0, 0).Width - 1))
                    .SetColumnWidth(1, CInt(0.5 * FpSpread1.GetViewportRectangle(0, 0).Width))
                Else
                    .SetColumnWidth(0, CInt(0.6 * FpSpread1.GetViewportRectangle(0, 0).Width))
                    .SetColumnWidth(1, CInt(0.4 * FpSpread1.GetViewportRectangle(0, 0).Width))
                End If
            End If
        End With
    End Sub


    ''' <summary>
    ''' Runs after OK. It reads every row up to the sheet's non-empty row count into fresh 1-based
    ''' arrays, builds the new formula and posts it only if something changed.
    ''' </summary>
    Private Sub UpdateFromResultsDataTable_IfThen()
        DialogRow_ResultVarName = FpSpread1_Sheet1.NonEmptyRowCount
        ReDim Variables(DialogRow_ResultVarName)
        ReDim Descriptions(DialogRow_ResultVarName)
        Dim NewVarInfo As ImportSettings.VarInfoType
        Dim Trans_Changed_Entry As Boolean
        Dim currentrow As Integer
        Dim Undo_Trans_Action As CellRangeUndoAction

        For currentrow = 1 To DialogRow_ResultVarName
            Variables(currentrow) = Trim(CStr(ExportHelpers.GetCellValue(FpSpread1_Sheet1, currentrow, 1)))

            Descriptions(currentrow) = Trim(CStr(ExportHelpers.GetCellValue(FpSpread1_Sheet1, currentrow, 2)))
        Next currentrow


        ' No rows means an empty formula, which clears the transformation.
        If DialogRow_ResultVarName > 0 Then
            If Recode_Transformation Then
                ' A recode with no result name falls back to the recoded variable itself.
                If Trim(Temp_ResultVarName) = "" Then
                    Temp_ResultVarName = Selected_Variable_Transformed
                End If
                New_Transformation_Formula = Trim(FormulaParser.BuildCriteria(Temp_ResultVarName, _
                                                         DialogRow_ResultVarName, _
                                                         Variables, _
                                                         Descriptions))
            Else
                New_Transformation_Formula = Trim(FormulaParser.JoinClauses _
                                      (DialogRow_ResultVarName, _
                                       Variables, _
                                       Descriptions))
            End If

        Else
            New_Transformation_Formula = ""
        End If

        ' Only Transform is filled in on NewVarInfo; it is the single field the undo action
        ' receives.
        NewVarInfo.Transform = New_Transformation_Formula
        'Check if the text has changed from the original
        'only check actual data and transformation check box
        Dim Stored_Transform As String = CurrentVar.Transform
        If Microsoft.VisualBasic.Left(Stored_Transform, 1) = Tag_New_Transform Then
            Stored_Transform = Stored_Transform.Remove(0, 1)
        End If
        If Trim(NewVarInfo.Transform) <> Stored_Transform Then
            Trans_Changed_Entry = True
        End If

        If CheckBox_TransActive.Checked <> Trans_Active Then
            Trans_Changed_Entry = True
        End If

        ' The active mark is added only to a non-empty formula, so a cleared transformation is
        ' stored without it.
        If NewVarInfo.Transform <> "" Then
            If CheckBox_TransActive.Checked Then
                NewVarInfo.Transform = Tag_New_Transform & NewVarInfo.Transform
            End If
        End If

        ' The change goes through the main spreadsheet's undo manager as a CellRangeUndoAction on
        ' VariableIndex, so it can be undone there. When nothing changed, nothing is posted.
        If Trans_Changed_Entry Then
            Undo_Trans_Action = New CellRangeUndoAction( _
                     ImportSettings.VariableField.Header2, _
                     VariableIndex, _
                     NewVarInfo)
            Charting.AppContext.ChartFormFactory.GetMainForm().FpSpread1 _
                                       .UndoManager.PerformUndoAction _
                                       (Undo_Trans_Action)
        End If
    End Sub


End Class
End Namespace

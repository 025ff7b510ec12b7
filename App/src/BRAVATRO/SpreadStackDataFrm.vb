' A dialog that stacks chosen sheet columns into one block of result columns. Each output row
' holds one stacked value, can carry values from label columns of the same source row and the
' source column's name, and the whole block can repeat for a number of replicates. Settings
' persist per user: SetInitialState restores them on first activation and FormClosing saves them.
' Btn_Apply_Click checks the input, fills an ImportSettings.HeaderBlockSnapshot and runs it as a
' RowHeaderUndoAction through the spread's UndoManager. FillSpreadRows writes the block a snapshot
' describes, calling WriteCellValue for each output row.
Imports Charting

Namespace BRAVATRO
Public NotInheritable Class SpreadStackDataFrm
    ''' <summary>
    ''' False until the first activation has finished, so the one-time scaling and settings restore
    ''' in the Activated handler run once.
    ''' </summary>
    Private mbolFirstTime As Boolean
    Private mbolDoingMe As Boolean

#Region " Set Up Form "
    Private Sub SpreadStackDataFrm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim myGrdFrm As Form
        Dim myGridHost As AppContext.GrdSheetHost

        ' Activated fires each time the form regains focus. SetInitialState overwrites the
        ' controls with the stored settings, so running it again would discard the user's unsaved
        ' edits.
        If mbolFirstTime = False Then
            If ReportSettings.PlatformFlags.ReplaceText Then
                DpiScaler.ScaleForm(Me, True)
                ' After scaling, each picker button sits one pixel above its text box, is two
                ' pixels taller than the box, and is square.
                Btn_SelectStackVars.Top = TextBox_StackColumns.Top - 1
                Btn_SelectResultVar.Top = TextBox_FirstResultVar.Top - 1
                Btn_SelectResultVar.Height = TextBox_FirstResultVar.Height + 2
                Btn_SelectResultVar.Width = Btn_SelectResultVar.Height
                Btn_SelectStackVars.Size = Btn_SelectResultVar.Size
                Btn_SelectInLabelVars.Size = Btn_SelectResultVar.Size
                Btn_SelectInLabelVars.Top = TextBox_LabelColumns.Top - 1
            End If
            Call SetInitialState() 'Set initial state of controls.
        End If

        'Retrieve the grid form and position this form accordingly.
        myGridHost = AppContext.ChartFormFactory
        myGrdFrm = myGridHost.GetMainForm()
        Call AppHelpers.PositionForm(AppHelpers.FormPosition.NextToGrid, myGrdFrm, Me)
        Call myGridHost.SetFrmState(CType(myGrdFrm, GridForm))

        mbolFirstTime = True

    End Sub
    Private Sub SpreadStackDataFrm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'This Subroutine saves the settings of the form.
        Dim myStackType As ImportSettings.StackRows

        ' If neither button is checked, myStackType keeps the enum variable's default value of
        ' zero.
        If RB_StackCol.Checked Then
            myStackType = ImportSettings.StackRows.ByColumns
        End If
        If RB_StackRow.Checked Then
            myStackType = ImportSettings.StackRows.ByRows
        End If
        ' Each value is keyed by the form name and the control name, so renaming a control loses
        ' its saved value. Booleans are stored through CStr and read back through CBool in
        ' SetInitialState.
        Call DpiScaler.SaveVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.RB_StackRow.Name, CStr(CInt(myStackType)), True)
        Call DpiScaler.SaveVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.TextBox_StackColumns.Name, Me.TextBox_StackColumns.Text, True)
        Call DpiScaler.SaveVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.TextBox_LabelColumns.Name, Me.TextBox_LabelColumns.Text, True)
        Call DpiScaler.SaveVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.CheckBox_StoreColNamesAsLabels.Name, CStr(Me.CheckBox_StoreColNamesAsLabels.Checked), True)
        Call DpiScaler.SaveVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.TextBox_FirstResultVar.Name, Me.TextBox_FirstResultVar.Text, True)
        Call DpiScaler.SaveVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.ComboBox_LabelOrderType.Name, CStr(Me.ComboBox_LabelOrderType.SelectedIndex), True)
        Call DpiScaler.SaveVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.SpinBox_NumReplicates.Name, CStr(Me.SpinBox_NumReplicates.Value), True)
        Call DpiScaler.SaveVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.CheckBox_WriteNotes.Name, CStr(Me.CheckBox_WriteNotes.Checked), True)
        Call DpiScaler.SaveVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.CheckBox_RenameColumns.Name, CStr(Me.CheckBox_RenameColumns.Checked), True)
        Call DpiScaler.SaveVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.CheckBox_RemoveMissingVals.Name, CStr(Me.CheckBox_RemoveMissingVals.Checked), True)
    End Sub
    Private Sub RB_Type_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_StackRow.CheckedChanged, RB_StackCol.CheckedChanged
        Dim thisButton As RadioButton
        thisButton = CType(sender, RadioButton)
        ' Checking one radio button unchecks the other, and both raise this event. Only the button
        ' that became checked hides both example panels and shows its own.
        If thisButton.Checked Then
            Me.Panel_ExRowByRow.Visible = False
            Me.Panel_ExColByCol.Visible = False
            Select Case CType(sender, RadioButton).Name
                Case RB_StackRow.Name
                    Me.Panel_ExRowByRow.Visible = True
                Case RB_StackCol.Name
                    Me.Panel_ExColByCol.Visible = True
                Case Else
            End Select
        End If
    End Sub
    Public Sub SetInitialState()

        'This Subroutine sets the state of the controls when the form inizializes.
        'This is a place where you set any control's value.
        Dim myStackRows As ImportSettings.StackRows

        ' If nothing is saved, the value defaults to 1. A stored value matching neither member
        ' leaves the radio buttons as they were. Setting Checked raises RB_Type_CheckedChanged,
        ' which shows the matching example panel.
        myStackRows = CType(CInt(DpiScaler.GetVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.RB_StackRow.Name, CStr(1), 500)), ImportSettings.StackRows)
        Select Case myStackRows
            Case ImportSettings.StackRows.ByColumns
                Me.RB_StackCol.Checked = True
            Case ImportSettings.StackRows.ByRows
                Me.RB_StackRow.Checked = True
            Case Else
        End Select
        Me.TextBox_StackColumns.Text = DpiScaler.GetVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.TextBox_StackColumns.Name, "", 500)
        Me.TextBox_LabelColumns.Text = DpiScaler.GetVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.TextBox_LabelColumns.Name, "", 500)
        Me.CheckBox_StoreColNamesAsLabels.Checked = CBool(DpiScaler.GetVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.CheckBox_StoreColNamesAsLabels.Name, CStr(True), 500))
        Me.TextBox_FirstResultVar.Text = DpiScaler.GetVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.TextBox_FirstResultVar.Name, "", 500)
        ' Btn_Apply_Click casts SelectedIndex straight to LabelDeterminesOrder, so the combo box
        ' items must stay in the enum's order.
        Me.ComboBox_LabelOrderType.SelectedIndex = CInt(DpiScaler.GetVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.ComboBox_LabelOrderType.Name, CStr(0), 500))
        Me.SpinBox_NumReplicates.Value = CDec(CInt(DpiScaler.GetVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.SpinBox_NumReplicates.Name, CStr(1), 500)))
        Me.CheckBox_WriteNotes.Checked = CBool(DpiScaler.GetVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.CheckBox_WriteNotes.Name, CStr(True), 500))
        Me.CheckBox_RenameColumns.Checked = CBool(DpiScaler.GetVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.CheckBox_RenameColumns.Name, CStr(True), 500))
        Me.CheckBox_RemoveMissingVals.Checked = CBool(DpiScaler.GetVarSetting(DpiScaler.ConfigScope.User, Me.Name, Me.CheckBox_RemoveMissingVals.Name, CStr(False), 500))

    End Sub
#End Region

#Region " Process the Form "
    ' The window is shown modeless, where the Cancel result of its Close button closes nothing.
    Private Sub Btn_Close_Click() Handles Btn_Close.Click
        Me.Close()
    End Sub

    Private Sub Btn_Apply_Click() Handles Btn_Apply.Click
        Dim myStackObj As New ImportSettings.HeaderBlockSnapshot
        Dim myErrMsg As String
        Dim myWarnMsg As String
        Dim myRowCount As Integer
        Dim myStackRowCount As Integer
        Dim myLastRow As Integer
        Dim ArrCount As Integer
        Dim myUndoAction As RowHeaderUndoAction
        Try

            ' The dialog controls are checked in order. The first failure sets myErrMsg and jumps
            ' to ErrorHandler, often after selecting the offending text box. Nothing on the sheet
            ' is written before the undo action runs.
            With myStackObj
                If RB_StackRow.Checked Then
                    .StackType = ImportSettings.StackRows.ByRows
                ElseIf RB_StackCol.Checked Then
                    .StackType = ImportSettings.StackRows.ByColumns
                End If

                If Trim(Me.TextBox_StackColumns.Text) = "" Then
                    myErrMsg = "You must specify a result columns(s) to store the stacked data."
                    GoTo ErrorHandler
                End If
                ' The stack text is parsed into a count and a 1-based array of column numbers. An
                ' entry of 0 marks a token that could not be read as a column, which the loop
                ' below rejects.
                Call ParserHelpers.ParseIndexList(0, Trim(Me.TextBox_StackColumns.Text), ReportSettings.SortColumnIndex, .TotalNumStackColumns, .StackingColumns, False, "")

                For n = 1 To .TotalNumStackColumns
                    If .StackingColumns(n) = 0 Then
                        myErrMsg = (Trim(Me.TextBox_StackColumns.Text)) & " contains invalid numbers or symbols."
                        Me.TextBox_StackColumns.SelectAll()
                        Me.TextBox_StackColumns.Focus()
                        GoTo ErrorHandler
                    End If

                    'Get the maximum number of rows.
                    myRowCount = AppContext.ChartFormFactory.GetMainForm().DataSheet.NonEmptyRowCount
                    myStackRowCount = ExportHelpers.FindLastFilledRow(.StackingColumns(n), myRowCount)
                    If myStackRowCount > .MaxRowCount Then .MaxRowCount = myStackRowCount
                Next n

                If .MaxRowCount <= 0 Then
                    myErrMsg = "There are no values to stack."
                    GoTo ErrorHandler
                End If
                .RemoveMissingVals = Me.CheckBox_RemoveMissingVals.Checked

                ' The label text, unlike the stack text, has no emptiness check before parsing.
                Call ParserHelpers.ParseIndexList(0, Trim(Me.TextBox_LabelColumns.Text), ReportSettings.SortColumnIndex, .TotalNumLabelColumns, .LabelColumns, False, "")
                For n = 1 To .TotalNumLabelColumns
                    If .LabelColumns(n) = 0 Then
                        myErrMsg = (Trim(Me.TextBox_LabelColumns.Text)) & " contains invalid numbers or symbols."
                        Me.TextBox_LabelColumns.SelectAll()
                        Me.TextBox_LabelColumns.Focus()
                        GoTo ErrorHandler
                    End If
                Next n
                .StoreColNamesAsLabels = Me.CheckBox_StoreColNamesAsLabels.Checked
                .LabelOrderType = CType(Me.ComboBox_LabelOrderType.SelectedIndex, ImportSettings.LabelDeterminesOrder)
                .NumberOfReplicates = CInt(Me.SpinBox_NumReplicates.Value)
                .WriteNotes = Me.CheckBox_WriteNotes.Checked
                .RenameStackedColumns = Me.CheckBox_RenameColumns.Checked
                If Trim(Me.TextBox_FirstResultVar.Text) = "" Then
                    myErrMsg = "You must specify a variable(s) to indicate the labels."
                    GoTo ErrorHandler
                End If

                ' ReplicateColumn is the width of the result block: one value column, one column
                ' per label column, and one more when column names are stored. For example, 2
                ' label columns plus names give 1 + 2 + 1 = 4.
                .ReplicateColumn = 1 + .TotalNumLabelColumns + If(.StoreColNamesAsLabels, 1, 0)
                .FirstResultColIndex = ParserHelpers.ParseVariable(0, Trim(Me.TextBox_FirstResultVar.Text))
                ' LowestColAfterStack is the last result column. With FirstResultColIndex 5 and
                ' width 4 it is 8, so the result block covers columns 5 to 8.
                .LowestColAfterStack = .FirstResultColIndex + .ReplicateColumn - 1
                ' This is an upper bound on output rows, used to grow the sheet before filling.
                ' For example, 3 columns, 12 rows and 2 replicates give 72. FillSpreadRows
                ' replaces it with the number of rows actually written.
                .TotalNumColumns = .TotalNumStackColumns * .MaxRowCount * .NumberOfReplicates

                ' ParseVariable gives 0 or less for text it cannot read. The derived columns above
                ' are then meaningless, so the check stops here before they are used.
                If .FirstResultColIndex <= 0 Then
                    If Trim(Me.TextBox_FirstResultVar.Text) <> "" Then
                        myErrMsg = FormatHelpers.ColNameFromColNumber(Trim(Me.TextBox_FirstResultVar.Text), False) & " is an invalid variable name.  "
                    End If
                    myErrMsg = myErrMsg & "You must specify variables that indicate the labels."
                    Me.TextBox_FirstResultVar.SelectAll()
                    Me.TextBox_FirstResultVar.Focus()
                    GoTo ErrorHandler
                End If

                'Check for locked result columns.
                Dim ArrIndex(CInt(.ReplicateColumn)) As Integer
                For n = .FirstResultColIndex To .LowestColAfterStack
                    ' Only columns up to SortColumnIndex are looked up. Columns(n - 1) converts
                    ' the 1-based result column to the sheet's 0-based column index.
                    If n <= ReportSettings.SortColumnIndex Then
                        If (AppContext.ChartFormFactory.GetMainForm().DataSheet.Columns(n - 1).Locked) Then
                            ArrCount = ArrCount + 1
                            ArrIndex(ArrCount) = n
                        End If
                    End If
                Next n

                If ArrCount > 0 Then
                    ' The message names one locked column, two joined by "and", or a comma list
                    ' ending in "and" followed by the last column.
                    If ArrCount = 1 Then
                        myErrMsg = ReportSettings.ColumnNames(ArrIndex(1)) & " was entered as the label column for data values to be stacked."
                    ElseIf ArrCount = 2 Then
                        myErrMsg = ReportSettings.ColumnNames(ArrIndex(1)) & " and " & ReportSettings.ColumnNames(ArrIndex(2)) & " were entered as the label columns for data values to be stacked."
                    Else
                        For n = 1 To ArrCount - 1
                            myErrMsg = myErrMsg & ReportSettings.ColumnNames(ArrIndex(n)) & ", "
                        Next n
                        myErrMsg = myErrMsg & " and " & ReportSettings.ColumnNames(ArrIndex(ArrCount))
                        myErrMsg = myErrMsg & " were entered as the label columns for data values to be stacked."
                    End If
                    myErrMsg = myErrMsg & "  The stacked results need " & CStr(.ReplicateColumn) & " columns that are not locked.  Please choose another first result column."
                    Me.TextBox_FirstResultVar.SelectAll()
                    Me.TextBox_FirstResultVar.Focus()
                    GoTo ErrorHandler
                End If

                For n = .FirstResultColIndex To .LowestColAfterStack
                    ' The stack overlap test is skipped only for a single stack column with no
                    ' label or name columns. In that case the result is one column and may be the
                    ' source column itself. Overlap with label columns is always rejected.
                    If .TotalNumLabelColumns > 0 Or .StoreColNamesAsLabels Or .TotalNumStackColumns > 1 Then
                        For k = 1 To .TotalNumStackColumns
                            If n = .StackingColumns(k) Then
                                myErrMsg = "The result columns overlap the columns to be stacked."
                                Me.TextBox_FirstResultVar.SelectAll()
                                Me.TextBox_FirstResultVar.Focus()
                                GoTo ErrorHandler
                            End If
                        Next k
                    End If
                    For k = 1 To .TotalNumLabelColumns
                        If n = .LabelColumns(k) Then
                            myErrMsg = "The result columns overlap the label columns."
                            Me.TextBox_LabelColumns.SelectAll()
                            Me.TextBox_LabelColumns.Focus()
                            GoTo ErrorHandler
                        End If
                    Next k
                Next n

                ' MaxNumStackBlankCells becomes the deepest filled row across the result columns.
                ' Any value above 0 means existing data would be overwritten, and FillSpreadRows
                ' uses the same value when clearing afterwards.
                For n = .FirstResultColIndex To .LowestColAfterStack
                    If n <= ReportSettings.SortColumnIndex Then
                        myRowCount = AppContext.ChartFormFactory.GetMainForm().DataSheet.NonEmptyRowCount
                        myLastRow = ExportHelpers.FindLastFilledRow(n, myRowCount)
                        .MaxNumStackBlankCells = MathHelper.Max(.MaxNumStackBlankCells, myLastRow)
                    End If
                Next n

                If .MaxNumStackBlankCells > 0 Then
                    myWarnMsg = "Warning! " & vbCrLf & "The spread contains data in one of the result columns.  If you select OK, then the original data will be over written."
                    myWarnMsg = myWarnMsg & vbCrLf & vbCrLf & "Do you want to replace the current data?"
                    ' Any answer other than Yes leaves the sheet untouched.
                    If MessageBox.Show(myWarnMsg, "Stack Data Continued", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> Windows.Forms.DialogResult.Yes Then Exit Sub
                End If

            End With
            ' The copy runs inside an undo action built from the finished snapshot, so it is
            ' performed through the spread's UndoManager. Only after that is ReportSettings.Mode
            ' reset.
            myUndoAction = New RowHeaderUndoAction(myStackObj)
            Call AppContext.ChartFormFactory.GetMainForm().FpSpread1.UndoManager.PerformUndoAction(myUndoAction)
            ReportSettings.Mode = 0
        Catch ex As Exception
            ' Unexpected exceptions are reported here. Validation failures do not pass through
            ' this handler; they go to ErrorHandler.
            Call LineParser.ReportProgramError()
        End Try
        ' This keeps a successful run, or a declined overwrite, from falling through into the
        ' error box.
        Exit Sub

' This label is reached only by GoTo from the validation checks, with myErrMsg already set.
ErrorHandler:
        MessageBox.Show(myErrMsg, "Stack Data Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    ''' <summary>
    ''' The snapshot is passed ByRef because NumStackBlankCells and TotalNumColumns are written back
    ''' into it. The sheet is grown to the upper-bound row count before anything is written.
    ''' </summary>
    Friend Sub FillSpreadRows(ByRef myStackObj As ImportSettings.HeaderBlockSnapshot)
        Dim n As Integer
        If myStackObj.TotalNumStackColumns > 0 And myStackObj.FirstResultColIndex > 0 Then
            AppContext.ChartFormFactory.GetMainForm().EnsureRowCount(myStackObj.TotalNumColumns, 1000)
            Dim i As Integer
            ' n is the running output row and is not reset between replicates. Each replicate
            ' therefore appends another full copy of the stacked block below the previous one.
            For i = 1 To myStackObj.NumberOfReplicates
                Select Case myStackObj.StackType
                    ' ByRows reads row by row across the stack columns, and ByColumns reads each
                    ' column top to bottom. For stack columns A and B with 2 rows, ByRows gives
                    ' A1, B1, A2, B2 and ByColumns gives A1, A2, B1, B2.
                    Case ImportSettings.StackRows.ByRows
                        ' When missing values are removed, Nothing cells are skipped without using
                        ' an output row. They are counted only during the first replicate, so
                        ' NumStackBlankCells is not multiplied by the replicate count.
                        If myStackObj.RemoveMissingVals = True Then
                            For j = 1 To myStackObj.MaxRowCount
                                For x = 1 To myStackObj.TotalNumStackColumns
                                    Dim myCell As Object = ExportHelpers.GetCellValue(AppContext.ChartFormFactory.GetMainForm().DataSheet, j, myStackObj.StackingColumns(x))
                                    If myCell IsNot Nothing Then
                                        n = n + 1
                                        ' The arguments are the stack column index x, then the
                                        ' source row j, matching WriteCellValue's k and x
                                        ' parameters.
                                        WriteCellValue(myCell, n, x, j, myStackObj)
                                    ElseIf i = 1 Then
                                        myStackObj.NumStackBlankCells = myStackObj.NumStackBlankCells + 1
                                    End If
                                Next x
                            Next j
                        Else
                            For j = 1 To myStackObj.MaxRowCount
                                For x = 1 To myStackObj.TotalNumStackColumns
                                    n = n + 1
                                    Dim myCellVal As Object = ExportHelpers.GetCellValue(AppContext.ChartFormFactory.GetMainForm().DataSheet, j, myStackObj.StackingColumns(x))
                                    WriteCellValue(myCellVal, n, x, j, myStackObj)
                                Next x
                            Next j
                        End If
                    Case ImportSettings.StackRows.ByColumns
                        If myStackObj.RemoveMissingVals = True Then
                            For j = 1 To myStackObj.TotalNumStackColumns
                                For x = 1 To myStackObj.MaxRowCount
                                    Dim myVal As Object = ExportHelpers.GetCellValue(AppContext.ChartFormFactory.GetMainForm().DataSheet, x, myStackObj.StackingColumns(j))
                                    If myVal IsNot Nothing Then
                                        n = n + 1
                                        ' Here j is the stack column index and x is the source
                                        ' row, the reverse of the ByRows loop variables.
                                        WriteCellValue(myVal, n, j, x, myStackObj)
                                    ElseIf i = 1 Then
                                        myStackObj.NumStackBlankCells = myStackObj.NumStackBlankCells + 1
                                    End If
                                Next x
                            Next j
                        Else
                            For j = 1 To myStackObj.TotalNumStackColumns
                                For x = 1 To myStackObj.MaxRowCount
                                    n = n + 1
                                    Dim myCellVal As Object = ExportHelpers.GetCellValue(AppContext.ChartFormFactory.GetMainForm().DataSheet, x, myStackObj.StackingColumns(j))
                                    WriteCellValue(myCellVal, n, j, x, myStackObj)
                                Next x
                            Next j
                        End If
                    Case Else
                End Select
            Next i
            ' n now holds the rows actually written, which is fewer than the upper bound when
            ' blanks were removed.
            myStackObj.TotalNumColumns = n
            ' The call passes the last written row n, the result start column shifted by one as in
            ' Columns(n - 1), the deepest previously filled result row, and the width of the
            ' result block.
            AppContext.ChartFormFactory.GetMainForm().DataSheet.ClearRange(n, myStackObj.FirstResultColIndex - 1, myStackObj.MaxNumStackBlankCells, myStackObj.ReplicateColumn, True)
        End If
    End Sub
    ''' <summary>
    ''' k is the stack column's position in StackingColumns, and x is the source row. Label values
    ''' are read from source row x, so each output row keeps the labels of the row its value came
    ''' from.
    ''' </summary>
    Friend Sub WriteCellValue(ByVal myCell As Object, ByVal n As Integer, ByVal k As Integer, ByVal x As Integer, ByVal myStackObj As ImportSettings.HeaderBlockSnapshot)
        Dim myResultCell As Object
        Select Case myStackObj.LabelOrderType
            ' NumBeforeReplicate puts the labels first, then the stored column name, then the
            ' value in the last column. With FirstResultColIndex 5, 2 labels and names stored, the
            ' labels go to columns 5 and 6, the name to 7 and the value to 8.
            Case ImportSettings.LabelDeterminesOrder.NumBeforeReplicate
                ExportHelpers.SetCellValueSafe(AppContext.ChartFormFactory.GetMainForm().DataSheet, n, myStackObj.FirstResultColIndex + myStackObj.ReplicateColumn - 1, myCell)
                For i = 1 To myStackObj.TotalNumLabelColumns
                    myResultCell = ExportHelpers.GetCellValue(AppContext.ChartFormFactory.GetMainForm().DataSheet, x, myStackObj.LabelColumns(i))
                    ExportHelpers.SetCellValueSafe(AppContext.ChartFormFactory.GetMainForm().DataSheet, n, myStackObj.FirstResultColIndex + i - 1, myResultCell)
                Next i
                If myStackObj.StoreColNamesAsLabels Then
                    ' When names are stored, the name column sits just before the value column.
                    ExportHelpers.SetCellValueSafe(AppContext.ChartFormFactory.GetMainForm().DataSheet, n, myStackObj.FirstResultColIndex + myStackObj.ReplicateColumn - 2, ReportSettings.ColumnNames(myStackObj.StackingColumns(k)))
                End If
            ' NumAfterReplicate puts the value first, then the labels, then the name. With the
            ' same example, the value goes to column 5, the labels to 6 and 7, and the name to 8.
            Case ImportSettings.LabelDeterminesOrder.NumAfterReplicate
                ExportHelpers.SetCellValueSafe(AppContext.ChartFormFactory.GetMainForm().DataSheet, n, myStackObj.FirstResultColIndex, myCell)
                For i = 1 To myStackObj.TotalNumLabelColumns
                    myResultCell = ExportHelpers.GetCellValue(AppContext.ChartFormFactory.GetMainForm().DataSheet, x, myStackObj.LabelColumns(i))
                    ExportHelpers.SetCellValueSafe(AppContext.ChartFormFactory.GetMainForm().DataSheet, n, myStackObj.FirstResultColIndex + 1 + i - 1, myResultCell)
                Next i
                If myStackObj.StoreColNamesAsLabels Then
                    ExportHelpers.SetCellValueSafe(AppContext.ChartFormFactory.GetMainForm().DataSheet, n, myStackObj.FirstResultColIndex + myStackObj.ReplicateColumn - 1, ReportSettings.ColumnNames(myStackObj.StackingColumns(k)))
                End If
            ' Any other order type writes nothing for this row, although FillSpreadRows still
            ' counts it in n.
            Case Else
        End Select
    End Sub
#End Region

End Class
End Namespace

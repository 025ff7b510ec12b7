' A modal dialog edits one of two notes: the note of the active variable or the description note
' of the report layout's header. EditVarInfoNote and EditDatabaseDescription set the mode flags
' and fill the labels and text box. Btn_OK_Click reads those flags to decide where the edited text
' is written. A variable note goes through the active grid's undo manager. The database note is
' written straight into ReportSettings.
Imports Charting

Namespace BRAVATRO
Public Class NoteFrm

    Dim InitialExecution As Boolean = False
    Friend _varInfoIndex As Integer
    Friend _isEditingVarInfo As Boolean
    Dim EditDatabaseNoteMode As Boolean
    ''' <summary>
    ''' Record passed to ReadVarInfoField for the active variable, then handed with its changed note
    ''' to the undo action.
    ''' </summary>
    Dim VarInfo As ImportSettings.VarInfoType



    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                    Handles Btn_OK.Click


        ' The variable mode is tested first, so it wins if both flags are ever set.
        If _isEditingVarInfo Then
            SubmitVarInfoNote()
        ElseIf EditDatabaseNoteMode Then
            ' The stored note is always trimmed, so edits that only add surrounding whitespace do
            ' not set DatabaseAnyChanges.
            If Not (ReportSettings.ReportLayout.Header.Note = Trim(TextBox_Note.Text)) Then
                ReportSettings.ReportLayout.Header.Note = Trim(TextBox_Note.Text)
                ReportSettings.DatabaseAnyChanges = 1
            End If
        End If

        ' Pending window messages are processed before the result is set and the form closes.
        System.Windows.Forms.Application.DoEvents()

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Stores the edited note of the variable through the grid's undo manager, as the other
    ''' variable-information dialogs do, so the change can be undone.
    ''' </summary>
    Private Sub SubmitVarInfoNote()
        ' Unlike the database note, this comparison is untrimmed, so a trailing space counts as a
        ' change. No undo step is recorded when nothing changed.
        If VarInfo.Note <> TextBox_Note.Text Then
            VarInfo.Note = TextBox_Note.Text
            AppContext.ChartFormFactory.GetMainForm().ActiveSpread().UndoManager.PerformUndoAction(New CellRangeUndoAction(ImportSettings.VariableField.Label3, _varInfoIndex, VarInfo))
        End If
    End Sub

    Private Sub RefreshVarInfoNote()

        If _isEditingVarInfo Then
            _varInfoIndex = ExportHelpers.GetActiveIndex()
            ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.Label3, _varInfoIndex, VarInfo)
            TextBox_Note.Text = VarInfo.Note
            ' Heading is string-table text around the index and the variable name, cut to 20
            ' characters.
            HeadingUnderline_VarName.LabelText = StringTable2.GetText(285181) & _varInfoIndex & StringTable2.GetText(49368) & FormatHelpers.CleanText(AppHelpers.LimitLength(ReportSettings.VarNames(_varInfoIndex), 20), False) & StringTable2.GetText(36886)
            Label_Note.Text = StringTable2.GetText(17534)
        End If

    End Sub

    Public Sub EditVarInfoNote()
        _isEditingVarInfo = True
        _varInfoIndex = ExportHelpers.GetActiveIndex()
        EditDatabaseNoteMode = False
        Label_Note.Text = StringTable2.GetText(17534)
        ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.Label3, _varInfoIndex, VarInfo)
        HeadingUnderline_VarName.LabelText = StringTable2.GetText(285181) & _varInfoIndex & StringTable2.GetText(49368) & FormatHelpers.CleanText(AppHelpers.LimitLength(ReportSettings.VarNames(_varInfoIndex), 20), False) & StringTable2.GetText(36886)
        TextBox_Note.Text = VarInfo.Note
        Label_Info.Text = StringTable2.GetText(285214)
        Me.ShowDialog()

    End Sub

    Public Sub EditDatabaseDescription()
        _isEditingVarInfo = False
        _varInfoIndex = 0  ' ** not used
        EditDatabaseNoteMode = True
        Label_Title.Text = StringTable2.GetText(285634)
        HeadingUnderline_VarName.LabelText = StringTable2.GetText(285661) & FormatHelpers.CleanText(ReportSettings.ReportLayout.Name(4), False)
        Label_Note.Text = StringTable2.GetText(17545)
        TextBox_Note.Text = ReportSettings.ReportLayout.Header.Note
        Label_Info.Text = StringTable2.GetText(285698)
        _varInfoIndex = 0
        ' This path does not call ShowDialog; the form is handed to AppHelpers.InitializeForm
        ' instead.
        AppHelpers.InitializeForm(Me)
    End Sub

End Class
End Namespace

' Modal editor for a variable's transformation formula, with a function browser and a variable
' list to build the formula from. EditTransform and ShowTransformEditor are the two entry points.
' Each sets the shared fields (compact mode, VarInfo, Index) before ShowDialog. The Load handler
' reads those fields to fill the controls, and after the dialog closes the entry point reads the
' edited text back before disposing the form. Picking a function category fills the function list,
' which in turn fills the help pane and CurrentTransFormula, the template that the insert button
' places in the formula. MakeTxString, UpdateTx and ParseOnIfThenSeparator build and split a
' two-limit expression text.
Imports Charting

Namespace BRAVATRO
Partial Public Class TransformEditFrm
    Inherits System.Windows.Forms.Form

    Private FirstTime As Boolean

    ''' <summary>
    ''' Set by the entry method before ShowDialog and read in the Load handler; True hides the
    ''' title, result-variable and type-change panels and skips showing the result variable.
    ''' </summary>
    Friend _isCompactMode As Boolean
    ''' <summary>
    ''' Set by the two type-change buttons just before they click Cancel; EditTransform looks at
    ''' them only when the dialog result is not OK, apply first, then reset.
    ''' </summary>
    Friend _applyRequested As Boolean
    Friend _resetRequested As Boolean
    ''' <summary>
    ''' Whether the stored transform started with the 175867 entry; the check box starts from it and
    ''' UpdateVariableInfo compares against it to detect a change.
    ''' </summary>
    Private Is_Trans_Active As Boolean

    Private Index As Integer
    ''' <summary>
    ''' Template of the function selected in FunctionsListBox, filled by that list's
    ''' SelectedIndexChanged handler and inserted by Btn_InsertFunction.
    ''' </summary>
    Private CurrentTransFormula As String
    Private Typed_TransformEmbedded As Boolean

    ''' <summary>
    ''' Variable being edited; its Transform is kept without the active prefix, so Reset restores
    ''' exactly the text first shown and UpdateVariableInfo compares against it.
    ''' </summary>
    Private VarInfo As ImportSettings.VarInfoType
    Private VariableList(), SortedVarList() As String

    Friend Function EditTransform(ByVal Index As Integer) As ImportSettings.VarInfoResult
        _isCompactMode = False

        Dim I As Integer = 3
        Dim DResult As System.Windows.Forms.DialogResult
        AppHelpers.PositionForm(CType(I, AppHelpers.FormPosition), AppContext.ChartFormFactory.ActiveForm(), Me)

        Me.Index = Index

        ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.All, Me.Index, VarInfo)

        ' A transform counts as active when its first character is the 175867 entry; the prefix is
        ' removed so the editor shows only the formula, and the flag remembers it.
        If Strings.Left(VarInfo.Transform, 1) = StringTable2.GetText(175867) Then
            Is_Trans_Active = True
            VarInfo.Transform = VarInfo.Transform.Remove(0, 1)
        Else
            Is_Trans_Active = False
        End If

        'Display the form
        DResult = Me.ShowDialog

        AppHelpers.Tick()

        ' Only OK writes through UpdateVariableInfo; the apply and reset paths write nothing and
        ' instead hand the edited text back in the result's Transform field, re-prefixed when the
        ' box is checked.
        If DResult = System.Windows.Forms.DialogResult.OK Then
            UpdateVariableInfo()

            EditTransform.VarInfoModificationCode = ImportSettings.VarTypeEnum.Transformation
        ElseIf _applyRequested Then

            ' Unlike UpdateVariableInfo, the prefix is added here even when the formula text is
            ' empty.
            EditTransform.VarInfoModificationCode = ImportSettings.VarTypeEnum.NewIfThenTransformation
            EditTransform.Transform = If(CheckBox_TransActive.Checked, StringTable2.GetText(175867), "") & RTB_Formula.Text

        ElseIf _resetRequested Then

            EditTransform.VarInfoModificationCode = ImportSettings.VarTypeEnum.NewRecodeTransformation
            EditTransform.Transform = If(CheckBox_TransActive.Checked, StringTable2.GetText(175867), "") & RTB_Formula.Text
        Else
            ' Plain cancel returns the same code as OK, but nothing has been written.
            EditTransform.VarInfoModificationCode = ImportSettings.VarTypeEnum.Transformation
        End If

        ' Dispose comes last because the branches above still read RTB_Formula and
        ' CheckBox_TransActive.
        Me.Dispose()
    End Function


    ''' <summary>
    ''' Compact entry: the caller supplies the text and labels, nothing is read from or written to
    ''' the variable store, and the result is the trimmed edited text on OK or the untouched input
    ''' otherwise.
    ''' </summary>
    Friend Function ShowTransformEditor(ByRef Owner As System.Windows.Forms.Form, ByVal Transform As String, ByVal Title As String, ByVal Label As String, ByVal Caption As String) As String

        _isCompactMode = True

        RTB_Formula.Tag = 725

        Dim I As Integer = 3
        Dim DResult As System.Windows.Forms.DialogResult
        AppHelpers.PositionForm(CType(I, AppHelpers.FormPosition), Owner, Me)

        ' Kept in VarInfo so the Load handler shows it and Reset can restore it.
        VarInfo.Transform = Transform
        Me.Text = Title
        Label_Title.Text = Label
        LabelNC8.Text = Caption

        'Display the form
        DResult = Me.ShowDialog

        If DResult = System.Windows.Forms.DialogResult.OK Then

            ShowTransformEditor = Trim(RTB_Formula.Text)
        Else
            ShowTransformEditor = VarInfo.Transform
        End If

        Me.Dispose()
    End Function

    Private Sub FunctionCatBox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FunctionCatBox.SelectedIndexChanged
        FunctionsListBox.Items.Clear()

        Dim N As Integer
        Dim I As Integer
        ' Category index 0 lists every function; any other index lists only functions whose
        ' Category equals it. Functions named by the 312981 entry are listed by Label and only at
        ' table positions 1 to 10; the rest show the formula text read through ReadFunctionInfo.
        I = FunctionCatBox.SelectedIndex
        For N = 1 To ReportSettings.FunctionCount
            If (I = ReportSettings.Functions(N).Category Or I = 0) Then
                If ReportSettings.Functions(N).Name = StringTable2.GetText(312981) Then
                    If N < 11 Then
                        FunctionsListBox.Items.Add(ReportSettings.Functions(N).Label)
                    End If
                Else
                    FunctionsListBox.Items.Add(ReadFunctionInfo(ReportSettings.Functions(N).Name, StringTable2.GetText(312988)))
                End If
            End If
        Next N

        ' Items.Clear left the index at -1, so this assignment raises
        ' FunctionsListBox.SelectedIndexChanged, which refreshes the help pane and
        ' CurrentTransFormula.
        FunctionsListBox.SelectedIndex = 0
        FunctionsListBox.Focus()
    End Sub

    Private Sub Btn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Btn_Reset.Click, Btn_Clear.Click, Btn_InsertFunction.Click, Btn_InsertVariable.Click, Btn_RenameResultVar.Click, Btn_IfThenTrans.Click, Btn_RecodeTrans.Click

        ' One handler serves seven buttons, told apart by control name.
        Dim ButtonName As String = CType(eventSender, System.Windows.Forms.Button).Name
        If ButtonName = Btn_Reset.Name Then

            ' Reset goes back to the text shown when the dialog opened, without the active prefix.
            RTB_Formula.Text = VarInfo.Transform
            RTB_Formula.Focus()

        ElseIf ButtonName = Btn_Clear.Name Then

            RTB_Formula.Clear()
            RTB_Formula.Focus()

        ElseIf ButtonName = Btn_InsertFunction.Name Then

            ' FuncProc 1 inserts the function template and selects its first argument so typing
            ' replaces it.
            ReplaceMarkedText(1, True, CurrentTransFormula)

        ElseIf ButtonName = Btn_InsertVariable.Name Then

            ' FuncProc 0 inserts the selected variable name with the 181313 entries removed.
            ReplaceMarkedText(0, False, Me.VariablesListBox.SelectedItem.ToString)

        ElseIf ButtonName = Btn_RenameResultVar.Name Then

            Dim thisform As New NameLabelFrm(Index, True)
            If thisform.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' After OK the name is re-read from ReportSettings.ColumnNames(Index), and the box
                ' is refreshed only when it now differs from VarInfo.Name.
                If ReportSettings.ColumnNames(Index) <> VarInfo.Name Then
                    VarInfo.Name = ReportSettings.ColumnNames(Index)
                    ResultVariableUpdate()
                End If
            End If

        ElseIf ButtonName = Btn_IfThenTrans.Name Then

            ' The flag is set before Cancel is clicked so it is already in place when
            ' EditTransform examines the result.
            _applyRequested = True
            Btn_Cancel.PerformClick()

        ElseIf ButtonName = Btn_RecodeTrans.Name Then
            _resetRequested = True
            Btn_Cancel.PerformClick()
        End If

    End Sub

    Private Sub InsertPopUpMenu_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip_Formula.Opening

        ' Menu items reflect the box state each time the menu opens; Paste is not changed here,
        ' and the click handler checks CanPaste itself.
        UndoToolStripMenuItem.Enabled = RTB_Formula.CanUndo
        RedoToolStripMenuItem.Enabled = RTB_Formula.CanRedo

        Dim bSelected As Boolean
        bSelected = Not (RTB_Formula.SelectedText() = "")
        CutToolStripMenuItem.Enabled = bSelected
        CopyToolStripMenuItem.Enabled = bSelected
        DeleteToolStripMenuItem.Enabled = bSelected

        bSelected = Not (RTB_Formula.Text = "")
        SelectAllToolStripMenuItem.Enabled = bSelected

    End Sub

    Private Sub InsertPopUpMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UndoToolStripMenuItem.Click, SelectAllToolStripMenuItem.Click, RedoToolStripMenuItem.Click, PasteToolStripMenuItem.Click, DeleteToolStripMenuItem.Click, CutToolStripMenuItem.Click, CopyToolStripMenuItem.Click

        Dim format As DataFormats.Format

        Try

            Select Case CType(eventSender, ToolStripMenuItem).Name
                Case UndoToolStripMenuItem.Name

                    If RTB_Formula.CanUndo Then
                        RTB_Formula.Undo()
                    End If

                Case RedoToolStripMenuItem.Name

                    If RTB_Formula.CanRedo() Then
                        RTB_Formula.Redo()
                    End If

                Case CutToolStripMenuItem.Name

                    If (RTB_Formula.SelectedText <> "") Then
                        RTB_Formula.Cut()
                    End If

                Case CopyToolStripMenuItem.Name

                    If (RTB_Formula.SelectedText <> "") Then
                        RTB_Formula.Copy()
                    End If

                Case PasteToolStripMenuItem.Name

                    ' Paste is limited to the plain text clipboard format, so no rich formatting
                    ' enters the formula.
                    format = DataFormats.GetFormat(DataFormats.Text)

                    If (RTB_Formula.CanPaste(format)) Then
                        RTB_Formula.Paste(format)
                    End If

                Case DeleteToolStripMenuItem.Name

                    If (RTB_Formula.SelectedText <> "") Then
                        ' Assigning an empty SelectedText removes the selection without touching
                        ' the clipboard, unlike Cut.
                        RTB_Formula.SelectedText = ""
                    End If

                Case SelectAllToolStripMenuItem.Name

                    RTB_Formula.SelectAll()
            End Select
        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds the 313033 entry, first limit, DefaultCode, the 50052 entry, second limit, then the
    ''' 36886 entry. With DoubleQ, blank limits become the placeholder entries 312993 and 313016;
    ''' without it, two blank limits give an empty string, while a single blank limit stays blank.
    ''' </summary>
    Private Function MakeTxString(ByVal Lim1 As String, ByVal Lim2 As String, Optional ByVal DoubleQ As Boolean = True) As String

        Lim1 = Trim(Lim1)
        Lim2 = Trim(Lim2)
        If DoubleQ Then
            If Lim1 = "" Then
                Lim1 = StringTable2.GetText(312993)
            End If
            If Lim2 = "" Then
                Lim2 = StringTable2.GetText(313016)
            End If
        Else
            If Lim1 = "" And Lim2 = "" Then
                MakeTxString = ""
                Exit Function
            End If
        End If

        If InStr(Lim1, ValueModule.DefaultCode) <> 0 Then
            Lim1 = StringTable2.GetText(37187) & Lim1 & StringTable2.GetText(36886)
        End If

        If InStr(Lim2, ValueModule.DefaultCode) <> 0 Then
            Lim2 = StringTable2.GetText(37187) & Lim2 & StringTable2.GetText(36886)
        End If

        MakeTxString = StringTable2.GetText(313033) & Lim1 & ValueModule.DefaultCode & StringTable2.GetText(50052) & Lim2 & StringTable2.GetText(36886)
    End Function

    ''' <summary>
    ''' Reverse of MakeTxString: on a match Lim1 and Lim2 receive the two trimmed fields, with the
    ''' placeholder entries turned back into blanks; text failing any check leaves both limits
    ''' blank.
    ''' </summary>
    Private Sub UpdateTx(ByVal Tx As String, ByRef Lim1 As String, ByRef Lim2 As String)
        Dim Ar(), Tstr As String
        Dim M As Integer

        Tstr = Strings.Left(Tx, 6)
        ReDim Ar(0)

        ' Checks in order: the six-character prefix (compared after UCase), the 37187 entry right
        ' after it, the 36886 entry at the end, then exactly two fields from the split.
        If UCase(Tstr) = StringTable2.GetText(313048) Then
            Tx = Strings.Right(Tx, Tx.Length - 6)

            If Strings.Left(Tx, 1) = StringTable2.GetText(37187) Then
                Tx = Strings.Right(Tx, Tx.Length - 1)

                If Strings.Right(Tx, 1) = StringTable2.GetText(36886) Then
                    Tx = Strings.Left(Tx, Tx.Length - 1)
                    ' Ar is refilled by ParseOnIfThenSeparator; the fields are read from indexes 1
                    ' and 2.
                    M = ParseOnIfThenSeparator(Tx, Ar)

                    If M = 2 Then
                        Lim1 = Trim(Ar(1))
                        Lim2 = Trim(Ar(2))

                        If UCase(Lim1) = StringTable2.GetText(312993) Then
                            Lim1 = ""
                        End If

                        If UCase(Lim2) = StringTable2.GetText(313016) Then
                            Lim2 = ""
                        End If
                        Exit Sub
                    End If
                End If
            End If
        End If

        Lim1 = ""
        Lim2 = ""
    End Sub

    ''' <summary>
    ''' Copies S into ThisBuf with unquoted DefaultCode swapped for the 313061 separator and the
    ''' outermost 37187/36886 pair swapped for the 313064 and 175692 markers. It then passes those
    ''' markers to FormatHelpers.ReplaceStrViaLookup and splits on the separator with
    ''' LineParser.GetColumnCount, which fills Ary and gives the returned count.
    ''' </summary>
    Public Function ParseOnIfThenSeparator(ByVal S As String, ByRef Ary() As String) As Integer
        Dim ChToTest As String
        Dim Q, CommaFlag As Boolean
        Dim SLen, FieldCount, QuoteDepth, RecursiveDepth As Integer
        Dim F2 As Integer
        Dim StringQFlag As Boolean
        Dim ThisBuf As String

        ThisBuf = ""
        SLen = S.Length

        For F2 = 1 To SLen

            ChToTest = Mid(S, F2, 1)
            ' A quote outside a quoted run opens one at depth 1. Inside a run, a quote adds a
            ' level until the run holds an ordinary character, and after that it removes one;
            ' depth 0 ends the run. StringQFlag is never cleared, so in later runs the first quote
            ' after the opening one closes it.
            If ChToTest = StringTable2.GetText(175864) Then
                If Q Then
                    If Not StringQFlag Then
                        QuoteDepth = QuoteDepth + 1

                    Else
                        QuoteDepth = QuoteDepth - 1
                    End If

                    If QuoteDepth = 0 Then
                        Q = False

                    End If
                Else
                    Q = True

                    QuoteDepth = 1

                End If

                ThisBuf = ThisBuf & StringTable2.GetText(175864)

            ElseIf ChToTest = ValueModule.DefaultCode Then
                ' Only quoting keeps DefaultCode in its field; bracket depth plays no part in this
                ' branch.
                If Q Or CommaFlag Then
                    ThisBuf = ThisBuf & ChToTest

                Else
                    ThisBuf = ThisBuf & StringTable2.GetText(313061)

                End If

            ElseIf ChToTest = StringTable2.GetText(37187) Then
                If Q Then
                    ThisBuf = ThisBuf & ChToTest

                Else
                    ' Only the outermost opening bracket is marked; inner ones are copied and
                    ' counted so the matching close can be found.
                    If RecursiveDepth > 0 Then
                        RecursiveDepth = RecursiveDepth + 1

                        ThisBuf = ThisBuf & ChToTest

                    Else
                        RecursiveDepth = 1

                        ThisBuf = ThisBuf & StringTable2.GetText(313064)

                    End If
                End If

            ElseIf ChToTest = StringTable2.GetText(36886) Then
                If Q Then
                    ThisBuf = ThisBuf & ChToTest

                ElseIf RecursiveDepth = 1 Then
                    RecursiveDepth = 0

                    ThisBuf = ThisBuf & StringTable2.GetText(175692)

                Else
                    RecursiveDepth = RecursiveDepth - 1

                    ThisBuf = ThisBuf & ChToTest

                End If
            Else
                If Q Then
                    StringQFlag = True

                    ThisBuf = ThisBuf & ChToTest

                Else
                    ThisBuf = ThisBuf & ChToTest

                End If
            End If
        Next

        FormatHelpers.ReplaceStrViaLookup(ThisBuf, StringTable2.GetText(313064))
        FormatHelpers.ReplaceStrViaLookup(ThisBuf, StringTable2.GetText(175692))

        FieldCount = LineParser.GetColumnCount(ThisBuf, StringTable2.GetText(313061), Ary)
        Return FieldCount
    End Function

    Private Sub TransformEditFrm_Load() Handles MyBase.Load

        ' The function table is loaded whenever LoadedFunctionCount is still 0 at form load.
        If ReportSettings.LoadedFunctionCount = 0 Then FormulaHelpers.LoadFunctions()

        AppHelpers.ExpandFixedWidthTextBox(TB_ResultVar, AppHelpers.TextBoxSizing.Expand)
        ' VarInfo.Transform is already stripped of the active prefix by EditTransform, or is the
        ' caller's text in compact mode.
        RTB_Formula.Text = VarInfo.Transform

        If Is_Trans_Active Then
            CheckBox_TransActive.Checked = True
        Else
            CheckBox_TransActive.Checked = False
        End If


        If _isCompactMode Then
            Me.Panel_Title.Visible = False
            Me.Panel_ResultVar.Visible = False
            ' The function list grows by the type-change panel's height plus 2, and the form
            ' shrinks by the title and result-variable panel heights.
            Me.FunctionsListBox.Height = Me.FunctionsListBox.Height + (Panel_ChangeTransType.Height + 2)
            Me.Panel_ChangeTransType.Visible = False
            Me.Height = Me.Height - Panel_Title.Height
            Me.Height = Me.Height - Panel_ResultVar.Height

        Else
            ResultVariableUpdate()
        End If

        VariablesListBox.Items.Clear()
        ' Fills both the unsorted and sorted variable arrays; the list box uses whichever matches
        ' the shared ascending setting, which CB_Sorted mirrors.
        ExportHelpers.AppendVariableLines(VariableList, SortedVarList, False, ImportSettings.VariableField.Column2)

        CB_Sorted.Checked = ReportSettings.IsAscending

        If ReportSettings.IsAscending Then
            AppHelpers.MakeList(Me.VariablesListBox, SortedVarList, 1, ReportSettings.SortColumnIndex)
        Else
            AppHelpers.MakeList(Me.VariablesListBox, VariableList, 1, ReportSettings.SortColumnIndex)
        End If

        FunctionCatBox.Items.Clear()
        AppHelpers.MakeCombo(Me.FunctionCatBox, ReportSettings.Messages, 429, 9)

        ' After the clear this selection raises the category handler, which fills the function
        ' list, which in turn fills the help pane; this chain populates the whole function side of
        ' the form.
        FunctionCatBox.SelectedIndex = 0
        VariablesListBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Reads one key from the profile file at ReportSettings.AppPath plus the 313067 entry through
    ''' GetPrivateProfileString, using a 500-character buffer with room for 499. The returned count
    ''' cuts the buffer, so a missing key or a failed call gives an empty string. For the 312988 and
    ''' 313106 keys, the 76844 and 37146 entries are replaced with ValueModule.Separator and
    ''' DefaultCode.
    ''' </summary>
    Private Function ReadFunctionInfo(ByRef FunctionName As String, ByRef InfoKey As String) As String

        Dim Length As Integer
        Dim buf As String = Space(500)

        Try
            Length = DpiScaler.GetPrivateProfileString(FunctionName, InfoKey, "", buf, 499, ReportSettings.AppPath & StringTable2.GetText(313067))
        Catch ex As Exception
            Length = 0
        End Try

        buf = Trim(Strings.Left(buf, Length))
        Select Case InfoKey
            Case StringTable2.GetText(312988), StringTable2.GetText(313106)
                buf = buf.Replace(StringTable2.GetText(76844), ValueModule.Separator)
                buf = buf.Replace(StringTable2.GetText(37146), ValueModule.DefaultCode)
        End Select

        Return buf
    End Function

    Private Sub FunctionsListBox_SelectedIndexChanged() Handles FunctionsListBox.SelectedIndexChanged
        Dim N As Integer
        Dim Notes As RichTextHelper.FormattedText
        Dim FunctionName As String = CStr(FunctionsListBox.SelectedItem)

        ' List items show formula text; the section name is the part before the first 37187 entry,
        ' and the whole item is used when that entry is missing or first. Three names are then
        ' mapped to other section names.
        N = InStr(FunctionName, StringTable2.GetText(37187))
        If N > 1 Then
            FunctionName = Strings.Left(FunctionName, N - 1)
            If FunctionName = StringTable2.GetText(313111) Then
                FunctionName = StringTable2.GetText(313120)
            ElseIf FunctionName = StringTable2.GetText(313127) Then
                FunctionName = StringTable2.GetText(313136)
            ElseIf FunctionName = StringTable2.GetText(313143) Then
                FunctionName = StringTable2.GetText(313152)
            End If
        End If

        Dim Info, ArgName As String
        Dim M As Integer

        ' The help text is built as formula, description (313166), the 313171 and 313184 headings,
        ' one line per argument, then the 313106 section only when it is non-empty.
        CurrentTransFormula = ReadFunctionInfo(FunctionName, StringTable2.GetText(312988))
        Notes.Text = StringTable2.GetText(313159) & CurrentTransFormula & StringTable2.GetText(175687)
        Info = ReadFunctionInfo(FunctionName, StringTable2.GetText(313166))
        Notes.Text = Notes.Text & Info & StringTable2.GetText(175687)
        Notes.Text = Notes.Text & StringTable2.GetText(313171)
        Notes.Text = Notes.Text & StringTable2.GetText(313184)

        Info = ReadFunctionInfo(FunctionName, StringTable2.GetText(175859))
        ' The count key holds a number; a missing key ("") counts as no arguments.
        N = CInt(Val(Info))
        ' At most four arguments are listed. Example: a count of 2 reads arguments 1 and 2 and
        ' exits at M = 3; a count of 7 still stops after 4.
        For M = 1 To 4
            If N < M Then Exit For
            ArgName = ReadFunctionInfo(FunctionName, StringTable2.GetText(166492) & CStr(M))
            FormatHelpers.ReplaceStrViaLookup(ArgName, StringTable2.GetText(280605))
            Info = ReadFunctionInfo(FunctionName, StringTable2.GetText(2547) & CStr(M))
            FormatHelpers.ReplaceStrViaLookup(Info, StringTable2.GetText(280605))
            Notes.Text = Notes.Text & StringTable2.GetText(313217) & ArgName & StringTable2.GetText(50052) & Info & StringTable2.GetText(175687)
        Next

        Info = ReadFunctionInfo(FunctionName, StringTable2.GetText(313106))
        FormatHelpers.ReplaceStrViaLookup(Info, StringTable2.GetText(280605))
        If Len(Info) > 0 Then
            Notes.Text = Notes.Text & StringTable2.GetText(313171)
            Notes.Text = Notes.Text & StringTable2.GetText(313224)
            Notes.Text = Notes.Text & StringTable2.GetText(313253) & Info
        End If

        RichTextHelper.ShowFormattedText(RichTextBox_Formulas, Notes)
        RichTextBox_Formulas.Refresh()
    End Sub

    ''' <summary>
    ''' Replaces the formula box selection with VariableName after adjusting it by FuncProc, then
    ''' either selects part of the inserted text or leaves the caret after it.
    ''' </summary>
    Private Sub ReplaceMarkedText(ByVal FuncProc As Integer, Optional ByVal SelectInsertedString As Boolean = False, Optional ByVal VariableName As String = "")

        Dim St, En, SelLen, SelStart, AdjLen, SepPos, ArgStart As Integer
        Dim Last_f1 As Integer
        Dim Last_f2 As Integer


        With RTB_Formula
            St = .SelectionStart
            ' A trailing 50052 entry is dropped from the selection so that character survives the
            ' replacement.
            If Strings.Right(.SelectedText, 1) = StringTable2.GetText(50052) Then
                .SelectionLength = .SelectionLength - 1
            End If
            ' Computed from the length before case 0 trims and strips VariableName; when case 1
            ' finds no argument, the caret ends here after the insert.
            SelStart = St + Len(VariableName)
            Select Case FuncProc
                Case 0
                    VariableName = Trim(Replace(VariableName, StringTable2.GetText(181313), ""))

                Case 1
                    VariableName = Trim(VariableName)

                    ' The first argument starts after the first 37187 entry and ends before the
                    ' first 36886 entry, or earlier at a 37146 or 76844 entry before that close.
                    ' Example: open at 5, 37146 at 8, close at 12 gives ArgStart 6 and En 7, so
                    ' SelStart = St + 5 and SelLen = 2.
                    Last_f1 = InStr(VariableName, StringTable2.GetText(37187))
                    Last_f2 = InStr(VariableName, StringTable2.GetText(36886))
                    AdjLen = InStr(VariableName, StringTable2.GetText(37146))
                    SepPos = InStr(VariableName, StringTable2.GetText(76844))

                    If Last_f1 > 0 Then
                        ArgStart = Last_f1 + 1
                    Else
                        ArgStart = 1
                    End If
                    If Last_f2 > 0 Then
                        En = Last_f2 - 1
                    Else
                        En = Len(VariableName)
                    End If

                    If AdjLen > 0 AndAlso AdjLen < Last_f2 Then
                        En = AdjLen - 1
                    End If

                    If SepPos > 0 AndAlso SepPos < Last_f2 AndAlso SepPos <= En Then
                        En = SepPos - 1
                    End If

                    ' Without an opening entry ArgStart stays 1, so SelLen stays 0 and nothing is
                    ' selected.
                    If En > 1 And ArgStart > 1 Then
                        If En >= ArgStart Then
                            SelStart = St + ArgStart - 1
                            SelLen = En - ArgStart + 1
                        End If
                    End If

                Case 2

                Case 3

                    VariableName = FormatHelpers.ChangeReservedWords(.SelectedText, False)

                Case 4

                    VariableName = StringTable2.GetText(37187) & .SelectedText & StringTable2.GetText(36886)

            End Select

            ' Assigning SelectedText replaces the selection, or inserts at the caret when nothing
            ' is selected.
            .SelectedText = VariableName

            If SelectInsertedString Then
                .SelectionStart = SelStart
                .SelectionLength = SelLen

            Else
                .SelectionLength = 0

            End If
            .Focus()
            .ScrollToCaret()
        End With
    End Sub

    ''' <summary>Shows the name of the variable whose transformation is edited.</summary>
    Private Sub ResultVariableUpdate()
        TB_ResultVar.Text = VarInfo.Name
    End Sub

    ''' <summary>
    ''' Compares the trimmed text, minus the 313260 and 175664 entries, with the original, and the
    ''' check box with the original active flag. Only when either changed is a CellRangeUndoAction
    ''' performed on the active spread's UndoManager, so an unchanged edit writes nothing.
    ''' </summary>
    Private Sub UpdateVariableInfo()
        Dim Vx As ImportSettings.VarInfoType

        Vx.Transform = Replace(Trim(RTB_Formula.Text), StringTable2.GetText(313260), "")
        Vx.Transform = Replace(Vx.Transform, StringTable2.GetText(175664), "")

        Dim ChangeFlag As Boolean
        If Vx.Transform <> VarInfo.Transform Then
            ChangeFlag = True
        End If

        If CheckBox_TransActive.Checked <> Is_Trans_Active Then
            ChangeFlag = True
        End If

        ' An empty formula is stored without the prefix even when the box is checked, though
        ' toggling the box alone still counts as a change.
        If Vx.Transform <> "" Then
            If CheckBox_TransActive.Checked Then
                Vx.Transform = StringTable2.GetText(175867) & Vx.Transform
            End If
        End If

        If ChangeFlag Then
            Dim VIChange As New CellRangeUndoAction(ImportSettings.VariableField.Header2, Me.Index, Vx)
            AppContext.ChartFormFactory.ActiveForm().ActiveSpread().UndoManager.PerformUndoAction(VIChange)
        End If
    End Sub
End Class
End Namespace

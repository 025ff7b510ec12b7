' Validates the active chart form's filter conditions, marks the failing ones in its grids, and
' converts statements into text that uses column labels. ValidateConditions builds each condition
' string, joins them into one statement and parses it into slot 0 of the context's CalcStates and
' EvalContexts. If that parse fails, it parses each condition on its own to find the faulty ones,
' which it paints through PaintConditionCells and reports in a message box. RunValidationAndReport
' calls ValidateConditions and picks the next mode from its result. ConvertStatement calls none of
' the other methods shown.
Namespace Charting
Partial Module ConditionChecker

    ''' <summary>
    ''' Colours the cells that mark a variable's condition in both grids. DataSheet holds variables
    ''' along the columns of row 8 and VarInfoSheet along the rows of column 8, so variable 3 maps
    ''' to DataSheet(8, 2) and VarInfoSheet(2, 8). A varNo of 0 uses the separate cell at
    ''' DataSheet(9, 0) and VarInfoSheet(0, 9), and a negative varNo resets all of them. hasError
    ''' picks red; otherwise the colour is Color.Empty.
    ''' </summary>
    Public Sub PaintConditionCells(ByVal varNo As Integer, ByVal hasError As Boolean)
        Dim wasLoaded As Boolean
        Dim cellColor, defaultColor As System.Drawing.Color

        ' The loaded flag is saved and held False while cells are recoloured, then restored. Code
        ' that checks it during these writes sees False, and the caller's value is kept.
        wasLoaded = AppContext.ChartFormFactory.ActiveForm.GrdFrmLoadedFlag
        AppContext.ChartFormFactory.ActiveForm.GrdFrmLoadedFlag = False

        If varNo < 0 Then
            AppContext.ChartFormFactory.ActiveForm.DataSheet.Cells(9, 0).ForeColor = defaultColor
            AppContext.ChartFormFactory.ActiveForm.VarInfoSheet.Cells(0, 9).ForeColor = defaultColor

            ' The reset covers row 8 from column 0 to SortColumnIndex - 1, plus the matching rows
            ' in VarInfoSheet. Variables at or beyond SortColumnIndex keep their colour.
            AppContext.ChartFormFactory.ActiveForm.DataSheet.Cells(8, 0, 8, ReportSettings.SortColumnIndex - 1).ForeColor = defaultColor
            AppContext.ChartFormFactory.ActiveForm.VarInfoSheet.Cells(0, 8, ReportSettings.SortColumnIndex - 1, 8).ForeColor = defaultColor
        Else

            If hasError Then
                cellColor = System.Drawing.Color.Red
            Else
                cellColor = System.Drawing.Color.Empty
            End If

            If varNo > 0 Then
                AppContext.ChartFormFactory.ActiveForm.DataSheet.Cells(8, varNo - 1).ForeColor = cellColor
                AppContext.ChartFormFactory.ActiveForm.VarInfoSheet.Cells(varNo - 1, 8).ForeColor = cellColor
            Else
                AppContext.ChartFormFactory.ActiveForm.DataSheet.Cells(9, 0).ForeColor = cellColor
                AppContext.ChartFormFactory.ActiveForm.VarInfoSheet.Cells(0, 9).ForeColor = cellColor
            End If
        End If

        AppContext.ChartFormFactory.ActiveForm.GrdFrmLoadedFlag = wasLoaded

    End Sub


    ''' <summary>
    ''' Returns True, and sets Context.ConditionsValid, only when the combined filter statement
    ''' parses. Having no conditions, or passing skipParse, leaves status 0, so the result is False
    ''' and no message is shown. On a parse failure or an exception, control jumps to ErrLbL, which
    ''' reports the problem and then jumps back to BackHere, so both paths set ConditionsValid the
    ''' same way.
    ''' </summary>
    Public Function ValidateConditions(Optional ByVal skipParse As Boolean = False, Optional ByVal showMessage As Boolean = True) As Boolean
        ' Starting capacity of valueRecords. It grows below when parsed variables plus referenced
        ' columns exceed it.
        Dim maxVars As Integer = 100
        Dim caughtError, duplicateError As Boolean
        Dim errorList As String
        Dim fatalError As Boolean
        Dim errorCount As Integer
        Dim condVars() As Integer

        With AppContext.ChartFormFactory.ActiveForm
            Try
                If ReportSettings.ParseMode = 0 Then
                    FormulaHelpers.InitializeTables()
                End If
                ' Show the user an hour glass (again)
                Cursor.Current = Cursors.WaitCursor

                ' Reset DataEditStep to 0
                ReportSettings.DataEditStep = 0

                ' Parse conditions which contain proc options.
                ' If the proc options are stale, go back and reparse the statement
                If .Context.ProcOptionsParsed = False Or _
                    AppContext.ChartFormFactory.ActiveForm.IsSelectionMode = True Then
                    BuildVariableFilters(.Context.Filter)
                End If

                ' Clears earlier error colours so that only the conditions failing in this run end
                ' up red.
                PaintConditionCells(-1, False)

                .Context.Filter.HasError = False

                ' The state slots exist before the branches: the branch without conditions writes slot 0 too.
                ReDim .Context.CalcStates(0)
                ReDim .Context.EvalContexts(0)
                ' Parse conditions
                If .Context.Filter.NumConditions > 0 And skipParse = False Then

                    ' EvalContexts(0) is reset to an empty evaluation context whose variable range
                    ' ends at the last data column.
                    ReDim .Context.EvalContexts(0).valueRecords(maxVars)
                    .Context.EvalContexts(0).capacity = 500
                    .Context.EvalContexts(0).status = 0
                    .Context.EvalContexts(0).varNoMax = ExportHelpers.GetLastDataColumn()
                    .Context.EvalContexts(0).varNoEnd = .Context.EvalContexts(0).varNoMax

                    .Context.CalcStates(0).ErrorText = ""
                    .Context.CalcStates(0).StatusCode = 0

                    If .Context.Filter.NumConditions > 0 Then

                        Dim cond As Integer
                        For cond = 1 To .Context.Filter.NumConditions
                            ' Each condition is rendered in the standard format and stored back,
                            ' because both the combined statement and the per-condition check at
                            ' ErrLbL parse these strings.
                            .Context.Filter.Conditions(cond).ConditionString = _
                                BuildFilterCondition(.Context.Filter.Conditions(cond), ImportSettings.ConditionFormat.Standard)
                        Next

                        ' Check if error in condition statement
                        RebuildStatement(.Context.Filter)
                    End If

                    ' An empty normalised statement skips parsing and leaves status 0, so the
                    ' function returns False.
                    .Context.CalcStates(0).formula = FormulaParser.NormalizeFormula(.Context.Filter.Statement)

                    If .Context.CalcStates(0).formula <> "" Then

                        FormulaParser.ParseFormula(.Context.CalcStates(0), .Context.EvalContexts(0))

                        ' Either a non-empty ErrorText or a non-zero StatusCode counts as a
                        ' failure.
                        If (Len(.Context.CalcStates(0).ErrorText) > 0 Or _
                            .Context.CalcStates(0).StatusCode <> 0) Then

                            GoTo ErrLbL
                        Else

                            ' Example: a varCount of 80 and a ColumnCount of 30 exceed 100, so
                            ' maxVars becomes 100 + 80 + 30 + 50 = 260 before the columns are
                            ' appended.
                            If (.Context.EvalContexts(0).varCount + _
                                .Context.CalcStates(0).ColumnCount) > maxVars Then
                                maxVars = maxVars + .Context.EvalContexts(0).varCount + .Context.CalcStates(0).ColumnCount + 50
                                ReDim Preserve .Context.EvalContexts(0).valueRecords(maxVars)
                            End If

                            Dim v As Integer
                            ' Each column the formula references is appended after the parsed
                            ' variables as a text-or-numeric record, from index varCount + 1
                            ' onward; element 0 is not filled here.
                            For v = 1 To .Context.CalcStates(0).ColumnCount
                                .Context.EvalContexts(0).varCount = .Context.EvalContexts(0).varCount + 1
                                .Context.EvalContexts(0).valueRecords(.Context.EvalContexts(0).varCount).VarNo = .Context.CalcStates(0).ColumnList(v)
                                .Context.EvalContexts(0).valueRecords(.Context.EvalContexts(0).varCount).InternalType = BRAVATRO.Enums._InternalType.TextOrNumeric
                            Next


                            ' Trim the size of the Var array
                            If .Context.EvalContexts(0).varCount > 0 Then
                                ' Shrinks the array to varCount + 1 slots (index 0 to varCount).
                                ' With no variables, the larger array is kept.
                                ReDim Preserve .Context.EvalContexts(0).valueRecords(.Context.EvalContexts(0).varCount)
                            End If

                            ' A non-positive end falls back to the last data column.
                            If .Context.EvalContexts(0).varNoEnd <= 0 Then
                                .Context.EvalContexts(0).varNoEnd = .Context.EvalContexts(0).varNoMax
                            End If

                            ' Status 1 is the only success marker set here; ConditionsValid is
                            ' derived from status > 0 at BackHere.
                            .Context.EvalContexts(0).status = 1
                        End If
                    Else
                        .Context.EvalContexts(0).status = 0
                    End If
                Else
                    .Context.EvalContexts(0).varCount = 0
                    .Context.EvalContexts(0).status = 0
                End If

                ' Restore the default cursor
                Cursor.Current = Cursors.Default

            Catch ex As Exception

                Cursor.Current = Cursors.Default

                ' caughtError tells ErrLbL to report the exception text instead of parsing the
                ' conditions one by one.
                caughtError = True

                ' Pickup the error
                .Context.CalcStates(0).ErrorText = ex.Message
                .Context.EvalContexts(0).status = 0 ' no good

                GoTo ErrLbL
            End Try

BackHere:

            ' Return a good status to success
            .Context.ConditionsValid = (.Context.EvalContexts(0).status > 0)
            Return .Context.ConditionsValid

' Reached only after a failure. Each condition is parsed on its own, reusing slot 0, to flag which
' ones are wrong and to build a numbered list of their errors.
ErrLbL:
            ' Check each condition statement
            ReDim condVars(.Context.Filter.NumConditions)

            If Not caughtError Then

                Dim cond As Integer
                Dim prior As Integer

                For cond = 1 To .Context.Filter.NumConditions

                    ' Get the Var No for the Condition
                    If .Context.Filter.Conditions(cond).ConditionType = ImportSettings.ConditionKind.None2 Then
                        ' Conditions without a variable map to 0, which PaintConditionCells draws
                        ' in its dedicated cell.
                        condVars(cond) = 0 ' No Var 
                    Else
                        condVars(cond) = ExportHelpers.FindVariableIndex(.Context.Filter.Conditions(cond).VarName)
                    End If

                    .Context.Filter.Conditions(cond).HasError = False
                    .Context.CalcStates(0).ErrorText = ""
                    .Context.CalcStates(0).StatusCode = 0

                    .Context.CalcStates(0).formula = FormulaParser.NormalizeFormula(.Context.Filter.Conditions(cond).ConditionString)
                    If .Context.CalcStates(0).formula <> "" Then

                        FormulaParser.ParseFormula(.Context.CalcStates(0), .Context.EvalContexts(0))

                        If (Len(.Context.CalcStates(0).ErrorText) > 0 Or _
                            .Context.CalcStates(0).StatusCode <> 0) Then

                            .Context.Filter.Conditions(cond).HasError = True
                            errorCount = errorCount + 1
                            If errorList = "" Then
                                errorList = errorCount & StringTable2.GetText(278099) & .Context.CalcStates(0).ErrorText
                            Else
                                ' Errors are numbered in the order they are found. The third
                                ' failing condition gets number 3 in the list, whatever its
                                ' position among all conditions.
                                errorList = errorList & StringTable2.GetText(175687) & errorCount & StringTable2.GetText(278099) & .Context.CalcStates(0).ErrorText
                            End If

                            If .Context.CalcStates(0).StatusCode <> 0 Then
                                ' A non-zero StatusCode marks a fatal error. The message then
                                ' shows one general text in place of the per-condition list.
                                fatalError = True
                            End If
                        End If
                    End If

                    ' Check if a prior condition has the same error
                    duplicateError = False
                    ' If an earlier condition on the same variable already failed, this one is not
                    ' painted, so a later condition that parses cleanly cannot reset that
                    ' variable's red cell. Example: conditions 1 and 2 both test variable 4;
                    ' condition 1 fails and condition 2 passes, so the cell stays red.
                    For prior = 1 To cond - 1
                        If condVars(cond) = condVars(prior) AndAlso .Context.Filter.Conditions(prior).HasError Then
                            duplicateError = True
                            Exit For
                        End If
                    Next

                    If Not duplicateError Then
                        PaintConditionCells(condVars(cond), .Context.Filter.Conditions(cond).HasError)
                    End If
                Next
            Else
                errorList = .Context.CalcStates(0).ErrorText
            End If

            ' Restore the default cursor
            Cursor.Current = Cursors.Default

            ' No message is shown in selection mode or when showMessage is False. The error flags
            ' below are still set either way.
            If Not AppContext.ChartFormFactory.ActiveForm.IsSelectionMode And showMessage = True Then

                Dim msg As String

                If Not AppContext.ChartFormFactory.ActiveForm._isApplyingFilter Then
                    msg = StringTable2.GetText(517464)
                Else
                    msg = StringTable2.GetText(517565)
                End If

                msg = msg & StringTable2.GetText(517695) & .Context.Filter.Statement & StringTable2.GetText(278581)
                msg = msg & StringTable2.GetText(517716)

                If fatalError = True Then
                    msg = msg & StringTable2.GetText(517737)
                Else
                    If errorList <> "" Then
                        msg = msg & errorList & StringTable2.GetText(278581)
                    Else
                        msg = msg & StringTable2.GetText(517826)
                    End If
                End If

                msg = msg & StringTable2.GetText(517951)
                msg = msg & StringTable2.GetText(518054)
                msg = msg & StringTable2.GetText(518143)
                msg = msg & StringTable2.GetText(518242)

                Windows.Forms.MessageBox.Show(msg, StringTable2.GetText(518283), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)

                ' Show the Var Information
                If AppContext.ChartFormFactory.ActiveForm.VarInfoShowingFlag = False Then
                    ' The variable information view is brought up when it is not already showing.
                    AppContext.ChartFormFactory.ActiveForm.ShowVarInfo()

                End If
            End If

            ' Forces failure even if every per-condition parse succeeded, then returns through
            ' BackHere so ConditionsValid is set False.
            .Context.EvalContexts(0).status = 0
            .Context.Filter.HasError = True
            GoTo BackHere
        End With
    End Function

    ''' <summary>
    ''' Runs a full validation with messages. On success it enters edit mode when verbose, when
    ''' output is hidden or when SelectionCache.Mode is 1; otherwise it shows the report. It then
    ''' records command 5020. On failure it calls SetEditMode with the Verbose flag.
    ''' </summary>
    Public Sub RunValidationAndReport()

        If ValidateConditions(False, True) Then

            If AppContext.ChartFormFactory.ActiveForm.Context.Verbose Or Not AppContext.ChartFormFactory.ActiveForm.Context.ShowOutput Or ReportSettings.SelectionCache.Mode = 1 Then

                SetEditMode(True, False)
            Else

                ' Not verbose
                ShowReport()
            End If


            MacroRecorder.RecordCommand(5020)

        Else

            SetEditMode(AppContext.ChartFormFactory.ActiveForm.Context.Verbose, False)
        End If


    End Sub


    ''' <summary>
    ''' Turns a statement into text with column labels. With an empty statement, it scans text one
    ''' character at a time, groups runs of A-Z letters and variable references into parts, and
    ''' joins the kept parts. Otherwise it replaces each marker-plus-number reference for the first
    ''' numVars entries of varNos with that column's label. Either way the result is trimmed,
    ''' trailing copies of one configured character are removed, and a configured prefix is added.
    ''' </summary>
    Public Function ConvertStatement(ByVal text As String, ByVal statement As String, ByVal numVars As Integer, ByVal varNos() As Integer) As String
        Dim varDigits, parts() As String, ch As String
        Dim isLetter As Boolean
        Dim textLen As Integer
        Dim partCount As Integer

        If statement = "" Then

            ' Split the text into parts
            partCount = 1
            ReDim parts(partCount)
            textLen = Len(text)
            Dim pos, code, idx As Integer
            Dim afterLetter As Boolean
            ' afterLetter records that the current part has started with a letter. Only then does
            ' the marker character begin a variable reference.
            For pos = 1 To textLen

                isLetter = False

                ch = Mid(text, pos, 1)
                For code = 65 To 90    ' A-Z
                    If ch = Chr(code) Then
                        parts(partCount) = parts(partCount) & ch
                        isLetter = True
                        afterLetter = True
                        Exit For
                    End If
                Next

                If isLetter = False Then
                    ' Place in new part
                    If InStr(StringTable2.GetText(518308), ch) > 0 Or afterLetter = False Then
                        partCount = partCount + 1
                        ReDim Preserve parts(partCount)

                        afterLetter = False
                    ElseIf ch = StringTable2.GetText(498776) And afterLetter = True Then

                        ' Skip a place right away
                        pos = pos + 1
                        ch = Mid(text, pos, 1)

                        varDigits = ""
                        While InStr(StringTable2.GetText(518331), ch) > 0
                            varDigits = varDigits & ch
                            pos = pos + 1
                            ' Stops at the end of the text. pos is then textLen + 1, and the
                            ' decrement below lets the For loop finish.
                            If pos > textLen Then Exit While
                            ch = Mid(text, pos, 1)
                        End While

                        ' Place the variable's label in
                        parts(partCount) = parts(partCount) & ReportSettings.ColumnLabels(CInt(varDigits))

                        ' Decrement since will be incremented on the for loop.
                        pos = pos - 1
                    Else
                        parts(partCount) = parts(partCount) & ch
                    End If
                End If

            Next

            For idx = 1 To partCount
                ' Empty parts, and parts equal to one configured text, are left out. Each kept
                ' part is followed by a configured joiner.
                If parts(idx) <> "" And parts(idx) <> StringTable2.GetText(276859) Then
                    ConvertStatement = ConvertStatement & parts(idx) & StringTable2.GetText(280137)
                End If
            Next
        Else

            Dim k As Integer
            ConvertStatement = statement
            ' varNos is read from index 1, so it must hold at least numVars + 1 elements.
            For k = 1 To numVars
                ConvertStatement = Replace(ConvertStatement, StringTable2.GetText(498776) & CStr(varNos(k)), ReportSettings.ColumnLabels(varNos(k)))
            Next

        End If

        ' Trim
        ConvertStatement = Trim(ConvertStatement)

        ' Removes trailing copies of one configured character, however many there are.
        Do While Right(ConvertStatement, 1) = StringTable2.GetText(37146)
            ConvertStatement = ConvertStatement.Remove(ConvertStatement.Length - 1, 1)
        Loop

        ' The statement parameter is reused to hold the prefixed result.
        statement = StringTable2.GetText(518352)
        statement = statement & ConvertStatement
        Return statement
    End Function


End Module
End Namespace

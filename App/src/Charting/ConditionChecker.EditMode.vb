' Applies a row filter to the active chart form's data grid and keeps the grid and filter controls
' in step with it. SetEditMode switches the filter on or off and updates the menu item, button,
' checkbox and indicator. When a statement exists, it also marks column headers through
' ApplyColumnRenderers and calls ShowGridRows. StyleRowStatus evaluates the filter statement for
' one row through the first evaluation context and calculation state, then styles that row. After
' a cell edit, TryCommitRow rechecks transformed variables and refilters only when the edited
' columns feed the statement. Every method reads whatever form ActiveForm returns at call time and
' shares that form's Context.
Namespace Charting
Partial Friend Module ConditionChecker

#Region " EVENT DRIVERS FOR GRID OBJECT "

    ''' <summary>
    ''' Evaluates the filter for row `way`, which is 1-based because sheet rows are addressed as way
    ''' - 1. A row's Tag ends up False when the row is included and True when it is excluded, so its
    ''' status can be read back from the grid.
    ''' </summary>
    Public Sub StyleRowStatus(ByVal way As Integer)
        Dim lngCol As Integer
        Dim tmpEndMissNo() As Object
        Dim i As Integer
        ' Sized so that any VarNo up to SortColumnIndex can index the array directly.
        ReDim tmpEndMissNo(ReportSettings.SortColumnIndex)
        With AppContext.ChartFormFactory.ActiveForm()
            ' obsIndex must be set first, because ApplyRowValues and Evaluate both take the row
            ' from the context.
            .Context.EvalContexts(0).obsIndex = way
            If .Context.EvalContexts(0).varCount > 0 Then
                ' Loads this row's values for the statement's variables into tmpEndMissNo. lngCol
                ' is checked afterwards, and missing values are overwritten only when it is above
                ' zero.
                ExportHelpers.ApplyRowValues(.Context.EvalContexts(0).obsIndex, .Context.EvalContexts(0).varCount, .Context.EvalContexts(0).valueRecords, tmpEndMissNo, lngCol)
                If lngCol > 0 Then
                    For i = 1 To .Context.EvalContexts(0).varCount
                        If .Context.EvalContexts(0).valueRecords(i).IsMissing Then
                            ' A missing cell gets -1.7E+308, so the formula sees this fixed value
                            ' in that variable's slot.
                            tmpEndMissNo(.Context.EvalContexts(0).valueRecords(i).VarNo) = -1.7E+308
                        End If
                    Next
                End If
            End If

            ' The outcome is left in CalcStates(0).Result and read just below.
            FormulaParser.Evaluate(.Context.CalcStates(0), .Context.EvalContexts(0), tmpEndMissNo)

            ' Any nonzero result counts as true, for example 1.0 or -2.5. Only exactly 0.0 takes
            ' the excluded branch.
            If MathHelper.ReadDouble(.Context.CalcStates(0).Result) <> 0.0 Then
                ' For an included row this clears the grey styling, turns the header green and
                ' bold, and makes the row visible again in case an earlier pass hid it.
                AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(.Context.EvalContexts(0).obsIndex - 1).ResetBackColor()
                AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(.Context.EvalContexts(0).obsIndex - 1).Tag = False
                AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(.Context.EvalContexts(0).obsIndex - 1).ForeColor = Nothing
                AppContext.ChartFormFactory.ActiveForm().DataSheet().RowHeader.Rows(.Context.EvalContexts(0).obsIndex - 1).ForeColor = Color.Green
                AppContext.ChartFormFactory.ActiveForm().DataSheet().RowHeader.Rows(.Context.EvalContexts(0).obsIndex - 1).Font = New Font(AppContext.ChartFormFactory.ActiveForm().FpSpread1().Font, FontStyle.Bold)
                AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(.Context.EvalContexts(0).obsIndex - 1).Visible = True
            Else
                ' For an excluded row this greys it out. It is hidden only when HideExcluded is
                ' set; otherwise its visibility is left unchanged.
                AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(.Context.EvalContexts(0).obsIndex - 1).BackColor = Color.WhiteSmoke
                AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(.Context.EvalContexts(0).obsIndex - 1).ForeColor = Color.Gray
                AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(.Context.EvalContexts(0).obsIndex - 1).Tag = True
                AppContext.ChartFormFactory.ActiveForm().DataSheet().RowHeader.Rows(.Context.EvalContexts(0).obsIndex - 1).Font = New Font(AppContext.ChartFormFactory.ActiveForm().FpSpread1().Font, FontStyle.Regular)
                AppContext.ChartFormFactory.ActiveForm().DataSheet().RowHeader.Rows(.Context.EvalContexts(0).obsIndex - 1).ForeColor = Color.Gray
                If .Context.HideExcluded Then AppContext.ChartFormFactory.ActiveForm().DataSheet().Rows(.Context.EvalContexts(0).obsIndex - 1).Visible = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns True only when ShowGridRows has been called for the edited cell, meaning the edit
    ''' can change which rows the filter selects. When BSE is True, the transformed-variable checks
    ''' are skipped.
    ''' </summary>
    Public Function TryCommitRow(ByVal Row As Integer, ByVal Col As Integer, ByVal Col0 As Integer, ByVal Col1 As Integer, ByVal BSE As Boolean, ByVal v_call As Boolean) As Boolean
        Dim er As Boolean
        Dim er2 As Boolean
        Dim DummyError As Boolean
        Dim i As Integer, k As Integer, j As Integer
        With AppContext.ChartFormFactory.ActiveForm()

            ' --- CHECK FOR DATA INPUT ERRORS IN ECHR VARIABLES -------->
            If .TransformTable.IsActive Then
                If Not BSE Then
                    If .TransformTable.IsHistorical Then
                        ' On the historical path, both checks pass False and their results are
                        ' combined into er. Only er feeds the indirect dependency search below,
                        ' while er2 affects nothing but the toolbar.
                        er = FormulaHelpers.SelectRowsInRange(Row, Col, Col0, Col1, False)
                        DummyError = (FormulaHelpers.SelectRowsByValue(Row, Col, False) <> 0)
                        er = er Or DummyError
                    Else
                        er2 = FormulaHelpers.SelectRowsInRange(Row, Col, Col0, Col1, True)
                        DummyError = (FormulaHelpers.SelectRowsByValue(Row, Col, True) <> 0)
                        er2 = er2 Or DummyError
                        If er2 Then FormulaHelpers.SetToolbarState(True)
                    End If
                End If
            End If

            ' --- CHECK FOR DATA INPUT ERRORS IN INCLUDE/EXCLUDE STATEMENTS -->
            If .Context.FilterActive Then
                If .Context.HasStatement Then
                    ' Columns at or beyond varNoEnd skip the dependency test and always refilter,
                    ' through the Else branch.
                    If Col < .Context.EvalContexts(0).varNoEnd Then
                        DummyError = ValidStatements(Col0, Col1)
                        ' This indirect search runs only when er is set and the direct check found
                        ' nothing. Example: edited column 4 is an input of an item whose output
                        ' column (VarCount) is 9. If the statement reads column 9, DummyError
                        ' becomes True.
                        If er And Not DummyError Then
                            For i = Col0 To Col1
                                For j = 1 To AppContext.ChartFormFactory.ActiveForm().TransformTable.Count
                                    For k = 1 To AppContext.ChartFormFactory.ActiveForm().TransformTable.Items(j).InputCount
                                        If i = AppContext.ChartFormFactory.ActiveForm().TransformTable.Items(j).InputList(k) Then
                                            DummyError = ValidStatements(AppContext.ChartFormFactory.ActiveForm().TransformTable.Items(j).VarCount, AppContext.ChartFormFactory.ActiveForm().TransformTable.Items(j).VarCount)
                                            ' Exit For leaves only the innermost loop, so the flag
                                            ' is tested again at each level to stop all three
                                            ' loops.
                                            If DummyError Then Exit For
                                        End If
                                    Next
                                    If DummyError Then Exit For
                                Next
                                If DummyError Then Exit For
                            Next
                        End If
                        If DummyError Then
                            ' The status message appears only when v_call is set, and it is
                            ' cleared right after the refilter.
                            If v_call Then ExportHelpers.ShowStatus(StringTable2.GetText(519382), False, False)
                            Call ShowGridRows(False, Row, Col)
                            Call ExportHelpers.ShowStatus("", False, False)
                            Return True
                        End If
                    Else
                        Call ShowGridRows(False, Row, Col)
                        Call ExportHelpers.ShowStatus("", False, False)
                        Return True
                    End If
                End If
            End If
        End With
        ' This is reached when the filter is inactive, there is no statement, or the edited
        ' columns do not feed the statement.
        Return False
    End Function

    ''' <summary>
    ''' Marks column headers: calculated transform outputs get one renderer, and columns read by the
    ''' filter statement get a filter renderer.
    ''' </summary>
    Public Sub ApplyColumnRenderers()
        Dim cVarCodeX As Integer
        Dim i, i2, j As Integer
        ' All header renderers are cleared first, so columns that are no longer calculated or
        ' filtered lose their old markers.
        For i = 1 To ReportSettings.SortColumnIndex
            AppContext.ChartFormFactory.ActiveForm().DataSheet().ColumnHeader.Cells(0, i - 1).Renderer = Nothing
        Next
        With AppContext.ChartFormFactory.ActiveForm()
            If .TransformTable.IsActive Then
                For j = 1 To .TransformTable.Count
                    If .TransformTable.Items(j).Format = ImportSettings.ValueFormat.Calculated Then
                        ' The item's VarCount serves as the 1-based column of its output variable.
                        AppContext.ChartFormFactory.ActiveForm().DataSheet().ColumnHeader.Cells(0, .TransformTable.Items(j).VarCount - 1).Renderer = AppContext.ChartFormFactory.ActiveForm().ECHR_Trans
                    End If
                Next
            End If
        End With
        ' This pass runs after the transform pass, so a filtered column's renderer replaces any
        ' ECHR_Trans set on it above.
        With AppContext.ChartFormFactory.ActiveForm()
            If .Context.FilterActive Then
                If .Context.HasStatement Then
                    For i2 = 1 To .Context.CalcStates(0).ColumnCount
                        cVarCodeX = .Context.CalcStates(0).ColumnList(i2)
                        ' A locked column gets the combined transform-and-filter renderer; an
                        ' unlocked one gets the plain filter renderer.
                        If AppContext.ChartFormFactory.ActiveForm().DataSheet().Columns(cVarCodeX - 1).Locked Then
                            AppContext.ChartFormFactory.ActiveForm().DataSheet().ColumnHeader.Cells(0, cVarCodeX - 1).Renderer = AppContext.ChartFormFactory.ActiveForm().ECHR_TransFilter
                        Else
                            AppContext.ChartFormFactory.ActiveForm().DataSheet().ColumnHeader.Cells(0, cVarCodeX - 1).Renderer = AppContext.ChartFormFactory.ActiveForm().ECHR_Filter
                        End If
                    Next
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Turns the filter on or off and refreshes its controls. When Update is True, the status
    ''' messages, the row-style reset and the final status, layout and cursor reset are all skipped.
    ''' </summary>
    Public Sub SetEditMode(ByVal Checked As Boolean, Optional ByVal Update As Boolean = False)
        Dim Loaded As Boolean = AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag
        With AppContext.ChartFormFactory.ActiveForm()
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            If Checked Then
                ' Switching ON
                .Context.FilterActive = True
                AppContext.ChartFormFactory.ActiveForm().FilterMenuItem().Checked = True
                AppContext.ChartFormFactory.ActiveForm().FilterButton().ForeColor = AppContext.ChartFormFactory.ActiveForm().StatusLabel().ForeColor
                AppContext.ChartFormFactory.ActiveForm().FilterCheckBox().Checked = True
                AppContext.ChartFormFactory.ActiveForm().FilterIndicator().Visible = True
                If .Context.HasStatement Then
                    ' The statement is shortened through SplitName with a limit of 40 and placed
                    ' between two fixed texts.
                    AppContext.ChartFormFactory.ActiveForm().FilterButton().Text = StringTable2.GetText(519413) & AppHelpers.SplitName(.Context.FilterStatement.Statement, 40) & StringTable2.GetText(177008)
                    If Not Update Then ExportHelpers.ShowStatus(StringTable2.GetText(519382), True, True)

                    ' Layout stays suspended while renderers and rows are updated, and it is
                    ' resumed at the end when Update is False.
                    AppContext.ChartFormFactory.ActiveForm().FpSpread1().SuspendLayout()
                    Call ApplyColumnRenderers()
                    ' Passes True starting from row 1, column 1, whereas TryCommitRow passes False
                    ' with the edited cell.
                    Call ShowGridRows(True, 1, 1)

                Else
                    AppContext.ChartFormFactory.ActiveForm().FilterButton().Text = StringTable2.GetText(519444)
                    If Not Update Then Call ResetRowStyles()
                End If
                AppContext.ChartFormFactory.ActiveForm().FilterButton().Visible = True
                AppContext.ChartFormFactory.ActiveForm().EditFilterButton().Enabled = True
                AppContext.ChartFormFactory.ActiveForm().ClearFilterMenuItem().Enabled = True
            Else
                ' Switching OFF
                .Context.FilterActive = False
                If Not Update Then Call ResetRowStyles()
                AppContext.ChartFormFactory.ActiveForm().FilterMenuItem().Checked = False
                AppContext.ChartFormFactory.ActiveForm().FilterCheckBox().Checked = False
                AppContext.ChartFormFactory.ActiveForm().FilterButton().Text = ""
                AppContext.ChartFormFactory.ActiveForm().FilterButton().Visible = False
                AppContext.ChartFormFactory.ActiveForm().FilterButton().ForeColor = AppContext.ChartFormFactory.ActiveForm().StatusLabel().ForeColor
                AppContext.ChartFormFactory.ActiveForm().FilterIndicator().Visible = False
                AppContext.ChartFormFactory.ActiveForm().EditFilterButton().Enabled = False
                AppContext.ChartFormFactory.ActiveForm().ClearFilterMenuItem().Enabled = False
            End If

            ' This check runs after both branches, so error text and colour win over either state.
            ' The indicator stays visible even when the filter is switched off.
            If .Context.FilterStatement.HasError Then
                AppContext.ChartFormFactory.ActiveForm().FilterButton().Text = StringTable2.GetText(519485) & AppHelpers.SplitName(.Context.FilterStatement.Statement, 40) & StringTable2.GetText(177008)
                AppContext.ChartFormFactory.ActiveForm().FilterButton().ForeColor = AppContext.ChartFormFactory.ActiveForm().ErrorLabel().ForeColor
                AppContext.ChartFormFactory.ActiveForm().FilterIndicator().Visible = True
            End If
            ' The loaded flag is read again here rather than taken from Loaded. FilterChanged is
            ' set only once the grid form is loaded.
            If AppContext.ChartFormFactory.ActiveForm().GrdFrmLoadedFlag Then .Context.FilterChanged = True
            ' When Update is True, the wait cursor set at the start is not reset here.
            If Not Update Then
                Call ExportHelpers.ShowStatus("", True, True)
                AppContext.ChartFormFactory.ActiveForm().FpSpread1().ResumeLayout()
                System.Windows.Forms.Cursor.Current = Cursors.Default
            End If

        End With
    End Sub

#End Region

    ''' <summary>
    ''' Whether the filter statement reads a variable in columns Col0..Col1 (1-based), so that an
    ''' edit there can change which rows the filter selects. The statement's variables are the
    ''' records ValidateConditions collected in the first evaluation context.
    ''' </summary>
    Public Function ValidStatements(ByVal Col0 As Integer, ByVal Col1 As Integer) As Boolean
        With AppContext.ChartFormFactory.ActiveForm().Context.EvalContexts(0)
            For i As Integer = 1 To .varCount
                ' Both bounds are inclusive. For example, with a VarNo of 3 and the range 2 to 4,
                ' the function returns True at the first match.
                If .valueRecords(i).VarNo >= Col0 And .valueRecords(i).VarNo <= Col1 Then Return True
            Next i
        End With
        Return False
    End Function

End Module
End Namespace

' Sets up spreadsheet controls for the active chart form, loads a data file into them in checked
' stages, and works out which rows and columns an export covers. ApplySpreadDefaults sets a
' control's display and editing options and then calls ConfigureKeyBindings to map keys to
' actions. RunLoadStages reads the header, data, value labels and variable information in a fixed
' order, checking after the early stages that the file length has not changed.
' BuildRowColumnIndexes fills the row and column counts and the column index array in
' ReportSettings.SheetState, which later export code reads.
Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Call this only while a chart form is active, because the skin is copied from that form's
    ''' FpSpread1 control. The key bindings are set last, after every display option.
    ''' </summary>
    Friend Sub ApplySpreadDefaults(ByRef s As FarPoint.Win.Spread.FpSpread, ByVal Add_Shortcuts As Boolean)

        With s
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
            .Skin = AppContext.ChartFormFactory.ActiveForm().FpSpread1().Skin
        End With


        ' Add_Shortcuts is passed straight through: True adds the clipboard, undo and redo keys,
        ' and False binds only Delete.
        ConfigureKeyBindings(s, Add_Shortcuts)


    End Sub
    ''' <summary>
    ''' Builds on the control's existing action map. Each shortcut needs two steps: an action object
    ''' is stored under a name from the string table, and a keystroke is mapped to that same name. A
    ''' key mapped to a name with no stored action does nothing.
    ''' </summary>
    Friend Sub ConfigureKeyBindings(ByVal s As FarPoint.Win.Spread.FpSpread, ByVal Add_Shortcuts As Boolean)

        Dim inputmap As New FarPoint.Win.Spread.InputMap
        Dim actionmap As FarPoint.Win.Spread.ActionMap
        actionmap = s.GetActionMap

        ' This runs first, so every binding below is added on top of what it sets.
        SpreadHelpers.ConfigureKeyMappings(s, inputmap, actionmap)

        If Add_Shortcuts = True Then

            'Cell, Row, Column Delete
            actionmap = s.GetActionMap
            ' With shortcuts on, Delete uses SelectionUndoAction. The non-shortcut branch stores a
            ' different action type under the same name.
            actionmap.Put(StringTable2.GetText(328219), New SelectionUndoAction())
            inputmap = s.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            ' Delete is mapped only in the WhenFocused map. Cut, copy, paste, undo and redo are
            ' also mapped in WhenAncestorOfFocused, so they fire when focus is in a child of the
            ' control, such as a cell editor.
            inputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Delete, Keys.None), StringTable2.GetText(328219))


            'Cell, Row, Column Cut
            actionmap = s.GetActionMap
            actionmap.Put(StringTable2.GetText(1228056), New BRAVATRO.MyCutCaptureAction())
            inputmap = s.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            inputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.X, Keys.Control), StringTable2.GetText(1228056))
            inputmap = s.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
            inputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.X, Keys.Control), StringTable2.GetText(1228056))

            'Cell, Row, Column Copy
            actionmap = s.GetActionMap
            actionmap.Put(StringTable2.GetText(1228081), New BRAVATRO.MyCopyCaptureAction())
            inputmap = s.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            inputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.C, Keys.Control), StringTable2.GetText(1228081))
            inputmap = s.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
            inputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.C, Keys.Control), StringTable2.GetText(1228081))


            'Cell, Row, Column Paste
            actionmap = s.GetActionMap
            actionmap.Put(StringTable2.GetText(1228108), New BRAVATRO.MyPasteCaptureAction())
            inputmap = s.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            inputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.V, Keys.Control), StringTable2.GetText(1228108))
            inputmap = s.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
            inputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.V, Keys.Control), StringTable2.GetText(1228108))

            'Undo
            actionmap = s.GetActionMap
            actionmap.Put(StringTable2.GetText(1228137), New BRAVATRO.MyUndoCaptureAction())
            inputmap = s.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            inputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Z, Keys.Control), StringTable2.GetText(1228137))
            inputmap = s.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
            inputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Z, Keys.Control), StringTable2.GetText(1228137))


            'Redo
            actionmap = s.GetActionMap
            actionmap.Put(StringTable2.GetText(1228164), New BRAVATRO.MyRedoCaptureAction())
            inputmap = s.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            inputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Y, Keys.Control), StringTable2.GetText(1228164))
            inputmap = s.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
            inputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Y, Keys.Control), StringTable2.GetText(1228164))

        Else
            'Cell, Row, Column Delete
            actionmap = s.GetActionMap
            ' Same action name and key as the shortcut branch, but with ClipboardUndoAction, so
            ' Delete is bound in both modes.
            actionmap.Put(StringTable2.GetText(328219), New ClipboardUndoAction())
            inputmap = s.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
            inputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Delete, Keys.None), StringTable2.GetText(328219))
        End If

    End Sub
    ''' <summary>
    ''' Loads the file in stages and returns its length as it was at the start. On any failure it
    ''' returns 0 and sets ErrorOccurred. Specific_Row 1 stops after header and data, 2 stops
    ''' after value labels, and 3 after the variable information, before any cell is read into the
    ''' sheet. Any other value runs every stage.
    ''' </summary>
    Private Function RunLoadStages(ByVal f As DataFile, ByRef Header As ImportSettings.ImportHeader, ByRef Data As ImportSettings.SavData, ByRef ValueLabels As ImportSettings.ValueLabelSet, ByRef VarInfo() As ImportSettings.VarInfoType, ByRef ErrorOccurred As Boolean, Optional ByVal Specific_Row As Integer = 0) As Long

        Try

            Dim row As Integer
            Dim col As Integer
            Dim s_SuspendCalcService As Boolean
            Dim Current_Length As Long
            ' A positive Specific_Row, including values above 3, sets the flag passed to
            ' SyncSheetSize and ReadVariableInfos. Zero or a negative value clears it.
            If Not Specific_Row <= 0 Then
                s_SuspendCalcService = True
            Else
                s_SuspendCalcService = False
            End If

            ' This is the length before any read, and it is also the return value. A Specific_Row
            ' exit still returns this number, and only the Catch path returns 0.
            RunLoadStages = f.GetLength()

            Cursor.Current = Cursors.WaitCursor

            ReadHeader(Header, f)
            ReadSavData(Data, f)

            AppContext.ChartFormFactory.ActiveForm().FpSpread1().SuspendLayout()

            Current_Length = f.GetLength()
            Cursor.Current = Cursors.WaitCursor

            ' The file must not have changed while reading
            If RunLoadStages <> Current_Length Then
                ' Sends control to the Catch block, which reports the failure and returns 0.
                Err.Raise(0, , )
            End If

            ' Stage 1 ends here, after the header and data have been read and the length checked
            ' once.
            If Specific_Row = 1 Then
                Exit Function
            End If

            ReadValueLabels(ValueLabels, f)

            AppContext.ChartFormFactory.ActiveForm().FpSpread1().SuspendLayout()

            Current_Length = f.GetLength()
            Cursor.Current = Cursors.WaitCursor

            ' Second length check, made after the value labels have been read. No length check
            ' follows the later stages.
            If RunLoadStages <> Current_Length Then
                Err.Raise(0, , )
            End If

            ' Stage 2 ends here, before the sheet is sized.
            If Specific_Row = 2 Then
                Exit Function
            End If

            ' Determine the max rows and columns of information
            SyncSheetSize(col, row, f, s_SuspendCalcService)

            AppContext.ChartFormFactory.ActiveForm().FpSpread1().SuspendLayout()
            Cursor.Current = Cursors.WaitCursor

            ' Uses the col value that SyncSheetSize left just above, so these two calls must stay
            ' in this order.
            ReadVariableInfos(VarInfo, col, f, s_SuspendCalcService)

            AppContext.ChartFormFactory.ActiveForm().FpSpread1().SuspendLayout()
            Cursor.Current = Cursors.WaitCursor

            ' Stage 3 ends here, so nothing is written into the grid cells.
            If Specific_Row = 3 Then
                Exit Function
            End If

            ' Reached only when Specific_Row is not 1, 2 or 3.
            WriteGridCells(f)

            AppContext.ChartFormFactory.ActiveForm().FpSpread1().SuspendLayout()


        Catch ex As Exception
            ' This also catches the InvalidDataException that CheckStoredCount throws while value
            ' labels are read. ErrorOccurred is only ever set here, never cleared, so callers
            ' should pass it in as False.
            MsgBox(StringTable2.GetText(1228352), MsgBoxStyle.OkOnly)
            Cursor.Current = Cursors.Default
            ErrorOccurred = True
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Works only when a chart form is active, because it reads that form's DataSheet. Every result
    ''' goes into ReportSettings.SheetState. If a range fails to parse, it returns early and leaves
    ''' the later fields as they were.
    ''' </summary>
    Friend Sub BuildRowColumnIndexes(ByRef ErrorOccurred As Boolean)

        If ReportSettings.SheetState.UseSubset Then

            ' Rows
            Select Case ReportSettings.SheetState.RowOption
                Case ImportSettings.ExportOption.Range
                    Try
                        ' Parses RowText into NumRowRanges, RowStarts and RowEnds. Any exception
                        ' it throws is shown to the user as the error message.
                        ParserHelpers.ParseAbsBounds(1, ReportSettings.SheetState.RowText, ReportSettings.SheetState.NumRowRanges, ReportSettings.SheetState.RowStarts, ReportSettings.SheetState.RowEnds, False, "")
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, StringTable2.GetText(177606), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ErrorOccurred = True
                        Exit Sub
                    End Try
            End Select

            ' Both Range and Filtered count the rows from 1 to NonEmptyRowCount that pass the
            ' filter, so a range takes effect only through ConditionChecker. Any other option
            ' leaves NumRows as it was.
            Select Case ReportSettings.SheetState.RowOption
                Case ImportSettings.ExportOption.Filtered, ImportSettings.ExportOption.Range
                    ReportSettings.SheetState.NumRows = 0
                    For Row = 1 To AppContext.ChartFormFactory.ActiveForm().DataSheet().NonEmptyRowCount
                        If ConditionChecker.PassesFilter(Row) Then
                            ReportSettings.SheetState.NumRows = ReportSettings.SheetState.NumRows + 1
                        End If
                    Next
                Case ImportSettings.ExportOption.All
                    ReportSettings.SheetState.NumRows = AppContext.ChartFormFactory.ActiveForm().DataSheet().NonEmptyRowCount
            End Select

            ' Columns
            Select Case ReportSettings.SheetState.ColumnOption
                Case ImportSettings.ExportOption.Range
                    Try
                        ' Fills SortColumnIndex, NumColumns and ColumnIndexes from ColumnText.
                        ParserHelpers.ParseIndexList(1, ReportSettings.SheetState.ColumnText, ReportSettings.SortColumnIndex, ReportSettings.SheetState.NumColumns, ReportSettings.SheetState.ColumnIndexes, False, "")
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, StringTable2.GetText(177637), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ErrorOccurred = True
                        Exit Sub
                    End Try

                    ' For example, SortColumnIndex 10 with NumColumns 4 gives 6 skipped columns.
                    ReportSettings.SheetState.NumSkippedColumns = ReportSettings.SortColumnIndex - ReportSettings.SheetState.NumColumns
                    ReportSettings.SheetState.NumDataColumns = 0
                    ' Counts the selected columns that fall within the sheet's non-empty columns.
                    ' For example, with columns 2, 5 and 9 selected and 6 non-empty columns, the
                    ' count is 2.
                    For Col = 1 To ReportSettings.SortColumnIndex
                        If ConditionChecker.IsColumnSelected(Col) Then
                            If Col <= AppContext.ChartFormFactory.ActiveForm().DataSheet().NonEmptyColumnCount Then
                                ReportSettings.SheetState.NumDataColumns = ReportSettings.SheetState.NumDataColumns + 1
                            End If
                        End If
                    Next
                    ' Raises the count to at least NumColumns, so the example above ends with
                    ' NumDataColumns 3.
                    If ReportSettings.SheetState.NumDataColumns < ReportSettings.SheetState.NumColumns Then
                        ReportSettings.SheetState.NumDataColumns = ReportSettings.SheetState.NumColumns
                    End If

                Case ImportSettings.ExportOption.All
                    ReportSettings.SheetState.NumColumns = ReportSettings.SortColumnIndex
                    ReportSettings.SheetState.NumDataColumns = AppContext.ChartFormFactory.ActiveForm().DataSheet().NonEmptyColumnCount
                    ReportSettings.SheetState.NumSkippedColumns = 0
                    ' ColumnIndexes is 1-based, and index 0 is left unused. For All, each index
                    ' maps to itself, so entry 3 holds 3.
                    ReDim ReportSettings.SheetState.ColumnIndexes(ReportSettings.SheetState.NumColumns)
                    For Col = 1 To ReportSettings.SheetState.NumColumns
                        ReportSettings.SheetState.ColumnIndexes(Col) = Col
                    Next
            End Select

        Else
            ' Without a subset, the result is the same as choosing All for both rows and columns.
            ReportSettings.SheetState.NumRows = AppContext.ChartFormFactory.ActiveForm().DataSheet().NonEmptyRowCount
            ReportSettings.SheetState.NumColumns = ReportSettings.SortColumnIndex
            ReportSettings.SheetState.NumDataColumns = AppContext.ChartFormFactory.ActiveForm().DataSheet().NonEmptyColumnCount
            ReportSettings.SheetState.NumSkippedColumns = 0
            ReDim ReportSettings.SheetState.ColumnIndexes(ReportSettings.SheetState.NumColumns)
            For Col = 1 To ReportSettings.SheetState.NumColumns
                ReportSettings.SheetState.ColumnIndexes(Col) = Col
            Next
        End If

    End Sub

    ''' <summary>
    ''' Writes values in a fixed order, so anything reading this layout depends on that order and on
    ''' these counts: 10 strings, then 5 of each numeric and Boolean group. The overload of Write
    ''' used follows each literal's type: Double for 3.0, Integer for 0 and Boolean for False.
    ''' </summary>
    Public Sub WriteTestValues(ByVal f As DataFile)

        f.Write(3.0)
        f.Write(ReportSettings.ReportLayout.Header.Title)

        For i = 1 To 10
            f.Write("")
        Next

        For i = 1 To 5
            f.Write(-1.7E+308)
        Next

        For i = 1 To 5
            f.Write(0)
        Next

        For i = 1 To 5
            f.Write(False)
        Next


    End Sub

    ''' <summary>
    ''' Reads a count, then for each list a name, a count, and then pairs of value and label
    ''' strings. The arrays are 1-based with slot 0 unused, and a count of 0 gives empty loops.
    ''' </summary>
    Public Sub ReadValueLabels(ByRef ValueLabels As ImportSettings.ValueLabelSet, ByVal f As DataFile)

        ValueLabels.LabelCount = f.ReadInteger()
        ' Checks the count before ReDim, so a corrupt count throws InvalidDataException instead of
        ' allocating a huge array.
        CheckStoredCount(ValueLabels.LabelCount, f)


        ReDim ValueLabels.LabelLists(ValueLabels.LabelCount)
        For i = 1 To ValueLabels.LabelCount

            ValueLabels.LabelLists(i).Name = f.ReadString()
            ValueLabels.LabelLists(i).NumValueLabels = f.ReadInteger()
            CheckStoredCount(ValueLabels.LabelLists(i).NumValueLabels, f)

            ReDim ValueLabels.LabelLists(i).Values(ValueLabels.LabelLists(i).NumValueLabels), ValueLabels.LabelLists(i).Labels(ValueLabels.LabelLists(i).NumValueLabels)

            For j = 1 To ValueLabels.LabelLists(i).NumValueLabels
                ' Each value is read just before its label, so Values(j) and Labels(j) always come
                ' from the same pair in the file.
                ValueLabels.LabelLists(i).Values(j) = f.ReadString()
                ValueLabels.LabelLists(i).Labels(j) = f.ReadString()
            Next

        Next

    End Sub

    ' Every stored entry takes at least one byte, so a count can never exceed the file length.
    Private Sub CheckStoredCount(ByVal count As Integer, ByVal f As DataFile)
        ' A count of 0 passes, and GetLength is read fresh on each call.
        If count < 0 OrElse count > f.GetLength() Then
            Throw New System.IO.InvalidDataException()
        End If
    End Sub

End Module
End Namespace

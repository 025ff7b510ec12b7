' Undo support for pasting into the chart form's data sheet. Before the paste, SaveUndoState grows
' the sheet and exports the affected data columns as text. If the snapshot asks for them, it also
' exports a names row and a formats row of the VarInfo sheet. Undo later reads the ranges and text
' kept in the fields: it selects the area, clears it, writes the saved text back, commits the rows
' and restores names and formats. Undo reads dataRange directly, so it relies on SaveUndoState
' having succeeded first.
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.UndoRedo
Imports FarPoint.Win
Imports RENLEVO1.SpreadEx
Namespace Charting
''' <summary>
''' Undo action whose extents and include flags come from an ImportSettings.SheetSnapshot.
''' </summary>
Friend NotInheritable Class ClipboardUndoAction2
    Inherits UndoAction
    'Copy cells range 
    Private dataText As String
    ''' <summary>
    ''' Text exported from the VarInfo sheet, filled only when the matching snapshot flag is set.
    ''' </summary>
    Private namesText As String
    Private formatsText As String

    ''' <summary>
    ''' Zero-based ranges built from the snapshot; originalRange gives the bounds passed to
    ''' TryCommitRow in Undo.
    ''' </summary>
    Private originalRange As CellRange
    Private dataRange As CellRange
    Private namesRange As CellRange
    Private formatsRange As CellRange

    ''' <summary>
    ''' Supplies the one-based FirstColumn, the row and column counts and the flags that decide
    ''' which parts are saved.
    ''' </summary>
    Private snapshot As ImportSettings.SheetSnapshot

    ''' <summary>
    ''' When True, SaveUndoState skips every export and returns True with whatever is already held.
    ''' </summary>
    Private undoStateSaved As Boolean
    'init undo state
    Protected Overrides Function SaveUndoState() As Boolean
        If (Not undoStateSaved) Then

            ' The sheet is grown before any IsValidRange check, so a paste reaching past the
            ' current extent still validates.
            AppContext.ChartFormFactory.ActiveForm().EnsureRowCount(snapshot.RowCount, 1000)
            AppContext.ChartFormFactory.ActiveForm().EnsureColumnCount(snapshot.ColumnsNeeded, 10)

            If (originalRange Is Nothing) Then
                ' FirstColumn is one-based; with FirstColumn 3 and ColumnCount 2, the range starts
                ' at zero-based column 2 and spans columns 2 to 3.
                originalRange = New CellRange(0, snapshot.FirstColumn - 1, snapshot.RowCount, snapshot.ColumnCount)
                If (Not originalRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet, False)) Then
                    Return False
                End If
            End If

            ' With 10 original rows and 25 pasted rows, dataRange is 25 rows tall from row 0, so
            ' the pasted rows below the original data are captured too.
            If (dataRange Is Nothing) Then
                ' The taller of the original area and the pasted rows is saved as text, so undo
                ' can write back every row that it clears.
                dataRange = New CellRange(0, snapshot.FirstColumn - 1, MathHelper.Max(snapshot.RowCount, snapshot.PastedRowCount), snapshot.ColumnCount)
            End If
            If (dataRange IsNot Nothing) Then
                If (dataRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet, False)) Then
                    dataText = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm().DataSheet, dataRange, StringTable2.GetText(1238978))
                    ' An empty export counts as failure, so SaveUndoState returns False instead of
                    ' holding an empty capture.
                    If (dataText = "") Then
                        Return False
                    End If
                Else
                    Return False
                End If

            End If

            ' Names are a single row at index 0 of the VarInfo sheet, spanning the same columns as
            ' the data.
            If (snapshot.IncludeNames) Then
                If (namesRange Is Nothing) Then
                    namesRange = New CellRange(0, snapshot.FirstColumn - 1, 1, snapshot.ColumnCount)
                End If
                If namesRange IsNot Nothing Then
                    If (namesRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, False)) Then
                        namesText = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet(), namesRange, StringTable2.GetText(1238993))
                        If (namesText = "") Then
                            Return False
                        End If

                    Else
                        Return False
                    End If

                End If
            End If

            If (snapshot.IncludeFormats) Then
                If (formatsRange Is Nothing) Then
                    ' Formats are a single row at index 7 of the VarInfo sheet, spanning the same
                    ' columns.
                    formatsRange = New CellRange(7, snapshot.FirstColumn - 1, 1, snapshot.ColumnCount)
                End If
                If (formatsRange IsNot Nothing) Then
                    If (formatsRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, False)) Then
                        formatsText = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet(), formatsRange, StringTable2.GetText(1239016))
                        If (formatsText = "") Then
                            Return False
                        End If

                    Else
                        Return False
                    End If

                End If
            End If

        End If



        ' Also reached when undoStateSaved was already set, so an earlier capture counts as
        ' success.
        Return True
    End Function

    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        ' IsUndoing is raised for the whole undo and lowered again before each of the four returns
        ' below.
        AppContext.ChartFormFactory.ActiveForm().IsUndoing = True
        ' Moves the active cell to the top-left of the restored area and scrolls it into view
        ' before the selection is rebuilt.
        AppContext.ChartFormFactory.ActiveForm().DataSheet().SetActiveCell(dataRange.Row, dataRange.Column)
        ConditionChecker.EnsureActiveRowVisible()

        ' Both sheets lose their old selection, so afterwards only the restored ranges are shown
        ' as selected.
        AppContext.ChartFormFactory.ActiveForm().DataSheet().Models.Selection.ClearSelection()
        AppContext.ChartFormFactory.ActiveForm().VarInfoSheet().Models.Selection.ClearSelection()

        With dataRange
            ' A range with zero rows or columns is left out of the selection.
            If (.RowCount > 0 And .ColumnCount > 0) Then
                AppContext.ChartFormFactory.ActiveForm().DataSheet().Models.Selection.AddSelection(.Row, .Column, .RowCount, .ColumnCount)
            End If
        End With


        If (snapshot.IncludeNames) Then
            With namesRange
                If (.RowCount > 0 And .ColumnCount > 0) Then
                    AppContext.ChartFormFactory.ActiveForm().VarInfoSheet().Models.Selection.AddSelection(.Row, .Column, .RowCount, .ColumnCount)
                End If
            End With

        End If


        If (snapshot.IncludeFormats) Then
            With formatsRange
                If (.RowCount > 0 And .ColumnCount > 0) Then
                    AppContext.ChartFormFactory.ActiveForm().VarInfoSheet().Models.Selection.AddSelection(.Row, .Column, .RowCount, .ColumnCount)
                End If
            End With

        End If

        ' dataRange already covers the taller of the original area and the pasted rows.
        Dim row_count As Integer = dataRange.RowCount

        ' Clears exactly the dataRange area, since row_count and the column span match it, so no
        ' pasted value survives before the saved text is written back.
        AppContext.ChartFormFactory.ActiveForm().DataSheet().ClearRange(0, snapshot.FirstColumn - 1, row_count, snapshot.ColumnCount, True)

        ' If this check fails, the area stays cleared and Undo returns False without restoring the
        ' data, names or formats.
        If (dataRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet, False)) Then
            ' Empty text is skipped here, although SaveUndoState refuses to store it.
            If dataText <> "" Then
                SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm().DataSheet(), dataRange, dataText, True)
            End If

        Else
            AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
            Return False
        End If


        With originalRange
            ' Converts the zero-based range to one-based inclusive bounds. Example: Row 0,
            ' row_count 25, Column 2, ColumnCount 2 gives rows 1 to 25 and columns 3 to 4.
            Dim committed As Boolean = ConditionChecker.TryCommitRow(.Row + 1, .Row + row_count, .Column + 1, .Column + .ColumnCount, False, True)
        End With


        ' Names and formats go back only after the data rows have been written and committed.
        If (snapshot.IncludeNames) Then
            If (namesRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, False)) Then
                If namesText <> "" Then
                    SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet(), namesRange, namesText, True)
                End If
            Else
                AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
                Return False
            End If

        End If

        ' The formats row uses the same check-then-import pattern as the names row.
        If (snapshot.IncludeFormats) Then
            If (formatsRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, False)) Then
                If formatsText <> "" Then
                    SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet(), formatsRange, formatsText, True)
                End If
            Else
                AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
                Return False
            End If

        End If

        ' Success path: the flag is lowered and True is returned once every requested part is
        ' back.
        AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
        Return True
    End Function

End Class
''' <summary>
''' Same capture and restore as ClipboardUndoAction2, with extents and flags read from an
''' ImportSettings.ClipboardSnapshot.
''' </summary>
Friend NotInheritable Class ClipboardRestoreUndoAction
    Inherits UndoAction
    'Copy cells range 
    Private dataText As String
    Private namesText As String
    Private formatsText As String

    Private originalRange As CellRange
    Private dataRange As CellRange
    Private namesRange As CellRange
    Private formatsRange As CellRange

    ''' <summary>
    ''' Plays the same role as snapshot in the other class: FirstColumn is one-based and
    ''' ColumnsNeeded sizes the sheet.
    ''' </summary>
    Private clipboardSnapshot As ImportSettings.ClipboardSnapshot

    Private undoStateSaved As Boolean
    'init undo state
    Protected Overrides Function SaveUndoState() As Boolean
        If (Not undoStateSaved) Then

            ' Grows the sheet before the validity checks, as in the other class.
            AppContext.ChartFormFactory.ActiveForm().EnsureRowCount(clipboardSnapshot.RowCount, 1000)
            AppContext.ChartFormFactory.ActiveForm().EnsureColumnCount(clipboardSnapshot.ColumnsNeeded, 10)

            If (originalRange Is Nothing) Then
                ' Built once; a later call keeps the range already held.
                originalRange = New CellRange(0, clipboardSnapshot.FirstColumn - 1, clipboardSnapshot.RowCount, clipboardSnapshot.ColumnCount)
                If (Not originalRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet, False)) Then
                    Return False
                End If
            End If

            If (dataRange Is Nothing) Then
                ' The taller of the original area and the pasted rows is saved, and undo writes
                ' back all of these rows.
                dataRange = New CellRange(0, clipboardSnapshot.FirstColumn - 1, MathHelper.Max(clipboardSnapshot.RowCount, clipboardSnapshot.PastedRowCount), clipboardSnapshot.ColumnCount)
            End If
            If (dataRange IsNot Nothing) Then
                If (dataRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet, False)) Then
                    ' The data text covers the taller of the original and pasted row counts,
                    ' matching the area that Undo clears.
                    dataText = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm().DataSheet, dataRange, StringTable2.GetText(1238978))
                    If (dataText = "") Then
                        Return False
                    End If
                Else
                    Return False
                End If

            End If

            If (clipboardSnapshot.IncludeNames) Then
                If (namesRange Is Nothing) Then
                    namesRange = New CellRange(0, clipboardSnapshot.FirstColumn - 1, 1, clipboardSnapshot.ColumnCount)
                End If
                If namesRange IsNot Nothing Then
                    If (namesRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, False)) Then
                        namesText = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet(), namesRange, StringTable2.GetText(1238993))
                        If (namesText = "") Then
                            Return False
                        End If

                    Else
                        Return False
                    End If

                End If
            End If

            If (clipboardSnapshot.IncludeFormats) Then
                If (formatsRange Is Nothing) Then
                    ' Index 7 is the same formats row that the other class saves.
                    formatsRange = New CellRange(7, clipboardSnapshot.FirstColumn - 1, 1, clipboardSnapshot.ColumnCount)
                End If
                If (formatsRange IsNot Nothing) Then
                    If (formatsRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, False)) Then
                        formatsText = SheetExportHelpers.ExportRangeToCsv(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet(), formatsRange, StringTable2.GetText(1239016))
                        If (formatsText = "") Then
                            Return False
                        End If

                    Else
                        Return False
                    End If

                End If
            End If

        End If


        Return True
    End Function

    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        AppContext.ChartFormFactory.ActiveForm().IsUndoing = True
        ' Assumes dataRange was set by a successful SaveUndoState.
        AppContext.ChartFormFactory.ActiveForm().DataSheet().SetActiveCell(dataRange.Row, dataRange.Column)
        ConditionChecker.EnsureActiveRowVisible()

        AppContext.ChartFormFactory.ActiveForm().DataSheet().Models.Selection.ClearSelection()
        AppContext.ChartFormFactory.ActiveForm().VarInfoSheet().Models.Selection.ClearSelection()

        With dataRange
            If (.RowCount > 0 And .ColumnCount > 0) Then
                AppContext.ChartFormFactory.ActiveForm().DataSheet().Models.Selection.AddSelection(.Row, .Column, .RowCount, .ColumnCount)
            End If
        End With


        If (clipboardSnapshot.IncludeNames) Then
            With namesRange
                If (.RowCount > 0 And .ColumnCount > 0) Then
                    AppContext.ChartFormFactory.ActiveForm().VarInfoSheet().Models.Selection.AddSelection(.Row, .Column, .RowCount, .ColumnCount)
                End If
            End With

        End If


        If (clipboardSnapshot.IncludeFormats) Then
            With formatsRange
                If (.RowCount > 0 And .ColumnCount > 0) Then
                    AppContext.ChartFormFactory.ActiveForm().VarInfoSheet().Models.Selection.AddSelection(.Row, .Column, .RowCount, .ColumnCount)
                End If
            End With

        End If

        ' dataRange already covers the taller of the original area and the pasted rows.
        Dim row_count As Integer = dataRange.RowCount

        ' Clearing starts at row 0 and covers dataRange.RowCount rows, the same area the saved
        ' text fills.
        AppContext.ChartFormFactory.ActiveForm().DataSheet().ClearRange(0, clipboardSnapshot.FirstColumn - 1, row_count, clipboardSnapshot.ColumnCount, True)

        If (dataRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().DataSheet, False)) Then
            If dataText <> "" Then
                SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm().DataSheet(), dataRange, dataText, True)
            End If

        Else
            AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
            Return False
        End If


        With originalRange
            ' Receives the same one-based inclusive bounds as in the other class, here taken from
            ' the clipboard snapshot's range.
            Dim committed As Boolean = ConditionChecker.TryCommitRow(.Row + 1, .Row + row_count, .Column + 1, .Column + .ColumnCount, False, True)
        End With


        If (clipboardSnapshot.IncludeNames) Then
            If (namesRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, False)) Then
                If namesText <> "" Then
                    SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet(), namesRange, namesText, True)
                End If
            Else
                AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
                Return False
            End If

        End If

        If (clipboardSnapshot.IncludeFormats) Then
            If (formatsRange.IsValidRange(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, False)) Then
                If formatsText <> "" Then
                    SheetExportHelpers.ImportRangeFromCsv(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet(), formatsRange, formatsText, True)
                End If
            Else
                AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
                Return False
            End If

        End If

        ' Reached only after the data and any requested names and formats have been restored.
        AppContext.ChartFormFactory.ActiveForm().IsUndoing = False
        Return True
    End Function

End Class
End Namespace

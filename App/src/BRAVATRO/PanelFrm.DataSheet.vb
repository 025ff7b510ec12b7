' Builds and maintains the spreadsheet grids for two table layouts, chosen by ProcIdNum (164 has
' two header rows, 166 has one), and keeps a text copy of each sheet in Records(index).Values(0).
' A user edit goes through HandleCellChanged, which checks the headers, caches the changed cells
' into Grid and re-serializes the sheet with SerializeData. A table button goes the other way: it
' builds a layout string, and LoadData parses it into Grid and writes it into the cells. ModeFlagA
' is shared state: it is set while code writes to a sheet, so HandleCellChanged ignores those
' changes. SerializeData reads Grid.ColPercentWidth, which ConfigureSheet allocates.
Namespace BRAVATRO
Partial Public Class PanelFrm
    Inherits System.Windows.Forms.Form
#Region "Declarations"

#End Region

#Region "Events"


    ''' <summary>
    ''' Handles a cell change on the sheet passed as sender. The record it updates is picked by
    ''' _sheetIndex, not by which sheet raised the event.
    ''' </summary>
    Private Sub HandleCellChanged(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.SheetViewEventArgs)
        ' ModeFlagA is True while ResetSheet or LoadData fill the sheet, so those writes do not
        ' re-enter validation or serialization.
        If EventsEnabled And Not ModeFlagA Then
            Select Case ProcIdNum
                Case 164 ' panel
                    ' For layout 164, rows 0 and 1 are frozen header rows and column 0 is the
                    ' header column. An edit in those rows or in that column checks the matching
                    ' set of headers.
                    If e.Row <= 1 Then ValidateColumnHeaders(CType(sender, FarPoint.Win.Spread.SheetView))
                    If e.Column = 0 Then ValidateRowHeaders(CType(sender, FarPoint.Win.Spread.SheetView))
                    ' The event gives 0-based indices, while FillCellCache and GetCellValue take
                    ' 1-based ones. So an edit at sheet row 2, column 1 is cached as (3, 2).
                    FillCellCache(e.Row + 1, e.RowCount, e.Column + 1, e.ColumnCount, CType(sender, FarPoint.Win.Spread.SheetView))
                    If e.Row >= 2 And e.Column >= 1 Then
                        ' Only the top-left cell of the changed range is tested. Once a data cell
                        ' holds a value, both header sets are checked again.
                        If Charting.ExportHelpers.GetCellValue(CType(sender, FarPoint.Win.Spread.SheetView), e.Row + 1, e.Column + 1) <> Nothing Then
                            ValidateRowHeaders(CType(sender, FarPoint.Win.Spread.SheetView))
                            ValidateColumnHeaders(CType(sender, FarPoint.Win.Spread.SheetView))
                        End If
                    End If
                Case 166 ' panel table
                    If e.Row = 0 Then ValidateColumnHeaders(CType(sender, FarPoint.Win.Spread.SheetView))
                    If e.Column = 0 Then ValidateRowHeaders(CType(sender, FarPoint.Win.Spread.SheetView))
                    FillCellCache(e.Row + 1, e.RowCount, e.Column + 1, e.ColumnCount, CType(sender, FarPoint.Win.Spread.SheetView))
                    If e.Row >= 1 And e.Column >= 1 Then
                        If Charting.ExportHelpers.GetCellValue(CType(sender, FarPoint.Win.Spread.SheetView), e.Row + 1, e.Column + 1) <> Nothing Then
                            ValidateRowHeaders(CType(sender, FarPoint.Win.Spread.SheetView))
                            ValidateColumnHeaders(CType(sender, FarPoint.Win.Spread.SheetView))
                        End If
                    End If
            End Select

            ' Runs after every handled edit, so the stored string always matches the cached Grid.
            Records(_sheetIndex).Values(0) = SerializeData(_sheetIndex)
        End If
    End Sub


    ''' <summary>
    ''' In cell edit mode, the commands act on the text in the editor. Otherwise they act on the
    ''' sheet. Cut, paste and auto-sum go through the UndoManager as actions, so Undo and Redo can
    ''' reverse them.
    ''' </summary>
    Private Sub HandleEditMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuPanelUndo.Click, cMnuPanelRedo.Click, cMnuPanelCut.Click, cMnuPanelCopy.Click, cMnuPanelPaste.Click, cMnuPanelAutoSum.Click, cMnuPanelReset.Click
        Dim save_clp As FarPoint.Win.Spread.UndoRedo.ClipboardCutUndoAction
        Dim load_clp As FarPoint.Win.Spread.UndoRedo.ClipboardPasteUndoAction
        Dim autoSum As Charting.SelectionUndoAction3
        Dim inTextEditing As FarPoint.Win.Spread.CellType.GeneralEditor


        ' EditingControl is cast to GeneralEditor with no check, so this branch relies on the
        ' active editor being of that type.
        If Spreadsheet(_sheetIndex).EditMode Then
            inTextEditing = CType(Spreadsheet(_sheetIndex).EditingControl, FarPoint.Win.Spread.CellType.GeneralEditor)
            Select Case CType(sender, ToolStripMenuItem).Name
                Case cMnuPanelCut.Name
                    inTextEditing.Cut()
                Case cMnuPanelCopy.Name
                    inTextEditing.Copy()
                Case cMnuPanelPaste.Name
                    inTextEditing.Paste()
                Case cMnuPanelUndo.Name
                    inTextEditing.Undo()
                    ' Opening the menu in edit mode re-enables this item. An opening outside edit
                    ' mode resets it from CanUndo.
                    cMnuPanelUndo.Enabled = False
            End Select
        Else
            Select Case CType(sender, ToolStripMenuItem).Name
                Case cMnuPanelCut.Name
                    save_clp = New FarPoint.Win.Spread.UndoRedo.ClipboardCutUndoAction
                    Spreadsheet(_sheetIndex).UndoManager.PerformUndoAction(save_clp)
                Case cMnuPanelCopy.Name
                    ' Copy does not change the sheet, so it is called directly and not recorded as
                    ' an undo action.
                    Spreadsheet(_sheetIndex).Sheets(0).ClipboardCopy()
                Case cMnuPanelPaste.Name
                    load_clp = New FarPoint.Win.Spread.UndoRedo.ClipboardPasteUndoAction
                    Spreadsheet(_sheetIndex).UndoManager.PerformUndoAction(load_clp)
                Case cMnuPanelAutoSum.Name
                    ' SelectionUndoAction3 is built on the current selection of sheet 0. Running
                    ' it through PerformUndoAction makes the auto-sum undoable.
                    autoSum = New Charting.SelectionUndoAction3(Spreadsheet(_sheetIndex).Sheets(0))
                    Spreadsheet(_sheetIndex).UndoManager.PerformUndoAction(autoSum)
                Case cMnuPanelUndo.Name
                    Spreadsheet(_sheetIndex).UndoManager.Undo()
                Case cMnuPanelRedo.Name
                    Spreadsheet(_sheetIndex).UndoManager.Redo()
                Case cMnuPanelReset.Name  '"&Reset Sheet"
                    ' ResetSheet is not wrapped in an undo action, so Undo cannot restore the
                    ' cleared contents.
                    ResetSheet(_sheetIndex)
            End Select
        End If


    End Sub


    ''' <summary>
    ''' Rebuilds the context menu each time it opens. In edit mode only the text-editor commands
    ''' stay visible, and Undo is enabled with no check. Outside edit mode, Undo and Redo follow the
    ''' sheet's UndoManager.
    ''' </summary>
    Private Sub HandleEditMenuOpening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Context_Edit_Spreadsheet.Opening
        If Spreadsheet(_sheetIndex).EditMode Then
            cMnuPanelRedo.Visible = False
            cMnuPanelUndo.Text = Charting.StringTable2.GetText(122749)
            cMnuPanelUndo.Enabled = True
            cMnuPanelAutoSum.Visible = False
            cMnuSp2.Visible = False
        Else
            cMnuPanelAutoSum.Visible = True
            cMnuPanelRedo.Visible = True
            cMnuSp2.Visible = True
            cMnuPanelUndo.Text = Charting.StringTable2.GetText(120213)
            ' Enabling from CanUndo and CanRedo here is what re-enables items that
            ' HandleEditMenuClick disabled.
            If Spreadsheet(_sheetIndex).UndoManager.CanUndo Then
                cMnuPanelUndo.Enabled = True
            Else
                cMnuPanelUndo.Enabled = False
            End If
            If Spreadsheet(_sheetIndex).UndoManager.CanRedo Then
                cMnuPanelRedo.Enabled = True
            Else
                cMnuPanelRedo.Enabled = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Fills a table with the default layout for its ProcIdNum and puts the cursor on the first
    ''' data cell.
    ''' </summary>
    Private Sub HandleButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim st_c As Integer   'start column
        Dim st_r As Integer   'start row
        Dim tte_r As Integer  'total to enter
        Dim tte_c As Integer
        ' The table number is the position of the clicked button in Button1. The same index
        ' selects Spreadsheet and Records.
        Dim lc_r As Integer = Array.IndexOf(Button1, sender)
        Select Case ProcIdNum

            Case 164
                ' The counts leave out the header rows and column. With the 102 x 101 sheet from
                ' ConfigureSheet, this gives 100 rows and 100 columns, starting at sheet cell (2,
                ' 1).
                tte_r = Spreadsheet(lc_r).Sheets(0).RowCount - 2
                tte_c = Spreadsheet(lc_r).Sheets(0).ColumnCount - 1
                st_r = 2
                st_c = 1
            Case 166
                ' Layout 166 has one header row. With a 101 x 101 sheet, this gives 100 x 100
                ' starting at (1, 1). For any other ProcIdNum, the counts and start stay 0.
                tte_r = Spreadsheet(lc_r).Sheets(0).RowCount - 1
                tte_c = Spreadsheet(lc_r).Sheets(0).ColumnCount - 1
                st_r = 1
                st_c = 1
        End Select
        'builds the range to enter as a string and stores it in the table's record
        Records(lc_r).Values(0) = Charting.ButtonFactory.BuildLayoutCode(ProcIdNum, tte_r, tte_c)
        ' Passing True clears and reconfigures the sheet before the new layout is written.
        LoadData(lc_r, Records(lc_r).Values(0), True)
        Spreadsheet(lc_r).Focus()
        Spreadsheet(lc_r).Sheets(0).SetActiveCell(st_r, st_c)
    End Sub

#End Region

#Region "Subs"

    ''' <summary>
    ''' Sets the size, labels, frozen headers and styling of a sheet for the current ProcIdNum. It
    ''' also stores the matching axis positions and sheet sizes in Grid.
    ''' </summary>
    Private Sub ConfigureSheet(ByVal lc_r As Integer, ByRef sht As FarPoint.Win.Spread.SheetView)
        With sht
            ' This first 100 x 100 size is replaced below by Grid.SheetRowCnt and SheetColCnt when
            ' ProcIdNum is 164 or 166.
            .RowCount = 100
            .ColumnCount = 100
            .ColumnHeader.Rows(0).Height = Charting.DpiScaler.ScaleHeight(22)
            .RowHeader.Columns(0).Width = Charting.SpreadHelpers.GetRowHeaderWidth(sht, Spreadsheet(lc_r))

            Charting.ExportHelpers.ApplySheetDefaults(sht)
            Select Case ProcIdNum
                Case 164
                    Grid.RowAxis = 4
                    Grid.SheetRowCnt = 102
                    Grid.ColAxis = 3
                    Grid.SheetColCnt = 101
                    ' The array has SheetColCnt + 1 zero entries, so it can be indexed by 1-based
                    ' column numbers. A zero width means the column keeps its default width in
                    ' SerializeData.
                    Grid.ColPercentWidth = New Single(Grid.SheetColCnt) {}
                    ' SuspendLayout and ResumeLayout bracket the many formatting changes, so the
                    ' control lays out once.
                    Spreadsheet(lc_r).SuspendLayout()
                    Spreadsheet(lc_r).ScrollBarShowMax = True

                    ' Freezing two rows and one column keeps the headers in view while scrolling.
                    .FrozenRowCount = 2
                    .FrozenColumnCount = 1

                    .RowCount = Grid.SheetRowCnt
                    ' Row labels start after the two header rows. Sheet row 2 is labeled 1, and
                    ' row 101 is labeled 100.
                    For i As Integer = 3 To .RowCount
                        .SetRowLabel(i - 1, 0, CStr(i - 2))
                    Next
                    .ColumnCount = Grid.SheetColCnt
                    For j As Integer = 2 To .ColumnCount
                        .SetColumnLabel(0, j - 1, CStr(j - 1))
                    Next
                    ' Auto text is blanked, so only the labels set above appear in the headers.
                    .ColumnHeaderAutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
                    .RowHeaderAutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
                    .Rows.Default.Height = Charting.DpiScaler.ScaleHeight(26) 'default row height
                    .Columns.Default.Width = Charting.DpiScaler.ScaleHeight(75) 'default column width.
                    .GrayAreaBackColor = Color.White 'set the sheet white not gray
                    .Columns(0).Width = Charting.DpiScaler.ScaleHeight(118)
                    .Columns(0).BackColor = Color.FromArgb(248, 250, 252)
                    .Rows(0).BackColor = Color.LightGray
                    .Rows(1).BackColor = Color.FromArgb(248, 250, 252)

                    .Rows(1).Font = New Font(Spreadsheet(lc_r).Font, FontStyle.Bold)
                    .Columns(0).Font = New Font(Spreadsheet(lc_r).Font, FontStyle.Bold)
                    .Cells(1, 0).Font = New Font(Spreadsheet(lc_r).Font, FontStyle.Bold)
                    .Rows(0).CellType = New FarPoint.Win.Spread.CellType.TextCellType
                    .Rows(1).CellType = New FarPoint.Win.Spread.CellType.TextCellType
                    .Columns(0).CellType = New FarPoint.Win.Spread.CellType.TextCellType

                    ' Cells (0, 1) through (0, 100) are merged into one heading cell across all
                    ' data columns.
                    .AddSpanCell(0, 1, 1, .ColumnCount - 1)
                    .Cells(0, 0).Locked = True

                    .Rows(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    .Rows(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                    .Columns(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    .Cells(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                    .Cells(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right

                    .Cells(0, 1).BackColor = Color.FromArgb(255, 255, 243)
                    .Cells(1, 0).BackColor = Color.FromArgb(255, 255, 243)
                    .Cells(1, 0).Font = New Font(Spreadsheet(lc_r).Font, FontStyle.Bold + FontStyle.Underline)
                    .Cells(0, 1).Font = New Font(Spreadsheet(lc_r).Font, FontStyle.Bold + FontStyle.Underline)
                    Spreadsheet(lc_r).ResumeLayout()

                ' Same scheme with one header row. Sheet row 1 is labeled 1, and column 1 is
                ' labeled 1.
                Case 166 'panel table input
                    Grid.RowAxis = 3
                    Grid.SheetRowCnt = 101
                    Grid.ColAxis = 2
                    Grid.SheetColCnt = 101
                    Grid.ColPercentWidth = New Single(Grid.SheetColCnt) {}
                    Spreadsheet(lc_r).SuspendLayout()
                    Spreadsheet(lc_r).ScrollBarShowMax = True

                    .FrozenRowCount = 1
                    .FrozenColumnCount = 1

                    .RowCount = Grid.SheetRowCnt
                    For i As Integer = 2 To .RowCount
                        .SetRowLabel(i - 1, 0, CStr(i - 1))
                    Next
                    .ColumnCount = Grid.SheetColCnt
                    For j As Integer = 2 To .ColumnCount
                        .SetColumnLabel(0, j - 1, CStr(j - 1))
                    Next
                    .ColumnHeaderAutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
                    .RowHeaderAutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
                    .Rows.Default.Height = Charting.DpiScaler.ScaleHeight(26) 'default row height
                    .Columns.Default.Width = Charting.DpiScaler.ScaleHeight(75) 'default column width.
                    .GrayAreaBackColor = Color.White 'set the sheet white not gray
                    .Columns(0).Width = Charting.DpiScaler.ScaleHeight(118)
                    .Columns(0).BackColor = Color.FromArgb(248, 250, 252)
                    .Rows(0).BackColor = Color.FromArgb(255, 255, 243)
                    .Rows(0).Font = New Font(Spreadsheet(lc_r).Font, FontStyle.Bold)
                    .Columns(0).Font = New Font(Spreadsheet(lc_r).Font, FontStyle.Bold)
                    .Rows(0).CellType = New FarPoint.Win.Spread.CellType.TextCellType
                    .Columns(0).CellType = New FarPoint.Win.Spread.CellType.TextCellType
                    ' SetColumnLabel with row 0 and column 0 labels the first column header. The
                    ' text comes from the string table.
                    .SetColumnLabel(0, 0, Charting.StringTable2.GetText(370789))
                    .Cells(0, 0).Locked = True
                    .Cells(0, 0).BackColor = Color.LightGray
                    .Rows(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                    .Columns(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    .Cells(0, 0).Font = New Font(Spreadsheet(lc_r).Font, FontStyle.Bold + FontStyle.Underline)
                    Spreadsheet(lc_r).ResumeLayout()
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Clears a sheet and rebuilds its look and layout from scratch.
    ''' </summary>
    Friend Sub ResetSheet(ByVal lc_r As Integer)
        Dim res As Boolean
        'sets up the spread sheet object for the current table
        res = ModeFlagA
        ' The earlier ModeFlagA value is saved and restored, not set to False. This lets the call
        ' nest inside LoadData, which has already set the flag.
        ModeFlagA = True
        Spreadsheet(lc_r).Sheets(0).Reset()

        Charting.ExportHelpers.ApplySpreadDefaults(Spreadsheet(lc_r), False)
        ' Copies the skin from the main form's spread, so every table matches it.
        Spreadsheet(lc_r).Skin = Charting.AppContext.ChartFormFactory.GetMainForm().FpSpread1.Skin
        ConfigureSheet(lc_r, Spreadsheet(lc_r).Sheets(0))
        Spreadsheet(lc_r).FocusRenderer = Charting.ValueModule.DefaultFocusRenderer
        ModeFlagA = res

    End Sub

    ''' <summary>
    ''' Turns Grid into one string. The format is row count, column count, the cells row by row, the
    ''' count of widened columns, then column/width pairs.
    ''' </summary>
    Friend Function SerializeData(ByVal lc_r As Integer) As String
        '**************************************************

        '      creates ranges to put in spreadsheets

        '**************************************************

        Dim str As String
        Dim star As String
        star = Charting.StringTable2.GetText(402304)
        Dim sep As String = Charting.StringTable2.GetText(185261)

        ' Using S for the star text and P for the separator: a 2 x 2 grid with cells a, b, c, d
        ' and column 3 at width 80 gives 2S2SaPbPcPdS1S3P80. An empty 0 x 0 grid with no wide
        ' columns gives 0S0SS0S.
        str = Grid.RowCnt & star
        str = str & Grid.ColCnt & star
        For r As Integer = 1 To Grid.RowCnt
            For c As Integer = 1 To Grid.ColCnt
                ' The separator goes after every cell except the last one, where r = RowCnt and c
                ' = ColCnt.
                str = str & Grid.StrCellSht(r, c) & If(r < Grid.RowCnt Or c < Grid.ColCnt, sep, "")
            Next
        Next

        str = str & star
        ' LeadDiv and ActWid are rebuilt on each call, sized ColCnt + 1 for 1-based indexing.
        ' Entries from an earlier call do not remain.
        ReDim Grid.LeadDiv(Grid.ColCnt)
        ReDim Grid.ActWid(Grid.ColCnt)
        Grid.LeadDivCnt = 0
        For c As Integer = 1 To Grid.ColCnt
            ' Only widths that were set and differ from the sheet's default column width are
            ' written. Default-width columns are left out of the string.
            If Grid.ColPercentWidth(c) <> 0 And Grid.ColPercentWidth(c) <> Spreadsheet(lc_r).Sheets(0).Columns.Default.Width Then
                Grid.LeadDivCnt = Grid.LeadDivCnt + 1
                Grid.LeadDiv(Grid.LeadDivCnt) = c
                Grid.ActWid(Grid.LeadDivCnt) = Grid.ColPercentWidth(c)
            End If
        Next

        str = str & Grid.LeadDivCnt & star
        For c As Integer = 1 To Grid.LeadDivCnt
            str = str & Grid.LeadDiv(c) & sep
            ' No separator after the last pair. The string ends right after the last width.
            str = str & Grid.ActWid(c) & If(c < Grid.LeadDivCnt, sep, "")
        Next
        Return str
    End Function


    ''' <summary>
    ''' Write a table (not the header) from a string into the given sheet
    ''' </summary>
    ''' <param name="lc_r"> the table number to write to</param>
    ''' <param name="str"> the string with the formula / data for the various cells</param>
    ''' <param name="clr_tbl"> boolean whether or not to clear the table before writing</param>
    ''' <remarks></remarks>
    Friend Sub LoadData(ByVal lc_r As Integer, ByVal str As String, ByVal clr_tbl As Boolean)
        ' The saved flag keeps HandleCellChanged silent while cells are written. It is restored at
        ' the end even if the Try block fails.
        Dim res As Boolean
        res = ModeFlagA
        ModeFlagA = True
        Try
            If clr_tbl Then ResetSheet(lc_r)
            ' ParseTableData replaces Grid's counts, cells and width lists with those read from
            ' str.
            Charting.ButtonFactory.ParseTableData(str, Grid)
            ' Loops are capped at the smaller of the parsed size and the sheet size. For example,
            ' a 150-column string on a 101-column sheet writes only 101 columns.
            Dim c_v As Integer = Charting.MathHelper.MinOf(Grid.ColCnt, Spreadsheet(lc_r).Sheets(0).ColumnCount)
            Dim r_v As Integer = Charting.MathHelper.MinOf(Grid.RowCnt, Spreadsheet(lc_r).Sheets(0).RowCount)
            For c As Integer = 1 To c_v
                For r As Integer = 1 To r_v
                    ' Empty cell strings are skipped, so with clr_tbl False the existing sheet
                    ' values in those cells stay.
                    If Grid.StrCellSht(r, c) <> "" Then Charting.ExportHelpers.SetCellValueSafe(Spreadsheet(lc_r).Sheets(0), r, c, Grid.StrCellSht(r, c))
                Next
            Next
            For j As Integer = 1 To Grid.LeadDivCnt
                ' LeadDiv holds 1-based column numbers, so 1 is subtracted for the 0-based Columns
                ' collection. Columns beyond the sheet are skipped.
                If Grid.LeadDiv(j) <= Spreadsheet(lc_r).Sheets(0).ColumnCount Then Spreadsheet(lc_r).Sheets(0).Columns(Grid.LeadDiv(j) - 1).Width = Grid.ActWid(j)
            Next
            ' Header refresh runs only after a full clear, when the sheet was just rebuilt.
            If clr_tbl Then
                RefreshColumns(False)
                RefreshRows(False)
            End If
        Catch ex As System.Exception

        End Try
        ' An exception ends loading early. The empty Catch lets control reach this line, so
        ' ModeFlagA is still restored.
        ModeFlagA = res
    End Sub

#End Region

End Class
End Namespace

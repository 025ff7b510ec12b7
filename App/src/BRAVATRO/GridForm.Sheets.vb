' Builds and resets the form's three spread sheets, and keeps the code editor box and its
' reference labels in step with the active cell. InitializeSheets sizes the data sheet from
' ReportSettings.NR and ReportSettings.SortColumnIndex and gives each column its own combo cell
' type. It lays out the variable-info grid twice, as ten labelled rows and as eleven labelled
' columns, then calls ConfigureSpanCells. ResetWorkbook empties all three sheets, restores the
' default sizes, reruns WorkBooks_Init and clears the transform and label tables while
' GrdFrmLoadedFlag is held False. HandleNavigationKey moves the active cell, then
' UpdateStatusLabels reads the data sheet or the variable-info sheet for the current ViewMode,
' depending on ActivePane.
Option Strict Off
Option Explicit On
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win
Imports Charting


Namespace BRAVATRO
Partial Public NotInheritable Class GridForm
	Inherits System.Windows.Forms.Form
	
	
	' Reset Spreadsheet
	Private Sub InitializeSheets()
		
		' Holds a fresh combo cell type for each column in the loop below, so no two columns share
		' one instance.
		Dim EnhancedTextCellType2 As ValueModule.ComboCellType
		Dim Ct As Integer
		
		' SortColumnIndex sets the data sheet's column count, the horizontal info sheet's column
		' count and the vertical info sheet's row count, so data column k lines up with info
		' column k or info row k.
		With DataSheet
            .SheetName = StringTable2.GetText(173078)
            .RowCount = ReportSettings.NR
            .ColumnCount = ReportSettings.SortColumnIndex
            ' Each pixel size goes through DpiScaler so the layout keeps its proportions at higher
            ' display scaling; the scaled value is cast to Single for the spread's width and
            ' height properties.
            .Columns.Default.Width = CType(DpiScaler.ScaleByDpi(80), Single)
            .Rows.Default.Height = CType(DpiScaler.ScaleHeight(22), Single)

            .ColumnHeader.Rows(0).Height = CType(DpiScaler.ScaleHeight(25), Single)
            .ColumnHeader.Rows(0).Font = New System.Drawing.Font(FpSpread1.Font, FontStyle.Bold)

            .DefaultStyle.VerticalAlignment = CellVerticalAlignment.Bottom

            .ColumnHeader.DefaultStyle.Renderer = ECRHR2
            .RowHeader.DefaultStyle.Renderer = ECRHR2

            .ColumnHeader.DefaultStyle.HorizontalAlignment = CellHorizontalAlignment.Left
            .SelectionPolicy = SelectionPolicy.MultiRange

            .DefaultStyle.Font = FpSpread1.Font
            .DefaultStyle.ForeColor = Drawing.Color.Black
            ' Formula recalculation and note updates are switched off on every sheet, so edits do
            ' not start a recalculation pass.
            .AutoCalculation = False
            .AutoUpdateNotes = False

            ' These sheet-wide defaults cover cells that have no column setting, and the loop
            ' below overrides every existing column.
            .DefaultStyle.CellType = ColumnCell
			.DefaultStyle.Editor = ColumnEditor
			
			
			' Each column gets its own combo cell type built from the same text and the 1-based
			' column number, e.g. index 0 passes 1. If SortColumnIndex is 0, the loop does not
			' run.
			For Ct = 0 To ReportSettings.SortColumnIndex - 1
                EnhancedTextCellType2 = New ValueModule.ComboCellType(StringTable2.GetText(24269), Ct + 1)
                .Columns(Ct).CellType = EnhancedTextCellType2
				.Columns(Ct).Editor = ColumnEditor
			Next Ct
			
		End With
		
		ExportHelpers.ApplyDefaultPrintSettings(_printInfo)
		
		' Horizontal variable-info layout: one row per attribute and one column per data column.
		' The ten row labels come in the same order as the first ten column labels of the vertical
		' sheet, so attribute index J means the same thing in both layouts.
		With VarInfoSheet
            .RowCount = 10
            .ColumnCount = ReportSettings.SortColumnIndex

            .SetRowLabel(0, 0, StringTable2.GetText(185100))
            .SetRowLabel(1, 0, StringTable2.GetText(260853))
            .SetRowLabel(2, 0, StringTable2.GetText(260864))
            .SetRowLabel(3, 0, StringTable2.GetText(101482))
            .SetRowLabel(4, 0, StringTable2.GetText(268232))
            .SetRowLabel(5, 0, StringTable2.GetText(268257))
            .SetRowLabel(6, 0, StringTable2.GetText(260906))
            .SetRowLabel(7, 0, StringTable2.GetText(54449))
            .SetRowLabel(8, 0, StringTable2.GetText(259136))
            .SetRowLabel(9, 0, StringTable2.GetText(268280))

            ' Both variable-info sheets use this pale background of RGB 255, 255, 229, which sets
            ' them apart from the data sheet.
            .DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Int32), CType(CType(255, Byte), Int32), CType(CType(229, Byte), Int32))
            .Columns.Default.Width = CType(DpiScaler.ScaleByDpi(80), Single)
            .Rows.Default.Height = CType(DpiScaler.ScaleHeight(22), Single)
            .SetRowHeight(0, DpiScaler.ScaleHeight(22))
            .RowHeader.Columns(0).Width = CType(DpiScaler.ScaleByDpi(135), Single)

            .Rows.Default.Resizable = False
            .RowHeader.DefaultStyle.HorizontalAlignment = CellHorizontalAlignment.Left
            .DefaultStyle.VerticalAlignment = CellVerticalAlignment.Bottom
            .SelectionPolicy = SelectionPolicy.MultiRange
            .DefaultStyle.Font = FpSpread1.Font
            .DefaultStyle.ForeColor = Drawing.Color.Black
            .AutoCalculation = False
            .AutoUpdateNotes = False
            .DefaultStyle.CellType = RowCell
            .ColumnHeader.DefaultStyle.Renderer = ECRHR2
            .RowHeader.DefaultStyle.Renderer = ECRHR2
            .ColumnHeader.Rows(0).Font = New System.Drawing.Font(FpSpread1.Font, System.Drawing.FontStyle.Bold)
            .ColumnHeader.Rows(0).Height = CType(DpiScaler.ScaleHeight(25), Single)
            ' Numeric column headers give 1, 2, 3 …, matching the data column numbers shown in the
            ' editor labels.
            .ColumnHeader.AutoText = HeaderAutoText.Numbers
		End With
		
		' Vertical layout is the transpose: one row per data column and eleven attribute columns.
		' Column 10 carries an extra label and the narrowest width.
		With VarInfoSheetVertical
            .RowCount = ReportSettings.SortColumnIndex
            .ColumnCount = 11

            .SetColumnLabel(0, 0, StringTable2.GetText(185100))
            .SetColumnWidth(0, DpiScaler.ScaleByDpi(80))

            .SetColumnLabel(0, 1, StringTable2.GetText(260853))
            .SetColumnWidth(1, DpiScaler.ScaleByDpi(80))

            .SetColumnLabel(0, 2, StringTable2.GetText(260864))
            .SetColumnWidth(2, DpiScaler.ScaleByDpi(90))

            .SetColumnLabel(0, 3, StringTable2.GetText(101482))
            .SetColumnWidth(3, DpiScaler.ScaleByDpi(80))

            .SetColumnLabel(0, 4, StringTable2.GetText(268232))
            .SetColumnWidth(4, DpiScaler.ScaleByDpi(160))

            .SetColumnLabel(0, 5, StringTable2.GetText(268257))
            .SetColumnWidth(5, DpiScaler.ScaleByDpi(160))

            .SetColumnLabel(0, 6, StringTable2.GetText(260906))
            .SetColumnWidth(6, DpiScaler.ScaleByDpi(160))

            .SetColumnLabel(0, 7, StringTable2.GetText(54449))
            .SetColumnWidth(7, DpiScaler.ScaleByDpi(160))

            .SetColumnLabel(0, 8, StringTable2.GetText(259136))
            .SetColumnWidth(8, DpiScaler.ScaleByDpi(160))

            .SetColumnLabel(0, 9, StringTable2.GetText(268280))
            .SetColumnWidth(9, DpiScaler.ScaleByDpi(140))

            .SetColumnLabel(0, 10, StringTable2.GetText(268311))
            .SetColumnWidth(10, DpiScaler.ScaleByDpi(50))

			' Add the button column
			CreateGoToColButton(1)
			
			.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Int32), CType(CType(255, Byte), Int32), CType(CType(229, Byte), Int32))
			.Columns.Default.Width = CType(DpiScaler.ScaleByDpi(80), Single)
			.Rows.Default.Height = CType(DpiScaler.ScaleHeight(22), Single)
            ' The row header width is computed by FindRowLabelWidth here, while the horizontal
            ' sheet uses a fixed 135.
            .RowHeader.Columns(0).Width = FindRowLabelWidth()

            .Rows.Default.Resizable = False
            .RowHeader.DefaultStyle.HorizontalAlignment = CellHorizontalAlignment.Center
            .DefaultStyle.VerticalAlignment = CellVerticalAlignment.Bottom
            .SelectionPolicy = SelectionPolicy.MultiRange

            .DefaultStyle.Font = FpSpread1.Font
            .DefaultStyle.ForeColor = Drawing.Color.Black
            .AutoCalculation = False
            .AutoUpdateNotes = False
            .DefaultStyle.CellType = RowCell

            .ColumnHeader.DefaultStyle.Renderer = ECRHR2
            .RowHeader.DefaultStyle.Renderer = ECRHR2

            .ColumnHeader.DefaultStyle.HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Rows(0).Font = New System.Drawing.Font(FpSpread1.Font, System.Drawing.FontStyle.Bold)
            .ColumnHeader.Rows(0).Height = CType(DpiScaler.ScaleHeight(25), Single)
            .ColumnHeader.AutoText = HeaderAutoText.Numbers
		End With
		
		' Span setup runs last, after all three sheets have their final row and column counts.
		ConfigureSpanCells()
		
	End Sub
	
	' Reset button
    Public Sub ResetWorkbook()

        Dim SavedLoadedFlag As Boolean
        Dim rowlabelwidth As Integer

        ' Kept so the flag can be restored at the end whether or not the reset throws.
        SavedLoadedFlag = GrdFrmLoadedFlag

        rowlabelwidth = CInt(FpSpread2.ActiveSheet.RowHeader.Columns(0).Width)

        Try

            ' The loaded flag is held False while the sheets are rebuilt. It is restored from SavedLoadedFlag
            ' after the Try, so a failed reset still gets it back.
            GrdFrmLoadedFlag = False

            EnhancedCodeTextBox.Clear()

            ' Both spreads stay suspended during the rebuild, and the Catch resumes them too, so a
            ' failure does not leave layout frozen.
            FpSpread1.SuspendLayout()
            FpSpread2.SuspendLayout()

            ' reset spreadsheets
            DataSheet.Reset()
            VarInfoSheet.Reset()
            VarInfoSheetVertical.Reset()

            Call UpdateTitle()

            ' reset the current size varibles
            ReportSettings.SortColumnIndex = ReportSettings.DefaultMV
            ReportSettings.NR = ReportSettings.DefaultNR

            Call WorkBooks_Init()

            ' reset the skin
            FpSpread1.Skin = ReportSettings.TempSkin
            FpSpread2.Skin = ReportSettings.TempSkin

            ' When the info pane is showing in primary view, the data sheet copies the row header
            ' width of FpSpread2's active sheet so the two grids' columns line up; otherwise the
            ' width is computed.
            If VarInfoShowingFlag And ViewMode = ImportSettings.ViewMode2.Primary Then
                DataSheet.RowHeader.Columns(0).Width = FpSpread2.ActiveSheet.RowHeader.Columns(0).Width
            Else
                DataSheet.RowHeader.Columns(0).Width = CType(FindRowLabelWidth(), Single)
            End If

            Call ResizeVariableInfoSheet()

            FpSpread1.ResumeLayout()
            FpSpread2.ResumeLayout()


            ' reset spreadsheet error
            Context.ResetError()
			SetExtraRowVisible(False)
            SetRecalcLocked((True), (False))
			
            ' Empties the transform table: the count goes to zero and Items is reallocated to a
            ' single element, index 0, with every state flag cleared.
            TransformTable.VariableCount = 0
            ReDim TransformTable.Items(0)
            TransformTable.IsSorted = False
            TransformTable.IsFiltered = False
            TransformTable.IsModified = False
            FormulaHelpers.SetToolbarState(False)
            FormulaHelpers.UpdateButtonState(False)

            ' The label lists are emptied in the same way, down to a single element.
            WorkbookState.LabelCount = 0
            ReDim WorkbookState.LabelLists(0)
            WorkbookState.IsTruncated = False

            ActivePane = ImportSettings.EditTarget.Grid
            ExportHelpers.ShowStatus("", False, True)

			' The top-left cell is made active, scrolled into view and set as the only selection,
			' one row by one column.
			DataSheet.SetActiveCell(0, 0)
			FpSpread1.ShowActiveCell(VerticalPosition.Top, HorizontalPosition.Left)
            DataSheet.Models.Selection.AddSelection(0, 0, 1, 1)

			' set column #
			ReportSettings.ColNumber = 0
            

        Catch ExceptionError As Exception
            ' On failure the cursor is restored, ErrorOccurred is raised and layout resumes; the
            ' exception is not rethrown.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ErrorOccurred = True
            FpSpread1.ResumeLayout()
            FpSpread2.ResumeLayout()
        End Try
        ' focus back on the sheet
        Call FpSpread1.Focus()


        ' set the SavedLoadedFlag back
        GrdFrmLoadedFlag = SavedLoadedFlag

    End Sub
	
    ' key down event
	Private Sub HandleNavigationKey(ByVal EventArgs As System.Windows.Forms.Keys, ByVal Grid As SheetView)

        ' Enter or Down moves one row down only if that row exists and is visible, so a hidden
        ' next row stops the move rather than being skipped. Tab, Shift+Enter or Up, and Shift+Tab
        ' move right, up and left, each stopping at the sheet edge.
        With Grid
            Select Case EventArgs
                Case System.Windows.Forms.Keys.Enter, System.Windows.Forms.Keys.Down
                    If .ActiveRowIndex < .RowCount - 1 Then
                        If .Rows(.ActiveRowIndex + 1).Visible = True Then
                            .ActiveRowIndex = .ActiveRowIndex + 1
                        End If
                    End If
                Case System.Windows.Forms.Keys.Tab
                    If .ActiveColumnIndex < .ColumnCount - 1 Then
                        .ActiveColumnIndex = .ActiveColumnIndex + 1
                    End If
                ' Shift Or Enter combines the modifier flag with the key code, so this case
                ' matches only that exact combination and not a plain Enter.
                Case System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Enter, System.Windows.Forms.Keys.Up
                    If .ActiveRowIndex > 0 Then
                        .ActiveRowIndex = .ActiveRowIndex - 1
                    End If
                Case System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Tab
                    If .ActiveColumnIndex > 0 Then
                        .ActiveColumnIndex = .ActiveColumnIndex - 1
                    End If
            End Select
            ' The labels are refreshed after every key, even when the active cell did not move.
            Call UpdateStatusLabels()
        End With

    End Sub
	
	' update edibox tooltip
	Friend Sub UpdateStatusLabels()
		
        Dim TipText As String
        Dim I As Integer
        Dim J As Integer

        ' In the grid pane, the editor's read-only state follows the active column's Locked flag.
        ' The labels show 1-based numbers, e.g. a cell at row 0, column 2 shows row 1, column 3.
        If ActivePane = ImportSettings.EditTarget.Grid Then

            ' get active sheet
            With DataSheet

                If .Columns(.ActiveColumnIndex).Locked Then
                    EnhancedCodeTextBox.ReadOnly = True
                Else
                    EnhancedCodeTextBox.ReadOnly = False
                End If

                ' show them
                EnhancedCodeToolTipLabelColumnRef.Text = StringTable2.GetText(268320) & CStr(.ActiveColumnIndex + 1)
                EnhancedCodeToolTipLabelRowRef.Text = StringTable2.GetText(268331) & CStr(.ActiveRowIndex + 1)

                ' no draging
                EnhancedCodeToolTipLabelDraggingRowCol.Text = ""

                Call EnhancedCodeTextBox_Change(.ActiveCell.Value)

            End With

        Else

            ' The info panes are always editable here, whatever the column's lock state.
            EnhancedCodeTextBox.ReadOnly = False

            If ViewMode = ImportSettings.ViewMode2.Primary Then

                With VarInfoSheet
                    I = VarInfoSheet.ActiveColumnIndex + 1
                    J = VarInfoSheet.ActiveRowIndex

                    ' show them
                    EnhancedCodeToolTipLabelColumnRef.Text = StringTable2.GetText(268320) & CStr(.ActiveColumnIndex + 1)
                    ' The row reference shows the attribute's row label rather than a number.
                    EnhancedCodeToolTipLabelRowRef.Text = StringTable2.GetText(268331) & .ActiveRow.Label

                    ' no draging
                    EnhancedCodeToolTipLabelDraggingRowCol.Text = ""

                    If .ActiveRowIndex = 8 Then
                        Call EnhancedCodeTextBox_Change(.ActiveCell.Value)
                    Else
                        Call EnhancedCodeTextBox_Change(.ActiveCell.Value)
                    End If
                End With

            Else

                With VarInfoSheetVertical
                    I = VarInfoSheetVertical.ActiveRowIndex + 1
                    J = VarInfoSheetVertical.ActiveColumnIndex

                    ' In vertical mode the column label names the attribute, and the row number is
                    ' the data column.
                    EnhancedCodeToolTipLabelColumnRef.Text = StringTable2.GetText(268320) & .ActiveColumn.Label
                    EnhancedCodeToolTipLabelRowRef.Text = StringTable2.GetText(268331) & CStr(.ActiveRowIndex + 1)

                    ' no draging
                    EnhancedCodeToolTipLabelDraggingRowCol.Text = ""

                    If .ActiveColumnIndex = 8 Then
                        Call EnhancedCodeTextBox_Change(.ActiveCell.Value)
                    Else
                        Call EnhancedCodeTextBox_Change(.ActiveCell.Value)
                    End If
                End With

            End If

            ' J picks the tooltip text; for 0 to 7 the data column number is appended. For
            ' example, vertical row 4 and column 2 give J = 2 and I = 5, so the third text is
            ' followed by "5". For 8 no number is added.
            Select Case J
                Case 0
                    TipText = StringTable2.GetText(268342) & CStr(I)
                Case 1
                    TipText = StringTable2.GetText(267766) & CStr(I)
                Case 2
                    TipText = StringTable2.GetText(267819) & CStr(I)
                Case 3
                    TipText = StringTable2.GetText(268393) & CStr(I)
                Case 4
                    TipText = StringTable2.GetText(267949) & CStr(I)
                Case 5
                    TipText = StringTable2.GetText(268016) & CStr(I)
                Case 6
                    TipText = StringTable2.GetText(268081) & CStr(I)
                Case 7
                    TipText = StringTable2.GetText(268150) & CStr(I)
                Case 8
                    TipText = StringTable2.GetText(268464)
            End Select

            ' The chosen text becomes the tooltip of the code info button.
            ToolTipHelper.SetToolTip(EnhancedEnhanceCodeToolTipToolTip, CodeInfoButton, TipText)

        End If


	End Sub
	
End Class
End Namespace

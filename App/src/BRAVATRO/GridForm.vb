Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class GridForm
	Inherits System.Windows.Forms.Form

	Friend WithEvents FpSpread2 As FarPoint.Win.Spread.FpSpread
	Friend WithEvents FpSpread1 As FarPoint.Win.Spread.FpSpread

	Friend WithEvents FormulaTextBox As System.Windows.Forms.RichTextBox
	Friend WithEvents FormulaViewButton As RENLEVO1.ButtonNC
	Friend WithEvents VarInfoButton As RENLEVO1.ButtonNC
	Friend WithEvents ZoomInButton As RENLEVO1.ButtonNC
	Friend WithEvents ZoomOutButton As RENLEVO1.ButtonNC
	Friend WithEvents ZoomComboBox As RENLEVO1.ComboBoxNC

	Public GrdFrmLoadedFlag As Boolean
	Public VarInfoShowingFlag As Boolean

	Private _lastSplitterDistance As Integer

	' The grid and the variable-information spread and the data sheet, as the edit commands read
	' and write them back.
	Private Function GetSpread() As FarPoint.Win.Spread.FpSpread
		Return FpSpread1
	End Function

	Private Sub SetSpread(ByVal Value As FarPoint.Win.Spread.FpSpread)
		FpSpread1 = Value
	End Sub

	Private Function GetVarInfoSpread() As FarPoint.Win.Spread.FpSpread
		Return FpSpread2
	End Function

	Private Sub SetVarInfoSpread(ByVal Value As FarPoint.Win.Spread.FpSpread)
		FpSpread2 = Value
	End Sub

	Private Function GetDataSheet() As FarPoint.Win.Spread.SheetView
		Return DataSheet
	End Function

	Private Sub SetDataSheet(ByVal Value As FarPoint.Win.Spread.SheetView)
		DataSheet = Value
	End Sub

	' The spread of the pane that has the focus.
	Friend Function ActiveSpread() As FarPoint.Win.Spread.FpSpread
		If ActivePane = ImportSettings.EditTarget.Grid Then Return FpSpread1
		Return FpSpread2
	End Function

	' The cell editor of that spread, while a cell is being edited.
	Private Function GetEditTextBox() As System.Windows.Forms.TextBoxBase
		Return CType(ActiveSpread().EditingControl, System.Windows.Forms.TextBoxBase)
	End Function

	'----------------------------------------------------------------
	Private Sub HandleFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		'----------------------------------------------------------------
		GrdFrmLoadedFlag = False

		ToolTipHelper.SetTooltipsForm(ToolTip1, Me)

		If ReportSettings.TestMode <> 0 Then
			Me.Btn_TracerOms.AutoToolTip = False
			Me.VarInfoButton.AutoToolTip = False
			Me.Btn_TracerOmets.AutoToolTip = False
			Me.Btn_Cut1_Start.AutoToolTip = False
			Me.Btn_Cut1_End.AutoToolTip = False
		End If

		DpiScaler.ScaleForm(Me, False)

		If ReportSettings.PlatformFlags.UseDpiScaling Then
			SplitContainer1.Panel1MinSize = DpiScaler.ScaleHeight(SplitContainer1.Panel1MinSize)
			SplitContainer1.Panel1MinSize += 1

			SplitContainer1.SplitterDistance = SplitContainer1.Panel1MinSize
			SplitContainer1.SplitterIncrement = DpiScaler.ScaleHeight(SplitContainer1.SplitterIncrement)

			EqTroubleShFreeToolbar.Height = 3
			SidePanel.Height = ToolbarPanel.Height
			SidePanel.Top = ToolbarPanel.Top

			PlusMinusSplitPanel.Width = (VarInfoButton.Width * 5) + DpiScaler.ScaleByDpi(6)
			PlusMinusSplitPanel.Height = SidePanel.Height
			PlusMinusSplitPanel.Top = SidePanel.Top

			With SidePanel
				.Width = .Width + 5
			End With
			FV_DividerButtonOrange.Left = SidePanel.Right + 2
		End If

		' Equal minimum and maximum heights pin the divider to the toolbar height; a width of 0
		' leaves the width unconstrained.
		FV_DividerButtonOrange.MaximumSize = New Size(0, ToolbarPanel.Height)
		FV_DividerButtonOrange.MinimumSize = New Size(0, ToolbarPanel.Height)

		FV_DividerButtonOrange.Top = SidePanel.Top

		' Starts one increment past the minimum panel size, e.g. 41 + 10 gives 51.
		_lastSplitterDistance = SplitContainer1.Panel1MinSize + SplitContainer1.SplitterIncrement

		' Moves the panel outside the visible area while leaving it in the form.
		PanelCut1_Delete_End.Left = -1000

		ConfigureSpreads()

		ExportHelpers.ConfigureKeyBindings(FpSpread1, True)
		ExportHelpers.ConfigureKeyBindings(FpSpread2, True)

		WireButtonHandlers()
		InitializeMenus()

		ResetFileInfo()

		AppContext.ChartFormFactory.RichTextBoxForm.Close()

		'----------------------------
		DpiScaler.PosControlsY(Me, 1330, 886, 830, 530, "")

		Me.SetPanelExpanded(CBool(DpiScaler.ReadKey(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(264632), True, 500)))
		Me.SetShowPrefixCharacters(CBool(DpiScaler.ReadKey(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(264647), True, 500)))
		Me.SetLocalize(CBool(DpiScaler.ReadKey(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(264666), False, 500)))
		Me.SetVarInfoShowing(CBool(DpiScaler.ReadKey(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(264689), True, 500)))

		' The saved sheet view is restored only when the variable info is showing, and defaults to
		' mode 2.
		If VarInfoShowingFlag = True Then Me.SwitchSheet(CType(DpiScaler.ReadKey(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(264704), 2, 500), ImportSettings.ViewMode2))

		' The zoom is stored as a factor, default 1.0, and applied as a percentage, so 1.25
		' becomes 125.
		Me.ApplyZoom(CSng(DpiScaler.ReadKey(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(264727), 1.0F, 500)) * 100)
		SyncZoomFromSheet()

		LoadCutItem(ReportSettings.ViewOption = 1)

		ReloadWorkbook()

		FpSpread1.Select()

		GrdFrmLoadedFlag = True

		' The main output window the procedures write into (RunProcedure configures it); it starts empty.
		ReportSettings.EditorHost = New OutputFrm(DpiScaler.SizeMode.Normal, 0)
		ReportSettings.EditorHost.StartOutputFrm()

		Tolerances.LoadChartDefaults()

		Me.ResumeLayout()
	End Sub

	' ---- edit commands while a cell's editor is open: they act on the editor's text
	Private Sub CutCells(ByVal Spread As FarPoint.Win.Spread.FpSpread)
		CType(Spread.EditingControl, System.Windows.Forms.TextBoxBase).Cut()
	End Sub

	Private Sub CopyCells(ByVal Spread As FarPoint.Win.Spread.FpSpread)
		CType(Spread.EditingControl, System.Windows.Forms.TextBoxBase).Copy()
	End Sub

	Private Sub PasteCells(ByVal Spread As FarPoint.Win.Spread.FpSpread)
		CType(Spread.EditingControl, System.Windows.Forms.TextBoxBase).Paste()
	End Sub

	Private Sub UndoCells(ByVal Spread As FarPoint.Win.Spread.FpSpread)
		CType(Spread.EditingControl, System.Windows.Forms.TextBoxBase).Undo()
	End Sub

	' ---- View menu: zoom in ten-percent steps through the zoom box, as the zoom buttons do
	Private Sub ZoomIn()
		ZoomComboBox.Text = CStr(CInt(10 * Math.Floor(FpSpread1.ZoomFactor * 10) + 10))
		ApplyZoomFromText()
	End Sub

	Private Sub ZoomOut()
		ZoomComboBox.Text = CStr(CInt(10 * Math.Ceiling(FpSpread1.ZoomFactor * 10) - 10))
		ApplyZoomFromText()
	End Sub

	Private Sub ResetZoom()
		ZoomComboBox.Text = CStr(100)
		ApplyZoomFromText()
	End Sub

	' Column widths fit their contents (type 1 of ResizeRowsColsAuto, recorded).
	Private Sub FitColumns()
		ResizeRowsColsAuto(1, True)
	End Sub

	' Row heights fit their contents, as the row step of ResizeRowsColsAuto does.
	Private Sub FitRows()
		Dim rowHeight As Integer = MathHelper.Max(CInt(DataSheet.Rows.Default.Height), CInt(DataSheet.GetPreferredRowHeight(0)))
		DataSheet.Rows(0, MathHelper.Max(DataSheet.NonEmptyRowCount - 1, 0)).Height = rowHeight
	End Sub

	' Rows above and columns left of the active cell stay in place while the rest scrolls.
	Private Sub ToggleFreezePanes()
		Menu_View_FreezePanes.Checked = Not Menu_View_FreezePanes.Checked
		If Menu_View_FreezePanes.Checked Then
			DataSheet.FrozenRowCount = DataSheet.ActiveRowIndex
			DataSheet.FrozenColumnCount = DataSheet.ActiveColumnIndex
		Else
			DataSheet.FrozenRowCount = 0
			DataSheet.FrozenColumnCount = 0
		End If
	End Sub

	' ---- the variable information panel
	Friend Sub ShowVarInfo()
		SetVarInfoShowing(True)
	End Sub

	' Shows the panel with all its rows: a collapsed panel is opened to its last height.
	Private Sub VarInfoManuallyShowAllInfo()
		SetVarInfoShowing(True)
		If SplitContainer1.SplitterDistance = SplitContainer1.Panel1MinSize AndAlso _lastSplitterDistance > SplitContainer1.Panel1MinSize Then
			SplitContainer1.SplitterDistance = _lastSplitterDistance
		End If
	End Sub

	' The information sheet's columns line up with the data columns.
	Private Sub ResizeVariableInfoSheet()
		For i As Integer = 0 To MathHelper.Min(DataSheet.ColumnCount, VarInfoSheet.ColumnCount) - 1
			VarInfoSheet.Columns(i).Width = DataSheet.Columns(i).Width
		Next i
	End Sub

	' ---- the formula panel's button and menu item follow the expand button
	Private Sub SetFormulaViewButton(ByVal Source As RENLEVO1.ButtonNC)
		FormulaViewButton.Image = Source.Image
	End Sub

	Private Sub cmd_VV_Toggle_CollapseShort(ByVal Tip As System.Windows.Forms.ToolTip)
		RightFormulaPanelToolTip.SetToolTip(FormulaViewButton, Tip.GetToolTip(btt_VV_Expand))
		ShowLeftFormulaPanelMenu.Image = FormulaViewButton.Image
	End Sub

	' ---- the cell value box and the status line
	Private Sub EnhancedCodeTextBox_Change(ByVal Value As Object)
		If Value Is Nothing Then
			EnhancedCodeTextBox.Text = ""
		Else
			EnhancedCodeTextBox.Text = CStr(Value)
		End If
	End Sub

	Private Sub UpdateStatusLine(ByVal Value As Object)
		UpdateStatusLabels()
		EnhancedCodeTextBox_Change(Value)
	End Sub

	' The grid shows its first rows and columns; with SetActive the first cell becomes active.
	Private Sub SetSheetTop(ByVal SetActive As Boolean)
		FpSpread1.SetViewportTopRow(0, 0)
		FpSpread1.SetViewportLeftColumn(0, 0)
		FpSpread2.SetViewportLeftColumn(0, 0)
		If SetActive Then DataSheet.SetActiveCell(0, 0)
	End Sub

	' The Cut toolbar buttons are there only in the view that uses them.
	Private Sub LoadCutItem(ByVal Show As Boolean)
		Btn_Cut1_Start.Visible = Show
		Btn_Cut1_End.Visible = Show
	End Sub

	' After the sheets are rebuilt each spread shows its sheet from the first cell.
	Private Sub SpreadSheetInit()
		FpSpread1.ActiveSheet = DataSheet
		If ViewMode = ImportSettings.ViewMode2.Primary Then
			FpSpread2.ActiveSheet = VarInfoSheet
		Else
			FpSpread2.ActiveSheet = VarInfoSheetVertical
		End If
		DataSheet.Models.Selection.ClearSelection()
		SetSheetTop(True)
	End Sub

	' The data sheet, as the undo actions of other files reach it.
	Friend ReadOnly Property PreviewSheetView() As FarPoint.Win.Spread.SheetView
		Get
			Return DataSheet
		End Get
	End Property

	' A sheet is read only after its open cell edit is committed.
	Friend Sub PrepareSheet(ByVal Sheet As FarPoint.Win.Spread.SheetView)
		If Sheet Is DataSheet AndAlso FpSpread1.EditMode Then FpSpread1.EditMode = False
		If FpSpread2.ActiveSheet Is Sheet AndAlso FpSpread2.EditMode Then FpSpread2.EditMode = False
	End Sub

	' The data sheet gets at least the columns and rows that are about to be written.
	Friend Sub PrepareSheet(ByVal NumCols As Integer, ByVal NumRows As Integer)
		If DataSheet.ColumnCount < NumCols Then AddSpreadColumns(DataSheet.ColumnCount + 1, NumCols - DataSheet.ColumnCount)
		If DataSheet.RowCount < NumRows Then AddSpreadRows(DataSheet.RowCount + 1, NumRows - DataSheet.RowCount)
	End Sub

	' Removes NumRows rows from the 0-based row FirstRow, the reverse of AddSpreadRows.
	Friend Sub DeleteSpreadRows(ByVal FirstRow As Integer, ByVal NumRows As Integer)
		DataSheet.RemoveRows(FirstRow, NumRows)
		ReportSettings.CurrNRow = ReportSettings.CurrNRow - NumRows
		If Not VarInfoShowingFlag And ViewMode = ImportSettings.ViewMode2.Hidden Then DataSheet.RowHeader.Columns(0).Width = FindRowLabelWidth()
		VarInfoSheetVertical.RowHeader.Columns(0).Width = DataSheet.RowHeader.Columns(0).Width
	End Sub

	' A saved file goes to the top of the recent-file list (one entry a line, the name as its
	' first field), once, and the File menu is rebuilt from the list.
	Private Sub SaveFileMenu(ByVal FileName As String)
		Dim ListPath As String = ReportSettings.LastDirectory & StringTable2.GetText(271913)
		Dim Separator As String = StringTable2.GetText(76844)
		Dim Entries As New System.Collections.Generic.List(Of String)
		Entries.Add(FileName & Separator)
		If System.IO.File.Exists(ListPath) Then
			For Each Line As String In System.IO.File.ReadAllLines(ListPath)
				If Line.Trim <> "" AndAlso Strings.Split(Line.Trim, Separator)(0).Trim <> FileName And Entries.Count < 20 Then Entries.Add(Line)
			Next
		End If
		System.IO.File.WriteAllLines(ListPath, Entries.ToArray())
		FileMenuUpdate()
	End Sub

	' Automatic recalculation of the transformations on and off, as an undoable change.
	Private Sub ToggleAutoRecalcTransState()
		SetRecalcLocked(Not TransformTable.CalcAtOpening, True)
	End Sub
End Class
End Namespace

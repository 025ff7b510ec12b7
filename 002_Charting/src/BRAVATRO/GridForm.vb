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
	Private Function ActiveSpread() As FarPoint.Win.Spread.FpSpread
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

		DpiScaler.PosControlsX(Me, False)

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

		Me.ResumeLayout()
	End Sub
End Class
End Namespace

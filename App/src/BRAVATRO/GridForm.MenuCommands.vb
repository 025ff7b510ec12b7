' Routes the grid form's menu-bar and context-menu clicks to spreadsheet commands, view helpers,
' dialogs and help topics. Each handler picks its action by the clicked item's Name, so a menu-bar
' item and a context item for the same command share one branch. Two DropDownOpening handlers
' refresh menu state just before a menu appears. The Edit menu's enabled items follow the
' _cellSourceKind field and Context, and the zoom presets are checked against the spread's current
' ZoomFactor. Zoom presets do not set the zoom themselves; they reuse the zoom combo box's text
' path.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.DrawingSpace

Namespace BRAVATRO
	Partial Public NotInheritable Class GridForm
		Inherits System.Windows.Forms.Form

		''' <summary>
		''' Read only by UpdateEditMenuState in this code: the value SelectWholeCols enables the
		''' Edit menu's five guarded commands, and any other value disables them.
		''' </summary>
		Private _cellSourceKind As Charting.ImportSettings.EditMode

		''' <summary>
		''' Matches the sender's Name against every menu and context item that maps to the same
		''' command, so each group of items ends in a single RunSpreadCommand call or a resize
		''' action. A sender that is not a ToolStripMenuItem makes the CType throw
		''' InvalidCastException.
		''' </summary>
		Private Sub OnEditMenuClick(d As Object, e As EventArgs)
            Dim nDoWhatOrIndex As Integer
            ' Processes pending window messages, such as the closing menu's repaint, before the
            ' command runs.
            System.Windows.Forms.Application.DoEvents()

            Dim UndoItem As Charting.ResizeUndoAction

            Select Case CType(d, System.Windows.Forms.ToolStripMenuItem).Name
                Case Menu_Edit_Undo.Name, Context_Edit_Undo.Name, Context_EditVI_Undo.Name, Context_Formula_Undo.Name : RunSpreadCommand(9)
                Case Menu_Edit_Redo.Name, Context_Edit_Redo.Name, Context_EditVI_Redo.Name, Context_Formula_Redo.Name : RunSpreadCommand(33)
                Case Menu_Edit_Cut.Name, Context_Edit_Cut.Name, Context_EditVI_Cut.Name, Context_Formula_Cut.Name : RunSpreadCommand(0)
                Case Menu_Edit_Copy.Name, Context_Edit_Copy.Name, Context_EditVI_Copy.Name, Context_Formula_Copy.Name : RunSpreadCommand(1)
                Case Menu_Edit_CopyWithFilter.Name, Context_Edit_CopyWithFilter.Name : RunSpreadCommand(10)
                Case Menu_Edit_Paste.Name, Context_Edit_Paste.Name, Context_EditVI_Paste.Name, Context_Formula_Paste.Name : RunSpreadCommand(2)
                Case Menu_Edit_PasteRotated.Name, Context_Edit_PasteRotated.Name, Context_EditVI_PasteRotated.Name : RunSpreadCommand(7)
                Case Menu_Edit_Clear.Name, Context_Edit_Clear.Name, Context_EditVI_Clear.Name : RunSpreadCommand(5)

                Case Menu_Edit_Sort.Name : RunSpreadCommand(34)
                Case Menu_Edit_Insert.Name : RunSpreadCommand(3)
                Case Menu_Edit_Delete.Name : RunSpreadCommand(4)
                ' The three resize variants share one branch, and the inner Select turns the
                ' clicked item into an index: Defaults gives 0, DataTitles 1 and Data 2. For
                ' example, Context_Edit_ResizeRC_DataTitles yields New ResizeUndoAction(1). The
                ' outer Case guarantees a match, so the Integer default of 0 is never used
                ' unchanged.
                Case Menu_Edit_ResizeRC_Data.Name, Menu_Edit_ResizeRC_DataTitles.Name, Menu_Edit_ResizeRC_Defaults.Name, Context_Edit_ResizeRC_Data.Name, Context_Edit_ResizeRC_DataTitles.Name, Context_Edit_ResizeRC_Defaults.Name
                    Select Case CType(d, System.Windows.Forms.ToolStripMenuItem).Name
                        Case Menu_Edit_ResizeRC_Defaults.Name, Context_Edit_ResizeRC_Defaults.Name : nDoWhatOrIndex = 0
                        Case Menu_Edit_ResizeRC_DataTitles.Name, Context_Edit_ResizeRC_DataTitles.Name : nDoWhatOrIndex = 1
                        Case Menu_Edit_ResizeRC_Data.Name, Context_Edit_ResizeRC_Data.Name : nDoWhatOrIndex = 2
                    End Select
                    UndoItem = New Charting.ResizeUndoAction(nDoWhatOrIndex)
                    ' Runs the resize through the spread's UndoManager rather than directly, so
                    ' the change goes on the undo stack and the Undo command can reverse it.
                    FpSpread1.UndoManager.PerformUndoAction(UndoItem)

                Case Menu_Edit_Find.Name, Context_Edit_Find.Name : RunSpreadCommand(6)
                Case Menu_Edit_Replace.Name, Context_Edit_Replace.Name : RunSpreadCommand(8)
            End Select

        End Sub
        ''' <summary>
        ''' The edit commands below are enabled only while the sheet's cells are the source (a press
        ''' on a grid or the end of a cell edit), not an open cell editor.
        ''' Copy-with-filter also depends on Context, which must be set before this runs in that
        ''' mode.
        ''' </summary>
        Private Sub UpdateEditMenuState(d As Object, e As EventArgs) Handles Menu_Edit.DropDownOpening
            If _cellSourceKind = Charting.ImportSettings.EditMode.SelectWholeCols Then
                ' Copy-with-filter follows Context.CopyWithFilterEnabled instead of simply being
                ' enabled, so it can stay disabled even in the whole-column source mode.
                Menu_Edit_CopyWithFilter.Enabled = Context.CopyWithFilterEnabled
                Menu_Edit_Delete.Enabled = True
                Menu_Edit_Insert.Enabled = True
                Menu_Edit_Find.Enabled = True
                Menu_Edit_Replace.Enabled = True
            Else
                ' Only the main Edit menu items are changed here; the matching context-menu items
                ' keep whatever state they had.
                Menu_Edit_CopyWithFilter.Enabled = False
                Menu_Edit_Delete.Enabled = False
                Menu_Edit_Insert.Enabled = False
                Menu_Edit_Find.Enabled = False
                Menu_Edit_Replace.Enabled = False
            End If
        End Sub
        ''' <summary>
        ''' The named view commands each call their own helper. Every zoom-percentage item falls
        ''' through to Case Else, because none of them is listed by name.
        ''' </summary>
        Private Sub OnComboMenuClick(d As Object, e As EventArgs) Handles Menu_View_ZoomIn.Click, Menu_View_ZoomOut.Click, Menu_View_FitColumns.Click, Menu_View_FitRows.Click, Menu_View_ResetZoom.Click, Menu_View_Splitter.Click, Menu_View_FreezePanes.Click, Menu_Data_Zoom_40.Click, Menu_Data_Zoom_50.Click, Menu_Data_Zoom_75.Click, Menu_Data_Zoom_100.Click, Menu_Data_Zoom_125.Click, Menu_Data_Zoom_150.Click, Menu_Data_Zoom_200.Click, Menu_Data_Zoom_300.Click, Menu_Data_Zoom_400.Click
            System.Windows.Forms.Application.DoEvents()

            Select Case CType(d, System.Windows.Forms.ToolStripMenuItem).Name
                Case Menu_View_ZoomIn.Name : ZoomIn()
                Case Menu_View_ZoomOut.Name : ZoomOut()
                Case Menu_View_FitColumns.Name : FitColumns()
                Case Menu_View_FitRows.Name : FitRows()
                Case Menu_View_ResetZoom.Name : ResetZoom()
                Case Menu_View_Splitter.Name : ToggleSplitterPanel()
                Case Menu_View_FreezePanes.Name : ToggleFreezePanes()
                Case Else
                    ' Copies the clicked item's caption into the zoom combo box and then parses it
                    ' through ApplyZoomFromText. The zoom text is therefore read in one place, and
                    ' the Text must be set before that call.
                    CType(ZoomComboBox, System.Windows.Forms.ComboBox).Text = CType(d, System.Windows.Forms.ToolStripMenuItem).Text
                    ApplyZoomFromText()
            End Select
        End Sub
        ''' <summary>
        ''' Rechecks each preset each time the Zoom menu opens, comparing the spread's Single
        ''' ZoomFactor for exact equality with Single literals. A factor of 1.25 checks only the 125
        ''' item, while a factor between presets leaves every item unchecked.
        ''' </summary>
        Private Sub UpdateZoomMenuChecks(d As Object, e As EventArgs) Handles Menu_Data_Zoom.DropDownOpening
            Menu_Data_Zoom_40.Checked = Me.FpSpread1.ZoomFactor = 0.4!
            Menu_Data_Zoom_50.Checked = Me.FpSpread1.ZoomFactor = 0.5!
            Menu_Data_Zoom_75.Checked = Me.FpSpread1.ZoomFactor = 0.75!
            Menu_Data_Zoom_100.Checked = Me.FpSpread1.ZoomFactor = 1.0!
            Menu_Data_Zoom_125.Checked = Me.FpSpread1.ZoomFactor = 1.25!
            Menu_Data_Zoom_150.Checked = Me.FpSpread1.ZoomFactor = 1.5!
            Menu_Data_Zoom_200.Checked = Me.FpSpread1.ZoomFactor = 2.0!
            Menu_Data_Zoom_300.Checked = Me.FpSpread1.ZoomFactor = 3.0!
            Menu_Data_Zoom_400.Checked = Me.FpSpread1.ZoomFactor = 4.0!
        End Sub
        ''' <summary>
        ''' Dispatches Data menu and context items by Name, much as OnEditMenuClick does. Some
        ''' branches open dialogs, some call FilterSubs or EditTransform with a mode number, and
        ''' others run spread commands.
        ''' </summary>
        Private Sub OnDataMenuClick(d As Object, e As EventArgs) Handles Context_Data_VariableInfo_Name.Click, Context_Data_LabelsList.Click, Context_Data_Transformations_PreSet.Click
            System.Windows.Forms.Application.DoEvents()

            Select Case CType(d, System.Windows.Forms.ToolStripMenuItem).Name
                Case Context_Data_VariableInfo_Name.Name, Menu_Data_VariableInfo_Name.Name
                    ' The second argument is True for the name item and False for the label item;
                    ' both pass 0 first. Forms created here with New are disposed right after
                    ' ShowDialog returns, because a modally shown form is not disposed when it
                    ' closes.
                    Dim FrmName As New NameLabelFrm(0, True)
                    FrmName.ShowDialog()
                    FrmName.Dispose()
                Case Menu_Data_VariableInfo_Label.Name
                    Dim FrmLabel As New NameLabelFrm(0, False)
                    FrmLabel.ShowDialog()
                    FrmLabel.Dispose()
                Case Menu_Data_VariableInfo_DataType.Name
                    ' The DataType and Format items open the same data-format form from the
                    ' factory.
                    Charting.AppContext.ChartFormFactory.GetDataFormatForm().ShowDialog()
                Case Menu_Data_VariableInfo_Format.Name
                    Charting.AppContext.ChartFormFactory.GetDataFormatForm().ShowDialog()
                Case Menu_Data_VariableInfo_ValueLabel.Name
                    Dim FrmVLDefine As New ValueLabelFrm
                    FrmVLDefine.ShowDialog()
                    FrmVLDefine.Dispose()
                Case Context_Data_LabelsList.Name
                    Charting.AppContext.ChartFormFactory.GetLabelsListForm().ShowDialog()
                Case Menu_Data_VariableInfo_Transformation.Name
                    ' Only this transformation entry passes the active index from ExportHelpers;
                    ' the Transformations submenu items pass 0.
                    EditTransform(Charting.ExportHelpers.GetActiveIndex(), 0)
                Case Menu_Data_VariableInfo_Note.Name, Menu_Data_VariableInfo_Notes.Name
                    Charting.AppContext.ChartFormFactory.GetDataNoteMeta().EditVarInfoNote()
                Case Menu_Data_VariableInfo_SummaryStats.Name
                    ' The entry of the variable sheet's value-order row (5), whose label is this
                    ' dialog's title: the value order of the active variable.
                    Dim FrmValueOrder As New ValueOrderFrm
                    FrmValueOrder.ShowDialog()
                    FrmValueOrder.Dispose()
                Case Menu_Data_VariableInfo_Filter.Name
                    FilterSubs(5)

                Case Menu_Data_Font.Name : RunSpreadCommand(19)

                Case Menu_Data_Variable_Info_All.Name : FilterSubs(3)
                Case Menu_Data_Variable_Info_Formats.Name : FilterSubs(2)
                Case Menu_Data_Variable_Info_DataAndTitle.Name : FilterSubs(4)

                ' The second argument picks the edit mode: Edit uses 0, IfThenEdit uses 1, and
                ' both NoEdit and Recode use 2.
                Case Menu_Data_Transformations_Edit.Name : EditTransform(0, 0)
                Case Menu_Data_Transformations_IfThenEdit.Name : EditTransform(0, 1)
                Case Menu_Data_Transformations_NoEdit.Name : EditTransform(0, 2)
                Case Menu_Data_Transformations_AutoRecalcToggle.Name : ToggleAutoRecalcTransState()
                Case Menu_Data_Transformations_RecalcAll.Name : RunSpreadCommand(15)
                Case Menu_Data_Transformations_Recalc.Name : RunSpreadCommand(14)
                Case Menu_Data_Transformations_Recode.Name : EditTransform(0, 2)

                Case Context_Data_Transformations_PreSet.Name
                    ' This constructor overload takes this form, unlike the parameterless
                    ' ValueLabelFrm used by the ValueLabel item.
                    Dim FrmVLPreset As New ValueLabelFrm(Me)
                    FrmVLPreset.ShowDialog()
                    FrmVLPreset.Dispose()

                ' Sort goes through ApplySelectionDialog rather than RunSpreadCommand, unlike the
                ' other items in this group.
                Case Menu_Data_Sort.Name : ApplySelectionDialog()
                Case Menu_Data_Fill.Name : RunSpreadCommand(17)
                Case Menu_Data_Range.Name : RunSpreadCommand(20)
                Case Menu_Data_Arrange.Name : RunSpreadCommand(21)
                Case Menu_Data_Transpose.Name : RunSpreadCommand(22)
            End Select

        End Sub
        ''' <summary>
        ''' Each Help item looks up its topic text by numeric ID in StringTable2 and passes it to
        ''' DoHelpSystem with 0; About uses the same path.
        ''' </summary>
        Private Sub OnHelpMenuClick(d As Object, e As EventArgs)
            System.Windows.Forms.Application.DoEvents()

            ' HelpText is assigned and used inside the same branch, so an unmatched Name leaves it
            ' unused.
            Dim HelpText As String
            Select Case CType(d, System.Windows.Forms.ToolStripMenuItem).Name

                Case Menu_Help_SpreadsheetHelp.Name
                    HelpText = Charting.StringTable2.GetText(265293)
                    Charting.Commands.DoHelpSystem(HelpText, 0)
                Case Menu_Help_DataMenu.Name
                    HelpText = Charting.StringTable2.GetText(265310)
                    Charting.Commands.DoHelpSystem(HelpText, 0)
                Case Menu_Help_EditMenu.Name
                    HelpText = Charting.StringTable2.GetText(265327)
                    Charting.Commands.DoHelpSystem(HelpText, 0)

                Case Menu_Help_GridFromMainMenu.Name
                    HelpText = Charting.StringTable2.GetText(265344)
                    Charting.Commands.DoHelpSystem(HelpText, 0)
                Case Menu_Help_About.Name
                    HelpText = Charting.StringTable2.GetText(184850)
                    Charting.Commands.DoHelpSystem(HelpText, 0)
            End Select
        End Sub
    End Class
End Namespace

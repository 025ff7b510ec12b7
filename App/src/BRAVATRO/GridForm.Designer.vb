Namespace BRAVATRO
Partial Public NotInheritable Class GridForm
    Inherits System.Windows.Forms.Form

    Friend IsRefreshing As Boolean = True
    Public ECRHR2 As New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer
    Public ECHR_Filter As New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer
    Public ECHR_Trans As New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer
    Public ECHR_TransFilter As New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer
    Friend FocusIndicatorEnhanced As New FarPoint.Win.Spread.EnhancedFocusIndicatorRenderer
    Friend FocusIndicatorSolid As New FarPoint.Win.Spread.SolidFocusIndicatorRenderer(System.Drawing.Color.LightGray, 1)
    Friend ViewMode As Charting.ImportSettings.ViewMode2 = Charting.ImportSettings.ViewMode2.Primary
    Friend BaseWidth As Integer = Charting.DpiScaler.ScaleHeight(CType(92, Short)), BaseHeight As Integer = Charting.DpiScaler.ScaleHeight(CType(246, Short))
    Friend PanelMinSize As Integer = BaseWidth, SavedLastRow As Integer = BaseHeight
    Friend NextRow As Integer = BaseWidth + 1, CurrentLastRow As Integer = SavedLastRow
    Friend MaxRow As Integer = Charting.DpiScaler.ScaleHeight(CType(335, Short))

    Private DefaultScale As Single = 1.0!, HighlightColor As System.Drawing.Color = System.Drawing.Color.FromArgb(64, 122, 189)
    Private BorderColor As System.Drawing.Color = System.Drawing.Color.FromArgb(54, 112, 179)

    Friend ColumnCell As New Charting.ValueModule.ComboCellType((Charting.StringTable2.GetText(CType(24269S, Short))), 0S)
    Friend ColumnEditor As New Charting.ValueModule.SearchState
    Friend ColumnFilter As New Charting.ImportSettings.CheckCellType((Charting.StringTable2.GetText(CType(24269S, Short))), 0S)
    Friend RowFilterState As New Charting.ImportSettings.FormatSettings
    Friend PrintOptions As New Charting.ImportSettings.ImportState(0S)
    Friend ExportOptions As New Charting.ImportSettings.ExportSettings
    Friend RowCell As New Charting.ImportSettings.ValidationRules

    Public Menu_Window_Favorites_Spacer As New System.Windows.Forms.ToolStripSeparator
    Public Menu_Window_Favorites_Customize As New System.Windows.Forms.ToolStripMenuItem

    Friend HoldTimer As New System.Diagnostics.Stopwatch
    Friend _printInfo As New FarPoint.Win.Spread.PrintInfo

    Public Sub New()
        RecentList = New System.Windows.Forms.ContextMenuStrip()
        FavoritesList = New System.Windows.Forms.ContextMenuStrip()
        CurrentsList = New System.Windows.Forms.ContextMenuStrip()
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Context_EditSSGrd_Formula = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DataSheet = New FarPoint.Win.Spread.SheetView()
        Me.EnhancedEnhanceCodeToolTipToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Menu_Edit_Creativity = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Menu_Edit_Data = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Menu_Edit_Orig = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RightFormulaPanelToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ShortFSToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.VarInfoSheet = New FarPoint.Win.Spread.SheetView()
        Me.VarInfoSheetVertical = New FarPoint.Win.Spread.SheetView()
        Me.Menu_File = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_View = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.Btn_Cut1_End = New System.Windows.Forms.ToolStripButton()
        Me.Btn_Cut1_Start = New System.Windows.Forms.ToolStripButton()
        Me.Btn_TracerOmets = New System.Windows.Forms.ToolStripButton()
        Me.Btn_TracerOms = New System.Windows.Forms.ToolStripButton()
        Me.Button_Edit_Copy = New System.Windows.Forms.ToolStripButton()
        Me.Button_Edit_Cut = New System.Windows.Forms.ToolStripButton()
        Me.Button_Edit_Paste = New System.Windows.Forms.ToolStripButton()
        Me.Button_Edit_Redo = New System.Windows.Forms.ToolStripButton()
        Me.Button_Edit_Undo = New System.Windows.Forms.ToolStripButton()
        Me.ContextEditVI_CellFmla = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextEditVI_ColWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextEditVI_Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextEditVI_Font = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextEditVI_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextEditVI_Reload = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Data_LabelsList = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Data_Transformations_PreSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Data_VariableInfo_Name = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_EditVI_CharFormat_Italics = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_EditVI_CharFormat_Underline = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_EditVI_Clear = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_EditVI_Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_EditVI_Cut = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_EditVI_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_EditVI_PastePointsToVariables = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_EditVI_PasteRotated = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_EditVI_Redo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_EditVI_Undo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_EditVI_VarInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_CharFormat_Bold = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_CharFormat_Italics = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_CharFormat_Underline = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Clear = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_ColWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_CopyWithFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Cut = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Fill = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Find = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Font = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Insert = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_PastePointsToVariables = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_PasteRotated = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Redo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Replace = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_ResizeRC_Data = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_ResizeRC_DataTitles = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_ResizeRC_Defaults = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Sort = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Transformations_Convert = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Transformations_Edit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Transformations_IfThenEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Transformations_Recalc = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Transformations_RecalcAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Transformations_Set_BLANKS_TO_MISSING_VALUE = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Transformations_Set_BLANKS_TO_ZERO = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_Undo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_VarInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_VarInfo_DataType = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_VarInfo_Format = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_VarInfo_Label = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_VarInfo_Misc = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_VarInfo_Missing = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_VarInfo_Name = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_VarInfo_Notes = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_VarInfo_SummaryStats = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_VarInfo_Transformation = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Edit_VarInfo_ValueLabels = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_FormulaCombo = New System.Windows.Forms.ToolStripComboBox()
        Me.Context_Formula_Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Formula_Cut = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Formula_HidePanel = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Formula_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Formula_Redo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Formula_Separator = New System.Windows.Forms.ToolStripSeparator()
        Me.Context_Formula_ShowPanel = New System.Windows.Forms.ToolStripMenuItem()
        Me.Context_Formula_Undo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuContextCalcAtOpening = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Arrange = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Char = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Char_Bold = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Char_Italics = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Char_Underline = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Fill = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Font = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Range = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Sort = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Transformations = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Transformations_AutoRecalcToggle = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Transformations_Convert = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Transformations_Edit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Transformations_IfThenEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Transformations_NoEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Transformations_Open = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Transformations_Recalc = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Transformations_RecalcAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Transformations_Recode = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Transformations_Set_BLANKS_TO_MISSING_VALUE = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Transformations_Set_BLANKS_TO_ZERO = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Transpose = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_VariableInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_VariableInfo_DataType = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_VariableInfo_Filter = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_VariableInfo_Format = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_VariableInfo_Label = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_VariableInfo_Missing = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_VariableInfo_Name = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_VariableInfo_Note = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_VariableInfo_Notes = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_VariableInfo_SummaryStats = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_VariableInfo_Transformation = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_VariableInfo_ValueLabel = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_VariableList = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Variable_Info = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Variable_Info_All = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Variable_Info_DataAndTitle = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Variable_Info_Formats = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Variables_CalcAtOpening = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Zoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Zoom_100 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Zoom_125 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Zoom_150 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Zoom_200 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Zoom_300 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Zoom_40 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Zoom_400 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Zoom_50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Data_Zoom_75 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_Clear = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_CopyWithFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_Cut = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_Find = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_Format = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_Insert = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_PasteRotated = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_Redo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_Replace = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_ResizeRC = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_ResizeRC_Data = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_ResizeRC_DataTitles = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_ResizeRC_Defaults = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_Row = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_Sort = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Edit_Undo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Add = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Append = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_AppendNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_AppendText = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_DeleteData = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_DeleteData_Old = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_DeletePlots = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Enter = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Examples = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_FromAnother = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_FromAnotherNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Import = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_ImportExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_ImportFromWord = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_ImportMtw = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_ImportText = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Last1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Last2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Last3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Last4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Last5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Last6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Last7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Last8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Merge = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_MergeAnother = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_MergeAnotherNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_New = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Open = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_OpenExample = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Print = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_PrintSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_PrinterSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Save = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_SaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_SaveAsText = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_SaveExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_SaveMtw = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_SaveTableToDat = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_SaveToWord = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_SaveToWordFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_SaveToWordTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_SelectColumns = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Separator = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_File_ShowFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Subset = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_SubsetNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_About = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Contents = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_DataMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_DemoVideo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_EditMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_FeaturesVideo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_GridFromMainMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_PurchaseInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_SendInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_SpreadsheetHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_View_FitColumns = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_View_FitRows = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_View_FreezePanes = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_View_Panel = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_View_ResetZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_View_Splitter = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_View_VarInfo_Expanded = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_View_ZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_View_ZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_Cascade = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_Output = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_OutputGallery = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_PASSHome = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Window_Spreadsheet = New System.Windows.Forms.ToolStripMenuItem()
        Me.Option_CalcAtOpening = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowLeftFormulaPanelMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Toolbar_EditVI_Undo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Toolbar_Edit_Undo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Toolbar_Undo = New System.Windows.Forms.ToolStripButton()
        Me.VariableInfoMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_EditRedo_Data = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_EditUndo_Data = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ToolbarPanel = New RENLEVO1.PanelNC()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MainTSToolStrip = New System.Windows.Forms.ToolStrip()
        Me.FV_DividerButtonOrange = New RENLEVO1.ButtonOrange()
        Me.SidePanel = New RENLEVO1.PanelNC()
        Me.PlusMinusSplitPanel = New RENLEVO1.PanelNC()
        Me.EqTroubleShFreeToolbar = New RENLEVO1.PanelNC()
        Me.PanelCut1_Delete_End = New RENLEVO1.PanelNC()
        Me.AvailableVars = New RENLEVO1.ListBoxNC()
        Me.TrackBarZoomSlider = New System.Windows.Forms.TrackBar()
        Me.ZoomOutButton = New RENLEVO1.ButtonNC()
        Me.ZoomComboBox = New RENLEVO1.ComboBoxNC()
        Me.ZoomInButton = New RENLEVO1.ButtonNC()
        Me.TrueToolStripContainer = New RENLEVO1.PanelNC()
        Me.RecentPanel = New RENLEVO1.PanelNC()
        Me.TabPanel = New RENLEVO1.PanelNC()
        Me.TXT_DatasetName = New RENLEVO1.LabelNC()
        Me.StatusLabel = New RENLEVO1.LabelNC()
        Me.SelectionButton = New RENLEVO1.ButtonOrange()
        Me.WarningButton = New RENLEVO1.ButtonOrange()
        Me.FilterButton = New RENLEVO1.ButtonOrange()
        Me.EditFilterButton = New RENLEVO1.ButtonOrange()
        Me.FilterCheckBox = New System.Windows.Forms.CheckBox()
        Me.FilterIndicator = New RENLEVO1.LabelNC()
        Me.ErrorLabel = New RENLEVO1.LabelNC()
        Me.FilterMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearFilterMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabLabel = New RENLEVO1.LabelNC()
        Me.PASSReadyButton = New RENLEVO1.ButtonOrange()
        Me.Button_PanelToggle = New RENLEVO1.ButtonNC()
        Me.tabCtrl = New RENLEVO1.TabControlNC()
        Me.Panel_General = New RENLEVO1.PanelNC()
        Me.Panel_PASTE = New RENLEVO1.PanelNC()
        Me.GroupBox_DataTransformations = New System.Windows.Forms.GroupBox()
        Me.Button_File_New = New RENLEVO1.ButtonOrange()
        Me.Button_File_Open = New RENLEVO1.ButtonOrange()
        Me.Button_File_Save = New RENLEVO1.ButtonOrange()
        Me.Button_Data_Sort = New RENLEVO1.ButtonOrange()
        Me.Button_Data_Fill = New RENLEVO1.ButtonOrange()
        Me.Button_Data_Recode = New RENLEVO1.ButtonOrange()
        Me.Button_Data_IfThen = New RENLEVO1.ButtonOrange()
        Me.Button_Data_RecalcAll = New RENLEVO1.ButtonOrange()
        Me.Button_Home_VariableList = New RENLEVO1.ButtonOrange()
        Me.Button_Window_Home = New RENLEVO1.ButtonOrange()
        Me.Button_Window_Output = New RENLEVO1.ButtonOrange()
        Me.Button_Window_OutputGallery = New RENLEVO1.ButtonOrange()
        Me.Button_Help_Useful_Links = New RENLEVO1.ButtonOrange()
        Me.Button_Help_PurchaseInfo = New RENLEVO1.ButtonOrange()
        Me.Button_DataVariableList = New RENLEVO1.ButtonOrange()
        Me.Button_Data_Transformations_Edit = New RENLEVO1.ButtonOrange()
        Me.Button_Data_Transformations = New RENLEVO1.ButtonOrange()
        Me.Button_Recent_Transformations = New RENLEVO1.ButtonOrange()
        Me.Button_File_Last1 = New RENLEVO1.ButtonOrange()
        Me.Button_DefaultSize = New RENLEVO1.ButtonOrange()
        Me.Button_FullSize = New RENLEVO1.ButtonOrange()
        Me.CurrentButton = New RENLEVO1.DropDownButtonOrange()
        Me.FavoritesButton = New RENLEVO1.DropDownButtonOrange()
        Me.RecentButton = New RENLEVO1.DropDownButtonOrange()
        Me.GridSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.FormulaBarPanel = New RENLEVO1.PanelNC()
        Me.FormulaTextBox = New System.Windows.Forms.RichTextBox()
        Me.EnhancedCodeTextBox = New RENLEVO1.TextBoxNC()
        Me.TLPanel0 = New RENLEVO1.PanelNC()
        Me.FormulaViewButton = New RENLEVO1.ButtonNC()
        Me.btt_VV_Expand = New RENLEVO1.ButtonNC()
        Me.cmd_FO_Top = New RENLEVO1.ButtonNC()
        Me.CodeInfoButton = New RENLEVO1.ButtonNC()
        Me.cmbFormula = New RENLEVO1.ComboBoxNC()
        Me.cmbCellValue = New RENLEVO1.ComboBoxNC()
        Me.PnlMas = New RENLEVO1.PanelNC()
        Me.PnlS0 = New RENLEVO1.PanelNC()
        Me.CPnlShort = New RENLEVO1.PanelCurvedNC()
        Me.VarInfoButton = New RENLEVO1.ButtonNC()
        Me.EnhancedCodeToolTipLabelColumnRef = New RENLEVO1.LabelNC()
        Me.EnhancedCodeToolTipLabelRowRef = New RENLEVO1.LabelNC()
        Me.EnhancedCodeToolTipLabelDraggingRowCol = New RENLEVO1.LabelNC()
        Me.FpSpread2 = New FarPoint.Win.Spread.FpSpread()
        Me.ShortVIBar = New RENLEVO1.PanelNC()
        Me.FpSpread1 = New FarPoint.Win.Spread.FpSpread()
        Me.Context_EditSSGrd_Formula.SuspendLayout()
        Me.Menu_Edit_Creativity.SuspendLayout()
        Me.Menu_Edit_Data.SuspendLayout()
        Me.Menu_Edit_Orig.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ToolbarPanel.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.MainTSToolStrip.SuspendLayout()
        Me.SidePanel.SuspendLayout()
        Me.PlusMinusSplitPanel.SuspendLayout()
        Me.TrueToolStripContainer.SuspendLayout()
        Me.RecentPanel.SuspendLayout()
        Me.TabPanel.SuspendLayout()
        Me.Panel_General.SuspendLayout()
        Me.GroupBox_DataTransformations.SuspendLayout()
        Me.GridSplitContainer.Panel1.SuspendLayout()
        Me.GridSplitContainer.Panel2.SuspendLayout()
        Me.GridSplitContainer.SuspendLayout()
        Me.FormulaBarPanel.SuspendLayout()
        Me.TLPanel0.SuspendLayout()
        Me.PnlS0.SuspendLayout()
        Me.CPnlShort.SuspendLayout()
        Me.SuspendLayout()
        '
        'Context_EditSSGrd_Formula
        '
        Me.Context_EditSSGrd_Formula.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Context_FormulaCombo, Me.Context_Formula_Copy, Me.Context_Formula_Cut, Me.Context_Formula_HidePanel, Me.Context_Formula_Paste, Me.Context_Formula_Redo, Me.Context_Formula_Separator, Me.Context_Formula_ShowPanel, Me.Context_Formula_Undo})
        Me.Context_EditSSGrd_Formula.Name = "Context_EditSSGrd_Formula"
        Me.Context_EditSSGrd_Formula.Size = New System.Drawing.Size(181, 26)
        '
        'DataSheet
        '
        Me.DataSheet.Reset()
        Me.DataSheet.SheetName = "DataSheet"
        '
        'EnhancedEnhanceCodeToolTipToolTip
        '
        '
        'Menu_Edit_Creativity
        '
        Me.Menu_Edit_Creativity.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Context_Data_LabelsList, Me.Context_Data_Transformations_PreSet, Me.Context_Data_VariableInfo_Name})
        Me.Menu_Edit_Creativity.Name = "Menu_Edit_Creativity"
        Me.Menu_Edit_Creativity.Size = New System.Drawing.Size(181, 26)
        '
        'Menu_Edit_Data
        '
        Me.Menu_Edit_Data.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Context_Edit_CharFormat_Bold, Me.Context_Edit_CharFormat_Italics, Me.Context_Edit_CharFormat_Underline, Me.Context_Edit_Clear, Me.Context_Edit_ColWidth, Me.Context_Edit_Copy, Me.Context_Edit_CopyWithFilter, Me.Context_Edit_Cut, Me.Context_Edit_Delete, Me.Context_Edit_Fill, Me.Context_Edit_Find, Me.Context_Edit_Font, Me.Context_Edit_Insert, Me.Context_Edit_Paste, Me.Context_Edit_PastePointsToVariables, Me.Context_Edit_PasteRotated, Me.Context_Edit_Redo, Me.Context_Edit_Replace, Me.Context_Edit_ResizeRC_Data, Me.Context_Edit_ResizeRC_DataTitles, Me.Context_Edit_ResizeRC_Defaults, Me.Context_Edit_Sort, Me.Context_Edit_Transformations_Convert, Me.Context_Edit_Transformations_Edit, Me.Context_Edit_Transformations_IfThenEdit, Me.Context_Edit_Transformations_Recalc, Me.Context_Edit_Transformations_RecalcAll, Me.Context_Edit_Transformations_Set_BLANKS_TO_MISSING_VALUE, Me.Context_Edit_Transformations_Set_BLANKS_TO_ZERO, Me.Context_Edit_Undo, Me.Context_Edit_VarInfo, Me.Context_Edit_VarInfo_DataType, Me.Context_Edit_VarInfo_Format, Me.Context_Edit_VarInfo_Label, Me.Context_Edit_VarInfo_Misc, Me.Context_Edit_VarInfo_Missing, Me.Context_Edit_VarInfo_Name, Me.Context_Edit_VarInfo_Notes, Me.Context_Edit_VarInfo_SummaryStats, Me.Context_Edit_VarInfo_Transformation, Me.Context_Edit_VarInfo_ValueLabels, Me.MenuContextCalcAtOpening, Me.Toolbar_Edit_Undo, Me.mnu_EditRedo_Data, Me.mnu_EditUndo_Data})
        Me.Menu_Edit_Data.Name = "Menu_Edit_Data"
        Me.Menu_Edit_Data.Size = New System.Drawing.Size(181, 26)
        '
        'Menu_Edit_Orig
        '
        Me.Menu_Edit_Orig.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextEditVI_CellFmla, Me.ContextEditVI_ColWidth, Me.ContextEditVI_Copy, Me.ContextEditVI_Font, Me.ContextEditVI_Paste, Me.ContextEditVI_Reload, Me.Context_EditVI_CharFormat_Italics, Me.Context_EditVI_CharFormat_Underline, Me.Context_EditVI_Clear, Me.Context_EditVI_Copy, Me.Context_EditVI_Cut, Me.Context_EditVI_Paste, Me.Context_EditVI_PastePointsToVariables, Me.Context_EditVI_PasteRotated, Me.Context_EditVI_Redo, Me.Context_EditVI_Undo, Me.Context_EditVI_VarInfo, Me.Toolbar_EditVI_Undo})
        Me.Menu_Edit_Orig.Name = "Menu_Edit_Orig"
        Me.Menu_Edit_Orig.Size = New System.Drawing.Size(181, 26)
        '
        'RightFormulaPanelToolTip
        '
        '
        'ShortFSToolTip
        '
        '
        'ToolTip1
        '
        '
        'ToolTipMain
        '
        '
        'VarInfoSheet
        '
        Me.VarInfoSheet.Reset()
        Me.VarInfoSheet.SheetName = "VarInfoSheet"
        '
        'VarInfoSheetVertical
        '
        Me.VarInfoSheetVertical.Reset()
        Me.VarInfoSheetVertical.SheetName = "VarInfoSheetVertical"
        '
        'Menu_File
        '
        Me.Menu_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_File_Add, Me.Menu_File_Append, Me.Menu_File_AppendNew, Me.Menu_File_AppendText, Me.Menu_File_DeleteData, Me.Menu_File_DeleteData_Old, Me.Menu_File_DeletePlots, Me.Menu_File_Enter, Me.Menu_File_Examples, Me.Menu_File_Exit, Me.Menu_File_FromAnother, Me.Menu_File_FromAnotherNew, Me.Menu_File_Import, Me.Menu_File_ImportExcel, Me.Menu_File_ImportFromWord, Me.Menu_File_ImportMtw, Me.Menu_File_ImportText, Me.Menu_File_Last1, Me.Menu_File_Last2, Me.Menu_File_Last3, Me.Menu_File_Last4, Me.Menu_File_Last5, Me.Menu_File_Last6, Me.Menu_File_Last7, Me.Menu_File_Last8, Me.Menu_File_Merge, Me.Menu_File_MergeAnother, Me.Menu_File_MergeAnotherNew, Me.Menu_File_New, Me.Menu_File_Open, Me.Menu_File_OpenExample, Me.Menu_File_Print, Me.Menu_File_PrintSetup, Me.Menu_File_PrinterSetup, Me.Menu_File_Save, Me.Menu_File_SaveAs, Me.Menu_File_SaveAsText, Me.Menu_File_SaveExcel, Me.Menu_File_SaveMtw, Me.Menu_File_SaveTableToDat, Me.Menu_File_SaveToWord, Me.Menu_File_SaveToWordFile, Me.Menu_File_SaveToWordTemplate, Me.Menu_File_SelectColumns, Me.Menu_File_Separator, Me.Menu_File_ShowFolder, Me.Menu_File_Subset, Me.Menu_File_SubsetNew})
        Me.Menu_File.Name = "Menu_File"
        Me.Menu_File.Size = New System.Drawing.Size(47, 20)
        Me.Menu_File.Text = "&File"
        '
        'Menu_Edit
        '
        Me.Menu_Edit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Edit_Clear, Me.Menu_Edit_Copy, Me.Menu_Edit_CopyWithFilter, Me.Menu_Edit_Cut, Me.Menu_Edit_Find, Me.Menu_Edit_Format, Me.Menu_Edit_Paste, Me.Menu_Edit_PasteRotated, Me.Menu_Edit_Redo, Me.Menu_Edit_Replace, Me.Menu_Edit_Row, Me.Menu_Edit_Sort, Me.Menu_Edit_Undo})
        Me.Menu_Edit.Name = "Menu_Edit"
        Me.Menu_Edit.Size = New System.Drawing.Size(47, 20)
        Me.Menu_Edit.Text = "&Edit"
        '
        'Menu_View
        '
        Me.Menu_View.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Data_Zoom, Me.Menu_View_FitColumns, Me.Menu_View_FitRows, Me.Menu_View_FreezePanes, Me.Menu_View_Panel, Me.Menu_View_ResetZoom, Me.Menu_View_Splitter, Me.Menu_View_VarInfo_Expanded, Me.Menu_View_ZoomIn, Me.Menu_View_ZoomOut, Me.ShowLeftFormulaPanelMenu, Me.VariableInfoMenuItem})
        Me.Menu_View.Name = "Menu_View"
        Me.Menu_View.Size = New System.Drawing.Size(47, 20)
        Me.Menu_View.Text = "&View"
        '
        'Menu_Data
        '
        Me.Menu_Data.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Data_Arrange, Me.Menu_Data_Fill, Me.Menu_Data_Font, Me.Menu_Data_Range, Me.Menu_Data_Sort, Me.Menu_Data_Transformations, Me.Menu_Data_Transpose, Me.Menu_Data_VariableInfo, Me.Menu_Data_VariableList, Me.Menu_Data_Variable_Info, Me.Menu_Data_Variables_CalcAtOpening, Me.Option_CalcAtOpening, Me.FilterMenuItem, Me.ClearFilterMenuItem})
        Me.Menu_Data.Name = "Menu_Data"
        Me.Menu_Data.Size = New System.Drawing.Size(47, 20)
        Me.Menu_Data.Text = "&Data"
        '
        'Menu_Window
        '
        Me.Menu_Window.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Window_Cascade, Me.Menu_Window_Output, Me.Menu_Window_OutputGallery, Me.Menu_Window_PASSHome, Me.Menu_Window_Spreadsheet})
        Me.Menu_Window.Name = "Menu_Window"
        Me.Menu_Window.Size = New System.Drawing.Size(61, 20)
        Me.Menu_Window.Text = "&Window"
        '
        'Menu_Help
        '
        Me.Menu_Help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Help_About, Me.Menu_Help_Contents, Me.Menu_Help_DataMenu, Me.Menu_Help_DemoVideo, Me.Menu_Help_EditMenu, Me.Menu_Help_FeaturesVideo, Me.Menu_Help_GridFromMainMenu, Me.Menu_Help_PurchaseInfo, Me.Menu_Help_SendInfo, Me.Menu_Help_SpreadsheetHelp})
        Me.Menu_Help.Name = "Menu_Help"
        Me.Menu_Help.Size = New System.Drawing.Size(47, 20)
        Me.Menu_Help.Text = "&Help"
        '
        'Btn_Cut1_End
        '
        Me.Btn_Cut1_End.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Btn_Cut1_End.Name = "Btn_Cut1_End"
        Me.Btn_Cut1_End.Size = New System.Drawing.Size(23, 22)
        Me.Btn_Cut1_End.Text = "Btn Cut1 End"
        '
        'Btn_Cut1_Start
        '
        Me.Btn_Cut1_Start.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Btn_Cut1_Start.Name = "Btn_Cut1_Start"
        Me.Btn_Cut1_Start.Size = New System.Drawing.Size(23, 22)
        Me.Btn_Cut1_Start.Text = "Btn Cut1 Start"
        '
        'Btn_TracerOmets
        '
        Me.Btn_TracerOmets.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Btn_TracerOmets.Name = "Btn_TracerOmets"
        Me.Btn_TracerOmets.Size = New System.Drawing.Size(23, 22)
        Me.Btn_TracerOmets.Text = "Btn TracerOmets"
        '
        'Btn_TracerOms
        '
        Me.Btn_TracerOms.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Btn_TracerOms.Name = "Btn_TracerOms"
        Me.Btn_TracerOms.Size = New System.Drawing.Size(23, 22)
        Me.Btn_TracerOms.Text = "Btn TracerOms"
        '
        'Button_Edit_Copy
        '
        Me.Button_Edit_Copy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Button_Edit_Copy.Name = "Button_Edit_Copy"
        Me.Button_Edit_Copy.Size = New System.Drawing.Size(23, 22)
        Me.Button_Edit_Copy.Text = "Button Edit Copy"
        '
        'Button_Edit_Cut
        '
        Me.Button_Edit_Cut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Button_Edit_Cut.Name = "Button_Edit_Cut"
        Me.Button_Edit_Cut.Size = New System.Drawing.Size(23, 22)
        Me.Button_Edit_Cut.Text = "Button Edit Cut"
        '
        'Button_Edit_Paste
        '
        Me.Button_Edit_Paste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Button_Edit_Paste.Name = "Button_Edit_Paste"
        Me.Button_Edit_Paste.Size = New System.Drawing.Size(23, 22)
        Me.Button_Edit_Paste.Text = "Button Edit Paste"
        '
        'Button_Edit_Redo
        '
        Me.Button_Edit_Redo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Button_Edit_Redo.Name = "Button_Edit_Redo"
        Me.Button_Edit_Redo.Size = New System.Drawing.Size(23, 22)
        Me.Button_Edit_Redo.Text = "Button Edit Redo"
        '
        'Button_Edit_Undo
        '
        Me.Button_Edit_Undo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Button_Edit_Undo.Name = "Button_Edit_Undo"
        Me.Button_Edit_Undo.Size = New System.Drawing.Size(23, 22)
        Me.Button_Edit_Undo.Text = "Button Edit Undo"
        '
        'ContextEditVI_CellFmla
        '
        Me.ContextEditVI_CellFmla.Name = "ContextEditVI_CellFmla"
        Me.ContextEditVI_CellFmla.Size = New System.Drawing.Size(180, 22)
        Me.ContextEditVI_CellFmla.Text = "ContextEditVI CellFmla"
        '
        'ContextEditVI_ColWidth
        '
        Me.ContextEditVI_ColWidth.Name = "ContextEditVI_ColWidth"
        Me.ContextEditVI_ColWidth.Size = New System.Drawing.Size(180, 22)
        Me.ContextEditVI_ColWidth.Text = "ContextEditVI ColWidth"
        '
        'ContextEditVI_Copy
        '
        Me.ContextEditVI_Copy.Name = "ContextEditVI_Copy"
        Me.ContextEditVI_Copy.Size = New System.Drawing.Size(180, 22)
        Me.ContextEditVI_Copy.Text = "ContextEditVI Copy"
        '
        'ContextEditVI_Font
        '
        Me.ContextEditVI_Font.Name = "ContextEditVI_Font"
        Me.ContextEditVI_Font.Size = New System.Drawing.Size(180, 22)
        Me.ContextEditVI_Font.Text = "ContextEditVI Font"
        '
        'ContextEditVI_Paste
        '
        Me.ContextEditVI_Paste.Name = "ContextEditVI_Paste"
        Me.ContextEditVI_Paste.Size = New System.Drawing.Size(180, 22)
        Me.ContextEditVI_Paste.Text = "ContextEditVI Paste"
        '
        'ContextEditVI_Reload
        '
        Me.ContextEditVI_Reload.Name = "ContextEditVI_Reload"
        Me.ContextEditVI_Reload.Size = New System.Drawing.Size(180, 22)
        Me.ContextEditVI_Reload.Text = "ContextEditVI Reload"
        '
        'Context_Data_LabelsList
        '
        Me.Context_Data_LabelsList.Name = "Context_Data_LabelsList"
        Me.Context_Data_LabelsList.Size = New System.Drawing.Size(180, 22)
        Me.Context_Data_LabelsList.Text = "Context Data LabelsList"
        '
        'Context_Data_Transformations_PreSet
        '
        Me.Context_Data_Transformations_PreSet.Name = "Context_Data_Transformations_PreSet"
        Me.Context_Data_Transformations_PreSet.Size = New System.Drawing.Size(180, 22)
        Me.Context_Data_Transformations_PreSet.Text = "Context Data Transformations PreSet"
        '
        'Context_Data_VariableInfo_Name
        '
        Me.Context_Data_VariableInfo_Name.Name = "Context_Data_VariableInfo_Name"
        Me.Context_Data_VariableInfo_Name.Size = New System.Drawing.Size(180, 22)
        Me.Context_Data_VariableInfo_Name.Text = "Context Data VariableInfo Name"
        '
        'Context_EditVI_CharFormat_Italics
        '
        Me.Context_EditVI_CharFormat_Italics.Name = "Context_EditVI_CharFormat_Italics"
        Me.Context_EditVI_CharFormat_Italics.Size = New System.Drawing.Size(180, 22)
        Me.Context_EditVI_CharFormat_Italics.Text = "Context EditVI CharFormat Italics"
        '
        'Context_EditVI_CharFormat_Underline
        '
        Me.Context_EditVI_CharFormat_Underline.Name = "Context_EditVI_CharFormat_Underline"
        Me.Context_EditVI_CharFormat_Underline.Size = New System.Drawing.Size(180, 22)
        Me.Context_EditVI_CharFormat_Underline.Text = "Context EditVI CharFormat Underline"
        '
        'Context_EditVI_Clear
        '
        Me.Context_EditVI_Clear.Name = "Context_EditVI_Clear"
        Me.Context_EditVI_Clear.Size = New System.Drawing.Size(180, 22)
        Me.Context_EditVI_Clear.Text = "Context EditVI Clear"
        '
        'Context_EditVI_Copy
        '
        Me.Context_EditVI_Copy.Name = "Context_EditVI_Copy"
        Me.Context_EditVI_Copy.Size = New System.Drawing.Size(180, 22)
        Me.Context_EditVI_Copy.Text = "Context EditVI Copy"
        '
        'Context_EditVI_Cut
        '
        Me.Context_EditVI_Cut.Name = "Context_EditVI_Cut"
        Me.Context_EditVI_Cut.Size = New System.Drawing.Size(180, 22)
        Me.Context_EditVI_Cut.Text = "Context EditVI Cut"
        '
        'Context_EditVI_Paste
        '
        Me.Context_EditVI_Paste.Name = "Context_EditVI_Paste"
        Me.Context_EditVI_Paste.Size = New System.Drawing.Size(180, 22)
        Me.Context_EditVI_Paste.Text = "Context EditVI Paste"
        '
        'Context_EditVI_PastePointsToVariables
        '
        Me.Context_EditVI_PastePointsToVariables.Name = "Context_EditVI_PastePointsToVariables"
        Me.Context_EditVI_PastePointsToVariables.Size = New System.Drawing.Size(180, 22)
        Me.Context_EditVI_PastePointsToVariables.Text = "Context EditVI PastePointsToVariables"
        '
        'Context_EditVI_PasteRotated
        '
        Me.Context_EditVI_PasteRotated.Name = "Context_EditVI_PasteRotated"
        Me.Context_EditVI_PasteRotated.Size = New System.Drawing.Size(180, 22)
        Me.Context_EditVI_PasteRotated.Text = "Context EditVI PasteRotated"
        '
        'Context_EditVI_Redo
        '
        Me.Context_EditVI_Redo.Name = "Context_EditVI_Redo"
        Me.Context_EditVI_Redo.Size = New System.Drawing.Size(180, 22)
        Me.Context_EditVI_Redo.Text = "Context EditVI Redo"
        '
        'Context_EditVI_Undo
        '
        Me.Context_EditVI_Undo.Name = "Context_EditVI_Undo"
        Me.Context_EditVI_Undo.Size = New System.Drawing.Size(180, 22)
        Me.Context_EditVI_Undo.Text = "Context EditVI Undo"
        '
        'Context_EditVI_VarInfo
        '
        Me.Context_EditVI_VarInfo.Name = "Context_EditVI_VarInfo"
        Me.Context_EditVI_VarInfo.Size = New System.Drawing.Size(180, 22)
        Me.Context_EditVI_VarInfo.Text = "Context EditVI VarInfo"
        '
        'Context_Edit_CharFormat_Bold
        '
        Me.Context_Edit_CharFormat_Bold.Name = "Context_Edit_CharFormat_Bold"
        Me.Context_Edit_CharFormat_Bold.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_CharFormat_Bold.Text = "Context Edit CharFormat Bold"
        '
        'Context_Edit_CharFormat_Italics
        '
        Me.Context_Edit_CharFormat_Italics.Name = "Context_Edit_CharFormat_Italics"
        Me.Context_Edit_CharFormat_Italics.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_CharFormat_Italics.Text = "Context Edit CharFormat Italics"
        '
        'Context_Edit_CharFormat_Underline
        '
        Me.Context_Edit_CharFormat_Underline.Name = "Context_Edit_CharFormat_Underline"
        Me.Context_Edit_CharFormat_Underline.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_CharFormat_Underline.Text = "Context Edit CharFormat Underline"
        '
        'Context_Edit_Clear
        '
        Me.Context_Edit_Clear.Name = "Context_Edit_Clear"
        Me.Context_Edit_Clear.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Clear.Text = "Context Edit Clear"
        '
        'Context_Edit_ColWidth
        '
        Me.Context_Edit_ColWidth.Name = "Context_Edit_ColWidth"
        Me.Context_Edit_ColWidth.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_ColWidth.Text = "Context Edit ColWidth"
        '
        'Context_Edit_Copy
        '
        Me.Context_Edit_Copy.Name = "Context_Edit_Copy"
        Me.Context_Edit_Copy.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Copy.Text = "Context Edit Copy"
        '
        'Context_Edit_CopyWithFilter
        '
        Me.Context_Edit_CopyWithFilter.Name = "Context_Edit_CopyWithFilter"
        Me.Context_Edit_CopyWithFilter.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_CopyWithFilter.Text = "Context Edit CopyWithFilter"
        '
        'Context_Edit_Cut
        '
        Me.Context_Edit_Cut.Name = "Context_Edit_Cut"
        Me.Context_Edit_Cut.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Cut.Text = "Context Edit Cut"
        '
        'Context_Edit_Delete
        '
        Me.Context_Edit_Delete.Name = "Context_Edit_Delete"
        Me.Context_Edit_Delete.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Delete.Text = "Context Edit Delete"
        '
        'Context_Edit_Fill
        '
        Me.Context_Edit_Fill.Name = "Context_Edit_Fill"
        Me.Context_Edit_Fill.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Fill.Text = "Context Edit Fill"
        '
        'Context_Edit_Find
        '
        Me.Context_Edit_Find.Name = "Context_Edit_Find"
        Me.Context_Edit_Find.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Find.Text = "Context Edit Find"
        '
        'Context_Edit_Font
        '
        Me.Context_Edit_Font.Name = "Context_Edit_Font"
        Me.Context_Edit_Font.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Font.Text = "Context Edit Font"
        '
        'Context_Edit_Insert
        '
        Me.Context_Edit_Insert.Name = "Context_Edit_Insert"
        Me.Context_Edit_Insert.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Insert.Text = "Context Edit Insert"
        '
        'Context_Edit_Paste
        '
        Me.Context_Edit_Paste.Name = "Context_Edit_Paste"
        Me.Context_Edit_Paste.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Paste.Text = "Context Edit Paste"
        '
        'Context_Edit_PastePointsToVariables
        '
        Me.Context_Edit_PastePointsToVariables.Name = "Context_Edit_PastePointsToVariables"
        Me.Context_Edit_PastePointsToVariables.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_PastePointsToVariables.Text = "Context Edit PastePointsToVariables"
        '
        'Context_Edit_PasteRotated
        '
        Me.Context_Edit_PasteRotated.Name = "Context_Edit_PasteRotated"
        Me.Context_Edit_PasteRotated.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_PasteRotated.Text = "Context Edit PasteRotated"
        '
        'Context_Edit_Redo
        '
        Me.Context_Edit_Redo.Name = "Context_Edit_Redo"
        Me.Context_Edit_Redo.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Redo.Text = "Context Edit Redo"
        '
        'Context_Edit_Replace
        '
        Me.Context_Edit_Replace.Name = "Context_Edit_Replace"
        Me.Context_Edit_Replace.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Replace.Text = "Context Edit Replace"
        '
        'Context_Edit_ResizeRC_Data
        '
        Me.Context_Edit_ResizeRC_Data.Name = "Context_Edit_ResizeRC_Data"
        Me.Context_Edit_ResizeRC_Data.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_ResizeRC_Data.Text = "Context Edit ResizeRC Data"
        '
        'Context_Edit_ResizeRC_DataTitles
        '
        Me.Context_Edit_ResizeRC_DataTitles.Name = "Context_Edit_ResizeRC_DataTitles"
        Me.Context_Edit_ResizeRC_DataTitles.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_ResizeRC_DataTitles.Text = "Context Edit ResizeRC DataTitles"
        '
        'Context_Edit_ResizeRC_Defaults
        '
        Me.Context_Edit_ResizeRC_Defaults.Name = "Context_Edit_ResizeRC_Defaults"
        Me.Context_Edit_ResizeRC_Defaults.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_ResizeRC_Defaults.Text = "Context Edit ResizeRC Defaults"
        '
        'Context_Edit_Sort
        '
        Me.Context_Edit_Sort.Name = "Context_Edit_Sort"
        Me.Context_Edit_Sort.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Sort.Text = "Context Edit Sort"
        '
        'Context_Edit_Transformations_Convert
        '
        Me.Context_Edit_Transformations_Convert.Name = "Context_Edit_Transformations_Convert"
        Me.Context_Edit_Transformations_Convert.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Transformations_Convert.Text = "Context Edit Transformations Convert"
        '
        'Context_Edit_Transformations_Edit
        '
        Me.Context_Edit_Transformations_Edit.Name = "Context_Edit_Transformations_Edit"
        Me.Context_Edit_Transformations_Edit.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Transformations_Edit.Text = "Context Edit Transformations Edit"
        '
        'Context_Edit_Transformations_IfThenEdit
        '
        Me.Context_Edit_Transformations_IfThenEdit.Name = "Context_Edit_Transformations_IfThenEdit"
        Me.Context_Edit_Transformations_IfThenEdit.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Transformations_IfThenEdit.Text = "Context Edit Transformations IfThenEdit"
        '
        'Context_Edit_Transformations_Recalc
        '
        Me.Context_Edit_Transformations_Recalc.Name = "Context_Edit_Transformations_Recalc"
        Me.Context_Edit_Transformations_Recalc.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Transformations_Recalc.Text = "Context Edit Transformations Recalc"
        '
        'Context_Edit_Transformations_RecalcAll
        '
        Me.Context_Edit_Transformations_RecalcAll.Name = "Context_Edit_Transformations_RecalcAll"
        Me.Context_Edit_Transformations_RecalcAll.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Transformations_RecalcAll.Text = "Context Edit Transformations RecalcAll"
        '
        'Context_Edit_Transformations_Set_BLANKS_TO_MISSING_VALUE
        '
        Me.Context_Edit_Transformations_Set_BLANKS_TO_MISSING_VALUE.Name = "Context_Edit_Transformations_Set_BLANKS_TO_MISSING_VALUE"
        Me.Context_Edit_Transformations_Set_BLANKS_TO_MISSING_VALUE.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Transformations_Set_BLANKS_TO_MISSING_VALUE.Text = "Context Edit Transformations Set BLANKS TO MISSING VALUE"
        '
        'Context_Edit_Transformations_Set_BLANKS_TO_ZERO
        '
        Me.Context_Edit_Transformations_Set_BLANKS_TO_ZERO.Name = "Context_Edit_Transformations_Set_BLANKS_TO_ZERO"
        Me.Context_Edit_Transformations_Set_BLANKS_TO_ZERO.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Transformations_Set_BLANKS_TO_ZERO.Text = "Context Edit Transformations Set BLANKS TO ZERO"
        '
        'Context_Edit_Undo
        '
        Me.Context_Edit_Undo.Name = "Context_Edit_Undo"
        Me.Context_Edit_Undo.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_Undo.Text = "Context Edit Undo"
        '
        'Context_Edit_VarInfo
        '
        Me.Context_Edit_VarInfo.Name = "Context_Edit_VarInfo"
        Me.Context_Edit_VarInfo.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_VarInfo.Text = "Context Edit VarInfo"
        '
        'Context_Edit_VarInfo_DataType
        '
        Me.Context_Edit_VarInfo_DataType.Name = "Context_Edit_VarInfo_DataType"
        Me.Context_Edit_VarInfo_DataType.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_VarInfo_DataType.Text = "Context Edit VarInfo DataType"
        '
        'Context_Edit_VarInfo_Format
        '
        Me.Context_Edit_VarInfo_Format.Name = "Context_Edit_VarInfo_Format"
        Me.Context_Edit_VarInfo_Format.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_VarInfo_Format.Text = "Context Edit VarInfo Format"
        '
        'Context_Edit_VarInfo_Label
        '
        Me.Context_Edit_VarInfo_Label.Name = "Context_Edit_VarInfo_Label"
        Me.Context_Edit_VarInfo_Label.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_VarInfo_Label.Text = "Context Edit VarInfo Label"
        '
        'Context_Edit_VarInfo_Misc
        '
        Me.Context_Edit_VarInfo_Misc.Name = "Context_Edit_VarInfo_Misc"
        Me.Context_Edit_VarInfo_Misc.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_VarInfo_Misc.Text = "Context Edit VarInfo Misc"
        '
        'Context_Edit_VarInfo_Missing
        '
        Me.Context_Edit_VarInfo_Missing.Name = "Context_Edit_VarInfo_Missing"
        Me.Context_Edit_VarInfo_Missing.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_VarInfo_Missing.Text = "Context Edit VarInfo Missing"
        '
        'Context_Edit_VarInfo_Name
        '
        Me.Context_Edit_VarInfo_Name.Name = "Context_Edit_VarInfo_Name"
        Me.Context_Edit_VarInfo_Name.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_VarInfo_Name.Text = "Context Edit VarInfo Name"
        '
        'Context_Edit_VarInfo_Notes
        '
        Me.Context_Edit_VarInfo_Notes.Name = "Context_Edit_VarInfo_Notes"
        Me.Context_Edit_VarInfo_Notes.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_VarInfo_Notes.Text = "Context Edit VarInfo Notes"
        '
        'Context_Edit_VarInfo_SummaryStats
        '
        Me.Context_Edit_VarInfo_SummaryStats.Name = "Context_Edit_VarInfo_SummaryStats"
        Me.Context_Edit_VarInfo_SummaryStats.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_VarInfo_SummaryStats.Text = "Context Edit VarInfo SummaryStats"
        '
        'Context_Edit_VarInfo_Transformation
        '
        Me.Context_Edit_VarInfo_Transformation.Name = "Context_Edit_VarInfo_Transformation"
        Me.Context_Edit_VarInfo_Transformation.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_VarInfo_Transformation.Text = "Context Edit VarInfo Transformation"
        '
        'Context_Edit_VarInfo_ValueLabels
        '
        Me.Context_Edit_VarInfo_ValueLabels.Name = "Context_Edit_VarInfo_ValueLabels"
        Me.Context_Edit_VarInfo_ValueLabels.Size = New System.Drawing.Size(180, 22)
        Me.Context_Edit_VarInfo_ValueLabels.Text = "Context Edit VarInfo ValueLabels"
        '
        'Context_FormulaCombo
        '
        Me.Context_FormulaCombo.Name = "Context_FormulaCombo"
        Me.Context_FormulaCombo.Size = New System.Drawing.Size(121, 23)
        '
        'Context_Formula_Copy
        '
        Me.Context_Formula_Copy.Name = "Context_Formula_Copy"
        Me.Context_Formula_Copy.Size = New System.Drawing.Size(180, 22)
        Me.Context_Formula_Copy.Text = "Context Formula Copy"
        '
        'Context_Formula_Cut
        '
        Me.Context_Formula_Cut.Name = "Context_Formula_Cut"
        Me.Context_Formula_Cut.Size = New System.Drawing.Size(180, 22)
        Me.Context_Formula_Cut.Text = "Context Formula Cut"
        '
        'Context_Formula_HidePanel
        '
        Me.Context_Formula_HidePanel.Name = "Context_Formula_HidePanel"
        Me.Context_Formula_HidePanel.Size = New System.Drawing.Size(180, 22)
        Me.Context_Formula_HidePanel.Text = "Context Formula HidePanel"
        '
        'Context_Formula_Paste
        '
        Me.Context_Formula_Paste.Name = "Context_Formula_Paste"
        Me.Context_Formula_Paste.Size = New System.Drawing.Size(180, 22)
        Me.Context_Formula_Paste.Text = "Context Formula Paste"
        '
        'Context_Formula_Redo
        '
        Me.Context_Formula_Redo.Name = "Context_Formula_Redo"
        Me.Context_Formula_Redo.Size = New System.Drawing.Size(180, 22)
        Me.Context_Formula_Redo.Text = "Context Formula Redo"
        '
        'Context_Formula_Separator
        '
        Me.Context_Formula_Separator.Name = "Context_Formula_Separator"
        Me.Context_Formula_Separator.Size = New System.Drawing.Size(177, 6)
        '
        'Context_Formula_ShowPanel
        '
        Me.Context_Formula_ShowPanel.Visible = False
        Me.Context_Formula_ShowPanel.Name = "Context_Formula_ShowPanel"
        Me.Context_Formula_ShowPanel.Size = New System.Drawing.Size(180, 22)
        Me.Context_Formula_ShowPanel.Text = "Context Formula ShowPanel"
        '
        'Context_Formula_Undo
        '
        Me.Context_Formula_Undo.Name = "Context_Formula_Undo"
        Me.Context_Formula_Undo.Size = New System.Drawing.Size(180, 22)
        Me.Context_Formula_Undo.Text = "Context Formula Undo"
        '
        'MenuContextCalcAtOpening
        '
        Me.MenuContextCalcAtOpening.Name = "MenuContextCalcAtOpening"
        Me.MenuContextCalcAtOpening.Size = New System.Drawing.Size(180, 22)
        Me.MenuContextCalcAtOpening.Text = "MenuContextCalcAtOpening"
        '
        'Menu_Data_Arrange
        '
        Me.Menu_Data_Arrange.Name = "Menu_Data_Arrange"
        Me.Menu_Data_Arrange.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Arrange.Text = "Arrange"
        '
        'Menu_Data_Char
        '
        Me.Menu_Data_Char.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Data_Char_Bold, Me.Menu_Data_Char_Italics, Me.Menu_Data_Char_Underline})
        Me.Menu_Data_Char.Name = "Menu_Data_Char"
        Me.Menu_Data_Char.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Char.Text = "Data Char"
        '
        'Menu_Data_Char_Bold
        '
        Me.Menu_Data_Char_Bold.Name = "Menu_Data_Char_Bold"
        Me.Menu_Data_Char_Bold.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Char_Bold.Text = "Bold"
        '
        'Menu_Data_Char_Italics
        '
        Me.Menu_Data_Char_Italics.Name = "Menu_Data_Char_Italics"
        Me.Menu_Data_Char_Italics.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Char_Italics.Text = "Italics"
        '
        'Menu_Data_Char_Underline
        '
        Me.Menu_Data_Char_Underline.Name = "Menu_Data_Char_Underline"
        Me.Menu_Data_Char_Underline.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Char_Underline.Text = "Underline"
        '
        'Menu_Data_Fill
        '
        Me.Menu_Data_Fill.Name = "Menu_Data_Fill"
        Me.Menu_Data_Fill.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Fill.Text = "Fill"
        '
        'Menu_Data_Font
        '
        Me.Menu_Data_Font.Name = "Menu_Data_Font"
        Me.Menu_Data_Font.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Font.Text = "Font"
        '
        'Menu_Data_Range
        '
        Me.Menu_Data_Range.Name = "Menu_Data_Range"
        Me.Menu_Data_Range.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Range.Text = "Range"
        '
        'Menu_Data_Sort
        '
        Me.Menu_Data_Sort.Name = "Menu_Data_Sort"
        Me.Menu_Data_Sort.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Sort.Text = "Sort"
        '
        'Menu_Data_Transformations
        '
        Me.Menu_Data_Transformations.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Data_Transformations_AutoRecalcToggle, Me.Menu_Data_Transformations_Convert, Me.Menu_Data_Transformations_Edit, Me.Menu_Data_Transformations_IfThenEdit, Me.Menu_Data_Transformations_NoEdit, Me.Menu_Data_Transformations_Open, Me.Menu_Data_Transformations_Recalc, Me.Menu_Data_Transformations_RecalcAll, Me.Menu_Data_Transformations_Recode, Me.Menu_Data_Transformations_Set_BLANKS_TO_MISSING_VALUE, Me.Menu_Data_Transformations_Set_BLANKS_TO_ZERO})
        Me.Menu_Data_Transformations.Name = "Menu_Data_Transformations"
        Me.Menu_Data_Transformations.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Transformations.Text = "Transformations"
        '
        'Menu_Data_Transformations_AutoRecalcToggle
        '
        Me.Menu_Data_Transformations_AutoRecalcToggle.Name = "Menu_Data_Transformations_AutoRecalcToggle"
        Me.Menu_Data_Transformations_AutoRecalcToggle.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Transformations_AutoRecalcToggle.Text = "AutoRecalcToggle"
        '
        'Menu_Data_Transformations_Convert
        '
        Me.Menu_Data_Transformations_Convert.Name = "Menu_Data_Transformations_Convert"
        Me.Menu_Data_Transformations_Convert.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Transformations_Convert.Text = "Convert"
        '
        'Menu_Data_Transformations_Edit
        '
        Me.Menu_Data_Transformations_Edit.Name = "Menu_Data_Transformations_Edit"
        Me.Menu_Data_Transformations_Edit.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Transformations_Edit.Text = "Edit"
        '
        'Menu_Data_Transformations_IfThenEdit
        '
        Me.Menu_Data_Transformations_IfThenEdit.Name = "Menu_Data_Transformations_IfThenEdit"
        Me.Menu_Data_Transformations_IfThenEdit.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Transformations_IfThenEdit.Text = "IfThenEdit"
        '
        'Menu_Data_Transformations_NoEdit
        '
        Me.Menu_Data_Transformations_NoEdit.Name = "Menu_Data_Transformations_NoEdit"
        Me.Menu_Data_Transformations_NoEdit.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Transformations_NoEdit.Text = "NoEdit"
        '
        'Menu_Data_Transformations_Open
        '
        Me.Menu_Data_Transformations_Open.Name = "Menu_Data_Transformations_Open"
        Me.Menu_Data_Transformations_Open.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Transformations_Open.Text = "Open"
        '
        'Menu_Data_Transformations_Recalc
        '
        Me.Menu_Data_Transformations_Recalc.Name = "Menu_Data_Transformations_Recalc"
        Me.Menu_Data_Transformations_Recalc.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Transformations_Recalc.Text = "Recalc"
        '
        'Menu_Data_Transformations_RecalcAll
        '
        Me.Menu_Data_Transformations_RecalcAll.Name = "Menu_Data_Transformations_RecalcAll"
        Me.Menu_Data_Transformations_RecalcAll.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Transformations_RecalcAll.Text = "RecalcAll"
        '
        'Menu_Data_Transformations_Recode
        '
        Me.Menu_Data_Transformations_Recode.Name = "Menu_Data_Transformations_Recode"
        Me.Menu_Data_Transformations_Recode.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Transformations_Recode.Text = "Recode"
        '
        'Menu_Data_Transformations_Set_BLANKS_TO_MISSING_VALUE
        '
        Me.Menu_Data_Transformations_Set_BLANKS_TO_MISSING_VALUE.Name = "Menu_Data_Transformations_Set_BLANKS_TO_MISSING_VALUE"
        Me.Menu_Data_Transformations_Set_BLANKS_TO_MISSING_VALUE.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Transformations_Set_BLANKS_TO_MISSING_VALUE.Text = "Set BLANKS TO MISSING VALUE"
        '
        'Menu_Data_Transformations_Set_BLANKS_TO_ZERO
        '
        Me.Menu_Data_Transformations_Set_BLANKS_TO_ZERO.Name = "Menu_Data_Transformations_Set_BLANKS_TO_ZERO"
        Me.Menu_Data_Transformations_Set_BLANKS_TO_ZERO.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Transformations_Set_BLANKS_TO_ZERO.Text = "Set BLANKS TO ZERO"
        '
        'Menu_Data_Transpose
        '
        Me.Menu_Data_Transpose.Name = "Menu_Data_Transpose"
        Me.Menu_Data_Transpose.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Transpose.Text = "Transpose"
        '
        'Menu_Data_VariableInfo
        '
        Me.Menu_Data_VariableInfo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Data_VariableInfo_DataType, Me.Menu_Data_VariableInfo_Filter, Me.Menu_Data_VariableInfo_Format, Me.Menu_Data_VariableInfo_Label, Me.Menu_Data_VariableInfo_Missing, Me.Menu_Data_VariableInfo_Name, Me.Menu_Data_VariableInfo_Note, Me.Menu_Data_VariableInfo_Notes, Me.Menu_Data_VariableInfo_SummaryStats, Me.Menu_Data_VariableInfo_Transformation, Me.Menu_Data_VariableInfo_ValueLabel})
        Me.Menu_Data_VariableInfo.Name = "Menu_Data_VariableInfo"
        Me.Menu_Data_VariableInfo.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_VariableInfo.Text = "VariableInfo"
        '
        'Menu_Data_VariableInfo_DataType
        '
        Me.Menu_Data_VariableInfo_DataType.Name = "Menu_Data_VariableInfo_DataType"
        Me.Menu_Data_VariableInfo_DataType.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_VariableInfo_DataType.Text = "DataType"
        '
        'Menu_Data_VariableInfo_Filter
        '
        Me.Menu_Data_VariableInfo_Filter.Name = "Menu_Data_VariableInfo_Filter"
        Me.Menu_Data_VariableInfo_Filter.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_VariableInfo_Filter.Text = "Filter"
        '
        'Menu_Data_VariableInfo_Format
        '
        Me.Menu_Data_VariableInfo_Format.Name = "Menu_Data_VariableInfo_Format"
        Me.Menu_Data_VariableInfo_Format.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_VariableInfo_Format.Text = "Format"
        '
        'Menu_Data_VariableInfo_Label
        '
        Me.Menu_Data_VariableInfo_Label.Name = "Menu_Data_VariableInfo_Label"
        Me.Menu_Data_VariableInfo_Label.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_VariableInfo_Label.Text = "Label"
        '
        'Menu_Data_VariableInfo_Missing
        '
        Me.Menu_Data_VariableInfo_Missing.Name = "Menu_Data_VariableInfo_Missing"
        Me.Menu_Data_VariableInfo_Missing.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_VariableInfo_Missing.Text = "Missing"
        '
        'Menu_Data_VariableInfo_Name
        '
        Me.Menu_Data_VariableInfo_Name.Name = "Menu_Data_VariableInfo_Name"
        Me.Menu_Data_VariableInfo_Name.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_VariableInfo_Name.Text = "Name"
        '
        'Menu_Data_VariableInfo_Note
        '
        Me.Menu_Data_VariableInfo_Note.Name = "Menu_Data_VariableInfo_Note"
        Me.Menu_Data_VariableInfo_Note.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_VariableInfo_Note.Text = "Note"
        '
        'Menu_Data_VariableInfo_Notes
        '
        Me.Menu_Data_VariableInfo_Notes.Name = "Menu_Data_VariableInfo_Notes"
        Me.Menu_Data_VariableInfo_Notes.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_VariableInfo_Notes.Text = "Notes"
        '
        'Menu_Data_VariableInfo_SummaryStats
        '
        Me.Menu_Data_VariableInfo_SummaryStats.Name = "Menu_Data_VariableInfo_SummaryStats"
        Me.Menu_Data_VariableInfo_SummaryStats.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_VariableInfo_SummaryStats.Text = "SummaryStats"
        '
        'Menu_Data_VariableInfo_Transformation
        '
        Me.Menu_Data_VariableInfo_Transformation.Name = "Menu_Data_VariableInfo_Transformation"
        Me.Menu_Data_VariableInfo_Transformation.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_VariableInfo_Transformation.Text = "Transformation"
        '
        'Menu_Data_VariableInfo_ValueLabel
        '
        Me.Menu_Data_VariableInfo_ValueLabel.Name = "Menu_Data_VariableInfo_ValueLabel"
        Me.Menu_Data_VariableInfo_ValueLabel.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_VariableInfo_ValueLabel.Text = "ValueLabel"
        '
        'Menu_Data_VariableList
        '
        Me.Menu_Data_VariableList.Name = "Menu_Data_VariableList"
        Me.Menu_Data_VariableList.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_VariableList.Text = "VariableList"
        '
        'Menu_Data_Variable_Info
        '
        Me.Menu_Data_Variable_Info.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Data_Variable_Info_All, Me.Menu_Data_Variable_Info_DataAndTitle, Me.Menu_Data_Variable_Info_Formats})
        Me.Menu_Data_Variable_Info.Name = "Menu_Data_Variable_Info"
        Me.Menu_Data_Variable_Info.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Variable_Info.Text = "Variable Info"
        '
        'Menu_Data_Variable_Info_All
        '
        Me.Menu_Data_Variable_Info_All.Name = "Menu_Data_Variable_Info_All"
        Me.Menu_Data_Variable_Info_All.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Variable_Info_All.Text = "All"
        '
        'Menu_Data_Variable_Info_DataAndTitle
        '
        Me.Menu_Data_Variable_Info_DataAndTitle.Name = "Menu_Data_Variable_Info_DataAndTitle"
        Me.Menu_Data_Variable_Info_DataAndTitle.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Variable_Info_DataAndTitle.Text = "DataAndTitle"
        '
        'Menu_Data_Variable_Info_Formats
        '
        Me.Menu_Data_Variable_Info_Formats.Name = "Menu_Data_Variable_Info_Formats"
        Me.Menu_Data_Variable_Info_Formats.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Variable_Info_Formats.Text = "Formats"
        '
        'Menu_Data_Variables_CalcAtOpening
        '
        Me.Menu_Data_Variables_CalcAtOpening.Name = "Menu_Data_Variables_CalcAtOpening"
        Me.Menu_Data_Variables_CalcAtOpening.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Variables_CalcAtOpening.Text = "Variables CalcAtOpening"
        '
        'Menu_Data_Zoom
        '
        Me.Menu_Data_Zoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Data_Zoom_100, Me.Menu_Data_Zoom_125, Me.Menu_Data_Zoom_150, Me.Menu_Data_Zoom_200, Me.Menu_Data_Zoom_300, Me.Menu_Data_Zoom_40, Me.Menu_Data_Zoom_400, Me.Menu_Data_Zoom_50, Me.Menu_Data_Zoom_75})
        Me.Menu_Data_Zoom.Name = "Menu_Data_Zoom"
        Me.Menu_Data_Zoom.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Zoom.Text = "Data Zoom"
        '
        'Menu_Data_Zoom_100
        '
        Me.Menu_Data_Zoom_100.Name = "Menu_Data_Zoom_100"
        Me.Menu_Data_Zoom_100.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Zoom_100.Text = "100%"
        '
        'Menu_Data_Zoom_125
        '
        Me.Menu_Data_Zoom_125.Name = "Menu_Data_Zoom_125"
        Me.Menu_Data_Zoom_125.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Zoom_125.Text = "125%"
        '
        'Menu_Data_Zoom_150
        '
        Me.Menu_Data_Zoom_150.Name = "Menu_Data_Zoom_150"
        Me.Menu_Data_Zoom_150.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Zoom_150.Text = "150%"
        '
        'Menu_Data_Zoom_200
        '
        Me.Menu_Data_Zoom_200.Name = "Menu_Data_Zoom_200"
        Me.Menu_Data_Zoom_200.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Zoom_200.Text = "200%"
        '
        'Menu_Data_Zoom_300
        '
        Me.Menu_Data_Zoom_300.Name = "Menu_Data_Zoom_300"
        Me.Menu_Data_Zoom_300.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Zoom_300.Text = "300%"
        '
        'Menu_Data_Zoom_40
        '
        Me.Menu_Data_Zoom_40.Name = "Menu_Data_Zoom_40"
        Me.Menu_Data_Zoom_40.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Zoom_40.Text = "40%"
        '
        'Menu_Data_Zoom_400
        '
        Me.Menu_Data_Zoom_400.Name = "Menu_Data_Zoom_400"
        Me.Menu_Data_Zoom_400.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Zoom_400.Text = "400%"
        '
        'Menu_Data_Zoom_50
        '
        Me.Menu_Data_Zoom_50.Name = "Menu_Data_Zoom_50"
        Me.Menu_Data_Zoom_50.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Zoom_50.Text = "50%"
        '
        'Menu_Data_Zoom_75
        '
        Me.Menu_Data_Zoom_75.Name = "Menu_Data_Zoom_75"
        Me.Menu_Data_Zoom_75.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Data_Zoom_75.Text = "75%"
        '
        'Menu_Edit_Clear
        '
        Me.Menu_Edit_Clear.Name = "Menu_Edit_Clear"
        Me.Menu_Edit_Clear.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_Clear.Text = "Clear"
        '
        'Menu_Edit_Copy
        '
        Me.Menu_Edit_Copy.Name = "Menu_Edit_Copy"
        Me.Menu_Edit_Copy.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_Copy.Text = "Copy"
        '
        'Menu_Edit_CopyWithFilter
        '
        Me.Menu_Edit_CopyWithFilter.Name = "Menu_Edit_CopyWithFilter"
        Me.Menu_Edit_CopyWithFilter.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_CopyWithFilter.Text = "CopyWithFilter"
        '
        'Menu_Edit_Cut
        '
        Me.Menu_Edit_Cut.Name = "Menu_Edit_Cut"
        Me.Menu_Edit_Cut.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_Cut.Text = "Cut"
        '
        'Menu_Edit_Delete
        '
        Me.Menu_Edit_Delete.Name = "Menu_Edit_Delete"
        Me.Menu_Edit_Delete.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_Delete.Text = "Edit Delete"
        '
        'Menu_Edit_Find
        '
        Me.Menu_Edit_Find.Name = "Menu_Edit_Find"
        Me.Menu_Edit_Find.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_Find.Text = "Find"
        '
        'Menu_Edit_Format
        '
        Me.Menu_Edit_Format.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Data_Char, Me.Menu_Edit_ResizeRC})
        Me.Menu_Edit_Format.Name = "Menu_Edit_Format"
        Me.Menu_Edit_Format.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_Format.Text = "Format"
        '
        'Menu_Edit_Insert
        '
        Me.Menu_Edit_Insert.Name = "Menu_Edit_Insert"
        Me.Menu_Edit_Insert.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_Insert.Text = "Edit Insert"
        '
        'Menu_Edit_Paste
        '
        Me.Menu_Edit_Paste.Name = "Menu_Edit_Paste"
        Me.Menu_Edit_Paste.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_Paste.Text = "Paste"
        '
        'Menu_Edit_PasteRotated
        '
        Me.Menu_Edit_PasteRotated.Name = "Menu_Edit_PasteRotated"
        Me.Menu_Edit_PasteRotated.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_PasteRotated.Text = "PasteRotated"
        '
        'Menu_Edit_Redo
        '
        Me.Menu_Edit_Redo.Name = "Menu_Edit_Redo"
        Me.Menu_Edit_Redo.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_Redo.Text = "Redo"
        '
        'Menu_Edit_Replace
        '
        Me.Menu_Edit_Replace.Name = "Menu_Edit_Replace"
        Me.Menu_Edit_Replace.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_Replace.Text = "Replace"
        '
        'Menu_Edit_ResizeRC
        '
        Me.Menu_Edit_ResizeRC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Edit_ResizeRC_Data, Me.Menu_Edit_ResizeRC_DataTitles, Me.Menu_Edit_ResizeRC_Defaults})
        Me.Menu_Edit_ResizeRC.Name = "Menu_Edit_ResizeRC"
        Me.Menu_Edit_ResizeRC.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_ResizeRC.Text = "Edit ResizeRC"
        '
        'Menu_Edit_ResizeRC_Data
        '
        Me.Menu_Edit_ResizeRC_Data.Name = "Menu_Edit_ResizeRC_Data"
        Me.Menu_Edit_ResizeRC_Data.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_ResizeRC_Data.Text = "Data"
        '
        'Menu_Edit_ResizeRC_DataTitles
        '
        Me.Menu_Edit_ResizeRC_DataTitles.Name = "Menu_Edit_ResizeRC_DataTitles"
        Me.Menu_Edit_ResizeRC_DataTitles.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_ResizeRC_DataTitles.Text = "DataTitles"
        '
        'Menu_Edit_ResizeRC_Defaults
        '
        Me.Menu_Edit_ResizeRC_Defaults.Name = "Menu_Edit_ResizeRC_Defaults"
        Me.Menu_Edit_ResizeRC_Defaults.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_ResizeRC_Defaults.Text = "Defaults"
        '
        'Menu_Edit_Row
        '
        Me.Menu_Edit_Row.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Edit_Delete, Me.Menu_Edit_Insert})
        Me.Menu_Edit_Row.Name = "Menu_Edit_Row"
        Me.Menu_Edit_Row.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_Row.Text = "Row"
        '
        'Menu_Edit_Sort
        '
        Me.Menu_Edit_Sort.Name = "Menu_Edit_Sort"
        Me.Menu_Edit_Sort.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_Sort.Text = "Sort"
        '
        'Menu_Edit_Undo
        '
        Me.Menu_Edit_Undo.Name = "Menu_Edit_Undo"
        Me.Menu_Edit_Undo.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Edit_Undo.Text = "Undo"
        '
        'Menu_File_Add
        '
        Me.Menu_File_Add.Name = "Menu_File_Add"
        Me.Menu_File_Add.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Add.Text = "Add"
        '
        'Menu_File_Append
        '
        Me.Menu_File_Append.Name = "Menu_File_Append"
        Me.Menu_File_Append.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Append.Text = "Append"
        '
        'Menu_File_AppendNew
        '
        Me.Menu_File_AppendNew.Name = "Menu_File_AppendNew"
        Me.Menu_File_AppendNew.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_AppendNew.Text = "AppendNew"
        '
        'Menu_File_AppendText
        '
        Me.Menu_File_AppendText.Name = "Menu_File_AppendText"
        Me.Menu_File_AppendText.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_AppendText.Text = "AppendText"
        '
        'Menu_File_DeleteData
        '
        Me.Menu_File_DeleteData.Name = "Menu_File_DeleteData"
        Me.Menu_File_DeleteData.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_DeleteData.Text = "DeleteData"
        '
        'Menu_File_DeleteData_Old
        '
        Me.Menu_File_DeleteData_Old.Name = "Menu_File_DeleteData_Old"
        Me.Menu_File_DeleteData_Old.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_DeleteData_Old.Text = "DeleteData Old"
        '
        'Menu_File_DeletePlots
        '
        Me.Menu_File_DeletePlots.Name = "Menu_File_DeletePlots"
        Me.Menu_File_DeletePlots.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_DeletePlots.Text = "DeletePlots"
        '
        'Menu_File_Enter
        '
        Me.Menu_File_Enter.Name = "Menu_File_Enter"
        Me.Menu_File_Enter.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Enter.Text = "Enter"
        '
        'Menu_File_Examples
        '
        Me.Menu_File_Examples.Name = "Menu_File_Examples"
        Me.Menu_File_Examples.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Examples.Text = "Examples"
        '
        'Menu_File_Exit
        '
        Me.Menu_File_Exit.Name = "Menu_File_Exit"
        Me.Menu_File_Exit.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Exit.Text = "Exit"
        '
        'Menu_File_FromAnother
        '
        Me.Menu_File_FromAnother.Name = "Menu_File_FromAnother"
        Me.Menu_File_FromAnother.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_FromAnother.Text = "FromAnother"
        '
        'Menu_File_FromAnotherNew
        '
        Me.Menu_File_FromAnotherNew.Name = "Menu_File_FromAnotherNew"
        Me.Menu_File_FromAnotherNew.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_FromAnotherNew.Text = "FromAnotherNew"
        '
        'Menu_File_Import
        '
        Me.Menu_File_Import.Name = "Menu_File_Import"
        Me.Menu_File_Import.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Import.Text = "Import"
        '
        'Menu_File_ImportExcel
        '
        Me.Menu_File_ImportExcel.Name = "Menu_File_ImportExcel"
        Me.Menu_File_ImportExcel.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_ImportExcel.Text = "ImportExcel"
        '
        'Menu_File_ImportFromWord
        '
        Me.Menu_File_ImportFromWord.Name = "Menu_File_ImportFromWord"
        Me.Menu_File_ImportFromWord.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_ImportFromWord.Text = "ImportFromWord"
        '
        'Menu_File_ImportMtw
        '
        Me.Menu_File_ImportMtw.Name = "Menu_File_ImportMtw"
        Me.Menu_File_ImportMtw.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_ImportMtw.Text = "ImportMtw"
        '
        'Menu_File_ImportText
        '
        Me.Menu_File_ImportText.Name = "Menu_File_ImportText"
        Me.Menu_File_ImportText.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_ImportText.Text = "ImportText"
        '
        'Menu_File_Last1
        '
        Me.Menu_File_Last1.Name = "Menu_File_Last1"
        Me.Menu_File_Last1.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Last1.Text = "Last1"
        '
        'Menu_File_Last2
        '
        Me.Menu_File_Last2.Name = "Menu_File_Last2"
        Me.Menu_File_Last2.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Last2.Text = "Last2"
        '
        'Menu_File_Last3
        '
        Me.Menu_File_Last3.Name = "Menu_File_Last3"
        Me.Menu_File_Last3.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Last3.Text = "Last3"
        '
        'Menu_File_Last4
        '
        Me.Menu_File_Last4.Name = "Menu_File_Last4"
        Me.Menu_File_Last4.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Last4.Text = "Last4"
        '
        'Menu_File_Last5
        '
        Me.Menu_File_Last5.Name = "Menu_File_Last5"
        Me.Menu_File_Last5.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Last5.Text = "Last5"
        '
        'Menu_File_Last6
        '
        Me.Menu_File_Last6.Name = "Menu_File_Last6"
        Me.Menu_File_Last6.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Last6.Text = "Last6"
        '
        'Menu_File_Last7
        '
        Me.Menu_File_Last7.Name = "Menu_File_Last7"
        Me.Menu_File_Last7.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Last7.Text = "Last7"
        '
        'Menu_File_Last8
        '
        Me.Menu_File_Last8.Name = "Menu_File_Last8"
        Me.Menu_File_Last8.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Last8.Text = "Last8"
        '
        'Menu_File_Merge
        '
        Me.Menu_File_Merge.Name = "Menu_File_Merge"
        Me.Menu_File_Merge.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Merge.Text = "Merge"
        '
        'Menu_File_MergeAnother
        '
        Me.Menu_File_MergeAnother.Name = "Menu_File_MergeAnother"
        Me.Menu_File_MergeAnother.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_MergeAnother.Text = "MergeAnother"
        '
        'Menu_File_MergeAnotherNew
        '
        Me.Menu_File_MergeAnotherNew.Name = "Menu_File_MergeAnotherNew"
        Me.Menu_File_MergeAnotherNew.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_MergeAnotherNew.Text = "MergeAnotherNew"
        '
        'Menu_File_New
        '
        Me.Menu_File_New.Name = "Menu_File_New"
        Me.Menu_File_New.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_New.Text = "New"
        '
        'Menu_File_Open
        '
        Me.Menu_File_Open.Name = "Menu_File_Open"
        Me.Menu_File_Open.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Open.Text = "Open"
        '
        'Menu_File_OpenExample
        '
        Me.Menu_File_OpenExample.Name = "Menu_File_OpenExample"
        Me.Menu_File_OpenExample.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_OpenExample.Text = "OpenExample"
        '
        'Menu_File_Print
        '
        Me.Menu_File_Print.Name = "Menu_File_Print"
        Me.Menu_File_Print.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Print.Text = "Print"
        '
        'Menu_File_PrintSetup
        '
        Me.Menu_File_PrintSetup.Name = "Menu_File_PrintSetup"
        Me.Menu_File_PrintSetup.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_PrintSetup.Text = "PrintSetup"
        '
        'Menu_File_PrinterSetup
        '
        Me.Menu_File_PrinterSetup.Name = "Menu_File_PrinterSetup"
        Me.Menu_File_PrinterSetup.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_PrinterSetup.Text = "PrinterSetup"
        '
        'Menu_File_Save
        '
        Me.Menu_File_Save.Name = "Menu_File_Save"
        Me.Menu_File_Save.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Save.Text = "Save"
        '
        'Menu_File_SaveAs
        '
        Me.Menu_File_SaveAs.Name = "Menu_File_SaveAs"
        Me.Menu_File_SaveAs.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_SaveAs.Text = "SaveAs"
        '
        'Menu_File_SaveAsText
        '
        Me.Menu_File_SaveAsText.Name = "Menu_File_SaveAsText"
        Me.Menu_File_SaveAsText.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_SaveAsText.Text = "SaveAsText"
        '
        'Menu_File_SaveExcel
        '
        Me.Menu_File_SaveExcel.Name = "Menu_File_SaveExcel"
        Me.Menu_File_SaveExcel.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_SaveExcel.Text = "SaveExcel"
        '
        'Menu_File_SaveMtw
        '
        Me.Menu_File_SaveMtw.Name = "Menu_File_SaveMtw"
        Me.Menu_File_SaveMtw.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_SaveMtw.Text = "SaveMtw"
        '
        'Menu_File_SaveTableToDat
        '
        Me.Menu_File_SaveTableToDat.Name = "Menu_File_SaveTableToDat"
        Me.Menu_File_SaveTableToDat.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_SaveTableToDat.Text = "SaveTableToDat"
        '
        'Menu_File_SaveToWord
        '
        Me.Menu_File_SaveToWord.Name = "Menu_File_SaveToWord"
        Me.Menu_File_SaveToWord.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_SaveToWord.Text = "SaveToWord"
        '
        'Menu_File_SaveToWordFile
        '
        Me.Menu_File_SaveToWordFile.Name = "Menu_File_SaveToWordFile"
        Me.Menu_File_SaveToWordFile.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_SaveToWordFile.Text = "SaveToWordFile"
        '
        'Menu_File_SaveToWordTemplate
        '
        Me.Menu_File_SaveToWordTemplate.Name = "Menu_File_SaveToWordTemplate"
        Me.Menu_File_SaveToWordTemplate.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_SaveToWordTemplate.Text = "SaveToWordTemplate"
        '
        'Menu_File_SelectColumns
        '
        Me.Menu_File_SelectColumns.Name = "Menu_File_SelectColumns"
        Me.Menu_File_SelectColumns.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_SelectColumns.Text = "SelectColumns"
        '
        'Menu_File_Separator
        '
        Me.Menu_File_Separator.Name = "Menu_File_Separator"
        Me.Menu_File_Separator.Size = New System.Drawing.Size(177, 6)
        '
        'Menu_File_ShowFolder
        '
        Me.Menu_File_ShowFolder.Name = "Menu_File_ShowFolder"
        Me.Menu_File_ShowFolder.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_ShowFolder.Text = "ShowFolder"
        '
        'Menu_File_Subset
        '
        Me.Menu_File_Subset.Name = "Menu_File_Subset"
        Me.Menu_File_Subset.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_Subset.Text = "Subset"
        '
        'Menu_File_SubsetNew
        '
        Me.Menu_File_SubsetNew.Name = "Menu_File_SubsetNew"
        Me.Menu_File_SubsetNew.Size = New System.Drawing.Size(180, 22)
        Me.Menu_File_SubsetNew.Text = "SubsetNew"
        '
        'Menu_Help_About
        '
        Me.Menu_Help_About.Name = "Menu_Help_About"
        Me.Menu_Help_About.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_About.Text = "About"
        '
        'Menu_Help_Contents
        '
        Me.Menu_Help_Contents.Name = "Menu_Help_Contents"
        Me.Menu_Help_Contents.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_Contents.Text = "Contents"
        '
        'Menu_Help_DataMenu
        '
        Me.Menu_Help_DataMenu.Name = "Menu_Help_DataMenu"
        Me.Menu_Help_DataMenu.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_DataMenu.Text = "DataMenu"
        '
        'Menu_Help_DemoVideo
        '
        Me.Menu_Help_DemoVideo.Name = "Menu_Help_DemoVideo"
        Me.Menu_Help_DemoVideo.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_DemoVideo.Text = "DemoVideo"
        '
        'Menu_Help_EditMenu
        '
        Me.Menu_Help_EditMenu.Name = "Menu_Help_EditMenu"
        Me.Menu_Help_EditMenu.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_EditMenu.Text = "EditMenu"
        '
        'Menu_Help_FeaturesVideo
        '
        Me.Menu_Help_FeaturesVideo.Name = "Menu_Help_FeaturesVideo"
        Me.Menu_Help_FeaturesVideo.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_FeaturesVideo.Text = "FeaturesVideo"
        '
        'Menu_Help_GridFromMainMenu
        '
        Me.Menu_Help_GridFromMainMenu.Name = "Menu_Help_GridFromMainMenu"
        Me.Menu_Help_GridFromMainMenu.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_GridFromMainMenu.Text = "GridFromMainMenu"
        '
        'Menu_Help_PurchaseInfo
        '
        Me.Menu_Help_PurchaseInfo.Name = "Menu_Help_PurchaseInfo"
        Me.Menu_Help_PurchaseInfo.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_PurchaseInfo.Text = "PurchaseInfo"
        '
        'Menu_Help_SendInfo
        '
        Me.Menu_Help_SendInfo.Name = "Menu_Help_SendInfo"
        Me.Menu_Help_SendInfo.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_SendInfo.Text = "SendInfo"
        '
        'Menu_Help_SpreadsheetHelp
        '
        Me.Menu_Help_SpreadsheetHelp.Name = "Menu_Help_SpreadsheetHelp"
        Me.Menu_Help_SpreadsheetHelp.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Help_SpreadsheetHelp.Text = "SpreadsheetHelp"
        '
        'Menu_View_FitColumns
        '
        Me.Menu_View_FitColumns.Name = "Menu_View_FitColumns"
        Me.Menu_View_FitColumns.Size = New System.Drawing.Size(180, 22)
        Me.Menu_View_FitColumns.Text = "FitColumns"
        '
        'Menu_View_FitRows
        '
        Me.Menu_View_FitRows.Name = "Menu_View_FitRows"
        Me.Menu_View_FitRows.Size = New System.Drawing.Size(180, 22)
        Me.Menu_View_FitRows.Text = "FitRows"
        '
        'Menu_View_FreezePanes
        '
        Me.Menu_View_FreezePanes.Name = "Menu_View_FreezePanes"
        Me.Menu_View_FreezePanes.Size = New System.Drawing.Size(180, 22)
        Me.Menu_View_FreezePanes.Text = "FreezePanes"
        '
        'Menu_View_Panel
        '
        Me.Menu_View_Panel.Name = "Menu_View_Panel"
        Me.Menu_View_Panel.Size = New System.Drawing.Size(180, 22)
        Me.Menu_View_Panel.Text = "Panel"
        '
        'Menu_View_ResetZoom
        '
        Me.Menu_View_ResetZoom.Name = "Menu_View_ResetZoom"
        Me.Menu_View_ResetZoom.Size = New System.Drawing.Size(180, 22)
        Me.Menu_View_ResetZoom.Text = "ResetZoom"
        '
        'Menu_View_Splitter
        '
        Me.Menu_View_Splitter.Name = "Menu_View_Splitter"
        Me.Menu_View_Splitter.Size = New System.Drawing.Size(180, 22)
        Me.Menu_View_Splitter.Text = "Splitter"
        '
        'Menu_View_VarInfo_Expanded
        '
        Me.Menu_View_VarInfo_Expanded.Name = "Menu_View_VarInfo_Expanded"
        Me.Menu_View_VarInfo_Expanded.Size = New System.Drawing.Size(180, 22)
        Me.Menu_View_VarInfo_Expanded.Text = "VarInfo Expanded"
        '
        'Menu_View_ZoomIn
        '
        Me.Menu_View_ZoomIn.Name = "Menu_View_ZoomIn"
        Me.Menu_View_ZoomIn.Size = New System.Drawing.Size(180, 22)
        Me.Menu_View_ZoomIn.Text = "ZoomIn"
        '
        'Menu_View_ZoomOut
        '
        Me.Menu_View_ZoomOut.Name = "Menu_View_ZoomOut"
        Me.Menu_View_ZoomOut.Size = New System.Drawing.Size(180, 22)
        Me.Menu_View_ZoomOut.Text = "ZoomOut"
        '
        'Menu_Window_Cascade
        '
        Me.Menu_Window_Cascade.Visible = False
        Me.Menu_Window_Cascade.Name = "Menu_Window_Cascade"
        Me.Menu_Window_Cascade.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_Cascade.Text = "Cascade"
        '
        'Menu_Window_Output
        '
        Me.Menu_Window_Output.Name = "Menu_Window_Output"
        Me.Menu_Window_Output.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_Output.Text = "Output"
        '
        'Menu_Window_OutputGallery
        '
        Me.Menu_Window_OutputGallery.Name = "Menu_Window_OutputGallery"
        Me.Menu_Window_OutputGallery.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_OutputGallery.Text = "OutputGallery"
        '
        'Menu_Window_PASSHome
        '
        Me.Menu_Window_PASSHome.Name = "Menu_Window_PASSHome"
        Me.Menu_Window_PASSHome.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_PASSHome.Text = "PASSHome"
        '
        'Menu_Window_Spreadsheet
        '
        Me.Menu_Window_Spreadsheet.Visible = False
        Me.Menu_Window_Spreadsheet.Name = "Menu_Window_Spreadsheet"
        Me.Menu_Window_Spreadsheet.Size = New System.Drawing.Size(180, 22)
        Me.Menu_Window_Spreadsheet.Text = "Spreadsheet"
        '
        'Option_CalcAtOpening
        '
        Me.Option_CalcAtOpening.Name = "Option_CalcAtOpening"
        Me.Option_CalcAtOpening.Size = New System.Drawing.Size(180, 22)
        Me.Option_CalcAtOpening.Text = "Option CalcAtOpening"
        '
        'ShowLeftFormulaPanelMenu
        '
        Me.ShowLeftFormulaPanelMenu.Name = "ShowLeftFormulaPanelMenu"
        Me.ShowLeftFormulaPanelMenu.Size = New System.Drawing.Size(180, 22)
        Me.ShowLeftFormulaPanelMenu.Text = "ShowLeftFormulaPanelMenu"
        '
        'Toolbar_EditVI_Undo
        '
        Me.Toolbar_EditVI_Undo.Name = "Toolbar_EditVI_Undo"
        Me.Toolbar_EditVI_Undo.Size = New System.Drawing.Size(180, 22)
        Me.Toolbar_EditVI_Undo.Text = "Toolbar EditVI Undo"
        '
        'Toolbar_Edit_Undo
        '
        Me.Toolbar_Edit_Undo.Name = "Toolbar_Edit_Undo"
        Me.Toolbar_Edit_Undo.Size = New System.Drawing.Size(180, 22)
        Me.Toolbar_Edit_Undo.Text = "Toolbar Edit Undo"
        '
        'Toolbar_Undo
        '
        Me.Toolbar_Undo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Toolbar_Undo.Name = "Toolbar_Undo"
        Me.Toolbar_Undo.Size = New System.Drawing.Size(23, 22)
        Me.Toolbar_Undo.Text = "Toolbar Undo"
        '
        'VariableInfoMenuItem
        '
        Me.VariableInfoMenuItem.Name = "VariableInfoMenuItem"
        Me.VariableInfoMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.VariableInfoMenuItem.Text = "VariableInfoMenuItem"
        '
        'mnu_EditRedo_Data
        '
        Me.mnu_EditRedo_Data.Name = "mnu_EditRedo_Data"
        Me.mnu_EditRedo_Data.Size = New System.Drawing.Size(180, 22)
        Me.mnu_EditRedo_Data.Text = "mnu EditRedo Data"
        '
        'mnu_EditUndo_Data
        '
        Me.mnu_EditUndo_Data.Name = "mnu_EditUndo_Data"
        Me.mnu_EditUndo_Data.Size = New System.Drawing.Size(180, 22)
        Me.mnu_EditUndo_Data.Text = "mnu EditUndo Data"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TrueToolStripContainer)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RecentPanel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TabPanel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GridSplitContainer)
        Me.SplitContainer1.Panel2.Controls.Add(Me.FormulaBarPanel)
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Size = New System.Drawing.Size(1330, 830)
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer1.Panel1MinSize = 41
        Me.SplitContainer1.SplitterDistance = 41
        Me.SplitContainer1.SplitterIncrement = 10
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.TabIndex = 0
        '
        'ToolbarPanel
        '
        Me.ToolbarPanel.Controls.Add(Me.MainTSToolStrip)
        Me.ToolbarPanel.Controls.Add(Me.FV_DividerButtonOrange)
        Me.ToolbarPanel.Controls.Add(Me.SidePanel)
        Me.ToolbarPanel.Controls.Add(Me.PlusMinusSplitPanel)
        Me.ToolbarPanel.Controls.Add(Me.EqTroubleShFreeToolbar)
        Me.ToolbarPanel.Controls.Add(Me.PanelCut1_Delete_End)
        Me.ToolbarPanel.Controls.Add(Me.SelectionButton)
        Me.ToolbarPanel.Controls.Add(Me.WarningButton)
        Me.ToolbarPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolbarPanel.Location = New System.Drawing.Point(0, 0)
        Me.ToolbarPanel.Name = "ToolbarPanel"
        Me.ToolbarPanel.Size = New System.Drawing.Size(200, 32)
        Me.ToolbarPanel.TabIndex = 1
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_File, Me.Menu_Edit, Me.Menu_View, Me.Menu_Data, Me.Menu_Window, Me.Menu_Help})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1330, 24)
        Me.MenuStrip1.TabIndex = 2
        '
        'MainTSToolStrip
        '
        Me.MainTSToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Btn_Cut1_End, Me.Btn_Cut1_Start, Me.Btn_TracerOmets, Me.Btn_TracerOms, Me.Button_Edit_Copy, Me.Button_Edit_Cut, Me.Button_Edit_Paste, Me.Button_Edit_Redo, Me.Button_Edit_Undo, Me.Toolbar_Undo})
        Me.MainTSToolStrip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTSToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainTSToolStrip.Name = "MainTSToolStrip"
        Me.MainTSToolStrip.Size = New System.Drawing.Size(600, 25)
        Me.MainTSToolStrip.TabIndex = 0
        '
        'FV_DividerButtonOrange
        '
        Me.FV_DividerButtonOrange.UseVisualStyleBackColor = True
        Me.FV_DividerButtonOrange.Dock = System.Windows.Forms.DockStyle.Left
        Me.FV_DividerButtonOrange.Location = New System.Drawing.Point(0, 0)
        Me.FV_DividerButtonOrange.Name = "FV_DividerButtonOrange"
        Me.FV_DividerButtonOrange.Size = New System.Drawing.Size(75, 28)
        Me.FV_DividerButtonOrange.TabIndex = 1
        Me.FV_DividerButtonOrange.Text = "FV DividerButtonOrange"
        '
        'SidePanel
        '
        Me.SidePanel.Controls.Add(Me.AvailableVars)
        Me.SidePanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.SidePanel.Location = New System.Drawing.Point(0, 0)
        Me.SidePanel.Name = "SidePanel"
        Me.SidePanel.Size = New System.Drawing.Size(75, 32)
        Me.SidePanel.TabIndex = 2
        '
        'PlusMinusSplitPanel
        '
        Me.PlusMinusSplitPanel.Controls.Add(Me.TrackBarZoomSlider)
        Me.PlusMinusSplitPanel.Controls.Add(Me.ZoomOutButton)
        Me.PlusMinusSplitPanel.Controls.Add(Me.ZoomComboBox)
        Me.PlusMinusSplitPanel.Controls.Add(Me.ZoomInButton)
        Me.PlusMinusSplitPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.PlusMinusSplitPanel.Location = New System.Drawing.Point(0, 0)
        Me.PlusMinusSplitPanel.Name = "PlusMinusSplitPanel"
        Me.PlusMinusSplitPanel.Size = New System.Drawing.Size(75, 32)
        Me.PlusMinusSplitPanel.TabIndex = 3
        '
        'EqTroubleShFreeToolbar
        '
        Me.EqTroubleShFreeToolbar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.EqTroubleShFreeToolbar.Location = New System.Drawing.Point(0, 0)
        Me.EqTroubleShFreeToolbar.Name = "EqTroubleShFreeToolbar"
        Me.EqTroubleShFreeToolbar.Size = New System.Drawing.Size(200, 3)
        Me.EqTroubleShFreeToolbar.TabIndex = 4
        '
        'PanelCut1_Delete_End
        '
        Me.PanelCut1_Delete_End.Visible = False
        Me.PanelCut1_Delete_End.Location = New System.Drawing.Point(0, 0)
        Me.PanelCut1_Delete_End.Name = "PanelCut1_Delete_End"
        Me.PanelCut1_Delete_End.Size = New System.Drawing.Size(100, 23)
        Me.PanelCut1_Delete_End.TabIndex = 5
        '
        'AvailableVars
        '
        Me.AvailableVars.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AvailableVars.Location = New System.Drawing.Point(0, 0)
        Me.AvailableVars.Name = "AvailableVars"
        Me.AvailableVars.Size = New System.Drawing.Size(200, 100)
        Me.AvailableVars.TabIndex = 0
        '
        'ZoomOutButton
        '
        Me.ZoomOutButton.UseVisualStyleBackColor = True
        Me.ZoomOutButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.ZoomOutButton.Location = New System.Drawing.Point(0, 0)
        Me.ZoomOutButton.Name = "ZoomOutButton"
        Me.ZoomOutButton.Size = New System.Drawing.Size(24, 28)
        Me.ZoomOutButton.TabIndex = 1
        Me.ZoomOutButton.Text = ""
        '
        'ZoomComboBox
        '
        Me.ZoomComboBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.ZoomComboBox.Location = New System.Drawing.Point(0, 0)
        Me.ZoomComboBox.Name = "ZoomComboBox"
        Me.ZoomComboBox.Size = New System.Drawing.Size(75, 32)
        Me.ZoomComboBox.TabIndex = 2
        '
        'ZoomInButton
        '
        Me.ZoomInButton.UseVisualStyleBackColor = True
        Me.ZoomInButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.ZoomInButton.Location = New System.Drawing.Point(0, 0)
        Me.ZoomInButton.Name = "ZoomInButton"
        Me.ZoomInButton.Size = New System.Drawing.Size(24, 28)
        Me.ZoomInButton.TabIndex = 3
        Me.ZoomInButton.Text = ""
        '
        'TrueToolStripContainer
        '
        Me.TrueToolStripContainer.Controls.Add(Me.tabCtrl)
        Me.TrueToolStripContainer.Controls.Add(Me.Panel_General)
        Me.TrueToolStripContainer.Controls.Add(Me.Panel_PASTE)
        Me.TrueToolStripContainer.Controls.Add(Me.GroupBox_DataTransformations)
        Me.TrueToolStripContainer.Controls.Add(Me.Button_File_New)
        Me.TrueToolStripContainer.Controls.Add(Me.Button_File_Open)
        Me.TrueToolStripContainer.Controls.Add(Me.Button_File_Save)
        Me.TrueToolStripContainer.Controls.Add(Me.Button_Data_Sort)
        Me.TrueToolStripContainer.Controls.Add(Me.Button_Data_Fill)
        Me.TrueToolStripContainer.Controls.Add(Me.Button_Data_Recode)
        Me.TrueToolStripContainer.Controls.Add(Me.Button_Data_IfThen)
        Me.TrueToolStripContainer.Controls.Add(Me.Button_Data_RecalcAll)
        Me.TrueToolStripContainer.Controls.Add(Me.Button_Home_VariableList)
        Me.TrueToolStripContainer.Controls.Add(Me.Button_Window_Home)
        Me.TrueToolStripContainer.Controls.Add(Me.Button_Window_Output)
        Me.TrueToolStripContainer.Controls.Add(Me.Button_Window_OutputGallery)
        Me.TrueToolStripContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrueToolStripContainer.Location = New System.Drawing.Point(0, 0)
        Me.TrueToolStripContainer.Name = "TrueToolStripContainer"
        Me.TrueToolStripContainer.Size = New System.Drawing.Size(200, 100)
        Me.TrueToolStripContainer.TabIndex = 0
        '
        'RecentPanel
        '
        Me.RecentPanel.Controls.Add(Me.Button_Recent_Transformations)
        Me.RecentPanel.Controls.Add(Me.Button_File_Last1)
        Me.RecentPanel.Controls.Add(Me.Button_DefaultSize)
        Me.RecentPanel.Controls.Add(Me.Button_FullSize)
        Me.RecentPanel.Controls.Add(Me.CurrentButton)
        Me.RecentPanel.Controls.Add(Me.FavoritesButton)
        Me.RecentPanel.Controls.Add(Me.RecentButton)
        Me.RecentPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.RecentPanel.Location = New System.Drawing.Point(0, 0)
        Me.RecentPanel.Name = "RecentPanel"
        Me.RecentPanel.Size = New System.Drawing.Size(75, 32)
        Me.RecentPanel.TabIndex = 1
        '
        'TabPanel
        '
        Me.TabPanel.Controls.Add(Me.TXT_DatasetName)
        Me.TabPanel.Controls.Add(Me.TabLabel)
        Me.TabPanel.Controls.Add(Me.PASSReadyButton)
        Me.TabPanel.Controls.Add(Me.Button_PanelToggle)
        Me.TabPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabPanel.Location = New System.Drawing.Point(0, 0)
        Me.TabPanel.Name = "TabPanel"
        Me.TabPanel.Size = New System.Drawing.Size(200, 32)
        Me.TabPanel.TabIndex = 2
        '
        'TXT_DatasetName
        '
        Me.TXT_DatasetName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TXT_DatasetName.Location = New System.Drawing.Point(0, 0)
        Me.TXT_DatasetName.Name = "TXT_DatasetName"
        Me.TXT_DatasetName.Size = New System.Drawing.Size(200, 100)
        Me.TXT_DatasetName.TabIndex = 0
        Me.TXT_DatasetName.Text = ""
        '
        'TabLabel
        '
        Me.TabLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.TabLabel.Location = New System.Drawing.Point(0, 0)
        Me.TabLabel.Name = "TabLabel"
        Me.TabLabel.Size = New System.Drawing.Size(75, 32)
        Me.TabLabel.TabIndex = 1
        Me.TabLabel.Text = ""
        '
        'PASSReadyButton
        '
        Me.PASSReadyButton.UseVisualStyleBackColor = True
        Me.PASSReadyButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.PASSReadyButton.Location = New System.Drawing.Point(0, 0)
        Me.PASSReadyButton.Name = "PASSReadyButton"
        Me.PASSReadyButton.Size = New System.Drawing.Size(75, 28)
        Me.PASSReadyButton.TabIndex = 2
        Me.PASSReadyButton.Text = "PASSReadyButton"
        '
        'Button_PanelToggle
        '
        Me.Button_PanelToggle.UseVisualStyleBackColor = True
        Me.Button_PanelToggle.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_PanelToggle.Location = New System.Drawing.Point(0, 0)
        Me.Button_PanelToggle.Name = "Button_PanelToggle"
        Me.Button_PanelToggle.Size = New System.Drawing.Size(24, 28)
        Me.Button_PanelToggle.TabIndex = 3
        Me.Button_PanelToggle.Text = ""
        '
        'tabCtrl
        '
        Me.tabCtrl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabCtrl.Visible = False
        Me.tabCtrl.Location = New System.Drawing.Point(0, 0)
        Me.tabCtrl.Name = "tabCtrl"
        Me.tabCtrl.Size = New System.Drawing.Size(200, 100)
        Me.tabCtrl.TabIndex = 0
        '
        'Panel_General
        '
        Me.Panel_General.Controls.Add(Me.Button_Help_Useful_Links)
        Me.Panel_General.Controls.Add(Me.Button_Help_PurchaseInfo)
        Me.Panel_General.Controls.Add(Me.Button_DataVariableList)
        Me.Panel_General.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel_General.Location = New System.Drawing.Point(0, 0)
        Me.Panel_General.Name = "Panel_General"
        Me.Panel_General.Size = New System.Drawing.Size(75, 32)
        Me.Panel_General.TabIndex = 1
        '
        'Panel_PASTE
        '
        Me.Panel_PASTE.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel_PASTE.Location = New System.Drawing.Point(0, 0)
        Me.Panel_PASTE.Name = "Panel_PASTE"
        Me.Panel_PASTE.Size = New System.Drawing.Size(75, 32)
        Me.Panel_PASTE.TabIndex = 2
        '
        'GroupBox_DataTransformations
        '
        Me.GroupBox_DataTransformations.Controls.Add(Me.Button_Data_Transformations_Edit)
        Me.GroupBox_DataTransformations.Controls.Add(Me.Button_Data_Transformations)
        Me.GroupBox_DataTransformations.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupBox_DataTransformations.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_DataTransformations.Name = "GroupBox_DataTransformations"
        Me.GroupBox_DataTransformations.Size = New System.Drawing.Size(75, 32)
        Me.GroupBox_DataTransformations.TabIndex = 3
        Me.GroupBox_DataTransformations.Text = "Transformations"
        '
        'Button_File_New
        '
        Me.Button_File_New.UseVisualStyleBackColor = True
        Me.Button_File_New.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_File_New.Location = New System.Drawing.Point(0, 0)
        Me.Button_File_New.Name = "Button_File_New"
        Me.Button_File_New.Size = New System.Drawing.Size(75, 28)
        Me.Button_File_New.TabIndex = 4
        Me.Button_File_New.Text = "File New"
        '
        'Button_File_Open
        '
        Me.Button_File_Open.UseVisualStyleBackColor = True
        Me.Button_File_Open.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_File_Open.Location = New System.Drawing.Point(0, 0)
        Me.Button_File_Open.Name = "Button_File_Open"
        Me.Button_File_Open.Size = New System.Drawing.Size(75, 28)
        Me.Button_File_Open.TabIndex = 5
        Me.Button_File_Open.Text = "File Open"
        '
        'Button_File_Save
        '
        Me.Button_File_Save.UseVisualStyleBackColor = True
        Me.Button_File_Save.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_File_Save.Location = New System.Drawing.Point(0, 0)
        Me.Button_File_Save.Name = "Button_File_Save"
        Me.Button_File_Save.Size = New System.Drawing.Size(75, 28)
        Me.Button_File_Save.TabIndex = 6
        Me.Button_File_Save.Text = "File Save"
        '
        'Button_Data_Sort
        '
        Me.Button_Data_Sort.UseVisualStyleBackColor = True
        Me.Button_Data_Sort.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_Data_Sort.Location = New System.Drawing.Point(0, 0)
        Me.Button_Data_Sort.Name = "Button_Data_Sort"
        Me.Button_Data_Sort.Size = New System.Drawing.Size(75, 28)
        Me.Button_Data_Sort.TabIndex = 7
        Me.Button_Data_Sort.Text = "Data Sort"
        '
        'Button_Data_Fill
        '
        Me.Button_Data_Fill.UseVisualStyleBackColor = True
        Me.Button_Data_Fill.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_Data_Fill.Location = New System.Drawing.Point(0, 0)
        Me.Button_Data_Fill.Name = "Button_Data_Fill"
        Me.Button_Data_Fill.Size = New System.Drawing.Size(75, 28)
        Me.Button_Data_Fill.TabIndex = 8
        Me.Button_Data_Fill.Text = "Data Fill"
        '
        'Button_Data_Recode
        '
        Me.Button_Data_Recode.UseVisualStyleBackColor = True
        Me.Button_Data_Recode.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_Data_Recode.Location = New System.Drawing.Point(0, 0)
        Me.Button_Data_Recode.Name = "Button_Data_Recode"
        Me.Button_Data_Recode.Size = New System.Drawing.Size(75, 28)
        Me.Button_Data_Recode.TabIndex = 9
        Me.Button_Data_Recode.Text = "Data Recode"
        '
        'Button_Data_IfThen
        '
        Me.Button_Data_IfThen.UseVisualStyleBackColor = True
        Me.Button_Data_IfThen.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_Data_IfThen.Location = New System.Drawing.Point(0, 0)
        Me.Button_Data_IfThen.Name = "Button_Data_IfThen"
        Me.Button_Data_IfThen.Size = New System.Drawing.Size(75, 28)
        Me.Button_Data_IfThen.TabIndex = 10
        Me.Button_Data_IfThen.Text = "Data IfThen"
        '
        'Button_Data_RecalcAll
        '
        Me.Button_Data_RecalcAll.UseVisualStyleBackColor = True
        Me.Button_Data_RecalcAll.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_Data_RecalcAll.Location = New System.Drawing.Point(0, 0)
        Me.Button_Data_RecalcAll.Name = "Button_Data_RecalcAll"
        Me.Button_Data_RecalcAll.Size = New System.Drawing.Size(75, 28)
        Me.Button_Data_RecalcAll.TabIndex = 11
        Me.Button_Data_RecalcAll.Text = "Data RecalcAll"
        '
        'Button_Home_VariableList
        '
        Me.Button_Home_VariableList.UseVisualStyleBackColor = True
        Me.Button_Home_VariableList.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_Home_VariableList.Location = New System.Drawing.Point(0, 0)
        Me.Button_Home_VariableList.Name = "Button_Home_VariableList"
        Me.Button_Home_VariableList.Size = New System.Drawing.Size(75, 28)
        Me.Button_Home_VariableList.TabIndex = 12
        Me.Button_Home_VariableList.Text = "Home VariableList"
        '
        'Button_Window_Home
        '
        Me.Button_Window_Home.UseVisualStyleBackColor = True
        Me.Button_Window_Home.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_Window_Home.Location = New System.Drawing.Point(0, 0)
        Me.Button_Window_Home.Name = "Button_Window_Home"
        Me.Button_Window_Home.Size = New System.Drawing.Size(75, 28)
        Me.Button_Window_Home.TabIndex = 13
        Me.Button_Window_Home.Text = "Window Home"
        '
        'Button_Window_Output
        '
        Me.Button_Window_Output.UseVisualStyleBackColor = True
        Me.Button_Window_Output.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_Window_Output.Location = New System.Drawing.Point(0, 0)
        Me.Button_Window_Output.Name = "Button_Window_Output"
        Me.Button_Window_Output.Size = New System.Drawing.Size(75, 28)
        Me.Button_Window_Output.TabIndex = 14
        Me.Button_Window_Output.Text = "Window Output"
        '
        'Button_Window_OutputGallery
        '
        Me.Button_Window_OutputGallery.UseVisualStyleBackColor = True
        Me.Button_Window_OutputGallery.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button_Window_OutputGallery.Location = New System.Drawing.Point(0, 0)
        Me.Button_Window_OutputGallery.Name = "Button_Window_OutputGallery"
        Me.Button_Window_OutputGallery.Size = New System.Drawing.Size(75, 28)
        Me.Button_Window_OutputGallery.TabIndex = 15
        Me.Button_Window_OutputGallery.Text = "Window OutputGallery"
        '
        'Button_Help_Useful_Links
        '
        Me.Button_Help_Useful_Links.UseVisualStyleBackColor = True
        Me.Button_Help_Useful_Links.Dock = System.Windows.Forms.DockStyle.Top
        Me.Button_Help_Useful_Links.Location = New System.Drawing.Point(0, 0)
        Me.Button_Help_Useful_Links.Name = "Button_Help_Useful_Links"
        Me.Button_Help_Useful_Links.Size = New System.Drawing.Size(200, 28)
        Me.Button_Help_Useful_Links.TabIndex = 0
        Me.Button_Help_Useful_Links.Text = "Help Useful Links"
        '
        'Button_Help_PurchaseInfo
        '
        Me.Button_Help_PurchaseInfo.UseVisualStyleBackColor = True
        Me.Button_Help_PurchaseInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.Button_Help_PurchaseInfo.Location = New System.Drawing.Point(0, 0)
        Me.Button_Help_PurchaseInfo.Name = "Button_Help_PurchaseInfo"
        Me.Button_Help_PurchaseInfo.Size = New System.Drawing.Size(200, 28)
        Me.Button_Help_PurchaseInfo.TabIndex = 1
        Me.Button_Help_PurchaseInfo.Text = "Help PurchaseInfo"
        '
        'Button_DataVariableList
        '
        Me.Button_DataVariableList.UseVisualStyleBackColor = True
        Me.Button_DataVariableList.Dock = System.Windows.Forms.DockStyle.Top
        Me.Button_DataVariableList.Location = New System.Drawing.Point(0, 0)
        Me.Button_DataVariableList.Name = "Button_DataVariableList"
        Me.Button_DataVariableList.Size = New System.Drawing.Size(200, 28)
        Me.Button_DataVariableList.TabIndex = 2
        Me.Button_DataVariableList.Text = "DataVariableList"
        '
        'Button_Data_Transformations_Edit
        '
        Me.Button_Data_Transformations_Edit.UseVisualStyleBackColor = True
        Me.Button_Data_Transformations_Edit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button_Data_Transformations_Edit.Location = New System.Drawing.Point(0, 0)
        Me.Button_Data_Transformations_Edit.Name = "Button_Data_Transformations_Edit"
        Me.Button_Data_Transformations_Edit.Size = New System.Drawing.Size(75, 28)
        Me.Button_Data_Transformations_Edit.TabIndex = 0
        Me.Button_Data_Transformations_Edit.Text = "Data Transformations Edit"
        '
        'Button_Data_Transformations
        '
        Me.Button_Data_Transformations.UseVisualStyleBackColor = True
        Me.Button_Data_Transformations.Dock = System.Windows.Forms.DockStyle.Top
        Me.Button_Data_Transformations.Location = New System.Drawing.Point(0, 0)
        Me.Button_Data_Transformations.Name = "Button_Data_Transformations"
        Me.Button_Data_Transformations.Size = New System.Drawing.Size(200, 28)
        Me.Button_Data_Transformations.TabIndex = 1
        Me.Button_Data_Transformations.Text = "Data Transformations"
        '
        'Button_Recent_Transformations
        '
        Me.Button_Recent_Transformations.UseVisualStyleBackColor = True
        Me.Button_Recent_Transformations.Dock = System.Windows.Forms.DockStyle.Top
        Me.Button_Recent_Transformations.Location = New System.Drawing.Point(0, 0)
        Me.Button_Recent_Transformations.Name = "Button_Recent_Transformations"
        Me.Button_Recent_Transformations.Size = New System.Drawing.Size(200, 28)
        Me.Button_Recent_Transformations.TabIndex = 0
        Me.Button_Recent_Transformations.Text = "Recent Transformations"
        '
        'Button_File_Last1
        '
        Me.Button_File_Last1.UseVisualStyleBackColor = True
        Me.Button_File_Last1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Button_File_Last1.Location = New System.Drawing.Point(0, 0)
        Me.Button_File_Last1.Name = "Button_File_Last1"
        Me.Button_File_Last1.Size = New System.Drawing.Size(200, 28)
        Me.Button_File_Last1.TabIndex = 1
        Me.Button_File_Last1.Text = "File Last1"
        '
        'Button_DefaultSize
        '
        Me.Button_DefaultSize.UseVisualStyleBackColor = True
        Me.Button_DefaultSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.Button_DefaultSize.Location = New System.Drawing.Point(0, 0)
        Me.Button_DefaultSize.Name = "Button_DefaultSize"
        Me.Button_DefaultSize.Size = New System.Drawing.Size(200, 28)
        Me.Button_DefaultSize.TabIndex = 2
        Me.Button_DefaultSize.Text = "DefaultSize"
        '
        'Button_FullSize
        '
        Me.Button_FullSize.UseVisualStyleBackColor = True
        Me.Button_FullSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.Button_FullSize.Location = New System.Drawing.Point(0, 0)
        Me.Button_FullSize.Name = "Button_FullSize"
        Me.Button_FullSize.Size = New System.Drawing.Size(200, 28)
        Me.Button_FullSize.TabIndex = 3
        Me.Button_FullSize.Text = "FullSize"
        '
        'CurrentButton
        '
        Me.CurrentButton.UseVisualStyleBackColor = True
        Me.CurrentButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.CurrentButton.Location = New System.Drawing.Point(0, 0)
        Me.CurrentButton.Name = "CurrentButton"
        Me.CurrentButton.Size = New System.Drawing.Size(200, 28)
        Me.CurrentButton.TabIndex = 4
        Me.CurrentButton.Text = "CurrentButton"
        '
        'FavoritesButton
        '
        Me.FavoritesButton.UseVisualStyleBackColor = True
        Me.FavoritesButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.FavoritesButton.Location = New System.Drawing.Point(0, 0)
        Me.FavoritesButton.Name = "FavoritesButton"
        Me.FavoritesButton.Size = New System.Drawing.Size(200, 28)
        Me.FavoritesButton.TabIndex = 5
        Me.FavoritesButton.Text = "FavoritesButton"
        '
        'RecentButton
        '
        Me.RecentButton.UseVisualStyleBackColor = True
        Me.RecentButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.RecentButton.Location = New System.Drawing.Point(0, 0)
        Me.RecentButton.Name = "RecentButton"
        Me.RecentButton.Size = New System.Drawing.Size(200, 28)
        Me.RecentButton.TabIndex = 6
        Me.RecentButton.Text = "RecentButton"
        '
        'GridSplitContainer
        '
        Me.GridSplitContainer.Panel1.Controls.Add(Me.FpSpread2)
        Me.GridSplitContainer.Panel1.Controls.Add(Me.ShortVIBar)
        Me.GridSplitContainer.Panel2.Controls.Add(Me.FpSpread1)
        Me.GridSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.GridSplitContainer.Size = New System.Drawing.Size(1330, 760)
        Me.GridSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.GridSplitContainer.Panel1MinSize = 92
        Me.GridSplitContainer.SplitterDistance = 246
        Me.GridSplitContainer.Name = "GridSplitContainer"
        Me.GridSplitContainer.TabIndex = 0
        '
        'FormulaBarPanel
        '
        Me.FormulaBarPanel.Controls.Add(Me.FormulaTextBox)
        Me.FormulaBarPanel.Controls.Add(Me.EnhancedCodeTextBox)
        Me.FormulaBarPanel.Controls.Add(Me.TLPanel0)
        Me.FormulaBarPanel.Controls.Add(Me.FormulaViewButton)
        Me.FormulaBarPanel.Controls.Add(Me.btt_VV_Expand)
        Me.FormulaBarPanel.Controls.Add(Me.cmd_FO_Top)
        Me.FormulaBarPanel.Controls.Add(Me.CodeInfoButton)
        Me.FormulaBarPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FormulaBarPanel.Location = New System.Drawing.Point(0, 0)
        Me.FormulaBarPanel.Name = "FormulaBarPanel"
        Me.FormulaBarPanel.Size = New System.Drawing.Size(200, 32)
        Me.FormulaBarPanel.TabIndex = 1
        '
        'FormulaTextBox
        '
        Me.FormulaTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FormulaTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FormulaTextBox.Name = "FormulaTextBox"
        Me.FormulaTextBox.Size = New System.Drawing.Size(200, 100)
        Me.FormulaTextBox.TabIndex = 0
        Me.FormulaTextBox.Text = ""
        '
        'EnhancedCodeTextBox
        '
        Me.EnhancedCodeTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EnhancedCodeTextBox.Visible = False
        Me.EnhancedCodeTextBox.Location = New System.Drawing.Point(0, 0)
        Me.EnhancedCodeTextBox.Name = "EnhancedCodeTextBox"
        Me.EnhancedCodeTextBox.Size = New System.Drawing.Size(200, 100)
        Me.EnhancedCodeTextBox.TabIndex = 1
        '
        'TLPanel0
        '
        Me.TLPanel0.Controls.Add(Me.cmbFormula)
        Me.TLPanel0.Controls.Add(Me.cmbCellValue)
        Me.TLPanel0.Controls.Add(Me.PnlMas)
        Me.TLPanel0.Controls.Add(Me.PnlS0)
        Me.TLPanel0.Controls.Add(Me.CPnlShort)
        Me.TLPanel0.Dock = System.Windows.Forms.DockStyle.Left
        Me.TLPanel0.Location = New System.Drawing.Point(0, 0)
        Me.TLPanel0.Name = "TLPanel0"
        Me.TLPanel0.Size = New System.Drawing.Size(75, 32)
        Me.TLPanel0.TabIndex = 2
        '
        'FormulaViewButton
        '
        Me.FormulaViewButton.UseVisualStyleBackColor = True
        Me.FormulaViewButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.FormulaViewButton.Location = New System.Drawing.Point(0, 0)
        Me.FormulaViewButton.Name = "FormulaViewButton"
        Me.FormulaViewButton.Size = New System.Drawing.Size(24, 28)
        Me.FormulaViewButton.TabIndex = 3
        Me.FormulaViewButton.Text = ""
        '
        'btt_VV_Expand
        '
        Me.btt_VV_Expand.UseVisualStyleBackColor = True
        Me.btt_VV_Expand.Dock = System.Windows.Forms.DockStyle.Right
        Me.btt_VV_Expand.Location = New System.Drawing.Point(0, 0)
        Me.btt_VV_Expand.Name = "btt_VV_Expand"
        Me.btt_VV_Expand.Size = New System.Drawing.Size(24, 28)
        Me.btt_VV_Expand.TabIndex = 4
        Me.btt_VV_Expand.Text = ""
        '
        'cmd_FO_Top
        '
        Me.cmd_FO_Top.UseVisualStyleBackColor = True
        Me.cmd_FO_Top.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmd_FO_Top.Location = New System.Drawing.Point(0, 0)
        Me.cmd_FO_Top.Name = "cmd_FO_Top"
        Me.cmd_FO_Top.Size = New System.Drawing.Size(24, 28)
        Me.cmd_FO_Top.TabIndex = 5
        Me.cmd_FO_Top.Text = ""
        '
        'CodeInfoButton
        '
        Me.CodeInfoButton.UseVisualStyleBackColor = True
        Me.CodeInfoButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CodeInfoButton.Location = New System.Drawing.Point(0, 0)
        Me.CodeInfoButton.Name = "CodeInfoButton"
        Me.CodeInfoButton.Size = New System.Drawing.Size(24, 28)
        Me.CodeInfoButton.TabIndex = 6
        Me.CodeInfoButton.Text = ""
        '
        'cmbFormula
        '
        Me.cmbFormula.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbFormula.Location = New System.Drawing.Point(0, 0)
        Me.cmbFormula.Name = "cmbFormula"
        Me.cmbFormula.Size = New System.Drawing.Size(200, 100)
        Me.cmbFormula.TabIndex = 0
        '
        'cmbCellValue
        '
        Me.cmbCellValue.Dock = System.Windows.Forms.DockStyle.Left
        Me.cmbCellValue.Location = New System.Drawing.Point(0, 0)
        Me.cmbCellValue.Name = "cmbCellValue"
        Me.cmbCellValue.Size = New System.Drawing.Size(75, 32)
        Me.cmbCellValue.TabIndex = 1
        '
        'PnlMas
        '
        Me.PnlMas.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlMas.Location = New System.Drawing.Point(0, 0)
        Me.PnlMas.Name = "PnlMas"
        Me.PnlMas.Size = New System.Drawing.Size(75, 32)
        Me.PnlMas.TabIndex = 2
        '
        'PnlS0
        '
        Me.PnlS0.Controls.Add(Me.EnhancedCodeToolTipLabelColumnRef)
        Me.PnlS0.Controls.Add(Me.EnhancedCodeToolTipLabelRowRef)
        Me.PnlS0.Controls.Add(Me.EnhancedCodeToolTipLabelDraggingRowCol)
        Me.PnlS0.Controls.Add(Me.StatusLabel)
        Me.PnlS0.Controls.Add(Me.FilterButton)
        Me.PnlS0.Controls.Add(Me.EditFilterButton)
        Me.PnlS0.Controls.Add(Me.FilterCheckBox)
        Me.PnlS0.Controls.Add(Me.FilterIndicator)
        Me.PnlS0.Controls.Add(Me.ErrorLabel)
        Me.PnlS0.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlS0.Location = New System.Drawing.Point(0, 0)
        Me.PnlS0.Name = "PnlS0"
        Me.PnlS0.Size = New System.Drawing.Size(75, 32)
        Me.PnlS0.TabIndex = 3
        '
        'CPnlShort
        '
        Me.CPnlShort.Controls.Add(Me.VarInfoButton)
        Me.CPnlShort.Dock = System.Windows.Forms.DockStyle.Left
        Me.CPnlShort.Location = New System.Drawing.Point(0, 0)
        Me.CPnlShort.Name = "CPnlShort"
        Me.CPnlShort.Size = New System.Drawing.Size(75, 32)
        Me.CPnlShort.TabIndex = 4
        '
        'VarInfoButton
        '
        Me.VarInfoButton.UseVisualStyleBackColor = True
        Me.VarInfoButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VarInfoButton.Location = New System.Drawing.Point(0, 0)
        Me.VarInfoButton.Name = "VarInfoButton"
        Me.VarInfoButton.Size = New System.Drawing.Size(24, 28)
        Me.VarInfoButton.TabIndex = 0
        Me.VarInfoButton.Text = ""
        '
        'EnhancedCodeToolTipLabelColumnRef
        '
        Me.EnhancedCodeToolTipLabelColumnRef.Dock = System.Windows.Forms.DockStyle.Left
        Me.EnhancedCodeToolTipLabelColumnRef.Location = New System.Drawing.Point(0, 0)
        Me.EnhancedCodeToolTipLabelColumnRef.Name = "EnhancedCodeToolTipLabelColumnRef"
        Me.EnhancedCodeToolTipLabelColumnRef.Size = New System.Drawing.Size(75, 32)
        Me.EnhancedCodeToolTipLabelColumnRef.TabIndex = 0
        Me.EnhancedCodeToolTipLabelColumnRef.Text = ""
        '
        'EnhancedCodeToolTipLabelRowRef
        '
        Me.EnhancedCodeToolTipLabelRowRef.Dock = System.Windows.Forms.DockStyle.Left
        Me.EnhancedCodeToolTipLabelRowRef.Location = New System.Drawing.Point(0, 0)
        Me.EnhancedCodeToolTipLabelRowRef.Name = "EnhancedCodeToolTipLabelRowRef"
        Me.EnhancedCodeToolTipLabelRowRef.Size = New System.Drawing.Size(75, 32)
        Me.EnhancedCodeToolTipLabelRowRef.TabIndex = 1
        Me.EnhancedCodeToolTipLabelRowRef.Text = ""
        '
        'EnhancedCodeToolTipLabelDraggingRowCol
        '
        Me.EnhancedCodeToolTipLabelDraggingRowCol.Dock = System.Windows.Forms.DockStyle.Left
        Me.EnhancedCodeToolTipLabelDraggingRowCol.Location = New System.Drawing.Point(0, 0)
        Me.EnhancedCodeToolTipLabelDraggingRowCol.Name = "EnhancedCodeToolTipLabelDraggingRowCol"
        Me.EnhancedCodeToolTipLabelDraggingRowCol.Size = New System.Drawing.Size(75, 32)
        Me.EnhancedCodeToolTipLabelDraggingRowCol.TabIndex = 2
        Me.EnhancedCodeToolTipLabelDraggingRowCol.Text = ""
        '
        'SelectionButton
        '
        Me.SelectionButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.SelectionButton.Name = "SelectionButton"
        Me.SelectionButton.Size = New System.Drawing.Size(90, 32)
        Me.SelectionButton.TabIndex = 10
        Me.SelectionButton.Visible = False
        '
        'WarningButton
        '
        Me.WarningButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.WarningButton.Name = "WarningButton"
        Me.WarningButton.Size = New System.Drawing.Size(90, 32)
        Me.WarningButton.TabIndex = 11
        Me.WarningButton.Visible = False
        Me.WarningButton.ForeColor = System.Drawing.Color.Red
        '
        'FilterButton
        '
        Me.FilterButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.FilterButton.Name = "FilterButton"
        Me.FilterButton.Size = New System.Drawing.Size(160, 32)
        Me.FilterButton.TabIndex = 4
        '
        'EditFilterButton
        '
        Me.EditFilterButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.EditFilterButton.Name = "EditFilterButton"
        Me.EditFilterButton.Size = New System.Drawing.Size(60, 32)
        Me.EditFilterButton.TabIndex = 5
        Me.EditFilterButton.Enabled = False
        '
        'FilterCheckBox
        '
        Me.FilterCheckBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.FilterCheckBox.Name = "FilterCheckBox"
        Me.FilterCheckBox.Size = New System.Drawing.Size(20, 32)
        Me.FilterCheckBox.TabIndex = 6
        '
        'FilterIndicator
        '
        Me.FilterIndicator.Dock = System.Windows.Forms.DockStyle.Right
        Me.FilterIndicator.Name = "FilterIndicator"
        Me.FilterIndicator.Size = New System.Drawing.Size(20, 32)
        Me.FilterIndicator.TabIndex = 7
        Me.FilterIndicator.Visible = False
        Me.FilterIndicator.BackColor = System.Drawing.Color.Orange
        '
        'ErrorLabel
        '
        Me.ErrorLabel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ErrorLabel.Name = "ErrorLabel"
        Me.ErrorLabel.Size = New System.Drawing.Size(10, 32)
        Me.ErrorLabel.TabIndex = 8
        Me.ErrorLabel.ForeColor = System.Drawing.Color.Red
        Me.ErrorLabel.Visible = False
        '
        'FilterMenuItem
        '
        Me.FilterMenuItem.Name = "FilterMenuItem"
        '
        'ClearFilterMenuItem
        '
        Me.ClearFilterMenuItem.Name = "ClearFilterMenuItem"
        Me.ClearFilterMenuItem.Enabled = False
        '
        'StatusLabel
        '
        Me.StatusLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatusLabel.Location = New System.Drawing.Point(0, 0)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(200, 32)
        Me.StatusLabel.TabIndex = 3
        Me.StatusLabel.Text = ""
        '
        'FpSpread2
        '
        Me.FpSpread2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FpSpread2.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.VarInfoSheet, Me.VarInfoSheetVertical})
        Me.FpSpread2.ContextMenuStrip = Me.Menu_Edit_Orig
        Me.FpSpread2.Location = New System.Drawing.Point(0, 0)
        Me.FpSpread2.Name = "FpSpread2"
        Me.FpSpread2.Size = New System.Drawing.Size(200, 100)
        Me.FpSpread2.TabIndex = 0
        '
        'ShortVIBar
        '
        Me.ShortVIBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.ShortVIBar.Location = New System.Drawing.Point(0, 0)
        Me.ShortVIBar.Name = "ShortVIBar"
        Me.ShortVIBar.Size = New System.Drawing.Size(200, 32)
        Me.ShortVIBar.TabIndex = 1
        '
        'FpSpread1
        '
        Me.FpSpread1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FpSpread1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.DataSheet})
        Me.FpSpread1.ContextMenuStrip = Me.Menu_Edit_Data
        Me.FpSpread1.Location = New System.Drawing.Point(0, 0)
        Me.FpSpread1.Name = "FpSpread1"
        Me.FpSpread1.Size = New System.Drawing.Size(200, 100)
        Me.FpSpread1.TabIndex = 0
        '
        'TrackBarZoomSlider
        '
        Me.TrackBarZoomSlider.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrackBarZoomSlider.Maximum = 4000
        Me.TrackBarZoomSlider.Minimum = 100
        Me.TrackBarZoomSlider.SmallChange = 10
        Me.TrackBarZoomSlider.LargeChange = 100
        Me.TrackBarZoomSlider.TickStyle = System.Windows.Forms.TickStyle.None
        Me.TrackBarZoomSlider.Value = 1000
        Me.TrackBarZoomSlider.Location = New System.Drawing.Point(0, 0)
        Me.TrackBarZoomSlider.Name = "TrackBarZoomSlider"
        Me.TrackBarZoomSlider.Size = New System.Drawing.Size(200, 100)
        Me.TrackBarZoomSlider.TabIndex = 0
        '
        'GridForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1330, 886)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolbarPanel)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Name = "GridForm"
        Me.CPnlShort.ResumeLayout(False)
        Me.PnlS0.ResumeLayout(False)
        Me.TLPanel0.ResumeLayout(False)
        Me.FormulaBarPanel.ResumeLayout(False)
        Me.GridSplitContainer.Panel1.ResumeLayout(False)
        Me.GridSplitContainer.Panel2.ResumeLayout(False)
        Me.GridSplitContainer.ResumeLayout(False)
        Me.GroupBox_DataTransformations.ResumeLayout(False)
        Me.Panel_General.ResumeLayout(False)
        Me.TabPanel.ResumeLayout(False)
        Me.RecentPanel.ResumeLayout(False)
        Me.TrueToolStripContainer.ResumeLayout(False)
        Me.PlusMinusSplitPanel.ResumeLayout(False)
        Me.SidePanel.ResumeLayout(False)
        Me.MainTSToolStrip.ResumeLayout(False)
        Me.MainTSToolStrip.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolbarPanel.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.Menu_Edit_Orig.ResumeLayout(False)
        Me.Menu_Edit_Orig.PerformLayout()
        Me.Menu_Edit_Data.ResumeLayout(False)
        Me.Menu_Edit_Data.PerformLayout()
        Me.Menu_Edit_Creativity.ResumeLayout(False)
        Me.Menu_Edit_Creativity.PerformLayout()
        Me.Context_EditSSGrd_Formula.ResumeLayout(False)
        Me.Context_EditSSGrd_Formula.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents AvailableVars As RENLEVO1.ListBoxNC
    Friend WithEvents Btn_Cut1_End As System.Windows.Forms.ToolStripButton
    Friend WithEvents Btn_Cut1_Start As System.Windows.Forms.ToolStripButton
    Friend WithEvents Btn_TracerOmets As System.Windows.Forms.ToolStripButton
    Friend WithEvents Btn_TracerOms As System.Windows.Forms.ToolStripButton
    Friend WithEvents Button_DataVariableList As RENLEVO1.ButtonOrange
    Friend WithEvents Button_Data_Fill As RENLEVO1.ButtonOrange
    Friend WithEvents Button_Data_IfThen As RENLEVO1.ButtonOrange
    Friend WithEvents Button_Data_RecalcAll As RENLEVO1.ButtonOrange
    Friend WithEvents Button_Data_Recode As RENLEVO1.ButtonOrange
    Friend WithEvents Button_Data_Sort As RENLEVO1.ButtonOrange
    Friend WithEvents Button_Data_Transformations As RENLEVO1.ButtonOrange
    Friend WithEvents Button_Data_Transformations_Edit As RENLEVO1.ButtonOrange
    Friend WithEvents Button_DefaultSize As RENLEVO1.ButtonOrange
    Friend WithEvents Button_Edit_Copy As System.Windows.Forms.ToolStripButton
    Friend WithEvents Button_Edit_Cut As System.Windows.Forms.ToolStripButton
    Friend WithEvents Button_Edit_Paste As System.Windows.Forms.ToolStripButton
    Friend WithEvents Button_Edit_Redo As System.Windows.Forms.ToolStripButton
    Friend WithEvents Button_Edit_Undo As System.Windows.Forms.ToolStripButton
    Friend WithEvents Button_File_Last1 As RENLEVO1.ButtonOrange
    Friend WithEvents Button_File_New As RENLEVO1.ButtonOrange
    Friend WithEvents Button_File_Open As RENLEVO1.ButtonOrange
    Friend WithEvents Button_File_Save As RENLEVO1.ButtonOrange
    Friend WithEvents Button_FullSize As RENLEVO1.ButtonOrange
    Friend WithEvents Button_Help_PurchaseInfo As RENLEVO1.ButtonOrange
    Friend WithEvents Button_Help_Useful_Links As RENLEVO1.ButtonOrange
    Friend WithEvents Button_Home_VariableList As RENLEVO1.ButtonOrange
    Friend WithEvents Button_PanelToggle As RENLEVO1.ButtonNC
    Friend WithEvents Button_Recent_Transformations As RENLEVO1.ButtonOrange
    Friend WithEvents Button_Window_Home As RENLEVO1.ButtonOrange
    Friend WithEvents Button_Window_Output As RENLEVO1.ButtonOrange
    Friend WithEvents Button_Window_OutputGallery As RENLEVO1.ButtonOrange
    Friend WithEvents CPnlShort As RENLEVO1.PanelCurvedNC
    Friend WithEvents CodeInfoButton As RENLEVO1.ButtonNC
    Friend WithEvents ContextEditVI_CellFmla As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextEditVI_ColWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextEditVI_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextEditVI_Font As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextEditVI_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextEditVI_Reload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Data_LabelsList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Data_Transformations_PreSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Data_VariableInfo_Name As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_EditSSGrd_Formula As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Context_EditVI_CharFormat_Italics As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_EditVI_CharFormat_Underline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_EditVI_Clear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_EditVI_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_EditVI_Cut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_EditVI_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_EditVI_PastePointsToVariables As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_EditVI_PasteRotated As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_EditVI_Redo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_EditVI_Undo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_EditVI_VarInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_CharFormat_Bold As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_CharFormat_Italics As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_CharFormat_Underline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Clear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_ColWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_CopyWithFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Cut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Fill As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Find As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Font As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Insert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_PastePointsToVariables As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_PasteRotated As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Redo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Replace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_ResizeRC_Data As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_ResizeRC_DataTitles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_ResizeRC_Defaults As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Sort As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Transformations_Convert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Transformations_Edit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Transformations_IfThenEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Transformations_Recalc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Transformations_RecalcAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Transformations_Set_BLANKS_TO_MISSING_VALUE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Transformations_Set_BLANKS_TO_ZERO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_Undo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_VarInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_VarInfo_DataType As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_VarInfo_Format As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_VarInfo_Label As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_VarInfo_Misc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_VarInfo_Missing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_VarInfo_Name As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_VarInfo_Notes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_VarInfo_SummaryStats As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_VarInfo_Transformation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Edit_VarInfo_ValueLabels As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_FormulaCombo As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents Context_Formula_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Formula_Cut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Formula_HidePanel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Formula_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Formula_Redo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Formula_Separator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Context_Formula_ShowPanel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Formula_Undo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CurrentButton As RENLEVO1.DropDownButtonOrange
    Friend WithEvents DataSheet As FarPoint.Win.Spread.SheetView
    Friend WithEvents EnhancedCodeTextBox As RENLEVO1.TextBoxNC
    Friend WithEvents EnhancedCodeToolTipLabelColumnRef As RENLEVO1.LabelNC
    Friend WithEvents EnhancedCodeToolTipLabelDraggingRowCol As RENLEVO1.LabelNC
    Friend WithEvents EnhancedCodeToolTipLabelRowRef As RENLEVO1.LabelNC
    Friend WithEvents EnhancedEnhanceCodeToolTipToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents EqTroubleShFreeToolbar As RENLEVO1.PanelNC
    Friend WithEvents FV_DividerButtonOrange As RENLEVO1.ButtonOrange
    Friend WithEvents FavoritesButton As RENLEVO1.DropDownButtonOrange
    Friend WithEvents FormulaBarPanel As RENLEVO1.PanelNC
    Friend WithEvents GridSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox_DataTransformations As System.Windows.Forms.GroupBox
    Friend WithEvents MainTSToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents MenuContextCalcAtOpening As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Menu_Data As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Arrange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Char As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Char_Bold As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Char_Italics As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Char_Underline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Fill As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Font As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Range As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Sort As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Transformations As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Transformations_AutoRecalcToggle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Transformations_Convert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Transformations_Edit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Transformations_IfThenEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Transformations_NoEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Transformations_Open As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Transformations_Recalc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Transformations_RecalcAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Transformations_Recode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Transformations_Set_BLANKS_TO_MISSING_VALUE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Transformations_Set_BLANKS_TO_ZERO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Transpose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_VariableInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_VariableInfo_DataType As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_VariableInfo_Filter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_VariableInfo_Format As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_VariableInfo_Label As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_VariableInfo_Missing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_VariableInfo_Name As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_VariableInfo_Note As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_VariableInfo_Notes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_VariableInfo_SummaryStats As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_VariableInfo_Transformation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_VariableInfo_ValueLabel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_VariableList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Variable_Info As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Variable_Info_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Variable_Info_DataAndTitle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Variable_Info_Formats As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Variables_CalcAtOpening As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Zoom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Zoom_100 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Zoom_125 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Zoom_150 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Zoom_200 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Zoom_300 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Zoom_40 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Zoom_400 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Zoom_50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Data_Zoom_75 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_Clear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_CopyWithFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_Creativity As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Menu_Edit_Cut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_Data As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Menu_Edit_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_Find As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_Format As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_Insert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_Orig As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Menu_Edit_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_PasteRotated As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_Redo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_Replace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_ResizeRC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_ResizeRC_Data As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_ResizeRC_DataTitles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_ResizeRC_Defaults As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_Row As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_Sort As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Edit_Undo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Add As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Append As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_AppendNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_AppendText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_DeleteData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_DeleteData_Old As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_DeletePlots As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Enter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Examples As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_FromAnother As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_FromAnotherNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Import As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_ImportExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_ImportFromWord As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_ImportMtw As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_ImportText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Last1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Last2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Last3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Last4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Last5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Last6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Last7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Last8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Merge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_MergeAnother As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_MergeAnotherNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_New As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Open As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_OpenExample As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Print As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_PrintSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_PrinterSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Save As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_SaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_SaveAsText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_SaveExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_SaveMtw As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_SaveTableToDat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_SaveToWord As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_SaveToWordFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_SaveToWordTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_SelectColumns As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Separator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_File_ShowFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Subset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_SubsetNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_Contents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_DataMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_DemoVideo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_EditMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_FeaturesVideo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_GridFromMainMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_PurchaseInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_SendInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_SpreadsheetHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_View As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_View_FitColumns As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_View_FitRows As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_View_FreezePanes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_View_Panel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_View_ResetZoom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_View_Splitter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_View_VarInfo_Expanded As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_View_ZoomIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_View_ZoomOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_Cascade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_Output As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_OutputGallery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_PASSHome As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Window_Spreadsheet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Option_CalcAtOpening As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PASSReadyButton As RENLEVO1.ButtonOrange
    Friend WithEvents PanelCut1_Delete_End As RENLEVO1.PanelNC
    Friend WithEvents Panel_General As RENLEVO1.PanelNC
    Friend WithEvents Panel_PASTE As RENLEVO1.PanelNC
    Friend WithEvents PlusMinusSplitPanel As RENLEVO1.PanelNC
    Friend WithEvents PnlMas As RENLEVO1.PanelNC
    Friend WithEvents PnlS0 As RENLEVO1.PanelNC
    Friend WithEvents RecentButton As RENLEVO1.DropDownButtonOrange
    Friend WithEvents RecentPanel As RENLEVO1.PanelNC
    Friend WithEvents RightFormulaPanelToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ShortFSToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ShortVIBar As RENLEVO1.PanelNC
    Friend WithEvents ShowLeftFormulaPanelMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SidePanel As RENLEVO1.PanelNC
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TLPanel0 As RENLEVO1.PanelNC
    Friend WithEvents TXT_DatasetName As RENLEVO1.LabelNC
    Friend WithEvents StatusLabel As RENLEVO1.LabelNC
    Friend WithEvents SelectionButton As RENLEVO1.ButtonOrange
    Friend WithEvents WarningButton As RENLEVO1.ButtonOrange
    Friend WithEvents FilterButton As RENLEVO1.ButtonOrange
    Friend WithEvents EditFilterButton As RENLEVO1.ButtonOrange
    Friend WithEvents FilterCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FilterIndicator As RENLEVO1.LabelNC
    Friend WithEvents ErrorLabel As RENLEVO1.LabelNC
    Friend WithEvents FilterMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearFilterMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabLabel As RENLEVO1.LabelNC
    Friend WithEvents TabPanel As RENLEVO1.PanelNC
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipMain As System.Windows.Forms.ToolTip
    Friend WithEvents ToolbarPanel As RENLEVO1.PanelNC
    Friend WithEvents Toolbar_EditVI_Undo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Toolbar_Edit_Undo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Toolbar_Undo As System.Windows.Forms.ToolStripButton
    Friend WithEvents TrackBarZoomSlider As System.Windows.Forms.TrackBar
    Friend WithEvents TrueToolStripContainer As RENLEVO1.PanelNC
    Friend WithEvents VarInfoSheet As FarPoint.Win.Spread.SheetView
    Friend WithEvents VarInfoSheetVertical As FarPoint.Win.Spread.SheetView
    Friend WithEvents VariableInfoMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btt_VV_Expand As RENLEVO1.ButtonNC
    Friend WithEvents cmbCellValue As RENLEVO1.ComboBoxNC
    Friend WithEvents cmbFormula As RENLEVO1.ComboBoxNC
    Friend WithEvents cmd_FO_Top As RENLEVO1.ButtonNC
    Friend WithEvents mnu_EditRedo_Data As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_EditUndo_Data As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tabCtrl As RENLEVO1.TabControlNC
    Friend WithEvents RecentList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FavoritesList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CurrentsList As System.Windows.Forms.ContextMenuStrip

End Class
End Namespace

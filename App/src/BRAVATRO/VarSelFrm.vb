' Declares the designer-side part of a sealed Windows Forms dialog: the controls it is built from
' and a set of private state fields. The controls are two list boxes, a FarPoint spread with a
' sheet view, buttons, panels, a split container, a tooltip and three menu strips with their
' items. All of them are WithEvents fields, so Handles clauses anywhere in the class can bind to
' their events. The state fields are arrays, counters, flags and images with no initializers, so
' each holds its default value until code in the class assigns it.
#Region "Imports"
Imports Charting.ImportSettings
Imports RENLEVO1
#End Region 'Imports

Namespace BRAVATRO
    <Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Public NotInheritable Class VarSelFrm
        Inherits Form

#Region "Controls"

        ''' <summary>
        ''' Typed only as the container interface and given no initializer, so it starts as Nothing
        ''' and any code that reads it must allow for that.
        ''' </summary>
        Private _components As System.ComponentModel.IContainer
        ''' <summary>
        ''' WithEvents lets methods of this class attach to these controls' events with Handles
        ''' clauses; assigning a new instance to such a field moves those handlers from the old
        ''' object to the new one.
        ''' </summary>
        Friend WithEvents PanelFormBack1 As RENLEVO1.PanelFormBack
        Friend WithEvents Btn_Cancel As RENLEVO1.ButtonNC
        Friend WithEvents Btn_OK As RENLEVO1.ButtonNC
        Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
        Friend WithEvents PanelNC1 As RENLEVO1.PanelNC
        Friend WithEvents PanelNC3 As RENLEVO1.PanelNC
        Friend WithEvents Panel_Buttons As RENLEVO1.PanelNC
        Friend WithEvents Btn_MoveTop As RENLEVO1.ButtonNC
        ''' <summary>
        ''' The sheet view is its own WithEvents field, separate from FPSPreview, so handlers can
        ''' bind to the sheet's events directly.
        ''' </summary>
        Friend WithEvents FPSPreview_Sheet1 As FarPoint.Win.Spread.SheetView
        Friend WithEvents Panel_TopBack As RENLEVO1.PanelNC
        Friend WithEvents Panel_SpreadBack As RENLEVO1.PanelBlueBorder
        Friend WithEvents Btn_MoveBottom As RENLEVO1.ButtonNC
        Friend WithEvents Btn_DeleteVar As RENLEVO1.ButtonNC
        Friend WithEvents Btn_MoveUp As RENLEVO1.ButtonNC
        Friend WithEvents Btn_MoveDown As RENLEVO1.ButtonNC
        Friend WithEvents Btn_DeleteAll As RENLEVO1.ButtonNC
        Friend WithEvents Label_Title As RENLEVO1.LabelNC
        Friend WithEvents Panel_AddVarsBtns As RENLEVO1.PanelNC
        Friend WithEvents PanelCurved_Columns As RENLEVO1.PanelCurvedNC
        Friend WithEvents PanelCurved_Vars As RENLEVO1.PanelCurvedNC
        Friend WithEvents PanelNC4 As RENLEVO1.PanelNC
        Friend WithEvents PanelCurved_SelectedVars As RENLEVO1.PanelCurvedNC
        Friend WithEvents PanelCurvedNC5 As RENLEVO1.PanelCurvedNC
        Friend WithEvents PanelNC15 As RENLEVO1.PanelNC
        Friend WithEvents LabelNC2 As RENLEVO1.LabelNC
        Friend WithEvents PanelCurvedNC6 As RENLEVO1.PanelCurvedNC
        Friend WithEvents PanelNC16 As RENLEVO1.PanelNC
        Friend WithEvents PanelNC17 As RENLEVO1.PanelNC
        Friend WithEvents PanelNC18 As RENLEVO1.PanelNC
        Friend WithEvents PanelNC19 As RENLEVO1.PanelNC
        ''' <summary>
        ''' Each menu item and separator is its own field rather than being reached through its
        ''' strip, so code can refer to it by name and Handles clauses can bind to it.
        ''' </summary>
        Friend WithEvents Menu_View As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_View_ShowOnlyEmpty As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_View_ShowSelected As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_View_ShowColNumbers As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_View_ShowColLabels As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents Menu_View_Sort123 As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_View_SortABC As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_Format As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_Format_Collapsed As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_Format_Expanded As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents Menu_Format_Names As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_Format_Numbers As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents SplitContainerNC1 As RENLEVO1.SplitContainerNC
        Friend WithEvents PanelCurved_DataPreview_Closed As RENLEVO1.PanelCurvedNC
        Friend WithEvents ListBox_Vars As RENLEVO1.ListBoxNC
        Friend WithEvents FPSPreview As FarPoint.Win.Spread.FpSpread
        Friend WithEvents ListBox_SelectedVars As RENLEVO1.ListBoxNC
        ''' <summary>
        ''' ViewMenu, FormatMenu and MenuEdit are three separate strips, not one strip with three
        ''' top-level items. MenuEdit is a strip while Menu_Edit is an item, and the two names
        ''' differ only by the underscore.
        ''' </summary>
        Friend WithEvents ViewMenu As System.Windows.Forms.MenuStrip
        Friend WithEvents FormatMenu As System.Windows.Forms.MenuStrip
        Friend WithEvents Btn_DataPreview_Open As RENLEVO1.ButtonNC
        Friend WithEvents Btn_DataPreview_Closed As RENLEVO1.ButtonNC
        Friend WithEvents Panel_DataPreview_Separator As RENLEVO1.PanelNC
        Friend WithEvents PanelCurved_DataPreview_Open As RENLEVO1.PanelCurvedNC
        Friend WithEvents ToolTipNC1 As RENLEVO1.ToolTipNC
        Friend WithEvents Btn_Add As RENLEVO1.ButtonNC
        Friend WithEvents MenuEdit As System.Windows.Forms.MenuStrip
        Friend WithEvents Menu_Edit As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_Edit_SelectAll As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents Menu_Edit_Clear As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_Edit_ClearAll As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents Menu_Edit_Sort123 As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_Edit_SortABC As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_View_ShowEmpty As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_Columns_Down As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_Columns_Up As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Menu_Clear_Selected As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents Btn_Replace As RENLEVO1.ButtonNC

#End Region 'Controls

#Region "Private"
#Region "Variables"

        ''' <summary>
        ''' None of these fields has an initializer, so flags start False, counts and indexes start
        ''' at 0, and arrays and images start as Nothing. An array such as ColumnNames has to be
        ''' assigned before it is indexed.
        ''' </summary>
        Private UseItemListBox As Boolean
        Private _currentPage As Integer
        Private _topIndex As Integer

        ''' <summary>
        ''' Friend rather than Private, so other code in the same assembly can read or replace these
        ''' arrays. Arrays are reference types, so every holder of the same array sees element
        ''' changes made through any other.
        ''' </summary>
        Friend ColumnNames() As String

        Friend ColumnLabels() As String
        Friend ItemValues() As String
        Friend SelectedVarNames() As String
        Friend UniqueNames() As String
        Friend SelectedVarLabels() As String

        Private _variableCount As Integer
        Private HasFilters As Boolean

        Private ConditionCount As Integer
        Private ConditionIndexes() As Integer

        ''' <summary>
        ''' The parentheses sit on the type here and on the name for ConditionIndexes; both forms
        ''' declare a one-dimensional array.
        ''' </summary>
        Private ConditionOperators As String()

        Private _isUpdating As Boolean
        Private IsReadOnly As Boolean

        ''' <summary>
        ''' Like HighlightTone, this is a Const: its value is fixed at compile time, it needs no
        ''' assignment, and it can appear in other constant expressions.
        ''' </summary>
        Private Const DefaultRowCount As Integer = 50
        Private _columnCount As Integer

        Private _lastColumnIndex As Integer
        Private _isDirty As Boolean

        Private _firstTextOffset As Single
        Private _lastTextWidth As Single

        Private _checkedEmptyImage As Image
        Private _markerImage As Image
        Private _checkedHighlightImage As Image
        Private _moveBottomImage As Image

        Private _previewWidth As Integer
        Private _displayedCount As Integer

        Private _lastSelectedIndex As Integer

        ''' <summary>
        ''' Nothing in these declarations ties _filteredCount to the length of _filteredVariables;
        ''' each is assigned on its own.
        ''' </summary>
        Private _filteredVariables() As String
        Private _filteredCount As Integer

        Private _isLoadingData As Boolean
        Private Const HighlightTone As Integer = 200

        Private _minPanelWidth As Integer
        Private ShowHidden As Boolean
        Private KeepSelection As Boolean

        Private IsPreviewEnabled As Boolean
        Private _allowMulti As Boolean
        Private _allowSingle As Boolean

        Private _isPreviewLoaded As Boolean
        Private _itemLabels() As String
        Private _hideSecondaryMenu As Boolean
        Private CurrentFilterMode As VariableField
        Private IncludeAll As Boolean
        Private _isClosing As Boolean
        ''' <summary>
        ''' Unassigned, CurrentFilterMode and ActiveFilter hold their types' default values: zero
        ''' for a value type, Nothing for a class.
        ''' </summary>
        Private ActiveFilter As FilterType

#End Region 'Variables
#End Region 'Private

    End Class 'VarSelFrm
End Namespace 'BRAVATRO

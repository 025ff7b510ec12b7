' Declares the controls and private state of a Windows Forms dialog that edits a filter built from
' conditions. The controls are spread over tabs and panels for list, range and advanced
' conditions, along with a condition list, operator buttons, notes and a File/Help menu. Option
' Strict On forbids implicit narrowing conversions and late binding in every part of the class, so
' values read from the controls must be converted explicitly. Each control is a Friend WithEvents
' field, so event handlers declared with Handles in other parts of the partial class bind to
' whichever instance the field holds. The private fields after the controls hold state that those
' handlers share, and every one of them starts at its language default except _filterExpression.
Option Explicit On
Option Strict On

Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class FilterEditFrmNew
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Assigning a new instance to any WithEvents field detaches the Handles-bound handlers from
    ''' the old control and attaches them to the new one, so replacing a control keeps its event
    ''' wiring.
    ''' </summary>
    Friend WithEvents PanelFormBack1 As RENLEVO1.PanelFormBack
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents NavButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Label_AdvancedCondition As RENLEVO1.LabelNC
    Friend WithEvents RB_All As RENLEVO1.RadioButtonNC
    Friend WithEvents RB_Any As RENLEVO1.RadioButtonNC
    Friend WithEvents ListBox_FilterConditions As RENLEVO1.ListBoxNC
    Friend WithEvents Btn_NewListCondition As RENLEVO1.ButtonNC
    Friend WithEvents Btn_DeleteCondition As RENLEVO1.ButtonNC
    Friend WithEvents Btn_ListSelectAll As RENLEVO1.ButtonNC
    Friend WithEvents Btn_ListClearAll As RENLEVO1.ButtonNC
    ''' <summary>
    ''' The three numbered AND/OR button pairs are separate fields, so a handler must name each one
    ''' in its Handles clause, or be attached with AddHandler, to respond to all of them.
    ''' </summary>
    Friend WithEvents Btn_OR1 As RENLEVO1.ButtonNC
    Friend WithEvents Btn_AND1 As RENLEVO1.ButtonNC
    Friend WithEvents Btn_OR2 As RENLEVO1.ButtonNC
    Friend WithEvents Btn_AND2 As RENLEVO1.ButtonNC
    Friend WithEvents ToolTipNC1 As RENLEVO1.ToolTipNC
    Friend WithEvents Btn_AND3 As RENLEVO1.ButtonNC
    Friend WithEvents Btn_OR3 As RENLEVO1.ButtonNC
    Friend WithEvents Panel_FilterBack As RENLEVO1.PanelNC
    Friend WithEvents ButtonNC1 As RENLEVO1.ButtonNC
    Friend WithEvents Panel_Help As RENLEVO1.PanelNC
    Friend WithEvents Btn_Help As RENLEVO1.ButtonOrange
    Friend WithEvents LabelNC9 As RENLEVO1.LabelNC
    Friend WithEvents ButtonNC3 As RENLEVO1.ButtonNC
    Friend WithEvents ComboBoxNC2 As RENLEVO1.ComboBoxNC
    Friend WithEvents LabelNC3 As RENLEVO1.LabelNC
    Friend WithEvents RB_ListEq As RENLEVO1.RadioButtonNC
    Friend WithEvents RB_ListNotEq As RENLEVO1.RadioButtonNC
    Friend WithEvents ButtonNC2 As RENLEVO1.ButtonNC
    Friend WithEvents TabControlNC1 As RENLEVO1.TabControlNC
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelBlueBorder3 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelNC17 As RENLEVO1.PanelNC
    Friend WithEvents RichTextBox_Notes As System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' Range inputs come in two numbered sets of logic combo box, value combo box and function
    ''' button; the radio pair that joins the sets is declared separately below.
    ''' </summary>
    Friend WithEvents Btn_RangeValFunction1 As RENLEVO1.ButtonNC
    Friend WithEvents ComboBox_RangeLogic1 As RENLEVO1.ComboBoxNC
    Friend WithEvents Btn_RangeValFunction2 As RENLEVO1.ButtonNC
    Friend WithEvents ComboBox_RangeVal2 As RENLEVO1.ComboBoxNC
    Friend WithEvents ComboBox_RangeLogic2 As RENLEVO1.ComboBoxNC
    Friend WithEvents ComboBox_RangeVal1 As RENLEVO1.ComboBoxNC
    Friend WithEvents Panel_ConditionEditor As RENLEVO1.PanelNC
    Friend WithEvents Btn_ListAddValues As RENLEVO1.ButtonNC
    Friend WithEvents Label_ValNotInDatabase As RENLEVO1.LabelNC
    Friend WithEvents Btn_NewRangeCondition As RENLEVO1.ButtonNC
    Friend WithEvents Btn_NewAdvancedCondition As RENLEVO1.ButtonNC
    Friend WithEvents Panel_ListCondition As RENLEVO1.PanelNC
    Friend WithEvents Label_FilterHeading As RENLEVO1.LabelNC
    Friend WithEvents Heading_ListCondition As RENLEVO1.HeadingUnderline
    Friend WithEvents Panel_RangeCondition As RENLEVO1.PanelNC
    Friend WithEvents Heading_RangeCondition As RENLEVO1.HeadingUnderline
    Friend WithEvents Label_RangeVar As RENLEVO1.LabelNC
    Friend WithEvents Label_ListVar As RENLEVO1.LabelNC
    Friend WithEvents RB_RangeAnd As RENLEVO1.RadioButtonNC
    Friend WithEvents RB_RangeOr As RENLEVO1.RadioButtonNC
    Friend WithEvents Heading_AdvancedCondition As RENLEVO1.HeadingUnderline
    Friend WithEvents PanelBlueBorder2 As RENLEVO1.PanelBlueBorder
    ''' <summary>
    ''' The name says TextBox but the type is RichTextBox, the same type as RichTextBox_Notes, so
    ''' code using it works with RichTextBox members.
    ''' </summary>
    Friend WithEvents TextBox_AdvancedFilter As System.Windows.Forms.RichTextBox
    Friend WithEvents Btn_function As RENLEVO1.ButtonNC
    Friend WithEvents PanelCurvedNC3 As RENLEVO1.PanelCurvedNC
    Friend WithEvents LabelNC2 As RENLEVO1.LabelNC
    Friend WithEvents ListBox_Variables As RENLEVO1.ListBoxNC
    Friend WithEvents CB_Sorted As RENLEVO1.CheckBoxNC
    Friend WithEvents LabelNC1 As RENLEVO1.LabelNC
    Friend WithEvents Btn_InsertVariable As RENLEVO1.ButtonNC
    Friend WithEvents Btn_Clear As RENLEVO1.ButtonNC
    Friend WithEvents Btn_Reset As RENLEVO1.ButtonNC
    Friend WithEvents PanelCurvedNC1 As RENLEVO1.PanelCurvedNC
    ''' <summary>
    ''' These thirteen buttons, from Btn_parenth through Btn_pwr, are separate fields, so each needs
    ''' its own Handles entry or AddHandler call to reach a shared handler.
    ''' </summary>
    Friend WithEvents Btn_parenth As RENLEVO1.ButtonNC
    Friend WithEvents Btn_quotes As RENLEVO1.ButtonNC
    Friend WithEvents Btn_plus As RENLEVO1.ButtonNC
    Friend WithEvents Btn_minus As RENLEVO1.ButtonNC
    Friend WithEvents Btn_mult As RENLEVO1.ButtonNC
    Friend WithEvents Btn_div As RENLEVO1.ButtonNC
    Friend WithEvents Btn_lt As RENLEVO1.ButtonNC
    Friend WithEvents Btn_gte As RENLEVO1.ButtonNC
    Friend WithEvents Btn_gt As RENLEVO1.ButtonNC
    Friend WithEvents Btn_ne As RENLEVO1.ButtonNC
    Friend WithEvents Btn_lte As RENLEVO1.ButtonNC
    Friend WithEvents Btn_eq As RENLEVO1.ButtonNC
    Friend WithEvents Btn_pwr As RENLEVO1.ButtonNC
    Friend WithEvents Panel_AdvancedCondition As RENLEVO1.PanelNC
    Friend WithEvents LabelNC4 As RENLEVO1.LabelNC
    Friend WithEvents SpinBox_NumVarCols As RENLEVO1.SpinBoxNC
    Friend WithEvents LabelNC6 As RENLEVO1.LabelNC
    Friend WithEvents SpinBox_NumListCols As RENLEVO1.SpinBoxNC
    Friend WithEvents LabelNC7 As RENLEVO1.LabelNC
    Friend WithEvents PanelNC112 As RENLEVO1.PanelNC
    ''' <summary>
    ''' Clicks on these menu items reach handlers only through these WithEvents declarations or
    ''' through AddHandler.
    ''' </summary>
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Menu_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Load As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_File_Save As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help_Filter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Panel_NoConditions As RENLEVO1.PanelNC
    Friend WithEvents LabelNC5 As RENLEVO1.LabelNC
    Friend WithEvents Heading_NoConditions As RENLEVO1.HeadingUnderline
    Friend WithEvents LabelNC12 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC11 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC10 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC8 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC14 As RENLEVO1.LabelNC
    ''' <summary>
    ''' The buttons with suffix 2 are controls distinct from Btn_NewListCondition and the others
    ''' like it above, so each pair is wired separately even when both pairs do the same thing.
    ''' </summary>
    Friend WithEvents Btn_NewAdvancedCondition2 As RENLEVO1.ButtonNC
    Friend WithEvents Btn_NewListCondition2 As RENLEVO1.ButtonNC
    Friend WithEvents Btn_NewRangeCondition2 As RENLEVO1.ButtonNC
    Friend WithEvents Btn_ImportFilter As RENLEVO1.ButtonNC
    Friend WithEvents LabelNC13 As RENLEVO1.LabelNC
    Friend WithEvents Btn_Video As RENLEVO1.ButtonOrange
    Friend WithEvents Menu_Help_Video As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' If FilterType is a class, both fields start as Nothing until they are assigned. If it is a
    ''' structure, they start zero-initialized. Either way, the two fields are separate variables.
    ''' </summary>
    Private _currentFilter As Global.Charting.ImportSettings.FilterType
    Private _savedFilter As Global.Charting.ImportSettings.FilterType
    ''' <summary>
    ''' Starts at 0, which is a valid list index and not a "no selection" marker such as -1, so code
    ''' must not read 0 as "nothing selected".
    ''' </summary>
    Private _selectedConditionIndex As Integer
    Private _currentCondition As Global.Charting.ImportSettings.ConditionKind
    ''' <summary>
    ''' Like the other Boolean fields here, these start False.
    ''' </summary>
    Private _isEditing As Boolean
    Private _isDirty As Boolean
    ''' <summary>
    ''' The value list's missing-value entry, the missing token that BuildFilterString writes for it.
    ''' </summary>
    Private _filterExpression As String = StringTable2.GetText(175844)
    ''' <summary>
    ''' The field initializer above runs each time an instance is constructed, before the
    ''' constructor body.
    ''' </summary>
    Private _valueListsDirty As Boolean
    Private _isListMode As Boolean
    Private _conditionKind As Global.Charting.ValueModule.DataKind
    ''' <summary>
    ''' Starts at 0 for each new form instance.
    ''' </summary>
    Private _conditionCount As Integer
    Private _comboBoxesFilled As Boolean
    ''' <summary>
    ''' Typed Object, so under Option Strict it must be cast with CType, DirectCast or TryCast
    ''' before any member is used.
    ''' </summary>
    Private _editorTag As Object
    ''' <summary>
    ''' Both arrays are Nothing until assigned, so reading Length or indexing them before then
    ''' throws NullReferenceException.
    ''' </summary>
    Private _defaultValues As String()
    Private _listValues As String()
    Private _advancedInitialized As Boolean
    ''' <summary>
    ''' Starts as Nothing. Visual Basic's = and &lt;&gt; treat Nothing as equal to an empty string,
    ''' but String.Equals and Is do not.
    ''' </summary>
    Private _lastAdvancedText As String
End Class
End Namespace

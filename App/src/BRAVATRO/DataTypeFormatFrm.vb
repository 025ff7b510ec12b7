' Declares one part of a partial dialog class: its child controls (radio buttons, list boxes, a
' spin box, check boxes, a text box, a combo box, grouping panels, sample labels, two list views
' and buttons) plus private fields for a flag, an index, settings data and saved indices. Every
' control field is declared WithEvents, so handlers in the class can bind to it with Handles
' clauses. Each is also Friend, so other code in the same assembly can reach it.
Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class DataTypeFormatFrm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field is Nothing until a control is assigned to it, and a WithEvents field only
    ''' connects its Handles events once that assignment happens.
    ''' </summary>
    Friend WithEvents ToolTipNC1 As RENLEVO1.ToolTipNC
    Friend WithEvents FormatCategoryLabel As RENLEVO1.LabelNC
    Friend WithEvents FormatCustomListBox As RENLEVO1.ListBoxNC
    Friend WithEvents LabelNC10 As RENLEVO1.LabelNC
    Friend WithEvents FormatDecimalPlacesBox As RENLEVO1.SpinBoxNC
    Friend WithEvents FormatThousandsCB As RENLEVO1.CheckBoxNC
    Friend WithEvents DataTypeRB_Date As RENLEVO1.RadioButtonNC
    Friend WithEvents DataTypeRB_Text As RENLEVO1.RadioButtonNC
    Friend WithEvents DataTypeRB_General As RENLEVO1.RadioButtonNC
    Friend WithEvents FormatCategoryListBox As RENLEVO1.ListBoxNC
    Friend WithEvents LabelNC11 As RENLEVO1.LabelNC
    Friend WithEvents FormatNegRB1 As RENLEVO1.RadioButtonNC
    Friend WithEvents FormatNegRB2 As RENLEVO1.RadioButtonNC
    Friend WithEvents FormatNegNumPanel As RENLEVO1.PanelNC
    Friend WithEvents FormatDecPlacesPanel As RENLEVO1.PanelNC
    Friend WithEvents FormatCurrencySymPanel As RENLEVO1.PanelNC
    Friend WithEvents FormatCurrencySymBox As RENLEVO1.ComboBoxNC
    Friend WithEvents LabelNC12 As RENLEVO1.LabelNC
    Friend WithEvents FormatCurrencyAfterRB As RENLEVO1.RadioButtonNC
    Friend WithEvents FormatCurrencyBeforeRB As RENLEVO1.RadioButtonNC
    Friend WithEvents GeneralLabel As RENLEVO1.LabelNC
    Friend WithEvents FormatCurrencySpaceCB As RENLEVO1.CheckBoxNC
    Friend WithEvents FormatNegRB4 As RENLEVO1.RadioButtonNC
    Friend WithEvents FormatNegRB3 As RENLEVO1.RadioButtonNC
    Friend WithEvents SamplePositiveLabel As RENLEVO1.LabelNC
    Friend WithEvents SampleNegativeLabel As RENLEVO1.LabelNC
    Friend WithEvents FormatLabel As RENLEVO1.LabelNC
    Friend WithEvents LabelNC13 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC15 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC16 As RENLEVO1.LabelNC
    Friend WithEvents SampleNumberLabel As RENLEVO1.LabelNC
    Friend WithEvents FormatPercentSpaceCB As RENLEVO1.CheckBoxNC
    Friend WithEvents FormatScientificCharCB As RENLEVO1.CheckBoxNC
    Friend WithEvents LabelNC17 As RENLEVO1.LabelNC
    Friend WithEvents FormatSpecialPanel As RENLEVO1.PanelNC
    Friend WithEvents FormatCustomPanel As RENLEVO1.PanelNC
    Friend WithEvents FormatCustomTextBox As RENLEVO1.TextBoxNC
    Friend WithEvents LabelNC18 As RENLEVO1.LabelNC
    Friend WithEvents SampleZeroLabel As RENLEVO1.LabelNC
    Friend WithEvents SampleTextLabel As RENLEVO1.LabelNC
    Friend WithEvents FormatNewLabel As RENLEVO1.LabelNC
    Friend WithEvents LabelNC19 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC6 As RENLEVO1.LabelNC
    Friend WithEvents FormatWasLabel As RENLEVO1.LabelNC
    Friend WithEvents LabelNC20 As RENLEVO1.LabelNC
    Friend WithEvents FormatDatePanel As RENLEVO1.PanelNC
    Friend WithEvents LabelNC7 As RENLEVO1.LabelNC
    Friend WithEvents Panel1 As RENLEVO1.PanelNC
    Friend WithEvents Btn_Cancel As RENLEVO1.ButtonNC
    Friend WithEvents Btn_OK As RENLEVO1.ButtonNC
    Friend WithEvents HeadingUnderline3 As RENLEVO1.HeadingUnderline
    Friend WithEvents HeadingUnderline2 As RENLEVO1.HeadingUnderline
    Friend WithEvents HeadingLine2 As RENLEVO1.HeadingLine
    Friend WithEvents LabelNC21 As RENLEVO1.LabelNC

    Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelNC2 As RENLEVO1.PanelNC
    Friend WithEvents PanelNC1 As RENLEVO1.PanelNC
    Friend WithEvents Panel_Title As RENLEVO1.PanelNC
    Friend WithEvents Label_Title As RENLEVO1.LabelNC
    ''' <summary>
    ''' These two are stock Windows Forms ListView controls, unlike the RENLEVO1 controls around
    ''' them.
    ''' </summary>
    Friend WithEvents ListView_FormatDate As System.Windows.Forms.ListView
    Friend WithEvents FormatSpecialListView As System.Windows.Forms.ListView
    Friend WithEvents Btn_Video As RENLEVO1.ButtonOrange

    ''' <summary>
    ''' Starts False, as any Boolean field does in VB, and stays so until code in the class sets it.
    ''' </summary>
    Private _initialized As Boolean
    ''' <summary>
    ''' Starts at 0, which is also a valid first index, so a zero here cannot by itself show that no
    ''' column was chosen.
    ''' </summary>
    Private _columnIndex As Integer
    ''' <summary>
    ''' If this type is a structure it starts with default member values; if it is a class it starts
    ''' as Nothing and must be assigned before use.
    ''' </summary>
    Private _varInfo As Charting.ImportSettings.VarInfoType
    Private _dateFormatOptions As Charting.ValueModule.DataKind
    ''' <summary>
    ''' Starts as Nothing rather than an empty array, so any read of its Length or elements needs an
    ''' assignment or a Nothing check first.
    ''' </summary>
    Private _savedIndices As Integer()
End Class
End Namespace

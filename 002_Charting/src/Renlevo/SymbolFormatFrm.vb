Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class SymbolFormatFrm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Any Handles clause that names one of these WithEvents fields binds by that name, so renaming
    ''' a field here without renaming it in its Handles clauses stops the build. Assigning a new
    ''' control to a WithEvents field detaches the handlers from the old control and attaches them
    ''' to the new one.
    ''' </summary>
    Friend WithEvents PanelFormBack1 As RENLEVO1.PanelFormBack
    Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    ''' <summary>
    ''' The numbers in the Btn_Sym names are not in declaration order, and declaration order means
    ''' nothing at run time. Code that needs these buttons in sequence has to go by the number in
    ''' the name, not by their position in this list.
    ''' </summary>
    Friend WithEvents Btn_Sym0 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym1 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym17 As RENLEVO1.SplitButton
    Friend WithEvents Label137 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym6 As RENLEVO1.SplitButton
    Friend WithEvents Label138 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym12 As RENLEVO1.SplitButton
    Friend WithEvents Label139 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label140 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym100 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym11 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym99 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym7 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym98 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym18 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym97 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym16 As RENLEVO1.SplitButton
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym5 As RENLEVO1.SplitButton
    Friend WithEvents Label123 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym2 As RENLEVO1.SplitButton
    Friend WithEvents Label126 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym13 As RENLEVO1.SplitButton
    Friend WithEvents Label128 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label129 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label130 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym10 As RENLEVO1.SplitButton
    Friend WithEvents Label131 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym8 As RENLEVO1.SplitButton
    Friend WithEvents Label132 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym19 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym90 As RENLEVO1.SplitButton
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym96 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym15 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym91 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym20 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym95 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym4 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym89 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym3 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym92 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym14 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym94 As RENLEVO1.SplitButton
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym93 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym9 As RENLEVO1.SplitButton
    Friend WithEvents Label133 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label134 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label135 As System.Windows.Forms.Label
    Friend WithEvents Label93 As System.Windows.Forms.Label
    Friend WithEvents Label136 As System.Windows.Forms.Label
    Friend WithEvents Label92 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym88 As RENLEVO1.SplitButton
    Friend WithEvents Label91 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym87 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym86 As RENLEVO1.SplitButton
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym85 As RENLEVO1.SplitButton
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label89 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label90 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label94 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label95 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label96 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label97 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label98 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym78 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym25 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym84 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym26 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym79 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym24 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym83 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym21 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym77 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym27 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym80 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym23 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym82 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym28 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym81 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym22 As RENLEVO1.SplitButton
    Friend WithEvents Label99 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label100 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label101 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label102 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym76 As RENLEVO1.SplitButton
    Friend WithEvents Label103 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym75 As RENLEVO1.SplitButton
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym74 As RENLEVO1.SplitButton
    Friend WithEvents Label105 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym73 As RENLEVO1.SplitButton
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label106 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label110 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym70 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym33 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym34 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym71 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym32 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym29 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym69 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym35 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym72 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym31 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym36 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym30 As RENLEVO1.SplitButton
    Friend WithEvents Label112 As System.Windows.Forms.Label
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents Label114 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents Label115 As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents Label116 As System.Windows.Forms.Label
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents Label117 As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents Label119 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label120 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label121 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym62 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym37 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym68 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym41 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym63 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym42 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym67 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym40 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym61 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym43 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym64 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym39 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym66 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym44 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym65 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym38 As RENLEVO1.SplitButton
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Label84 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym54 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym49 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym60 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym50 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym55 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym48 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym59 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym45 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym53 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym51 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym56 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym47 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym58 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym52 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym57 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Sym46 As RENLEVO1.SplitButton
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents Label76 As System.Windows.Forms.Label
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so a Tick handler can touch controls
    ''' without Invoke. A slow handler freezes the dialog until it returns.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents HeadingUnderline1 As RENLEVO1.HeadingUnderline
    Friend WithEvents TabControlNC1 As RENLEVO1.TabControlNC
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents PanelNC2 As RENLEVO1.PanelNC
    Friend WithEvents PanelNC3 As RENLEVO1.PanelNC
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents PanelNC4 As RENLEVO1.PanelNC
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents PanelNC5 As RENLEVO1.PanelNC
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents PanelNC6 As RENLEVO1.PanelNC
    Friend WithEvents PanelNC7 As RENLEVO1.PanelNC
    Friend WithEvents Panel_MultipleSymbolFormat As RENLEVO1.PanelNC
    Friend WithEvents PanelNC9 As RENLEVO1.PanelNC
    Friend WithEvents PanelNC10 As RENLEVO1.PanelNC
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelBlueBorder3 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelNC17 As RENLEVO1.PanelNC
    Friend WithEvents RichTextBox_Notes As System.Windows.Forms.RichTextBox
    Friend WithEvents Panel_SingleSymbolFormat As RENLEVO1.PanelNC
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents HeadingUnderline2 As RENLEVO1.HeadingUnderline
    Friend WithEvents PanelNC12 As RENLEVO1.PanelNC
    Friend WithEvents Radio_MultipleSymbols As RENLEVO1.RadioButtonNC
    Friend WithEvents Radio_SingleSymbol As RENLEVO1.RadioButtonNC
    Friend WithEvents HeadingUnderline3 As RENLEVO1.HeadingUnderline
    Friend WithEvents Radio_SingleStyleWGroupFills As RENLEVO1.RadioButtonNC
    Friend WithEvents Panel_SingleStyleWGroupFills As RENLEVO1.PanelNC
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Btn_Sym101 As RENLEVO1.SplitButton
    Friend WithEvents HeadingUnderline4 As RENLEVO1.HeadingUnderline
    Friend WithEvents Btn_ChangeAll As RENLEVO1.ButtonNC
    Friend WithEvents Panel_SymbolSize As RENLEVO1.PanelNC
    Friend WithEvents HeadingUnderline5 As RENLEVO1.HeadingUnderline
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Spin_MaxPctSize As RENLEVO1.SpinBoxNC
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Spin_MinPctSize As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBoxNCSymbolCount As RENLEVO1.SpinBoxNC
    Friend WithEvents PanelMenuStrip As RENLEVO1.PanelNC
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Menu_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_LoadFills As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_SaveFills As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_ResetSymbolsDefaults As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_LoadSymbols As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_SaveSymbols As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Btn_CopyToDefaults As RENLEVO1.ButtonNC
    Friend WithEvents Menu_LoadFactory As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' These Friend fields can be read and written by any code in the assembly without going
    ''' through the form. Nothing here checks what is assigned to them. Booleans start False and
    ''' Integers start 0 until something sets them.
    ''' </summary>
    Friend _isDirty As Boolean
    Friend _fillGroups As Charting.ChartStructures.FillGroupsStructure
    Friend _selectedIndex As Integer
    Friend _symbol As Charting.ChartStructures.SymbolStructure
    Friend _symbolGroupsBackup As Charting.ChartStructures.SymbolGroupsStructure
    Friend _lineGroups As Charting.ChartStructures.LineGroupsStructure
    Friend _sourceType As Enums._SourceType
    Friend _formType As Enums._FormType
    Friend UseSingleBase As Boolean

    ''' <summary>
    ''' Private state has the same defaults: 0 for the Integers and False for the Booleans until
    ''' assigned.
    ''' </summary>
    Private _displayMode As Integer
    Private _rowCount As Integer

    ''' <summary>
    ''' This array is declared without bounds, so it is Nothing until an array is assigned. Indexing
    ''' it, reading Length or running For Each over it before then throws NullReferenceException.
    ''' Each slot of a newly sized array is also Nothing until a button is stored in it.
    ''' </summary>
    Private _formatButtons() As RENLEVO1.SplitButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.PanelFormBack1 = New RENLEVO1.PanelFormBack()
        Me.PanelBlueBorder1 = New RENLEVO1.PanelBlueBorder()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Sym0 = New RENLEVO1.SplitButton()
        Me.Btn_Sym1 = New RENLEVO1.SplitButton()
        Me.Btn_Sym17 = New RENLEVO1.SplitButton()
        Me.Label137 = New System.Windows.Forms.Label()
        Me.Btn_Sym6 = New RENLEVO1.SplitButton()
        Me.Label138 = New System.Windows.Forms.Label()
        Me.Btn_Sym12 = New RENLEVO1.SplitButton()
        Me.Label139 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label140 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Btn_Sym100 = New RENLEVO1.SplitButton()
        Me.Btn_Sym11 = New RENLEVO1.SplitButton()
        Me.Btn_Sym99 = New RENLEVO1.SplitButton()
        Me.Btn_Sym7 = New RENLEVO1.SplitButton()
        Me.Btn_Sym98 = New RENLEVO1.SplitButton()
        Me.Btn_Sym18 = New RENLEVO1.SplitButton()
        Me.Btn_Sym97 = New RENLEVO1.SplitButton()
        Me.Btn_Sym16 = New RENLEVO1.SplitButton()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Btn_Sym5 = New RENLEVO1.SplitButton()
        Me.Label123 = New System.Windows.Forms.Label()
        Me.Btn_Sym2 = New RENLEVO1.SplitButton()
        Me.Label126 = New System.Windows.Forms.Label()
        Me.Btn_Sym13 = New RENLEVO1.SplitButton()
        Me.Label128 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label129 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label130 = New System.Windows.Forms.Label()
        Me.Btn_Sym10 = New RENLEVO1.SplitButton()
        Me.Label131 = New System.Windows.Forms.Label()
        Me.Btn_Sym8 = New RENLEVO1.SplitButton()
        Me.Label132 = New System.Windows.Forms.Label()
        Me.Btn_Sym19 = New RENLEVO1.SplitButton()
        Me.Btn_Sym90 = New RENLEVO1.SplitButton()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Btn_Sym96 = New RENLEVO1.SplitButton()
        Me.Btn_Sym15 = New RENLEVO1.SplitButton()
        Me.Btn_Sym91 = New RENLEVO1.SplitButton()
        Me.Btn_Sym20 = New RENLEVO1.SplitButton()
        Me.Btn_Sym95 = New RENLEVO1.SplitButton()
        Me.Btn_Sym4 = New RENLEVO1.SplitButton()
        Me.Btn_Sym89 = New RENLEVO1.SplitButton()
        Me.Btn_Sym3 = New RENLEVO1.SplitButton()
        Me.Btn_Sym92 = New RENLEVO1.SplitButton()
        Me.Btn_Sym14 = New RENLEVO1.SplitButton()
        Me.Btn_Sym94 = New RENLEVO1.SplitButton()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Btn_Sym93 = New RENLEVO1.SplitButton()
        Me.Btn_Sym9 = New RENLEVO1.SplitButton()
        Me.Label133 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label134 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label135 = New System.Windows.Forms.Label()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.Label136 = New System.Windows.Forms.Label()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.Btn_Sym88 = New RENLEVO1.SplitButton()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.Btn_Sym87 = New RENLEVO1.SplitButton()
        Me.Btn_Sym86 = New RENLEVO1.SplitButton()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.Btn_Sym85 = New RENLEVO1.SplitButton()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Btn_Sym78 = New RENLEVO1.SplitButton()
        Me.Btn_Sym25 = New RENLEVO1.SplitButton()
        Me.Btn_Sym84 = New RENLEVO1.SplitButton()
        Me.Btn_Sym26 = New RENLEVO1.SplitButton()
        Me.Btn_Sym79 = New RENLEVO1.SplitButton()
        Me.Btn_Sym24 = New RENLEVO1.SplitButton()
        Me.Btn_Sym83 = New RENLEVO1.SplitButton()
        Me.Btn_Sym21 = New RENLEVO1.SplitButton()
        Me.Btn_Sym77 = New RENLEVO1.SplitButton()
        Me.Btn_Sym27 = New RENLEVO1.SplitButton()
        Me.Btn_Sym80 = New RENLEVO1.SplitButton()
        Me.Btn_Sym23 = New RENLEVO1.SplitButton()
        Me.Btn_Sym82 = New RENLEVO1.SplitButton()
        Me.Btn_Sym28 = New RENLEVO1.SplitButton()
        Me.Btn_Sym81 = New RENLEVO1.SplitButton()
        Me.Btn_Sym22 = New RENLEVO1.SplitButton()
        Me.Label99 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label100 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label101 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Btn_Sym76 = New RENLEVO1.SplitButton()
        Me.Label103 = New System.Windows.Forms.Label()
        Me.Btn_Sym75 = New RENLEVO1.SplitButton()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Btn_Sym74 = New RENLEVO1.SplitButton()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.Btn_Sym73 = New RENLEVO1.SplitButton()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label110 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Btn_Sym70 = New RENLEVO1.SplitButton()
        Me.Btn_Sym33 = New RENLEVO1.SplitButton()
        Me.Btn_Sym34 = New RENLEVO1.SplitButton()
        Me.Btn_Sym71 = New RENLEVO1.SplitButton()
        Me.Btn_Sym32 = New RENLEVO1.SplitButton()
        Me.Btn_Sym29 = New RENLEVO1.SplitButton()
        Me.Btn_Sym69 = New RENLEVO1.SplitButton()
        Me.Btn_Sym35 = New RENLEVO1.SplitButton()
        Me.Btn_Sym72 = New RENLEVO1.SplitButton()
        Me.Btn_Sym31 = New RENLEVO1.SplitButton()
        Me.Btn_Sym36 = New RENLEVO1.SplitButton()
        Me.Btn_Sym30 = New RENLEVO1.SplitButton()
        Me.Label112 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label114 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label115 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label116 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label117 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label119 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label120 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label121 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Btn_Sym62 = New RENLEVO1.SplitButton()
        Me.Btn_Sym37 = New RENLEVO1.SplitButton()
        Me.Btn_Sym68 = New RENLEVO1.SplitButton()
        Me.Btn_Sym41 = New RENLEVO1.SplitButton()
        Me.Btn_Sym63 = New RENLEVO1.SplitButton()
        Me.Btn_Sym42 = New RENLEVO1.SplitButton()
        Me.Btn_Sym67 = New RENLEVO1.SplitButton()
        Me.Btn_Sym40 = New RENLEVO1.SplitButton()
        Me.Btn_Sym61 = New RENLEVO1.SplitButton()
        Me.Btn_Sym43 = New RENLEVO1.SplitButton()
        Me.Btn_Sym64 = New RENLEVO1.SplitButton()
        Me.Btn_Sym39 = New RENLEVO1.SplitButton()
        Me.Btn_Sym66 = New RENLEVO1.SplitButton()
        Me.Btn_Sym44 = New RENLEVO1.SplitButton()
        Me.Btn_Sym65 = New RENLEVO1.SplitButton()
        Me.Btn_Sym38 = New RENLEVO1.SplitButton()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.Btn_Sym54 = New RENLEVO1.SplitButton()
        Me.Btn_Sym49 = New RENLEVO1.SplitButton()
        Me.Btn_Sym60 = New RENLEVO1.SplitButton()
        Me.Btn_Sym50 = New RENLEVO1.SplitButton()
        Me.Btn_Sym55 = New RENLEVO1.SplitButton()
        Me.Btn_Sym48 = New RENLEVO1.SplitButton()
        Me.Btn_Sym59 = New RENLEVO1.SplitButton()
        Me.Btn_Sym45 = New RENLEVO1.SplitButton()
        Me.Btn_Sym53 = New RENLEVO1.SplitButton()
        Me.Btn_Sym51 = New RENLEVO1.SplitButton()
        Me.Btn_Sym56 = New RENLEVO1.SplitButton()
        Me.Btn_Sym47 = New RENLEVO1.SplitButton()
        Me.Btn_Sym58 = New RENLEVO1.SplitButton()
        Me.Btn_Sym52 = New RENLEVO1.SplitButton()
        Me.Btn_Sym57 = New RENLEVO1.SplitButton()
        Me.Btn_Sym46 = New RENLEVO1.SplitButton()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me._components)
        Me.HeadingUnderline1 = New RENLEVO1.HeadingUnderline()
        Me.TabControlNC1 = New RENLEVO1.TabControlNC()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.PanelNC2 = New RENLEVO1.PanelNC()
        Me.PanelNC3 = New RENLEVO1.PanelNC()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.PanelNC4 = New RENLEVO1.PanelNC()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.PanelNC5 = New RENLEVO1.PanelNC()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.PanelNC6 = New RENLEVO1.PanelNC()
        Me.PanelNC7 = New RENLEVO1.PanelNC()
        Me.Panel_MultipleSymbolFormat = New RENLEVO1.PanelNC()
        Me.PanelNC9 = New RENLEVO1.PanelNC()
        Me.PanelNC10 = New RENLEVO1.PanelNC()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PanelBlueBorder3 = New RENLEVO1.PanelBlueBorder()
        Me.PanelNC17 = New RENLEVO1.PanelNC()
        Me.RichTextBox_Notes = New System.Windows.Forms.RichTextBox()
        Me.Panel_SingleSymbolFormat = New RENLEVO1.PanelNC()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.HeadingUnderline2 = New RENLEVO1.HeadingUnderline()
        Me.PanelNC12 = New RENLEVO1.PanelNC()
        Me.Radio_MultipleSymbols = New RENLEVO1.RadioButtonNC()
        Me.Radio_SingleSymbol = New RENLEVO1.RadioButtonNC()
        Me.HeadingUnderline3 = New RENLEVO1.HeadingUnderline()
        Me.Radio_SingleStyleWGroupFills = New RENLEVO1.RadioButtonNC()
        Me.Panel_SingleStyleWGroupFills = New RENLEVO1.PanelNC()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Btn_Sym101 = New RENLEVO1.SplitButton()
        Me.HeadingUnderline4 = New RENLEVO1.HeadingUnderline()
        Me.Btn_ChangeAll = New RENLEVO1.ButtonNC()
        Me.Panel_SymbolSize = New RENLEVO1.PanelNC()
        Me.HeadingUnderline5 = New RENLEVO1.HeadingUnderline()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Spin_MaxPctSize = New RENLEVO1.SpinBoxNC()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Spin_MinPctSize = New RENLEVO1.SpinBoxNC()
        Me.SpinBoxNCSymbolCount = New RENLEVO1.SpinBoxNC()
        Me.PanelMenuStrip = New RENLEVO1.PanelNC()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Menu_File = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_LoadFills = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_SaveFills = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_ResetSymbolsDefaults = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu_LoadSymbols = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_SaveSymbols = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Btn_CopyToDefaults = New RENLEVO1.ButtonNC()
        Me.Menu_LoadFactory = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelFormBack1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.PanelBlueBorder1.SuspendLayout()
        Me.PanelNC9.SuspendLayout()
        Me.Panel_SymbolSize.SuspendLayout()
        Me.Panel_SingleSymbolFormat.SuspendLayout()
        Me.PanelNC12.SuspendLayout()
        Me.Panel_SingleStyleWGroupFills.SuspendLayout()
        Me.Panel_MultipleSymbolFormat.SuspendLayout()
        Me.TabControlNC1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.PanelNC2.SuspendLayout()
        Me.PanelNC3.SuspendLayout()
        Me.PanelNC4.SuspendLayout()
        Me.PanelNC5.SuspendLayout()
        Me.PanelNC6.SuspendLayout()
        Me.PanelNC7.SuspendLayout()
        Me.PanelNC10.SuspendLayout()
        Me.PanelBlueBorder3.SuspendLayout()
        Me.PanelNC17.SuspendLayout()
        Me.PanelMenuStrip.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.Spin_MaxPctSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Spin_MinPctSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinBoxNCSymbolCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelFormBack1
        '
        Me.PanelFormBack1.Controls.Add(Me.SplitContainer1)
        Me.PanelFormBack1.Controls.Add(Me.PanelMenuStrip)
        Me.PanelFormBack1.Controls.Add(Me.Panel1)
        Me.PanelFormBack1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelFormBack1.Name = "PanelFormBack1"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelBlueBorder1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelBlueBorder3)
        Me.SplitContainer1.SplitterDistance = 740
        Me.SplitContainer1.SplitterWidth = 5
        '
        'PanelBlueBorder1
        '
        Me.PanelBlueBorder1.Controls.Add(Me.PanelNC9)
        Me.PanelBlueBorder1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelBlueBorder1.Name = "PanelBlueBorder1"
        Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
        '
        'PanelNC9
        '
        Me.PanelNC9.Controls.Add(Me.HeadingUnderline1)
        Me.PanelNC9.Controls.Add(Me.Radio_SingleStyleWGroupFills)
        Me.PanelNC9.Controls.Add(Me.Radio_SingleSymbol)
        Me.PanelNC9.Controls.Add(Me.Radio_MultipleSymbols)
        Me.PanelNC9.Controls.Add(Me.Panel_SymbolSize)
        Me.PanelNC9.Controls.Add(Me.Panel_SingleSymbolFormat)
        Me.PanelNC9.Controls.Add(Me.Panel_MultipleSymbolFormat)
        Me.PanelNC9.Controls.Add(Me.Panel_SingleStyleWGroupFills)
        Me.PanelNC9.Controls.Add(Me.PanelNC10)
        Me.PanelNC9.AutoScroll = True
        Me.PanelNC9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC9.Name = "PanelNC9"
        '
        'HeadingUnderline1
        '
        Me.HeadingUnderline1.Location = New System.Drawing.Point(10, 6)
        Me.HeadingUnderline1.Name = "HeadingUnderline1"
        Me.HeadingUnderline1.Size = New System.Drawing.Size(340, 23)
        '
        'Radio_SingleStyleWGroupFills
        '
        Me.Radio_SingleStyleWGroupFills.Location = New System.Drawing.Point(30, 35)
        Me.Radio_SingleStyleWGroupFills.Name = "Radio_SingleStyleWGroupFills"
        Me.Radio_SingleStyleWGroupFills.Size = New System.Drawing.Size(320, 24)
        '
        'Radio_SingleSymbol
        '
        Me.Radio_SingleSymbol.Location = New System.Drawing.Point(30, 60)
        Me.Radio_SingleSymbol.Name = "Radio_SingleSymbol"
        Me.Radio_SingleSymbol.Size = New System.Drawing.Size(320, 24)
        '
        'Radio_MultipleSymbols
        '
        Me.Radio_MultipleSymbols.Location = New System.Drawing.Point(30, 85)
        Me.Radio_MultipleSymbols.Name = "Radio_MultipleSymbols"
        Me.Radio_MultipleSymbols.Size = New System.Drawing.Size(320, 24)
        '
        'Panel_SymbolSize
        '
        Me.Panel_SymbolSize.Controls.Add(Me.HeadingUnderline5)
        Me.Panel_SymbolSize.Controls.Add(Me.Label4)
        Me.Panel_SymbolSize.Controls.Add(Me.Spin_MaxPctSize)
        Me.Panel_SymbolSize.Controls.Add(Me.Label3)
        Me.Panel_SymbolSize.Controls.Add(Me.Spin_MinPctSize)
        Me.Panel_SymbolSize.Location = New System.Drawing.Point(370, 6)
        Me.Panel_SymbolSize.Name = "Panel_SymbolSize"
        Me.Panel_SymbolSize.Size = New System.Drawing.Size(340, 105)
        '
        'HeadingUnderline5
        '
        Me.HeadingUnderline5.Location = New System.Drawing.Point(0, 0)
        Me.HeadingUnderline5.Name = "HeadingUnderline5"
        Me.HeadingUnderline5.Size = New System.Drawing.Size(340, 23)
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 35)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(200, 20)
        '
        'Spin_MaxPctSize
        '
        Me.Spin_MaxPctSize.Location = New System.Drawing.Point(220, 33)
        Me.Spin_MaxPctSize.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.Spin_MaxPctSize.Name = "Spin_MaxPctSize"
        Me.Spin_MaxPctSize.Size = New System.Drawing.Size(80, 22)
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(200, 20)
        '
        'Spin_MinPctSize
        '
        Me.Spin_MinPctSize.Location = New System.Drawing.Point(220, 66)
        Me.Spin_MinPctSize.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.Spin_MinPctSize.Name = "Spin_MinPctSize"
        Me.Spin_MinPctSize.Size = New System.Drawing.Size(80, 22)
        '
        'Panel_SingleSymbolFormat
        '
        Me.Panel_SingleSymbolFormat.Controls.Add(Me.HeadingUnderline2)
        Me.Panel_SingleSymbolFormat.Controls.Add(Me.PanelNC12)
        Me.Panel_SingleSymbolFormat.Location = New System.Drawing.Point(10, 120)
        Me.Panel_SingleSymbolFormat.Name = "Panel_SingleSymbolFormat"
        Me.Panel_SingleSymbolFormat.Size = New System.Drawing.Size(700, 450)
        Me.Panel_SingleSymbolFormat.Visible = False
        '
        'HeadingUnderline2
        '
        Me.HeadingUnderline2.Location = New System.Drawing.Point(0, 0)
        Me.HeadingUnderline2.Name = "HeadingUnderline2"
        Me.HeadingUnderline2.Size = New System.Drawing.Size(700, 23)
        '
        'Panel_SingleStyleWGroupFills
        '
        Me.Panel_SingleStyleWGroupFills.Controls.Add(Me.HeadingUnderline4)
        Me.Panel_SingleStyleWGroupFills.Controls.Add(Me.Label1)
        Me.Panel_SingleStyleWGroupFills.Controls.Add(Me.Btn_Sym101)
        Me.Panel_SingleStyleWGroupFills.Location = New System.Drawing.Point(10, 120)
        Me.Panel_SingleStyleWGroupFills.Name = "Panel_SingleStyleWGroupFills"
        Me.Panel_SingleStyleWGroupFills.Size = New System.Drawing.Size(700, 450)
        Me.Panel_SingleStyleWGroupFills.Visible = False
        '
        'HeadingUnderline4
        '
        Me.HeadingUnderline4.Location = New System.Drawing.Point(0, 0)
        Me.HeadingUnderline4.Name = "HeadingUnderline4"
        Me.HeadingUnderline4.Size = New System.Drawing.Size(700, 23)
        '
        'Panel_MultipleSymbolFormat
        '
        Me.Panel_MultipleSymbolFormat.Controls.Add(Me.HeadingUnderline3)
        Me.Panel_MultipleSymbolFormat.Controls.Add(Me.TabControlNC1)
        Me.Panel_MultipleSymbolFormat.Controls.Add(Me.PanelNC7)
        Me.Panel_MultipleSymbolFormat.Location = New System.Drawing.Point(10, 120)
        Me.Panel_MultipleSymbolFormat.Name = "Panel_MultipleSymbolFormat"
        Me.Panel_MultipleSymbolFormat.Size = New System.Drawing.Size(700, 450)
        Me.Panel_MultipleSymbolFormat.Visible = False
        '
        'HeadingUnderline3
        '
        Me.HeadingUnderline3.Location = New System.Drawing.Point(0, 0)
        Me.HeadingUnderline3.Name = "HeadingUnderline3"
        Me.HeadingUnderline3.Size = New System.Drawing.Size(700, 23)
        '
        'PanelNC12
        '
        Me.PanelNC12.Controls.Add(Me.Label5)
        Me.PanelNC12.Controls.Add(Me.Btn_Sym0)
        Me.PanelNC12.Location = New System.Drawing.Point(0, 30)
        Me.PanelNC12.Name = "PanelNC12"
        Me.PanelNC12.Size = New System.Drawing.Size(700, 40)
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(20, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 20)
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym0
        '
        Me.Btn_Sym0.Location = New System.Drawing.Point(85, 4)
        Me.Btn_Sym0.Name = "Btn_Sym0"
        Me.Btn_Sym0.Size = New System.Drawing.Size(150, 30)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(20, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 20)
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym101
        '
        Me.Btn_Sym101.Location = New System.Drawing.Point(85, 34)
        Me.Btn_Sym101.Name = "Btn_Sym101"
        Me.Btn_Sym101.Size = New System.Drawing.Size(150, 30)
        '
        'TabControlNC1
        '
        Me.TabControlNC1.Controls.Add(Me.TabPage1)
        Me.TabControlNC1.Controls.Add(Me.TabPage2)
        Me.TabControlNC1.Controls.Add(Me.TabPage3)
        Me.TabControlNC1.Controls.Add(Me.TabPage4)
        Me.TabControlNC1.Controls.Add(Me.TabPage5)
        Me.TabControlNC1.Location = New System.Drawing.Point(0, 30)
        Me.TabControlNC1.Name = "TabControlNC1"
        Me.TabControlNC1.SelectedIndex = 0
        Me.TabControlNC1.Size = New System.Drawing.Size(700, 370)
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PanelNC2)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'PanelNC2
        '
        Me.PanelNC2.Controls.Add(Me.Label17)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym1)
        Me.PanelNC2.Controls.Add(Me.Label19)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym2)
        Me.PanelNC2.Controls.Add(Me.Label25)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym3)
        Me.PanelNC2.Controls.Add(Me.Label27)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym4)
        Me.PanelNC2.Controls.Add(Me.Label28)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym5)
        Me.PanelNC2.Controls.Add(Me.Label29)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym6)
        Me.PanelNC2.Controls.Add(Me.Label30)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym7)
        Me.PanelNC2.Controls.Add(Me.Label31)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym8)
        Me.PanelNC2.Controls.Add(Me.Label32)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym9)
        Me.PanelNC2.Controls.Add(Me.Label33)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym10)
        Me.PanelNC2.Controls.Add(Me.Label34)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym11)
        Me.PanelNC2.Controls.Add(Me.Label35)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym12)
        Me.PanelNC2.Controls.Add(Me.Label36)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym13)
        Me.PanelNC2.Controls.Add(Me.Label37)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym14)
        Me.PanelNC2.Controls.Add(Me.Label38)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym15)
        Me.PanelNC2.Controls.Add(Me.Label39)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym16)
        Me.PanelNC2.Controls.Add(Me.Label40)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym17)
        Me.PanelNC2.Controls.Add(Me.Label41)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym18)
        Me.PanelNC2.Controls.Add(Me.Label44)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym19)
        Me.PanelNC2.Controls.Add(Me.Label45)
        Me.PanelNC2.Controls.Add(Me.Btn_Sym20)
        Me.PanelNC2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC2.Name = "PanelNC2"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(10, 12)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(60, 20)
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym1
        '
        Me.Btn_Sym1.Location = New System.Drawing.Point(75, 8)
        Me.Btn_Sym1.Name = "Btn_Sym1"
        Me.Btn_Sym1.Size = New System.Drawing.Size(150, 30)
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(10, 45)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(60, 20)
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym2
        '
        Me.Btn_Sym2.Location = New System.Drawing.Point(75, 41)
        Me.Btn_Sym2.Name = "Btn_Sym2"
        Me.Btn_Sym2.Size = New System.Drawing.Size(150, 30)
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(10, 78)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(60, 20)
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym3
        '
        Me.Btn_Sym3.Location = New System.Drawing.Point(75, 74)
        Me.Btn_Sym3.Name = "Btn_Sym3"
        Me.Btn_Sym3.Size = New System.Drawing.Size(150, 30)
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(10, 111)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(60, 20)
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym4
        '
        Me.Btn_Sym4.Location = New System.Drawing.Point(75, 107)
        Me.Btn_Sym4.Name = "Btn_Sym4"
        Me.Btn_Sym4.Size = New System.Drawing.Size(150, 30)
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(10, 144)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(60, 20)
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym5
        '
        Me.Btn_Sym5.Location = New System.Drawing.Point(75, 140)
        Me.Btn_Sym5.Name = "Btn_Sym5"
        Me.Btn_Sym5.Size = New System.Drawing.Size(150, 30)
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(10, 177)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(60, 20)
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym6
        '
        Me.Btn_Sym6.Location = New System.Drawing.Point(75, 173)
        Me.Btn_Sym6.Name = "Btn_Sym6"
        Me.Btn_Sym6.Size = New System.Drawing.Size(150, 30)
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(10, 210)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(60, 20)
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym7
        '
        Me.Btn_Sym7.Location = New System.Drawing.Point(75, 206)
        Me.Btn_Sym7.Name = "Btn_Sym7"
        Me.Btn_Sym7.Size = New System.Drawing.Size(150, 30)
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(10, 243)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(60, 20)
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym8
        '
        Me.Btn_Sym8.Location = New System.Drawing.Point(75, 239)
        Me.Btn_Sym8.Name = "Btn_Sym8"
        Me.Btn_Sym8.Size = New System.Drawing.Size(150, 30)
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(10, 276)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(60, 20)
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym9
        '
        Me.Btn_Sym9.Location = New System.Drawing.Point(75, 272)
        Me.Btn_Sym9.Name = "Btn_Sym9"
        Me.Btn_Sym9.Size = New System.Drawing.Size(150, 30)
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(10, 309)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(60, 20)
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym10
        '
        Me.Btn_Sym10.Location = New System.Drawing.Point(75, 305)
        Me.Btn_Sym10.Name = "Btn_Sym10"
        Me.Btn_Sym10.Size = New System.Drawing.Size(150, 30)
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(350, 12)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(60, 20)
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym11
        '
        Me.Btn_Sym11.Location = New System.Drawing.Point(415, 8)
        Me.Btn_Sym11.Name = "Btn_Sym11"
        Me.Btn_Sym11.Size = New System.Drawing.Size(150, 30)
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(350, 45)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(60, 20)
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym12
        '
        Me.Btn_Sym12.Location = New System.Drawing.Point(415, 41)
        Me.Btn_Sym12.Name = "Btn_Sym12"
        Me.Btn_Sym12.Size = New System.Drawing.Size(150, 30)
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(350, 78)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(60, 20)
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym13
        '
        Me.Btn_Sym13.Location = New System.Drawing.Point(415, 74)
        Me.Btn_Sym13.Name = "Btn_Sym13"
        Me.Btn_Sym13.Size = New System.Drawing.Size(150, 30)
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(350, 111)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(60, 20)
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym14
        '
        Me.Btn_Sym14.Location = New System.Drawing.Point(415, 107)
        Me.Btn_Sym14.Name = "Btn_Sym14"
        Me.Btn_Sym14.Size = New System.Drawing.Size(150, 30)
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(350, 144)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(60, 20)
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym15
        '
        Me.Btn_Sym15.Location = New System.Drawing.Point(415, 140)
        Me.Btn_Sym15.Name = "Btn_Sym15"
        Me.Btn_Sym15.Size = New System.Drawing.Size(150, 30)
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(350, 177)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(60, 20)
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym16
        '
        Me.Btn_Sym16.Location = New System.Drawing.Point(415, 173)
        Me.Btn_Sym16.Name = "Btn_Sym16"
        Me.Btn_Sym16.Size = New System.Drawing.Size(150, 30)
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(350, 210)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(60, 20)
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym17
        '
        Me.Btn_Sym17.Location = New System.Drawing.Point(415, 206)
        Me.Btn_Sym17.Name = "Btn_Sym17"
        Me.Btn_Sym17.Size = New System.Drawing.Size(150, 30)
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(350, 243)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(60, 20)
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym18
        '
        Me.Btn_Sym18.Location = New System.Drawing.Point(415, 239)
        Me.Btn_Sym18.Name = "Btn_Sym18"
        Me.Btn_Sym18.Size = New System.Drawing.Size(150, 30)
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(350, 276)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(60, 20)
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym19
        '
        Me.Btn_Sym19.Location = New System.Drawing.Point(415, 272)
        Me.Btn_Sym19.Name = "Btn_Sym19"
        Me.Btn_Sym19.Size = New System.Drawing.Size(150, 30)
        '
        'Label45
        '
        Me.Label45.Location = New System.Drawing.Point(350, 309)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(60, 20)
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym20
        '
        Me.Btn_Sym20.Location = New System.Drawing.Point(415, 305)
        Me.Btn_Sym20.Name = "Btn_Sym20"
        Me.Btn_Sym20.Size = New System.Drawing.Size(150, 30)
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.PanelNC3)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'PanelNC3
        '
        Me.PanelNC3.Controls.Add(Me.Label46)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym21)
        Me.PanelNC3.Controls.Add(Me.Label48)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym22)
        Me.PanelNC3.Controls.Add(Me.Label49)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym23)
        Me.PanelNC3.Controls.Add(Me.Label52)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym24)
        Me.PanelNC3.Controls.Add(Me.Label53)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym25)
        Me.PanelNC3.Controls.Add(Me.Label54)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym26)
        Me.PanelNC3.Controls.Add(Me.Label55)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym27)
        Me.PanelNC3.Controls.Add(Me.Label57)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym28)
        Me.PanelNC3.Controls.Add(Me.Label58)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym29)
        Me.PanelNC3.Controls.Add(Me.Label59)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym30)
        Me.PanelNC3.Controls.Add(Me.Label60)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym31)
        Me.PanelNC3.Controls.Add(Me.Label61)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym32)
        Me.PanelNC3.Controls.Add(Me.Label62)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym33)
        Me.PanelNC3.Controls.Add(Me.Label63)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym34)
        Me.PanelNC3.Controls.Add(Me.Label64)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym35)
        Me.PanelNC3.Controls.Add(Me.Label65)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym36)
        Me.PanelNC3.Controls.Add(Me.Label66)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym37)
        Me.PanelNC3.Controls.Add(Me.Label67)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym38)
        Me.PanelNC3.Controls.Add(Me.Label68)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym39)
        Me.PanelNC3.Controls.Add(Me.Label69)
        Me.PanelNC3.Controls.Add(Me.Btn_Sym40)
        Me.PanelNC3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC3.Name = "PanelNC3"
        '
        'Label46
        '
        Me.Label46.Location = New System.Drawing.Point(10, 12)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(60, 20)
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym21
        '
        Me.Btn_Sym21.Location = New System.Drawing.Point(75, 8)
        Me.Btn_Sym21.Name = "Btn_Sym21"
        Me.Btn_Sym21.Size = New System.Drawing.Size(150, 30)
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(10, 45)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(60, 20)
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym22
        '
        Me.Btn_Sym22.Location = New System.Drawing.Point(75, 41)
        Me.Btn_Sym22.Name = "Btn_Sym22"
        Me.Btn_Sym22.Size = New System.Drawing.Size(150, 30)
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(10, 78)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(60, 20)
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym23
        '
        Me.Btn_Sym23.Location = New System.Drawing.Point(75, 74)
        Me.Btn_Sym23.Name = "Btn_Sym23"
        Me.Btn_Sym23.Size = New System.Drawing.Size(150, 30)
        '
        'Label52
        '
        Me.Label52.Location = New System.Drawing.Point(10, 111)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(60, 20)
        Me.Label52.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym24
        '
        Me.Btn_Sym24.Location = New System.Drawing.Point(75, 107)
        Me.Btn_Sym24.Name = "Btn_Sym24"
        Me.Btn_Sym24.Size = New System.Drawing.Size(150, 30)
        '
        'Label53
        '
        Me.Label53.Location = New System.Drawing.Point(10, 144)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(60, 20)
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym25
        '
        Me.Btn_Sym25.Location = New System.Drawing.Point(75, 140)
        Me.Btn_Sym25.Name = "Btn_Sym25"
        Me.Btn_Sym25.Size = New System.Drawing.Size(150, 30)
        '
        'Label54
        '
        Me.Label54.Location = New System.Drawing.Point(10, 177)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(60, 20)
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym26
        '
        Me.Btn_Sym26.Location = New System.Drawing.Point(75, 173)
        Me.Btn_Sym26.Name = "Btn_Sym26"
        Me.Btn_Sym26.Size = New System.Drawing.Size(150, 30)
        '
        'Label55
        '
        Me.Label55.Location = New System.Drawing.Point(10, 210)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(60, 20)
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym27
        '
        Me.Btn_Sym27.Location = New System.Drawing.Point(75, 206)
        Me.Btn_Sym27.Name = "Btn_Sym27"
        Me.Btn_Sym27.Size = New System.Drawing.Size(150, 30)
        '
        'Label57
        '
        Me.Label57.Location = New System.Drawing.Point(10, 243)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(60, 20)
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym28
        '
        Me.Btn_Sym28.Location = New System.Drawing.Point(75, 239)
        Me.Btn_Sym28.Name = "Btn_Sym28"
        Me.Btn_Sym28.Size = New System.Drawing.Size(150, 30)
        '
        'Label58
        '
        Me.Label58.Location = New System.Drawing.Point(10, 276)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(60, 20)
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym29
        '
        Me.Btn_Sym29.Location = New System.Drawing.Point(75, 272)
        Me.Btn_Sym29.Name = "Btn_Sym29"
        Me.Btn_Sym29.Size = New System.Drawing.Size(150, 30)
        '
        'Label59
        '
        Me.Label59.Location = New System.Drawing.Point(10, 309)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(60, 20)
        Me.Label59.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym30
        '
        Me.Btn_Sym30.Location = New System.Drawing.Point(75, 305)
        Me.Btn_Sym30.Name = "Btn_Sym30"
        Me.Btn_Sym30.Size = New System.Drawing.Size(150, 30)
        '
        'Label60
        '
        Me.Label60.Location = New System.Drawing.Point(350, 12)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(60, 20)
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym31
        '
        Me.Btn_Sym31.Location = New System.Drawing.Point(415, 8)
        Me.Btn_Sym31.Name = "Btn_Sym31"
        Me.Btn_Sym31.Size = New System.Drawing.Size(150, 30)
        '
        'Label61
        '
        Me.Label61.Location = New System.Drawing.Point(350, 45)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(60, 20)
        Me.Label61.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym32
        '
        Me.Btn_Sym32.Location = New System.Drawing.Point(415, 41)
        Me.Btn_Sym32.Name = "Btn_Sym32"
        Me.Btn_Sym32.Size = New System.Drawing.Size(150, 30)
        '
        'Label62
        '
        Me.Label62.Location = New System.Drawing.Point(350, 78)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(60, 20)
        Me.Label62.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym33
        '
        Me.Btn_Sym33.Location = New System.Drawing.Point(415, 74)
        Me.Btn_Sym33.Name = "Btn_Sym33"
        Me.Btn_Sym33.Size = New System.Drawing.Size(150, 30)
        '
        'Label63
        '
        Me.Label63.Location = New System.Drawing.Point(350, 111)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(60, 20)
        Me.Label63.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym34
        '
        Me.Btn_Sym34.Location = New System.Drawing.Point(415, 107)
        Me.Btn_Sym34.Name = "Btn_Sym34"
        Me.Btn_Sym34.Size = New System.Drawing.Size(150, 30)
        '
        'Label64
        '
        Me.Label64.Location = New System.Drawing.Point(350, 144)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(60, 20)
        Me.Label64.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym35
        '
        Me.Btn_Sym35.Location = New System.Drawing.Point(415, 140)
        Me.Btn_Sym35.Name = "Btn_Sym35"
        Me.Btn_Sym35.Size = New System.Drawing.Size(150, 30)
        '
        'Label65
        '
        Me.Label65.Location = New System.Drawing.Point(350, 177)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(60, 20)
        Me.Label65.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym36
        '
        Me.Btn_Sym36.Location = New System.Drawing.Point(415, 173)
        Me.Btn_Sym36.Name = "Btn_Sym36"
        Me.Btn_Sym36.Size = New System.Drawing.Size(150, 30)
        '
        'Label66
        '
        Me.Label66.Location = New System.Drawing.Point(350, 210)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(60, 20)
        Me.Label66.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym37
        '
        Me.Btn_Sym37.Location = New System.Drawing.Point(415, 206)
        Me.Btn_Sym37.Name = "Btn_Sym37"
        Me.Btn_Sym37.Size = New System.Drawing.Size(150, 30)
        '
        'Label67
        '
        Me.Label67.Location = New System.Drawing.Point(350, 243)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(60, 20)
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym38
        '
        Me.Btn_Sym38.Location = New System.Drawing.Point(415, 239)
        Me.Btn_Sym38.Name = "Btn_Sym38"
        Me.Btn_Sym38.Size = New System.Drawing.Size(150, 30)
        '
        'Label68
        '
        Me.Label68.Location = New System.Drawing.Point(350, 276)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(60, 20)
        Me.Label68.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym39
        '
        Me.Btn_Sym39.Location = New System.Drawing.Point(415, 272)
        Me.Btn_Sym39.Name = "Btn_Sym39"
        Me.Btn_Sym39.Size = New System.Drawing.Size(150, 30)
        '
        'Label69
        '
        Me.Label69.Location = New System.Drawing.Point(350, 309)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(60, 20)
        Me.Label69.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym40
        '
        Me.Btn_Sym40.Location = New System.Drawing.Point(415, 305)
        Me.Btn_Sym40.Name = "Btn_Sym40"
        Me.Btn_Sym40.Size = New System.Drawing.Size(150, 30)
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.PanelNC4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'PanelNC4
        '
        Me.PanelNC4.Controls.Add(Me.Label70)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym41)
        Me.PanelNC4.Controls.Add(Me.Label71)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym42)
        Me.PanelNC4.Controls.Add(Me.Label72)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym43)
        Me.PanelNC4.Controls.Add(Me.Label73)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym44)
        Me.PanelNC4.Controls.Add(Me.Label74)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym45)
        Me.PanelNC4.Controls.Add(Me.Label75)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym46)
        Me.PanelNC4.Controls.Add(Me.Label76)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym47)
        Me.PanelNC4.Controls.Add(Me.Label77)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym48)
        Me.PanelNC4.Controls.Add(Me.Label78)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym49)
        Me.PanelNC4.Controls.Add(Me.Label79)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym50)
        Me.PanelNC4.Controls.Add(Me.Label80)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym51)
        Me.PanelNC4.Controls.Add(Me.Label81)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym52)
        Me.PanelNC4.Controls.Add(Me.Label82)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym53)
        Me.PanelNC4.Controls.Add(Me.Label83)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym54)
        Me.PanelNC4.Controls.Add(Me.Label84)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym55)
        Me.PanelNC4.Controls.Add(Me.Label85)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym56)
        Me.PanelNC4.Controls.Add(Me.Label86)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym57)
        Me.PanelNC4.Controls.Add(Me.Label87)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym58)
        Me.PanelNC4.Controls.Add(Me.Label88)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym59)
        Me.PanelNC4.Controls.Add(Me.Label89)
        Me.PanelNC4.Controls.Add(Me.Btn_Sym60)
        Me.PanelNC4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC4.Name = "PanelNC4"
        '
        'Label70
        '
        Me.Label70.Location = New System.Drawing.Point(10, 12)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(60, 20)
        Me.Label70.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym41
        '
        Me.Btn_Sym41.Location = New System.Drawing.Point(75, 8)
        Me.Btn_Sym41.Name = "Btn_Sym41"
        Me.Btn_Sym41.Size = New System.Drawing.Size(150, 30)
        '
        'Label71
        '
        Me.Label71.Location = New System.Drawing.Point(10, 45)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(60, 20)
        Me.Label71.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym42
        '
        Me.Btn_Sym42.Location = New System.Drawing.Point(75, 41)
        Me.Btn_Sym42.Name = "Btn_Sym42"
        Me.Btn_Sym42.Size = New System.Drawing.Size(150, 30)
        '
        'Label72
        '
        Me.Label72.Location = New System.Drawing.Point(10, 78)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(60, 20)
        Me.Label72.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym43
        '
        Me.Btn_Sym43.Location = New System.Drawing.Point(75, 74)
        Me.Btn_Sym43.Name = "Btn_Sym43"
        Me.Btn_Sym43.Size = New System.Drawing.Size(150, 30)
        '
        'Label73
        '
        Me.Label73.Location = New System.Drawing.Point(10, 111)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(60, 20)
        Me.Label73.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym44
        '
        Me.Btn_Sym44.Location = New System.Drawing.Point(75, 107)
        Me.Btn_Sym44.Name = "Btn_Sym44"
        Me.Btn_Sym44.Size = New System.Drawing.Size(150, 30)
        '
        'Label74
        '
        Me.Label74.Location = New System.Drawing.Point(10, 144)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(60, 20)
        Me.Label74.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym45
        '
        Me.Btn_Sym45.Location = New System.Drawing.Point(75, 140)
        Me.Btn_Sym45.Name = "Btn_Sym45"
        Me.Btn_Sym45.Size = New System.Drawing.Size(150, 30)
        '
        'Label75
        '
        Me.Label75.Location = New System.Drawing.Point(10, 177)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(60, 20)
        Me.Label75.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym46
        '
        Me.Btn_Sym46.Location = New System.Drawing.Point(75, 173)
        Me.Btn_Sym46.Name = "Btn_Sym46"
        Me.Btn_Sym46.Size = New System.Drawing.Size(150, 30)
        '
        'Label76
        '
        Me.Label76.Location = New System.Drawing.Point(10, 210)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(60, 20)
        Me.Label76.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym47
        '
        Me.Btn_Sym47.Location = New System.Drawing.Point(75, 206)
        Me.Btn_Sym47.Name = "Btn_Sym47"
        Me.Btn_Sym47.Size = New System.Drawing.Size(150, 30)
        '
        'Label77
        '
        Me.Label77.Location = New System.Drawing.Point(10, 243)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(60, 20)
        Me.Label77.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym48
        '
        Me.Btn_Sym48.Location = New System.Drawing.Point(75, 239)
        Me.Btn_Sym48.Name = "Btn_Sym48"
        Me.Btn_Sym48.Size = New System.Drawing.Size(150, 30)
        '
        'Label78
        '
        Me.Label78.Location = New System.Drawing.Point(10, 276)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(60, 20)
        Me.Label78.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym49
        '
        Me.Btn_Sym49.Location = New System.Drawing.Point(75, 272)
        Me.Btn_Sym49.Name = "Btn_Sym49"
        Me.Btn_Sym49.Size = New System.Drawing.Size(150, 30)
        '
        'Label79
        '
        Me.Label79.Location = New System.Drawing.Point(10, 309)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(60, 20)
        Me.Label79.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym50
        '
        Me.Btn_Sym50.Location = New System.Drawing.Point(75, 305)
        Me.Btn_Sym50.Name = "Btn_Sym50"
        Me.Btn_Sym50.Size = New System.Drawing.Size(150, 30)
        '
        'Label80
        '
        Me.Label80.Location = New System.Drawing.Point(350, 12)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(60, 20)
        Me.Label80.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym51
        '
        Me.Btn_Sym51.Location = New System.Drawing.Point(415, 8)
        Me.Btn_Sym51.Name = "Btn_Sym51"
        Me.Btn_Sym51.Size = New System.Drawing.Size(150, 30)
        '
        'Label81
        '
        Me.Label81.Location = New System.Drawing.Point(350, 45)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(60, 20)
        Me.Label81.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym52
        '
        Me.Btn_Sym52.Location = New System.Drawing.Point(415, 41)
        Me.Btn_Sym52.Name = "Btn_Sym52"
        Me.Btn_Sym52.Size = New System.Drawing.Size(150, 30)
        '
        'Label82
        '
        Me.Label82.Location = New System.Drawing.Point(350, 78)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(60, 20)
        Me.Label82.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym53
        '
        Me.Btn_Sym53.Location = New System.Drawing.Point(415, 74)
        Me.Btn_Sym53.Name = "Btn_Sym53"
        Me.Btn_Sym53.Size = New System.Drawing.Size(150, 30)
        '
        'Label83
        '
        Me.Label83.Location = New System.Drawing.Point(350, 111)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(60, 20)
        Me.Label83.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym54
        '
        Me.Btn_Sym54.Location = New System.Drawing.Point(415, 107)
        Me.Btn_Sym54.Name = "Btn_Sym54"
        Me.Btn_Sym54.Size = New System.Drawing.Size(150, 30)
        '
        'Label84
        '
        Me.Label84.Location = New System.Drawing.Point(350, 144)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(60, 20)
        Me.Label84.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym55
        '
        Me.Btn_Sym55.Location = New System.Drawing.Point(415, 140)
        Me.Btn_Sym55.Name = "Btn_Sym55"
        Me.Btn_Sym55.Size = New System.Drawing.Size(150, 30)
        '
        'Label85
        '
        Me.Label85.Location = New System.Drawing.Point(350, 177)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(60, 20)
        Me.Label85.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym56
        '
        Me.Btn_Sym56.Location = New System.Drawing.Point(415, 173)
        Me.Btn_Sym56.Name = "Btn_Sym56"
        Me.Btn_Sym56.Size = New System.Drawing.Size(150, 30)
        '
        'Label86
        '
        Me.Label86.Location = New System.Drawing.Point(350, 210)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(60, 20)
        Me.Label86.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym57
        '
        Me.Btn_Sym57.Location = New System.Drawing.Point(415, 206)
        Me.Btn_Sym57.Name = "Btn_Sym57"
        Me.Btn_Sym57.Size = New System.Drawing.Size(150, 30)
        '
        'Label87
        '
        Me.Label87.Location = New System.Drawing.Point(350, 243)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(60, 20)
        Me.Label87.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym58
        '
        Me.Btn_Sym58.Location = New System.Drawing.Point(415, 239)
        Me.Btn_Sym58.Name = "Btn_Sym58"
        Me.Btn_Sym58.Size = New System.Drawing.Size(150, 30)
        '
        'Label88
        '
        Me.Label88.Location = New System.Drawing.Point(350, 276)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(60, 20)
        Me.Label88.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym59
        '
        Me.Btn_Sym59.Location = New System.Drawing.Point(415, 272)
        Me.Btn_Sym59.Name = "Btn_Sym59"
        Me.Btn_Sym59.Size = New System.Drawing.Size(150, 30)
        '
        'Label89
        '
        Me.Label89.Location = New System.Drawing.Point(350, 309)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(60, 20)
        Me.Label89.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym60
        '
        Me.Btn_Sym60.Location = New System.Drawing.Point(415, 305)
        Me.Btn_Sym60.Name = "Btn_Sym60"
        Me.Btn_Sym60.Size = New System.Drawing.Size(150, 30)
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.PanelNC5)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'PanelNC5
        '
        Me.PanelNC5.Controls.Add(Me.Label90)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym61)
        Me.PanelNC5.Controls.Add(Me.Label91)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym62)
        Me.PanelNC5.Controls.Add(Me.Label92)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym63)
        Me.PanelNC5.Controls.Add(Me.Label93)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym64)
        Me.PanelNC5.Controls.Add(Me.Label94)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym65)
        Me.PanelNC5.Controls.Add(Me.Label95)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym66)
        Me.PanelNC5.Controls.Add(Me.Label96)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym67)
        Me.PanelNC5.Controls.Add(Me.Label97)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym68)
        Me.PanelNC5.Controls.Add(Me.Label98)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym69)
        Me.PanelNC5.Controls.Add(Me.Label99)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym70)
        Me.PanelNC5.Controls.Add(Me.Label100)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym71)
        Me.PanelNC5.Controls.Add(Me.Label101)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym72)
        Me.PanelNC5.Controls.Add(Me.Label102)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym73)
        Me.PanelNC5.Controls.Add(Me.Label103)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym74)
        Me.PanelNC5.Controls.Add(Me.Label105)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym75)
        Me.PanelNC5.Controls.Add(Me.Label106)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym76)
        Me.PanelNC5.Controls.Add(Me.Label110)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym77)
        Me.PanelNC5.Controls.Add(Me.Label112)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym78)
        Me.PanelNC5.Controls.Add(Me.Label114)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym79)
        Me.PanelNC5.Controls.Add(Me.Label115)
        Me.PanelNC5.Controls.Add(Me.Btn_Sym80)
        Me.PanelNC5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC5.Name = "PanelNC5"
        '
        'Label90
        '
        Me.Label90.Location = New System.Drawing.Point(10, 12)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(60, 20)
        Me.Label90.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym61
        '
        Me.Btn_Sym61.Location = New System.Drawing.Point(75, 8)
        Me.Btn_Sym61.Name = "Btn_Sym61"
        Me.Btn_Sym61.Size = New System.Drawing.Size(150, 30)
        '
        'Label91
        '
        Me.Label91.Location = New System.Drawing.Point(10, 45)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(60, 20)
        Me.Label91.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym62
        '
        Me.Btn_Sym62.Location = New System.Drawing.Point(75, 41)
        Me.Btn_Sym62.Name = "Btn_Sym62"
        Me.Btn_Sym62.Size = New System.Drawing.Size(150, 30)
        '
        'Label92
        '
        Me.Label92.Location = New System.Drawing.Point(10, 78)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(60, 20)
        Me.Label92.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym63
        '
        Me.Btn_Sym63.Location = New System.Drawing.Point(75, 74)
        Me.Btn_Sym63.Name = "Btn_Sym63"
        Me.Btn_Sym63.Size = New System.Drawing.Size(150, 30)
        '
        'Label93
        '
        Me.Label93.Location = New System.Drawing.Point(10, 111)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(60, 20)
        Me.Label93.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym64
        '
        Me.Btn_Sym64.Location = New System.Drawing.Point(75, 107)
        Me.Btn_Sym64.Name = "Btn_Sym64"
        Me.Btn_Sym64.Size = New System.Drawing.Size(150, 30)
        '
        'Label94
        '
        Me.Label94.Location = New System.Drawing.Point(10, 144)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(60, 20)
        Me.Label94.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym65
        '
        Me.Btn_Sym65.Location = New System.Drawing.Point(75, 140)
        Me.Btn_Sym65.Name = "Btn_Sym65"
        Me.Btn_Sym65.Size = New System.Drawing.Size(150, 30)
        '
        'Label95
        '
        Me.Label95.Location = New System.Drawing.Point(10, 177)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(60, 20)
        Me.Label95.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym66
        '
        Me.Btn_Sym66.Location = New System.Drawing.Point(75, 173)
        Me.Btn_Sym66.Name = "Btn_Sym66"
        Me.Btn_Sym66.Size = New System.Drawing.Size(150, 30)
        '
        'Label96
        '
        Me.Label96.Location = New System.Drawing.Point(10, 210)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(60, 20)
        Me.Label96.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym67
        '
        Me.Btn_Sym67.Location = New System.Drawing.Point(75, 206)
        Me.Btn_Sym67.Name = "Btn_Sym67"
        Me.Btn_Sym67.Size = New System.Drawing.Size(150, 30)
        '
        'Label97
        '
        Me.Label97.Location = New System.Drawing.Point(10, 243)
        Me.Label97.Name = "Label97"
        Me.Label97.Size = New System.Drawing.Size(60, 20)
        Me.Label97.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym68
        '
        Me.Btn_Sym68.Location = New System.Drawing.Point(75, 239)
        Me.Btn_Sym68.Name = "Btn_Sym68"
        Me.Btn_Sym68.Size = New System.Drawing.Size(150, 30)
        '
        'Label98
        '
        Me.Label98.Location = New System.Drawing.Point(10, 276)
        Me.Label98.Name = "Label98"
        Me.Label98.Size = New System.Drawing.Size(60, 20)
        Me.Label98.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym69
        '
        Me.Btn_Sym69.Location = New System.Drawing.Point(75, 272)
        Me.Btn_Sym69.Name = "Btn_Sym69"
        Me.Btn_Sym69.Size = New System.Drawing.Size(150, 30)
        '
        'Label99
        '
        Me.Label99.Location = New System.Drawing.Point(10, 309)
        Me.Label99.Name = "Label99"
        Me.Label99.Size = New System.Drawing.Size(60, 20)
        Me.Label99.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym70
        '
        Me.Btn_Sym70.Location = New System.Drawing.Point(75, 305)
        Me.Btn_Sym70.Name = "Btn_Sym70"
        Me.Btn_Sym70.Size = New System.Drawing.Size(150, 30)
        '
        'Label100
        '
        Me.Label100.Location = New System.Drawing.Point(350, 12)
        Me.Label100.Name = "Label100"
        Me.Label100.Size = New System.Drawing.Size(60, 20)
        Me.Label100.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym71
        '
        Me.Btn_Sym71.Location = New System.Drawing.Point(415, 8)
        Me.Btn_Sym71.Name = "Btn_Sym71"
        Me.Btn_Sym71.Size = New System.Drawing.Size(150, 30)
        '
        'Label101
        '
        Me.Label101.Location = New System.Drawing.Point(350, 45)
        Me.Label101.Name = "Label101"
        Me.Label101.Size = New System.Drawing.Size(60, 20)
        Me.Label101.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym72
        '
        Me.Btn_Sym72.Location = New System.Drawing.Point(415, 41)
        Me.Btn_Sym72.Name = "Btn_Sym72"
        Me.Btn_Sym72.Size = New System.Drawing.Size(150, 30)
        '
        'Label102
        '
        Me.Label102.Location = New System.Drawing.Point(350, 78)
        Me.Label102.Name = "Label102"
        Me.Label102.Size = New System.Drawing.Size(60, 20)
        Me.Label102.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym73
        '
        Me.Btn_Sym73.Location = New System.Drawing.Point(415, 74)
        Me.Btn_Sym73.Name = "Btn_Sym73"
        Me.Btn_Sym73.Size = New System.Drawing.Size(150, 30)
        '
        'Label103
        '
        Me.Label103.Location = New System.Drawing.Point(350, 111)
        Me.Label103.Name = "Label103"
        Me.Label103.Size = New System.Drawing.Size(60, 20)
        Me.Label103.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym74
        '
        Me.Btn_Sym74.Location = New System.Drawing.Point(415, 107)
        Me.Btn_Sym74.Name = "Btn_Sym74"
        Me.Btn_Sym74.Size = New System.Drawing.Size(150, 30)
        '
        'Label105
        '
        Me.Label105.Location = New System.Drawing.Point(350, 144)
        Me.Label105.Name = "Label105"
        Me.Label105.Size = New System.Drawing.Size(60, 20)
        Me.Label105.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym75
        '
        Me.Btn_Sym75.Location = New System.Drawing.Point(415, 140)
        Me.Btn_Sym75.Name = "Btn_Sym75"
        Me.Btn_Sym75.Size = New System.Drawing.Size(150, 30)
        '
        'Label106
        '
        Me.Label106.Location = New System.Drawing.Point(350, 177)
        Me.Label106.Name = "Label106"
        Me.Label106.Size = New System.Drawing.Size(60, 20)
        Me.Label106.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym76
        '
        Me.Btn_Sym76.Location = New System.Drawing.Point(415, 173)
        Me.Btn_Sym76.Name = "Btn_Sym76"
        Me.Btn_Sym76.Size = New System.Drawing.Size(150, 30)
        '
        'Label110
        '
        Me.Label110.Location = New System.Drawing.Point(350, 210)
        Me.Label110.Name = "Label110"
        Me.Label110.Size = New System.Drawing.Size(60, 20)
        Me.Label110.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym77
        '
        Me.Btn_Sym77.Location = New System.Drawing.Point(415, 206)
        Me.Btn_Sym77.Name = "Btn_Sym77"
        Me.Btn_Sym77.Size = New System.Drawing.Size(150, 30)
        '
        'Label112
        '
        Me.Label112.Location = New System.Drawing.Point(350, 243)
        Me.Label112.Name = "Label112"
        Me.Label112.Size = New System.Drawing.Size(60, 20)
        Me.Label112.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym78
        '
        Me.Btn_Sym78.Location = New System.Drawing.Point(415, 239)
        Me.Btn_Sym78.Name = "Btn_Sym78"
        Me.Btn_Sym78.Size = New System.Drawing.Size(150, 30)
        '
        'Label114
        '
        Me.Label114.Location = New System.Drawing.Point(350, 276)
        Me.Label114.Name = "Label114"
        Me.Label114.Size = New System.Drawing.Size(60, 20)
        Me.Label114.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym79
        '
        Me.Btn_Sym79.Location = New System.Drawing.Point(415, 272)
        Me.Btn_Sym79.Name = "Btn_Sym79"
        Me.Btn_Sym79.Size = New System.Drawing.Size(150, 30)
        '
        'Label115
        '
        Me.Label115.Location = New System.Drawing.Point(350, 309)
        Me.Label115.Name = "Label115"
        Me.Label115.Size = New System.Drawing.Size(60, 20)
        Me.Label115.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym80
        '
        Me.Btn_Sym80.Location = New System.Drawing.Point(415, 305)
        Me.Btn_Sym80.Name = "Btn_Sym80"
        Me.Btn_Sym80.Size = New System.Drawing.Size(150, 30)
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.PanelNC6)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'PanelNC6
        '
        Me.PanelNC6.Controls.Add(Me.Label116)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym81)
        Me.PanelNC6.Controls.Add(Me.Label117)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym82)
        Me.PanelNC6.Controls.Add(Me.Label119)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym83)
        Me.PanelNC6.Controls.Add(Me.Label120)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym84)
        Me.PanelNC6.Controls.Add(Me.Label121)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym85)
        Me.PanelNC6.Controls.Add(Me.Label123)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym86)
        Me.PanelNC6.Controls.Add(Me.Label126)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym87)
        Me.PanelNC6.Controls.Add(Me.Label128)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym88)
        Me.PanelNC6.Controls.Add(Me.Label129)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym89)
        Me.PanelNC6.Controls.Add(Me.Label130)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym90)
        Me.PanelNC6.Controls.Add(Me.Label131)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym91)
        Me.PanelNC6.Controls.Add(Me.Label132)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym92)
        Me.PanelNC6.Controls.Add(Me.Label133)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym93)
        Me.PanelNC6.Controls.Add(Me.Label134)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym94)
        Me.PanelNC6.Controls.Add(Me.Label135)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym95)
        Me.PanelNC6.Controls.Add(Me.Label136)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym96)
        Me.PanelNC6.Controls.Add(Me.Label137)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym97)
        Me.PanelNC6.Controls.Add(Me.Label138)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym98)
        Me.PanelNC6.Controls.Add(Me.Label139)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym99)
        Me.PanelNC6.Controls.Add(Me.Label140)
        Me.PanelNC6.Controls.Add(Me.Btn_Sym100)
        Me.PanelNC6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC6.Name = "PanelNC6"
        '
        'Label116
        '
        Me.Label116.Location = New System.Drawing.Point(10, 12)
        Me.Label116.Name = "Label116"
        Me.Label116.Size = New System.Drawing.Size(60, 20)
        Me.Label116.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym81
        '
        Me.Btn_Sym81.Location = New System.Drawing.Point(75, 8)
        Me.Btn_Sym81.Name = "Btn_Sym81"
        Me.Btn_Sym81.Size = New System.Drawing.Size(150, 30)
        '
        'Label117
        '
        Me.Label117.Location = New System.Drawing.Point(10, 45)
        Me.Label117.Name = "Label117"
        Me.Label117.Size = New System.Drawing.Size(60, 20)
        Me.Label117.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym82
        '
        Me.Btn_Sym82.Location = New System.Drawing.Point(75, 41)
        Me.Btn_Sym82.Name = "Btn_Sym82"
        Me.Btn_Sym82.Size = New System.Drawing.Size(150, 30)
        '
        'Label119
        '
        Me.Label119.Location = New System.Drawing.Point(10, 78)
        Me.Label119.Name = "Label119"
        Me.Label119.Size = New System.Drawing.Size(60, 20)
        Me.Label119.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym83
        '
        Me.Btn_Sym83.Location = New System.Drawing.Point(75, 74)
        Me.Btn_Sym83.Name = "Btn_Sym83"
        Me.Btn_Sym83.Size = New System.Drawing.Size(150, 30)
        '
        'Label120
        '
        Me.Label120.Location = New System.Drawing.Point(10, 111)
        Me.Label120.Name = "Label120"
        Me.Label120.Size = New System.Drawing.Size(60, 20)
        Me.Label120.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym84
        '
        Me.Btn_Sym84.Location = New System.Drawing.Point(75, 107)
        Me.Btn_Sym84.Name = "Btn_Sym84"
        Me.Btn_Sym84.Size = New System.Drawing.Size(150, 30)
        '
        'Label121
        '
        Me.Label121.Location = New System.Drawing.Point(10, 144)
        Me.Label121.Name = "Label121"
        Me.Label121.Size = New System.Drawing.Size(60, 20)
        Me.Label121.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym85
        '
        Me.Btn_Sym85.Location = New System.Drawing.Point(75, 140)
        Me.Btn_Sym85.Name = "Btn_Sym85"
        Me.Btn_Sym85.Size = New System.Drawing.Size(150, 30)
        '
        'Label123
        '
        Me.Label123.Location = New System.Drawing.Point(10, 177)
        Me.Label123.Name = "Label123"
        Me.Label123.Size = New System.Drawing.Size(60, 20)
        Me.Label123.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym86
        '
        Me.Btn_Sym86.Location = New System.Drawing.Point(75, 173)
        Me.Btn_Sym86.Name = "Btn_Sym86"
        Me.Btn_Sym86.Size = New System.Drawing.Size(150, 30)
        '
        'Label126
        '
        Me.Label126.Location = New System.Drawing.Point(10, 210)
        Me.Label126.Name = "Label126"
        Me.Label126.Size = New System.Drawing.Size(60, 20)
        Me.Label126.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym87
        '
        Me.Btn_Sym87.Location = New System.Drawing.Point(75, 206)
        Me.Btn_Sym87.Name = "Btn_Sym87"
        Me.Btn_Sym87.Size = New System.Drawing.Size(150, 30)
        '
        'Label128
        '
        Me.Label128.Location = New System.Drawing.Point(10, 243)
        Me.Label128.Name = "Label128"
        Me.Label128.Size = New System.Drawing.Size(60, 20)
        Me.Label128.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym88
        '
        Me.Btn_Sym88.Location = New System.Drawing.Point(75, 239)
        Me.Btn_Sym88.Name = "Btn_Sym88"
        Me.Btn_Sym88.Size = New System.Drawing.Size(150, 30)
        '
        'Label129
        '
        Me.Label129.Location = New System.Drawing.Point(10, 276)
        Me.Label129.Name = "Label129"
        Me.Label129.Size = New System.Drawing.Size(60, 20)
        Me.Label129.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym89
        '
        Me.Btn_Sym89.Location = New System.Drawing.Point(75, 272)
        Me.Btn_Sym89.Name = "Btn_Sym89"
        Me.Btn_Sym89.Size = New System.Drawing.Size(150, 30)
        '
        'Label130
        '
        Me.Label130.Location = New System.Drawing.Point(10, 309)
        Me.Label130.Name = "Label130"
        Me.Label130.Size = New System.Drawing.Size(60, 20)
        Me.Label130.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym90
        '
        Me.Btn_Sym90.Location = New System.Drawing.Point(75, 305)
        Me.Btn_Sym90.Name = "Btn_Sym90"
        Me.Btn_Sym90.Size = New System.Drawing.Size(150, 30)
        '
        'Label131
        '
        Me.Label131.Location = New System.Drawing.Point(350, 12)
        Me.Label131.Name = "Label131"
        Me.Label131.Size = New System.Drawing.Size(60, 20)
        Me.Label131.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym91
        '
        Me.Btn_Sym91.Location = New System.Drawing.Point(415, 8)
        Me.Btn_Sym91.Name = "Btn_Sym91"
        Me.Btn_Sym91.Size = New System.Drawing.Size(150, 30)
        '
        'Label132
        '
        Me.Label132.Location = New System.Drawing.Point(350, 45)
        Me.Label132.Name = "Label132"
        Me.Label132.Size = New System.Drawing.Size(60, 20)
        Me.Label132.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym92
        '
        Me.Btn_Sym92.Location = New System.Drawing.Point(415, 41)
        Me.Btn_Sym92.Name = "Btn_Sym92"
        Me.Btn_Sym92.Size = New System.Drawing.Size(150, 30)
        '
        'Label133
        '
        Me.Label133.Location = New System.Drawing.Point(350, 78)
        Me.Label133.Name = "Label133"
        Me.Label133.Size = New System.Drawing.Size(60, 20)
        Me.Label133.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym93
        '
        Me.Btn_Sym93.Location = New System.Drawing.Point(415, 74)
        Me.Btn_Sym93.Name = "Btn_Sym93"
        Me.Btn_Sym93.Size = New System.Drawing.Size(150, 30)
        '
        'Label134
        '
        Me.Label134.Location = New System.Drawing.Point(350, 111)
        Me.Label134.Name = "Label134"
        Me.Label134.Size = New System.Drawing.Size(60, 20)
        Me.Label134.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym94
        '
        Me.Btn_Sym94.Location = New System.Drawing.Point(415, 107)
        Me.Btn_Sym94.Name = "Btn_Sym94"
        Me.Btn_Sym94.Size = New System.Drawing.Size(150, 30)
        '
        'Label135
        '
        Me.Label135.Location = New System.Drawing.Point(350, 144)
        Me.Label135.Name = "Label135"
        Me.Label135.Size = New System.Drawing.Size(60, 20)
        Me.Label135.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym95
        '
        Me.Btn_Sym95.Location = New System.Drawing.Point(415, 140)
        Me.Btn_Sym95.Name = "Btn_Sym95"
        Me.Btn_Sym95.Size = New System.Drawing.Size(150, 30)
        '
        'Label136
        '
        Me.Label136.Location = New System.Drawing.Point(350, 177)
        Me.Label136.Name = "Label136"
        Me.Label136.Size = New System.Drawing.Size(60, 20)
        Me.Label136.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym96
        '
        Me.Btn_Sym96.Location = New System.Drawing.Point(415, 173)
        Me.Btn_Sym96.Name = "Btn_Sym96"
        Me.Btn_Sym96.Size = New System.Drawing.Size(150, 30)
        '
        'Label137
        '
        Me.Label137.Location = New System.Drawing.Point(350, 210)
        Me.Label137.Name = "Label137"
        Me.Label137.Size = New System.Drawing.Size(60, 20)
        Me.Label137.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym97
        '
        Me.Btn_Sym97.Location = New System.Drawing.Point(415, 206)
        Me.Btn_Sym97.Name = "Btn_Sym97"
        Me.Btn_Sym97.Size = New System.Drawing.Size(150, 30)
        '
        'Label138
        '
        Me.Label138.Location = New System.Drawing.Point(350, 243)
        Me.Label138.Name = "Label138"
        Me.Label138.Size = New System.Drawing.Size(60, 20)
        Me.Label138.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym98
        '
        Me.Btn_Sym98.Location = New System.Drawing.Point(415, 239)
        Me.Btn_Sym98.Name = "Btn_Sym98"
        Me.Btn_Sym98.Size = New System.Drawing.Size(150, 30)
        '
        'Label139
        '
        Me.Label139.Location = New System.Drawing.Point(350, 276)
        Me.Label139.Name = "Label139"
        Me.Label139.Size = New System.Drawing.Size(60, 20)
        Me.Label139.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym99
        '
        Me.Btn_Sym99.Location = New System.Drawing.Point(415, 272)
        Me.Btn_Sym99.Name = "Btn_Sym99"
        Me.Btn_Sym99.Size = New System.Drawing.Size(150, 30)
        '
        'Label140
        '
        Me.Label140.Location = New System.Drawing.Point(350, 309)
        Me.Label140.Name = "Label140"
        Me.Label140.Size = New System.Drawing.Size(60, 20)
        Me.Label140.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn_Sym100
        '
        Me.Btn_Sym100.Location = New System.Drawing.Point(415, 305)
        Me.Btn_Sym100.Name = "Btn_Sym100"
        Me.Btn_Sym100.Size = New System.Drawing.Size(150, 30)
        '
        'PanelNC7
        '
        Me.PanelNC7.Controls.Add(Me.Btn_ChangeAll)
        Me.PanelNC7.Controls.Add(Me.SpinBoxNCSymbolCount)
        Me.PanelNC7.Location = New System.Drawing.Point(0, 405)
        Me.PanelNC7.Name = "PanelNC7"
        Me.PanelNC7.Size = New System.Drawing.Size(700, 40)
        '
        'Btn_ChangeAll
        '
        Me.Btn_ChangeAll.Location = New System.Drawing.Point(10, 4)
        Me.Btn_ChangeAll.Name = "Btn_ChangeAll"
        Me.Btn_ChangeAll.Size = New System.Drawing.Size(160, 32)
        '
        'SpinBoxNCSymbolCount
        '
        Me.SpinBoxNCSymbolCount.Location = New System.Drawing.Point(185, 9)
        Me.SpinBoxNCSymbolCount.Maximum = New Decimal(New Integer() {101, 0, 0, 0})
        Me.SpinBoxNCSymbolCount.Name = "SpinBoxNCSymbolCount"
        Me.SpinBoxNCSymbolCount.Size = New System.Drawing.Size(80, 22)
        '
        'PanelNC10
        '
        Me.PanelNC10.Controls.Add(Me.Btn_CopyToDefaults)
        Me.PanelNC10.Location = New System.Drawing.Point(10, 575)
        Me.PanelNC10.Name = "PanelNC10"
        Me.PanelNC10.Size = New System.Drawing.Size(700, 40)
        '
        'Btn_CopyToDefaults
        '
        Me.Btn_CopyToDefaults.Location = New System.Drawing.Point(0, 4)
        Me.Btn_CopyToDefaults.Name = "Btn_CopyToDefaults"
        Me.Btn_CopyToDefaults.Size = New System.Drawing.Size(200, 32)
        '
        'PanelBlueBorder3
        '
        Me.PanelBlueBorder3.Controls.Add(Me.PanelNC17)
        Me.PanelBlueBorder3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelBlueBorder3.Name = "PanelBlueBorder3"
        Me.PanelBlueBorder3.Padding = New System.Windows.Forms.Padding(1)
        '
        'PanelNC17
        '
        Me.PanelNC17.Controls.Add(Me.RichTextBox_Notes)
        Me.PanelNC17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC17.Name = "PanelNC17"
        '
        'RichTextBox_Notes
        '
        Me.RichTextBox_Notes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_Notes.DetectUrls = False
        Me.RichTextBox_Notes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_Notes.Name = "RichTextBox_Notes"
        Me.RichTextBox_Notes.ReadOnly = True
        Me.RichTextBox_Notes.TabStop = False
        Me.RichTextBox_Notes.Text = ""
        '
        'PanelMenuStrip
        '
        Me.PanelMenuStrip.Controls.Add(Me.MenuStrip1)
        Me.PanelMenuStrip.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelMenuStrip.Name = "PanelMenuStrip"
        Me.PanelMenuStrip.Size = New System.Drawing.Size(1000, 28)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_File})
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'Menu_File
        '
        Me.Menu_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_LoadSymbols, Me.Menu_SaveSymbols, Me.ToolStripSeparator3, Me.Menu_LoadFills, Me.Menu_SaveFills, Me.ToolStripSeparator4, Me.Menu_ResetSymbolsDefaults, Me.Menu_LoadFactory})
        Me.Menu_File.Name = "Menu_File"
        '
        'Menu_LoadSymbols
        '
        Me.Menu_LoadSymbols.Name = "Menu_LoadSymbols"
        '
        'Menu_SaveSymbols
        '
        Me.Menu_SaveSymbols.Name = "Menu_SaveSymbols"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'Menu_LoadFills
        '
        Me.Menu_LoadFills.Name = "Menu_LoadFills"
        '
        'Menu_SaveFills
        '
        Me.Menu_SaveFills.Name = "Menu_SaveFills"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'Menu_ResetSymbolsDefaults
        '
        Me.Menu_ResetSymbolsDefaults.Name = "Menu_ResetSymbolsDefaults"
        '
        'Menu_LoadFactory
        '
        Me.Menu_LoadFactory.Name = "Menu_LoadFactory"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Btn_OK)
        Me.Panel1.Controls.Add(Me.Btn_Cancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1000, 45)
        '
        'Btn_OK
        '
        Me.Btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Btn_OK.Location = New System.Drawing.Point(785, 5)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 35)
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.Location = New System.Drawing.Point(890, 5)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 35)
        '
        'SymbolFormatFrm
        '
        Me.AcceptButton = Me.Btn_OK
        Me.CancelButton = Me.Btn_Cancel
        Me.ClientSize = New System.Drawing.Size(1000, 690)
        Me.Controls.Add(Me.PanelFormBack1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SymbolFormatFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.Spin_MaxPctSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Spin_MinPctSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinBoxNCSymbolCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.PanelMenuStrip.ResumeLayout(False)
        Me.PanelNC17.ResumeLayout(False)
        Me.PanelBlueBorder3.ResumeLayout(False)
        Me.PanelNC10.ResumeLayout(False)
        Me.PanelNC7.ResumeLayout(False)
        Me.PanelNC6.ResumeLayout(False)
        Me.PanelNC5.ResumeLayout(False)
        Me.PanelNC4.ResumeLayout(False)
        Me.PanelNC3.ResumeLayout(False)
        Me.PanelNC2.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabControlNC1.ResumeLayout(False)
        Me.Panel_MultipleSymbolFormat.ResumeLayout(False)
        Me.Panel_SingleStyleWGroupFills.ResumeLayout(False)
        Me.PanelNC12.ResumeLayout(False)
        Me.Panel_SingleSymbolFormat.ResumeLayout(False)
        Me.Panel_SymbolSize.ResumeLayout(False)
        Me.PanelNC9.ResumeLayout(False)
        Me.PanelBlueBorder1.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.PanelFormBack1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace

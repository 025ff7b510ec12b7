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

End Class
End Namespace

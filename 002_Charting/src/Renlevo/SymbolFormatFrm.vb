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
    ''' The symbol buttons, one per shape; declaration order means nothing at run time. Code that
    ''' needs them in sequence goes through CreateSplitButtons, which puts them in symbol index order.
    ''' </summary>
    Friend WithEvents SymbolButtonDiamond As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonTriangleUp As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonPentagonUToR As RENLEVO1.SplitButton
    Friend WithEvents Label137 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonTriangleLR As RENLEVO1.SplitButton
    Friend WithEvents Label138 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonTriangleDR As RENLEVO1.SplitButton
    Friend WithEvents Label139 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label140 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonBarD As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonTriangleDL As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonBarR As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonTriangleUL As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonBarU As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonPentagonRToD As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonBarL As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHexagonLToU As RENLEVO1.SplitButton
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonTriangleLL As RENLEVO1.SplitButton
    Friend WithEvents Label123 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonTriangleDown As RENLEVO1.SplitButton
    Friend WithEvents Label126 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonHexagonUToR As RENLEVO1.SplitButton
    Friend WithEvents Label128 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label129 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label130 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonTriangleDD As RENLEVO1.SplitButton
    Friend WithEvents Label131 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonTriangleUR As RENLEVO1.SplitButton
    Friend WithEvents Label132 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonPentagonDToL As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonCurveHarpoonU As RENLEVO1.SplitButton
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonCurveHarpoonL As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHexagonDToL As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonCurveR As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonPentagonLToU As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonCurveL As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonTriangleRight As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonCurveU As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonTriangleLeft As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonCurveHarpoonR As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHexagonRToD As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonCurveHarpoonD As RENLEVO1.SplitButton
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonCurveD As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonTriangleDU As RENLEVO1.SplitButton
    Friend WithEvents Label133 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label134 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label135 As System.Windows.Forms.Label
    Friend WithEvents Label93 As System.Windows.Forms.Label
    Friend WithEvents Label136 As System.Windows.Forms.Label
    Friend WithEvents Label92 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonCircPlusBar As RENLEVO1.SplitButton
    Friend WithEvents Label91 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonCircPlus As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonCircXCross As RENLEVO1.SplitButton
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonCircX As RENLEVO1.SplitButton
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
    Friend WithEvents SymbolButtonSquirc As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonQuadrantUR As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonCircDot As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonQuadrantLR As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonPlus As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonZigLeftTop As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonCirc As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonZigTopRight As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonSquareVert As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonQuadrantLL As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonPlusRound As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonZigBottomLeft As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonPlusMinRound As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonQuadrantUL As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonPlusRounded As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonZigRightBottom As RENLEVO1.SplitButton
    Friend WithEvents Label99 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label100 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label101 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label102 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonRectVertRounded As RENLEVO1.SplitButton
    Friend WithEvents Label103 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonRectHorz As RENLEVO1.SplitButton
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonRectVert As RENLEVO1.SplitButton
    Friend WithEvents Label105 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonDiamondRounded As RENLEVO1.SplitButton
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label106 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label110 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonXCrossRounded As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonQuadrantAxisU As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonQuadrantAxisR As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonXCrossMinRound As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonQuadrantOverlapU As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonQuadrantOverlapR As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonXCrossRound As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonQuadrantAxisD As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonDiamondRound As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonQuadrantOverlapL As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonQuadrantAxisL As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonQuadrantOverlapD As RENLEVO1.SplitButton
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
    Friend WithEvents SymbolButtonHorzR2rsharped As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHalfURased As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonXCross As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHalfUrasedAlt As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHorzR3rsharped As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHalfRrasedAlt As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHorzMarrowedRight As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHalfLRased As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHorzR1rsharped As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHalfDrasedAlt As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHorzRarrowedLeft As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHalfDRased As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHorzMarrowedLeft As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHalfLrasedAlt As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHorzRarrowedRight As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHalfRRased As RENLEVO1.SplitButton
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
    Friend WithEvents SymbolButtonVertRarrowedDown As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonVertRoundRased As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHorzR3rased As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonVertRrased As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonVertRarrowedUp As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonVertRimmedArrowDownRound As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHorzR2rased As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonVertWire As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonVertRtriangled As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonVertRectRased As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonVertMinArrowUp As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonVertRimmedArrowUpRound As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHorzR1rased As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonVertRsharped As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonVertMinArrowDown As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonHorzWire As RENLEVO1.SplitButton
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
    Friend WithEvents FormatTimer As System.Windows.Forms.Timer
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
    Friend WithEvents MultiplePanel As RENLEVO1.PanelNC
    Friend WithEvents PanelNC9 As RENLEVO1.PanelNC
    Friend WithEvents PanelNC10 As RENLEVO1.PanelNC
    Friend WithEvents FormatSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelBlueBorder3 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelNC17 As RENLEVO1.PanelNC
    Friend WithEvents RichTextBox_Notes As System.Windows.Forms.RichTextBox
    Friend WithEvents SingleBasePanel As RENLEVO1.PanelNC
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents HeadingUnderline2 As RENLEVO1.HeadingUnderline
    Friend WithEvents PanelNC12 As RENLEVO1.PanelNC
    Friend WithEvents MutipleRadio As RENLEVO1.RadioButtonNC
    Friend WithEvents SingleBaseRadio As RENLEVO1.RadioButtonNC
    Friend WithEvents HeadingUnderline3 As RENLEVO1.HeadingUnderline
    Friend WithEvents UseGroupPropsRadio As RENLEVO1.RadioButtonNC
    Friend WithEvents GroupFormatPanel As RENLEVO1.PanelNC
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonPolygon3 As RENLEVO1.SplitButton
    Friend WithEvents HeadingUnderline4 As RENLEVO1.HeadingUnderline
    Friend WithEvents Btn_ChangeAll As RENLEVO1.ButtonNC
    Friend WithEvents Panel_SymbolSize As RENLEVO1.PanelNC
    Friend WithEvents HeadingUnderline5 As RENLEVO1.HeadingUnderline
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents XRadiusMaxNC As RENLEVO1.SpinBoxNC
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents XRadiusMinNC As RENLEVO1.SpinBoxNC
    Friend WithEvents PanelMenuStrip As RENLEVO1.PanelNC
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Menu_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnOpenExistingRenlevoFillFormatScreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSaveAsNewRenlevoFillFormatScreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnInitializeAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnOpenExistingRenlevoScreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSaveAsNewRenlevoFormatScreen As System.Windows.Forms.ToolStripMenuItem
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

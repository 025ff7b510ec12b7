' Builds a symbol-format dialog: a File menu at the top, a bottom bar with OK, Cancel and two copy
' buttons, and a splitter. The splitter's left pane holds the format-source radios, the radius
' spin boxes and read-only notes; the right pane holds three stacked source panels.
' InitializeComponent only creates and places the controls and wires three events. Load runs
' SetupForm, and each FormatTimer tick disables the timer before calling InitializeButtons. The
' state fields declared after the controls are never assigned here, so they hold their type
' defaults until other code sets them.
Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class SymbolFormatFrm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Back panel for the three source panels; it is docked Fill inside PanelBlueBorder1, so it
    ''' covers the whole right pane of the splitter except the 1-pixel padding.
    ''' </summary>
    Friend WithEvents PanelFormBack1 As RENLEVO1.PanelFormBack
    ''' <summary>
    ''' Its Padding of 1 leaves a 1-pixel rim around the docked PanelFormBack1, which draws the
    ''' border; it sits in Panel2 of FormatSplitContainer.
    ''' </summary>
    Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
    ''' <summary>
    ''' Bottom bar, 45 px high and docked Bottom. Its buttons use fixed Bounds and no anchoring, so
    ''' widening the form past its 800-px client width leaves OK (x 520) and Cancel (x 640) where
    ''' they are.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' DialogResult Cancel plus the form's CancelButton means Escape or a click ends a ShowDialog
    ''' call with Cancel and no handler code.
    ''' </summary>
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    ''' <summary>
    ''' DialogResult OK closes a modal showing of the form, and as AcceptButton it also responds to
    ''' Enter, unless the focused control consumes Enter first.
    ''' </summary>
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    ''' <summary>
    ''' The symbol buttons, one per shape; declaration order means nothing at run time. Code that
    ''' needs them in sequence goes through CreateSplitButtons, which puts them in symbol index order.
    ''' </summary>
    Friend WithEvents SymbolButtonDiamond As RENLEVO1.SplitButton
    ''' <summary>
    ''' Every tab page uses the same grid: three columns at x 8, 198 and 388, rows 40 px apart from
    ''' y 8, buttons 50 by 32. For example, the fourteenth button placed on the first page (position
    ''' 13) lands in row 13 \ 3 = 4 and column 13 Mod 3 = 1, giving x 198, y 8 + 4 × 40 = 168, which
    ''' is where TriangleUp's neighbour HexagonUToR sits.
    ''' </summary>
    Friend WithEvents SymbolButtonTriangleUp As RENLEVO1.SplitButton
    Friend WithEvents SymbolButtonPentagonUToR As RENLEVO1.SplitButton
    ''' <summary>
    ''' The numbered labels are paired with buttons only by position, never by name. Each label sits
    ''' 56 px right of and 6 px below its button on the same panel, so Label137 at (64, 14) captions
    ''' the Diamond button at (8, 8). Their text is not set here.
    ''' </summary>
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
    ''' Created with _components, so disposing that container also disposes the timer. Enabled is
    ''' not set here, so it stays off until something starts it. The Tick lambda switches it off
    ''' before calling InitializeButtons, so each start yields one call instead of a repeat every
    ''' Interval. InitializeButtons receives the timer, not the form, as sender.
    ''' </summary>
    Friend WithEvents FormatTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' A 2-px strip docked Top inside the bottom bar. It is added last there, so it takes the top
    ''' edge above the buttons, whose fixed y of 5 keeps them clear of it.
    ''' </summary>
    Friend WithEvents HeadingUnderline1 As RENLEVO1.HeadingUnderline
    ''' <summary>
    ''' Holds five pages, each with one AutoScroll panel docked Fill. A page whose button grid
    ''' (bottom edge at y 280) is taller than the visible page gets a scroll bar instead of
    ''' clipping.
    ''' </summary>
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
    ''' <summary>
    ''' PanelNC7, PanelNC9 and PanelNC10 are hidden and hold no children here. Hidden docked
    ''' controls take no space, so adding them to the left pane does not shift the other panels
    ''' there.
    ''' </summary>
    Friend WithEvents PanelNC7 As RENLEVO1.PanelNC
    ''' <summary>
    ''' Holds TabControlNC1 and is docked Fill in PanelFormBack1 alongside GroupFormatPanel. Because
    ''' it comes first in that AddRange, it is frontmost in z-order, so it covers GroupFormatPanel
    ''' whenever both are visible.
    ''' </summary>
    Friend WithEvents MultiplePanel As RENLEVO1.PanelNC
    Friend WithEvents PanelNC9 As RENLEVO1.PanelNC
    Friend WithEvents PanelNC10 As RENLEVO1.PanelNC
    ''' <summary>
    ''' Docked Fill and added to the form before Panel1 (Bottom) and PanelMenuStrip (Top). WinForms
    ''' docks in reverse z-order, so the menu panel and bottom bar claim their edges first and the
    ''' splitter fills what remains. Reordering that AddRange would let the splitter sit under them.
    ''' SplitterDistance 200 fits the 180-px-wide left-pane controls at x 8.
    ''' </summary>
    Friend WithEvents FormatSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelBlueBorder3 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelNC17 As RENLEVO1.PanelNC
    ''' <summary>
    ''' Read-only and docked Fill inside a 1-px bordered panel. Its height is whatever the left pane
    ''' has left after PanelNC12 and Panel_SymbolSize (110 px each) dock to the top, since those
    ''' come later in that AddRange and are docked first.
    ''' </summary>
    Friend WithEvents RichTextBox_Notes As System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' Docked Top at 36 px and last in PanelFormBack1's AddRange, so it is docked first and the two
    ''' Fill panels start below it.
    ''' </summary>
    Friend WithEvents SingleBasePanel As RENLEVO1.PanelNC
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents HeadingUnderline2 As RENLEVO1.HeadingUnderline
    Friend WithEvents PanelNC12 As RENLEVO1.PanelNC
    ''' <summary>
    ''' The three source radios sit in PanelNC12 under HeadingUnderline3, stacked 24 px apart at y
    ''' 32, 56 and 80, with this one last.
    ''' </summary>
    Friend WithEvents MutipleRadio As RENLEVO1.RadioButtonNC
    Friend WithEvents SingleBaseRadio As RENLEVO1.RadioButtonNC
    Friend WithEvents HeadingUnderline3 As RENLEVO1.HeadingUnderline
    Friend WithEvents UseGroupPropsRadio As RENLEVO1.RadioButtonNC
    ''' <summary>
    ''' Holds only a heading label and underline here. It shares the Fill area of PanelFormBack1
    ''' with MultiplePanel.
    ''' </summary>
    Friend WithEvents GroupFormatPanel As RENLEVO1.PanelNC
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SymbolButtonPolygon3 As RENLEVO1.SplitButton
    Friend WithEvents HeadingUnderline4 As RENLEVO1.HeadingUnderline
    ''' <summary>
    ''' Placed at x 176 in the bottom bar, right of Btn_CopyToDefaults at x 8. Both are 160 by 35.
    ''' </summary>
    Friend WithEvents Btn_ChangeAll As RENLEVO1.ButtonNC
    Friend WithEvents Panel_SymbolSize As RENLEVO1.PanelNC
    Friend WithEvents HeadingUnderline5 As RENLEVO1.HeadingUnderline
    Friend WithEvents Label4 As System.Windows.Forms.Label
    ''' <summary>
    ''' The max and min radius boxes share OnRadiusValueChanged, so that handler runs for either
    ''' box. If it needs to know which one changed, it has to check sender.
    ''' </summary>
    Friend WithEvents XRadiusMaxNC As RENLEVO1.SpinBoxNC
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents XRadiusMinNC As RENLEVO1.SpinBoxNC
    Friend WithEvents PanelMenuStrip As RENLEVO1.PanelNC
    ''' <summary>
    ''' Docked Fill inside the 26-px PanelMenuStrip rather than directly on the form, and registered
    ''' as the form's MainMenuStrip.
    ''' </summary>
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    ''' <summary>
    ''' The dropdown order is set by the AddRange in InitializeComponent, not by declaration order.
    ''' It runs: symbol open and save, initialize-all, a separator, fill open and save, a separator,
    ''' then the factory-load item.
    ''' </summary>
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
    ''' InitializeComponent assigns none of the state fields from here through _formatButtons. Each
    ''' starts at its type's default (False, 0 or Nothing) until other code sets it.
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

    Private _displayMode As Integer
    Private _rowCount As Integer

    ''' <summary>
    ''' No array is allocated here, so this field stays Nothing until assigned. Any code that
    ''' indexes it before then would throw.
    ''' </summary>
    Private _formatButtons() As RENLEVO1.SplitButton

    ''' <summary>
    ''' Creates the controls the form's code uses. The menu (File) holds the symbol and fill file
    ''' items and the factory reset; the left of the splitter the format-source radios, the radius
    ''' spin boxes and the notes; the right the three source panels, the Multiple one with the 102
    ''' symbol split buttons (each with a caption label) on five tab pages.
    ''' </summary>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.PanelFormBack1 = New RENLEVO1.PanelFormBack()
        Me.PanelFormBack1.Name = "PanelFormBack1"
        Me.PanelBlueBorder1 = New RENLEVO1.PanelBlueBorder()
        Me.PanelBlueBorder1.Name = "PanelBlueBorder1"
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel1.Name = "Panel1"
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_OK.Name = "Btn_OK"
        Me.SymbolButtonDiamond = New RENLEVO1.SplitButton()
        Me.SymbolButtonDiamond.Name = "SymbolButtonDiamond"
        Me.SymbolButtonTriangleUp = New RENLEVO1.SplitButton()
        Me.SymbolButtonTriangleUp.Name = "SymbolButtonTriangleUp"
        Me.SymbolButtonPentagonUToR = New RENLEVO1.SplitButton()
        Me.SymbolButtonPentagonUToR.Name = "SymbolButtonPentagonUToR"
        Me.Label137 = New System.Windows.Forms.Label()
        Me.Label137.Name = "Label137"
        Me.SymbolButtonTriangleLR = New RENLEVO1.SplitButton()
        Me.SymbolButtonTriangleLR.Name = "SymbolButtonTriangleLR"
        Me.Label138 = New System.Windows.Forms.Label()
        Me.Label138.Name = "Label138"
        Me.SymbolButtonTriangleDR = New RENLEVO1.SplitButton()
        Me.SymbolButtonTriangleDR.Name = "SymbolButtonTriangleDR"
        Me.Label139 = New System.Windows.Forms.Label()
        Me.Label139.Name = "Label139"
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label41.Name = "Label41"
        Me.Label140 = New System.Windows.Forms.Label()
        Me.Label140.Name = "Label140"
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label45.Name = "Label45"
        Me.SymbolButtonBarD = New RENLEVO1.SplitButton()
        Me.SymbolButtonBarD.Name = "SymbolButtonBarD"
        Me.SymbolButtonTriangleDL = New RENLEVO1.SplitButton()
        Me.SymbolButtonTriangleDL.Name = "SymbolButtonTriangleDL"
        Me.SymbolButtonBarR = New RENLEVO1.SplitButton()
        Me.SymbolButtonBarR.Name = "SymbolButtonBarR"
        Me.SymbolButtonTriangleUL = New RENLEVO1.SplitButton()
        Me.SymbolButtonTriangleUL.Name = "SymbolButtonTriangleUL"
        Me.SymbolButtonBarU = New RENLEVO1.SplitButton()
        Me.SymbolButtonBarU.Name = "SymbolButtonBarU"
        Me.SymbolButtonPentagonRToD = New RENLEVO1.SplitButton()
        Me.SymbolButtonPentagonRToD.Name = "SymbolButtonPentagonRToD"
        Me.SymbolButtonBarL = New RENLEVO1.SplitButton()
        Me.SymbolButtonBarL.Name = "SymbolButtonBarL"
        Me.SymbolButtonHexagonLToU = New RENLEVO1.SplitButton()
        Me.SymbolButtonHexagonLToU.Name = "SymbolButtonHexagonLToU"
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label44.Name = "Label44"
        Me.SymbolButtonTriangleLL = New RENLEVO1.SplitButton()
        Me.SymbolButtonTriangleLL.Name = "SymbolButtonTriangleLL"
        Me.Label123 = New System.Windows.Forms.Label()
        Me.Label123.Name = "Label123"
        Me.SymbolButtonTriangleDown = New RENLEVO1.SplitButton()
        Me.SymbolButtonTriangleDown.Name = "SymbolButtonTriangleDown"
        Me.Label126 = New System.Windows.Forms.Label()
        Me.Label126.Name = "Label126"
        Me.SymbolButtonHexagonUToR = New RENLEVO1.SplitButton()
        Me.SymbolButtonHexagonUToR.Name = "SymbolButtonHexagonUToR"
        Me.Label128 = New System.Windows.Forms.Label()
        Me.Label128.Name = "Label128"
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label36.Name = "Label36"
        Me.Label129 = New System.Windows.Forms.Label()
        Me.Label129.Name = "Label129"
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label37.Name = "Label37"
        Me.Label130 = New System.Windows.Forms.Label()
        Me.Label130.Name = "Label130"
        Me.SymbolButtonTriangleDD = New RENLEVO1.SplitButton()
        Me.SymbolButtonTriangleDD.Name = "SymbolButtonTriangleDD"
        Me.Label131 = New System.Windows.Forms.Label()
        Me.Label131.Name = "Label131"
        Me.SymbolButtonTriangleUR = New RENLEVO1.SplitButton()
        Me.SymbolButtonTriangleUR.Name = "SymbolButtonTriangleUR"
        Me.Label132 = New System.Windows.Forms.Label()
        Me.Label132.Name = "Label132"
        Me.SymbolButtonPentagonDToL = New RENLEVO1.SplitButton()
        Me.SymbolButtonPentagonDToL.Name = "SymbolButtonPentagonDToL"
        Me.SymbolButtonCurveHarpoonU = New RENLEVO1.SplitButton()
        Me.SymbolButtonCurveHarpoonU.Name = "SymbolButtonCurveHarpoonU"
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label33.Name = "Label33"
        Me.SymbolButtonCurveHarpoonL = New RENLEVO1.SplitButton()
        Me.SymbolButtonCurveHarpoonL.Name = "SymbolButtonCurveHarpoonL"
        Me.SymbolButtonHexagonDToL = New RENLEVO1.SplitButton()
        Me.SymbolButtonHexagonDToL.Name = "SymbolButtonHexagonDToL"
        Me.SymbolButtonCurveR = New RENLEVO1.SplitButton()
        Me.SymbolButtonCurveR.Name = "SymbolButtonCurveR"
        Me.SymbolButtonPentagonLToU = New RENLEVO1.SplitButton()
        Me.SymbolButtonPentagonLToU.Name = "SymbolButtonPentagonLToU"
        Me.SymbolButtonCurveL = New RENLEVO1.SplitButton()
        Me.SymbolButtonCurveL.Name = "SymbolButtonCurveL"
        Me.SymbolButtonTriangleRight = New RENLEVO1.SplitButton()
        Me.SymbolButtonTriangleRight.Name = "SymbolButtonTriangleRight"
        Me.SymbolButtonCurveU = New RENLEVO1.SplitButton()
        Me.SymbolButtonCurveU.Name = "SymbolButtonCurveU"
        Me.SymbolButtonTriangleLeft = New RENLEVO1.SplitButton()
        Me.SymbolButtonTriangleLeft.Name = "SymbolButtonTriangleLeft"
        Me.SymbolButtonCurveHarpoonR = New RENLEVO1.SplitButton()
        Me.SymbolButtonCurveHarpoonR.Name = "SymbolButtonCurveHarpoonR"
        Me.SymbolButtonHexagonRToD = New RENLEVO1.SplitButton()
        Me.SymbolButtonHexagonRToD.Name = "SymbolButtonHexagonRToD"
        Me.SymbolButtonCurveHarpoonD = New RENLEVO1.SplitButton()
        Me.SymbolButtonCurveHarpoonD.Name = "SymbolButtonCurveHarpoonD"
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label32.Name = "Label32"
        Me.SymbolButtonCurveD = New RENLEVO1.SplitButton()
        Me.SymbolButtonCurveD.Name = "SymbolButtonCurveD"
        Me.SymbolButtonTriangleDU = New RENLEVO1.SplitButton()
        Me.SymbolButtonTriangleDU.Name = "SymbolButtonTriangleDU"
        Me.Label133 = New System.Windows.Forms.Label()
        Me.Label133.Name = "Label133"
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label17.Name = "Label17"
        Me.Label134 = New System.Windows.Forms.Label()
        Me.Label134.Name = "Label134"
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label19.Name = "Label19"
        Me.Label135 = New System.Windows.Forms.Label()
        Me.Label135.Name = "Label135"
        Me.Label93 = New System.Windows.Forms.Label()
        Me.Label93.Name = "Label93"
        Me.Label136 = New System.Windows.Forms.Label()
        Me.Label136.Name = "Label136"
        Me.Label92 = New System.Windows.Forms.Label()
        Me.Label92.Name = "Label92"
        Me.SymbolButtonCircPlusBar = New RENLEVO1.SplitButton()
        Me.SymbolButtonCircPlusBar.Name = "SymbolButtonCircPlusBar"
        Me.Label91 = New System.Windows.Forms.Label()
        Me.Label91.Name = "Label91"
        Me.SymbolButtonCircPlus = New RENLEVO1.SplitButton()
        Me.SymbolButtonCircPlus.Name = "SymbolButtonCircPlus"
        Me.SymbolButtonCircXCross = New RENLEVO1.SplitButton()
        Me.SymbolButtonCircXCross.Name = "SymbolButtonCircXCross"
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label35.Name = "Label35"
        Me.Label88 = New System.Windows.Forms.Label()
        Me.Label88.Name = "Label88"
        Me.SymbolButtonCircX = New RENLEVO1.SplitButton()
        Me.SymbolButtonCircX.Name = "SymbolButtonCircX"
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label30.Name = "Label30"
        Me.Label89 = New System.Windows.Forms.Label()
        Me.Label89.Name = "Label89"
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label29.Name = "Label29"
        Me.Label90 = New System.Windows.Forms.Label()
        Me.Label90.Name = "Label90"
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label28.Name = "Label28"
        Me.Label94 = New System.Windows.Forms.Label()
        Me.Label94.Name = "Label94"
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label25.Name = "Label25"
        Me.Label95 = New System.Windows.Forms.Label()
        Me.Label95.Name = "Label95"
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label39.Name = "Label39"
        Me.Label96 = New System.Windows.Forms.Label()
        Me.Label96.Name = "Label96"
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label38.Name = "Label38"
        Me.Label97 = New System.Windows.Forms.Label()
        Me.Label97.Name = "Label97"
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label34.Name = "Label34"
        Me.Label98 = New System.Windows.Forms.Label()
        Me.Label98.Name = "Label98"
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label31.Name = "Label31"
        Me.SymbolButtonSquirc = New RENLEVO1.SplitButton()
        Me.SymbolButtonSquirc.Name = "SymbolButtonSquirc"
        Me.SymbolButtonQuadrantUR = New RENLEVO1.SplitButton()
        Me.SymbolButtonQuadrantUR.Name = "SymbolButtonQuadrantUR"
        Me.SymbolButtonCircDot = New RENLEVO1.SplitButton()
        Me.SymbolButtonCircDot.Name = "SymbolButtonCircDot"
        Me.SymbolButtonQuadrantLR = New RENLEVO1.SplitButton()
        Me.SymbolButtonQuadrantLR.Name = "SymbolButtonQuadrantLR"
        Me.SymbolButtonPlus = New RENLEVO1.SplitButton()
        Me.SymbolButtonPlus.Name = "SymbolButtonPlus"
        Me.SymbolButtonZigLeftTop = New RENLEVO1.SplitButton()
        Me.SymbolButtonZigLeftTop.Name = "SymbolButtonZigLeftTop"
        Me.SymbolButtonCirc = New RENLEVO1.SplitButton()
        Me.SymbolButtonCirc.Name = "SymbolButtonCirc"
        Me.SymbolButtonZigTopRight = New RENLEVO1.SplitButton()
        Me.SymbolButtonZigTopRight.Name = "SymbolButtonZigTopRight"
        Me.SymbolButtonSquareVert = New RENLEVO1.SplitButton()
        Me.SymbolButtonSquareVert.Name = "SymbolButtonSquareVert"
        Me.SymbolButtonQuadrantLL = New RENLEVO1.SplitButton()
        Me.SymbolButtonQuadrantLL.Name = "SymbolButtonQuadrantLL"
        Me.SymbolButtonPlusRound = New RENLEVO1.SplitButton()
        Me.SymbolButtonPlusRound.Name = "SymbolButtonPlusRound"
        Me.SymbolButtonZigBottomLeft = New RENLEVO1.SplitButton()
        Me.SymbolButtonZigBottomLeft.Name = "SymbolButtonZigBottomLeft"
        Me.SymbolButtonPlusMinRound = New RENLEVO1.SplitButton()
        Me.SymbolButtonPlusMinRound.Name = "SymbolButtonPlusMinRound"
        Me.SymbolButtonQuadrantUL = New RENLEVO1.SplitButton()
        Me.SymbolButtonQuadrantUL.Name = "SymbolButtonQuadrantUL"
        Me.SymbolButtonPlusRounded = New RENLEVO1.SplitButton()
        Me.SymbolButtonPlusRounded.Name = "SymbolButtonPlusRounded"
        Me.SymbolButtonZigRightBottom = New RENLEVO1.SplitButton()
        Me.SymbolButtonZigRightBottom.Name = "SymbolButtonZigRightBottom"
        Me.Label99 = New System.Windows.Forms.Label()
        Me.Label99.Name = "Label99"
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label54.Name = "Label54"
        Me.Label100 = New System.Windows.Forms.Label()
        Me.Label100.Name = "Label100"
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label53.Name = "Label53"
        Me.Label101 = New System.Windows.Forms.Label()
        Me.Label101.Name = "Label101"
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label52.Name = "Label52"
        Me.Label102 = New System.Windows.Forms.Label()
        Me.Label102.Name = "Label102"
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label49.Name = "Label49"
        Me.SymbolButtonRectVertRounded = New RENLEVO1.SplitButton()
        Me.SymbolButtonRectVertRounded.Name = "SymbolButtonRectVertRounded"
        Me.Label103 = New System.Windows.Forms.Label()
        Me.Label103.Name = "Label103"
        Me.SymbolButtonRectHorz = New RENLEVO1.SplitButton()
        Me.SymbolButtonRectHorz.Name = "SymbolButtonRectHorz"
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label48.Name = "Label48"
        Me.SymbolButtonRectVert = New RENLEVO1.SplitButton()
        Me.SymbolButtonRectVert.Name = "SymbolButtonRectVert"
        Me.Label105 = New System.Windows.Forms.Label()
        Me.Label105.Name = "Label105"
        Me.SymbolButtonDiamondRounded = New RENLEVO1.SplitButton()
        Me.SymbolButtonDiamondRounded.Name = "SymbolButtonDiamondRounded"
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label46.Name = "Label46"
        Me.Label106 = New System.Windows.Forms.Label()
        Me.Label106.Name = "Label106"
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label40.Name = "Label40"
        Me.Label110 = New System.Windows.Forms.Label()
        Me.Label110.Name = "Label110"
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label27.Name = "Label27"
        Me.SymbolButtonXCrossRounded = New RENLEVO1.SplitButton()
        Me.SymbolButtonXCrossRounded.Name = "SymbolButtonXCrossRounded"
        Me.SymbolButtonQuadrantAxisU = New RENLEVO1.SplitButton()
        Me.SymbolButtonQuadrantAxisU.Name = "SymbolButtonQuadrantAxisU"
        Me.SymbolButtonQuadrantAxisR = New RENLEVO1.SplitButton()
        Me.SymbolButtonQuadrantAxisR.Name = "SymbolButtonQuadrantAxisR"
        Me.SymbolButtonXCrossMinRound = New RENLEVO1.SplitButton()
        Me.SymbolButtonXCrossMinRound.Name = "SymbolButtonXCrossMinRound"
        Me.SymbolButtonQuadrantOverlapU = New RENLEVO1.SplitButton()
        Me.SymbolButtonQuadrantOverlapU.Name = "SymbolButtonQuadrantOverlapU"
        Me.SymbolButtonQuadrantOverlapR = New RENLEVO1.SplitButton()
        Me.SymbolButtonQuadrantOverlapR.Name = "SymbolButtonQuadrantOverlapR"
        Me.SymbolButtonXCrossRound = New RENLEVO1.SplitButton()
        Me.SymbolButtonXCrossRound.Name = "SymbolButtonXCrossRound"
        Me.SymbolButtonQuadrantAxisD = New RENLEVO1.SplitButton()
        Me.SymbolButtonQuadrantAxisD.Name = "SymbolButtonQuadrantAxisD"
        Me.SymbolButtonDiamondRound = New RENLEVO1.SplitButton()
        Me.SymbolButtonDiamondRound.Name = "SymbolButtonDiamondRound"
        Me.SymbolButtonQuadrantOverlapL = New RENLEVO1.SplitButton()
        Me.SymbolButtonQuadrantOverlapL.Name = "SymbolButtonQuadrantOverlapL"
        Me.SymbolButtonQuadrantAxisL = New RENLEVO1.SplitButton()
        Me.SymbolButtonQuadrantAxisL.Name = "SymbolButtonQuadrantAxisL"
        Me.SymbolButtonQuadrantOverlapD = New RENLEVO1.SplitButton()
        Me.SymbolButtonQuadrantOverlapD.Name = "SymbolButtonQuadrantOverlapD"
        Me.Label112 = New System.Windows.Forms.Label()
        Me.Label112.Name = "Label112"
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label63.Name = "Label63"
        Me.Label114 = New System.Windows.Forms.Label()
        Me.Label114.Name = "Label114"
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label62.Name = "Label62"
        Me.Label115 = New System.Windows.Forms.Label()
        Me.Label115.Name = "Label115"
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label61.Name = "Label61"
        Me.Label116 = New System.Windows.Forms.Label()
        Me.Label116.Name = "Label116"
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label60.Name = "Label60"
        Me.Label117 = New System.Windows.Forms.Label()
        Me.Label117.Name = "Label117"
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label59.Name = "Label59"
        Me.Label119 = New System.Windows.Forms.Label()
        Me.Label119.Name = "Label119"
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label58.Name = "Label58"
        Me.Label120 = New System.Windows.Forms.Label()
        Me.Label120.Name = "Label120"
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label57.Name = "Label57"
        Me.Label121 = New System.Windows.Forms.Label()
        Me.Label121.Name = "Label121"
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label55.Name = "Label55"
        Me.SymbolButtonHorzR2rsharped = New RENLEVO1.SplitButton()
        Me.SymbolButtonHorzR2rsharped.Name = "SymbolButtonHorzR2rsharped"
        Me.SymbolButtonHalfURased = New RENLEVO1.SplitButton()
        Me.SymbolButtonHalfURased.Name = "SymbolButtonHalfURased"
        Me.SymbolButtonXCross = New RENLEVO1.SplitButton()
        Me.SymbolButtonXCross.Name = "SymbolButtonXCross"
        Me.SymbolButtonHalfUrasedAlt = New RENLEVO1.SplitButton()
        Me.SymbolButtonHalfUrasedAlt.Name = "SymbolButtonHalfUrasedAlt"
        Me.SymbolButtonHorzR3rsharped = New RENLEVO1.SplitButton()
        Me.SymbolButtonHorzR3rsharped.Name = "SymbolButtonHorzR3rsharped"
        Me.SymbolButtonHalfRrasedAlt = New RENLEVO1.SplitButton()
        Me.SymbolButtonHalfRrasedAlt.Name = "SymbolButtonHalfRrasedAlt"
        Me.SymbolButtonHorzMarrowedRight = New RENLEVO1.SplitButton()
        Me.SymbolButtonHorzMarrowedRight.Name = "SymbolButtonHorzMarrowedRight"
        Me.SymbolButtonHalfLRased = New RENLEVO1.SplitButton()
        Me.SymbolButtonHalfLRased.Name = "SymbolButtonHalfLRased"
        Me.SymbolButtonHorzR1rsharped = New RENLEVO1.SplitButton()
        Me.SymbolButtonHorzR1rsharped.Name = "SymbolButtonHorzR1rsharped"
        Me.SymbolButtonHalfDrasedAlt = New RENLEVO1.SplitButton()
        Me.SymbolButtonHalfDrasedAlt.Name = "SymbolButtonHalfDrasedAlt"
        Me.SymbolButtonHorzRarrowedLeft = New RENLEVO1.SplitButton()
        Me.SymbolButtonHorzRarrowedLeft.Name = "SymbolButtonHorzRarrowedLeft"
        Me.SymbolButtonHalfDRased = New RENLEVO1.SplitButton()
        Me.SymbolButtonHalfDRased.Name = "SymbolButtonHalfDRased"
        Me.SymbolButtonHorzMarrowedLeft = New RENLEVO1.SplitButton()
        Me.SymbolButtonHorzMarrowedLeft.Name = "SymbolButtonHorzMarrowedLeft"
        Me.SymbolButtonHalfLrasedAlt = New RENLEVO1.SplitButton()
        Me.SymbolButtonHalfLrasedAlt.Name = "SymbolButtonHalfLrasedAlt"
        Me.SymbolButtonHorzRarrowedRight = New RENLEVO1.SplitButton()
        Me.SymbolButtonHorzRarrowedRight.Name = "SymbolButtonHorzRarrowedRight"
        Me.SymbolButtonHalfRRased = New RENLEVO1.SplitButton()
        Me.SymbolButtonHalfRRased.Name = "SymbolButtonHalfRRased"
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label64.Name = "Label64"
        Me.Label87 = New System.Windows.Forms.Label()
        Me.Label87.Name = "Label87"
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label65.Name = "Label65"
        Me.Label86 = New System.Windows.Forms.Label()
        Me.Label86.Name = "Label86"
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label66.Name = "Label66"
        Me.Label85 = New System.Windows.Forms.Label()
        Me.Label85.Name = "Label85"
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label67.Name = "Label67"
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label84.Name = "Label84"
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Label68.Name = "Label68"
        Me.Label83 = New System.Windows.Forms.Label()
        Me.Label83.Name = "Label83"
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label69.Name = "Label69"
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label82.Name = "Label82"
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label70.Name = "Label70"
        Me.Label81 = New System.Windows.Forms.Label()
        Me.Label81.Name = "Label81"
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label71.Name = "Label71"
        Me.Label80 = New System.Windows.Forms.Label()
        Me.Label80.Name = "Label80"
        Me.SymbolButtonVertRarrowedDown = New RENLEVO1.SplitButton()
        Me.SymbolButtonVertRarrowedDown.Name = "SymbolButtonVertRarrowedDown"
        Me.SymbolButtonVertRoundRased = New RENLEVO1.SplitButton()
        Me.SymbolButtonVertRoundRased.Name = "SymbolButtonVertRoundRased"
        Me.SymbolButtonHorzR3rased = New RENLEVO1.SplitButton()
        Me.SymbolButtonHorzR3rased.Name = "SymbolButtonHorzR3rased"
        Me.SymbolButtonVertRrased = New RENLEVO1.SplitButton()
        Me.SymbolButtonVertRrased.Name = "SymbolButtonVertRrased"
        Me.SymbolButtonVertRarrowedUp = New RENLEVO1.SplitButton()
        Me.SymbolButtonVertRarrowedUp.Name = "SymbolButtonVertRarrowedUp"
        Me.SymbolButtonVertRimmedArrowDownRound = New RENLEVO1.SplitButton()
        Me.SymbolButtonVertRimmedArrowDownRound.Name = "SymbolButtonVertRimmedArrowDownRound"
        Me.SymbolButtonHorzR2rased = New RENLEVO1.SplitButton()
        Me.SymbolButtonHorzR2rased.Name = "SymbolButtonHorzR2rased"
        Me.SymbolButtonVertWire = New RENLEVO1.SplitButton()
        Me.SymbolButtonVertWire.Name = "SymbolButtonVertWire"
        Me.SymbolButtonVertRtriangled = New RENLEVO1.SplitButton()
        Me.SymbolButtonVertRtriangled.Name = "SymbolButtonVertRtriangled"
        Me.SymbolButtonVertRectRased = New RENLEVO1.SplitButton()
        Me.SymbolButtonVertRectRased.Name = "SymbolButtonVertRectRased"
        Me.SymbolButtonVertMinArrowUp = New RENLEVO1.SplitButton()
        Me.SymbolButtonVertMinArrowUp.Name = "SymbolButtonVertMinArrowUp"
        Me.SymbolButtonVertRimmedArrowUpRound = New RENLEVO1.SplitButton()
        Me.SymbolButtonVertRimmedArrowUpRound.Name = "SymbolButtonVertRimmedArrowUpRound"
        Me.SymbolButtonHorzR1rased = New RENLEVO1.SplitButton()
        Me.SymbolButtonHorzR1rased.Name = "SymbolButtonHorzR1rased"
        Me.SymbolButtonVertRsharped = New RENLEVO1.SplitButton()
        Me.SymbolButtonVertRsharped.Name = "SymbolButtonVertRsharped"
        Me.SymbolButtonVertMinArrowDown = New RENLEVO1.SplitButton()
        Me.SymbolButtonVertMinArrowDown.Name = "SymbolButtonVertMinArrowDown"
        Me.SymbolButtonHorzWire = New RENLEVO1.SplitButton()
        Me.SymbolButtonHorzWire.Name = "SymbolButtonHorzWire"
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Label72.Name = "Label72"
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label79.Name = "Label79"
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label73.Name = "Label73"
        Me.Label78 = New System.Windows.Forms.Label()
        Me.Label78.Name = "Label78"
        Me.Label74 = New System.Windows.Forms.Label()
        Me.Label74.Name = "Label74"
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label77.Name = "Label77"
        Me.Label75 = New System.Windows.Forms.Label()
        Me.Label75.Name = "Label75"
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Label76.Name = "Label76"
        Me.FormatTimer = New System.Windows.Forms.Timer(Me._components)
        Me.HeadingUnderline1 = New RENLEVO1.HeadingUnderline()
        Me.HeadingUnderline1.Name = "HeadingUnderline1"
        Me.TabControlNC1 = New RENLEVO1.TabControlNC()
        Me.TabControlNC1.Name = "TabControlNC1"
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage2.Name = "TabPage2"
        Me.PanelNC2 = New RENLEVO1.PanelNC()
        Me.PanelNC2.Name = "PanelNC2"
        Me.PanelNC3 = New RENLEVO1.PanelNC()
        Me.PanelNC3.Name = "PanelNC3"
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage3.Name = "TabPage3"
        Me.PanelNC4 = New RENLEVO1.PanelNC()
        Me.PanelNC4.Name = "PanelNC4"
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage4.Name = "TabPage4"
        Me.PanelNC5 = New RENLEVO1.PanelNC()
        Me.PanelNC5.Name = "PanelNC5"
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage5.Name = "TabPage5"
        Me.PanelNC6 = New RENLEVO1.PanelNC()
        Me.PanelNC6.Name = "PanelNC6"
        Me.PanelNC7 = New RENLEVO1.PanelNC()
        Me.PanelNC7.Name = "PanelNC7"
        Me.MultiplePanel = New RENLEVO1.PanelNC()
        Me.MultiplePanel.Name = "MultiplePanel"
        Me.PanelNC9 = New RENLEVO1.PanelNC()
        Me.PanelNC9.Name = "PanelNC9"
        Me.PanelNC10 = New RENLEVO1.PanelNC()
        Me.PanelNC10.Name = "PanelNC10"
        Me.FormatSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.FormatSplitContainer.Name = "FormatSplitContainer"
        Me.PanelBlueBorder3 = New RENLEVO1.PanelBlueBorder()
        Me.PanelBlueBorder3.Name = "PanelBlueBorder3"
        Me.PanelNC17 = New RENLEVO1.PanelNC()
        Me.PanelNC17.Name = "PanelNC17"
        Me.RichTextBox_Notes = New System.Windows.Forms.RichTextBox()
        Me.RichTextBox_Notes.Name = "RichTextBox_Notes"
        Me.SingleBasePanel = New RENLEVO1.PanelNC()
        Me.SingleBasePanel.Name = "SingleBasePanel"
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label5.Name = "Label5"
        Me.HeadingUnderline2 = New RENLEVO1.HeadingUnderline()
        Me.HeadingUnderline2.Name = "HeadingUnderline2"
        Me.PanelNC12 = New RENLEVO1.PanelNC()
        Me.PanelNC12.Name = "PanelNC12"
        Me.MutipleRadio = New RENLEVO1.RadioButtonNC()
        Me.MutipleRadio.Name = "MutipleRadio"
        Me.SingleBaseRadio = New RENLEVO1.RadioButtonNC()
        Me.SingleBaseRadio.Name = "SingleBaseRadio"
        Me.HeadingUnderline3 = New RENLEVO1.HeadingUnderline()
        Me.HeadingUnderline3.Name = "HeadingUnderline3"
        Me.UseGroupPropsRadio = New RENLEVO1.RadioButtonNC()
        Me.UseGroupPropsRadio.Name = "UseGroupPropsRadio"
        Me.GroupFormatPanel = New RENLEVO1.PanelNC()
        Me.GroupFormatPanel.Name = "GroupFormatPanel"
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label1.Name = "Label1"
        Me.SymbolButtonPolygon3 = New RENLEVO1.SplitButton()
        Me.SymbolButtonPolygon3.Name = "SymbolButtonPolygon3"
        Me.HeadingUnderline4 = New RENLEVO1.HeadingUnderline()
        Me.HeadingUnderline4.Name = "HeadingUnderline4"
        Me.Btn_ChangeAll = New RENLEVO1.ButtonNC()
        Me.Btn_ChangeAll.Name = "Btn_ChangeAll"
        Me.Panel_SymbolSize = New RENLEVO1.PanelNC()
        Me.Panel_SymbolSize.Name = "Panel_SymbolSize"
        Me.HeadingUnderline5 = New RENLEVO1.HeadingUnderline()
        Me.HeadingUnderline5.Name = "HeadingUnderline5"
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label4.Name = "Label4"
        Me.XRadiusMaxNC = New RENLEVO1.SpinBoxNC()
        Me.XRadiusMaxNC.Name = "XRadiusMaxNC"
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label3.Name = "Label3"
        Me.XRadiusMinNC = New RENLEVO1.SpinBoxNC()
        Me.XRadiusMinNC.Name = "XRadiusMinNC"
        Me.PanelMenuStrip = New RENLEVO1.PanelNC()
        Me.PanelMenuStrip.Name = "PanelMenuStrip"
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.Menu_File = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File.Name = "Menu_File"
        Me.btnOpenExistingRenlevoFillFormatScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnOpenExistingRenlevoFillFormatScreen.Name = "btnOpenExistingRenlevoFillFormatScreen"
        Me.btnSaveAsNewRenlevoFillFormatScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnSaveAsNewRenlevoFillFormatScreen.Name = "btnSaveAsNewRenlevoFillFormatScreen"
        Me.btnInitializeAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnInitializeAll.Name = "btnInitializeAll"
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnOpenExistingRenlevoScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnOpenExistingRenlevoScreen.Name = "btnOpenExistingRenlevoScreen"
        Me.btnSaveAsNewRenlevoFormatScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnSaveAsNewRenlevoFormatScreen.Name = "btnSaveAsNewRenlevoFormatScreen"
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Btn_CopyToDefaults = New RENLEVO1.ButtonNC()
        Me.Btn_CopyToDefaults.Name = "Btn_CopyToDefaults"
        Me.Menu_LoadFactory = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_LoadFactory.Name = "Menu_LoadFactory"
        Me.SpinBoxNCSymbolCount = New RENLEVO1.SpinBoxNC()
        Me.SpinBoxNCSymbolCount.Name = "SpinBoxNCSymbolCount"
        Me.SuspendLayout()
        ' Menu
        Me.Menu_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnOpenExistingRenlevoScreen, Me.btnSaveAsNewRenlevoFormatScreen, Me.btnInitializeAll, Me.ToolStripSeparator3, Me.btnOpenExistingRenlevoFillFormatScreen, Me.btnSaveAsNewRenlevoFillFormatScreen, Me.ToolStripSeparator4, Me.Menu_LoadFactory})
        Me.MenuStrip1.Items.Add(Me.Menu_File)
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMenuStrip.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelMenuStrip.Height = 26
        Me.PanelMenuStrip.Controls.Add(Me.MenuStrip1)
        ' OK, Cancel and the copy buttons along the bottom
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Height = 45
        Me.Btn_CopyToDefaults.Bounds = New System.Drawing.Rectangle(8, 5, 160, 35)
        Me.Panel1.Controls.Add(Me.Btn_CopyToDefaults)
        Me.Btn_ChangeAll.Bounds = New System.Drawing.Rectangle(176, 5, 160, 35)
        Me.Panel1.Controls.Add(Me.Btn_ChangeAll)
        Me.Btn_OK.Bounds = New System.Drawing.Rectangle(520, 5, 110, 35)
        Me.Panel1.Controls.Add(Me.Btn_OK)
        Me.Btn_Cancel.Bounds = New System.Drawing.Rectangle(640, 5, 110, 35)
        Me.Panel1.Controls.Add(Me.Btn_Cancel)
        Me.Btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.HeadingUnderline1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingUnderline1.Height = 2
        Me.Panel1.Controls.Add(Me.HeadingUnderline1)
        ' Left of the splitter: the format source, the radius range and the notes
        Me.FormatSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FormatSplitContainer.SplitterDistance = 200
        Me.PanelNC12.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC12.Height = 110
        Me.HeadingUnderline3.Bounds = New System.Drawing.Rectangle(8, 24, 180, 2)
        Me.UseGroupPropsRadio.Bounds = New System.Drawing.Rectangle(8, 32, 180, 22)
        Me.SingleBaseRadio.Bounds = New System.Drawing.Rectangle(8, 56, 180, 22)
        Me.MutipleRadio.Bounds = New System.Drawing.Rectangle(8, 80, 180, 22)
        Me.PanelNC12.Controls.AddRange(New System.Windows.Forms.Control() {Me.HeadingUnderline3, Me.UseGroupPropsRadio, Me.SingleBaseRadio, Me.MutipleRadio})
        Me.Panel_SymbolSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_SymbolSize.Height = 110
        Me.HeadingUnderline5.Bounds = New System.Drawing.Rectangle(8, 4, 180, 2)
        Me.Label4.Bounds = New System.Drawing.Rectangle(8, 12, 100, 20)
        Me.XRadiusMaxNC.Bounds = New System.Drawing.Rectangle(112, 10, 70, 22)
        Me.Label3.Bounds = New System.Drawing.Rectangle(8, 40, 100, 20)
        Me.XRadiusMinNC.Bounds = New System.Drawing.Rectangle(112, 38, 70, 22)
        Me.SpinBoxNCSymbolCount.Bounds = New System.Drawing.Rectangle(112, 66, 70, 22)
        Me.Panel_SymbolSize.Controls.AddRange(New System.Windows.Forms.Control() {Me.HeadingUnderline5, Me.Label4, Me.XRadiusMaxNC, Me.Label3, Me.XRadiusMinNC, Me.SpinBoxNCSymbolCount})
        AddHandler Me.XRadiusMaxNC.ValueChanged, AddressOf Me.OnRadiusValueChanged
        AddHandler Me.XRadiusMinNC.ValueChanged, AddressOf Me.OnRadiusValueChanged
        Me.PanelBlueBorder3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelBlueBorder3.Padding = New System.Windows.Forms.Padding(1)
        Me.RichTextBox_Notes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_Notes.ReadOnly = True
        Me.PanelBlueBorder3.Controls.Add(Me.RichTextBox_Notes)
        Me.PanelNC17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC17.Controls.Add(Me.PanelBlueBorder3)
        Me.FormatSplitContainer.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelNC17, Me.Panel_SymbolSize, Me.PanelNC12})
        ' Right of the splitter: one panel per format source
        Me.GroupFormatPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Bounds = New System.Drawing.Rectangle(8, 8, 400, 20)
        Me.HeadingUnderline4.Bounds = New System.Drawing.Rectangle(8, 30, 400, 2)
        Me.GroupFormatPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.HeadingUnderline4})
        Me.SingleBasePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SingleBasePanel.Height = 36
        Me.Label5.Bounds = New System.Drawing.Rectangle(8, 8, 400, 20)
        Me.HeadingUnderline2.Bounds = New System.Drawing.Rectangle(8, 30, 400, 2)
        Me.SingleBasePanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label5, Me.HeadingUnderline2})
        Me.MultiplePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlNC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlNC1.TabPages.AddRange(New System.Windows.Forms.TabPage() {Me.TabPage1, Me.TabPage2, Me.TabPage3, Me.TabPage4, Me.TabPage5})
        Me.PanelNC2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC2.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.PanelNC2)
        Me.PanelNC3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC3.AutoScroll = True
        Me.TabPage2.Controls.Add(Me.PanelNC3)
        Me.PanelNC4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC4.AutoScroll = True
        Me.TabPage3.Controls.Add(Me.PanelNC4)
        Me.PanelNC5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC5.AutoScroll = True
        Me.TabPage4.Controls.Add(Me.PanelNC5)
        Me.PanelNC6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC6.AutoScroll = True
        Me.TabPage5.Controls.Add(Me.PanelNC6)
        Me.SymbolButtonDiamond.Bounds = New System.Drawing.Rectangle(8, 8, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonDiamond)
        Me.Label137.Bounds = New System.Drawing.Rectangle(64, 14, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label137)
        Me.SymbolButtonTriangleUp.Bounds = New System.Drawing.Rectangle(198, 8, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonTriangleUp)
        Me.Label138.Bounds = New System.Drawing.Rectangle(254, 14, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label138)
        Me.SymbolButtonTriangleDown.Bounds = New System.Drawing.Rectangle(388, 8, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonTriangleDown)
        Me.Label139.Bounds = New System.Drawing.Rectangle(444, 14, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label139)
        Me.SymbolButtonTriangleLeft.Bounds = New System.Drawing.Rectangle(8, 48, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonTriangleLeft)
        Me.Label41.Bounds = New System.Drawing.Rectangle(64, 54, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label41)
        Me.SymbolButtonTriangleRight.Bounds = New System.Drawing.Rectangle(198, 48, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonTriangleRight)
        Me.Label140.Bounds = New System.Drawing.Rectangle(254, 54, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label140)
        Me.SymbolButtonTriangleLL.Bounds = New System.Drawing.Rectangle(388, 48, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonTriangleLL)
        Me.Label45.Bounds = New System.Drawing.Rectangle(444, 54, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label45)
        Me.SymbolButtonTriangleLR.Bounds = New System.Drawing.Rectangle(8, 88, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonTriangleLR)
        Me.Label44.Bounds = New System.Drawing.Rectangle(64, 94, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label44)
        Me.SymbolButtonTriangleUL.Bounds = New System.Drawing.Rectangle(198, 88, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonTriangleUL)
        Me.Label123.Bounds = New System.Drawing.Rectangle(254, 94, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label123)
        Me.SymbolButtonTriangleUR.Bounds = New System.Drawing.Rectangle(388, 88, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonTriangleUR)
        Me.Label126.Bounds = New System.Drawing.Rectangle(444, 94, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label126)
        Me.SymbolButtonTriangleDU.Bounds = New System.Drawing.Rectangle(8, 128, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonTriangleDU)
        Me.Label128.Bounds = New System.Drawing.Rectangle(64, 134, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label128)
        Me.SymbolButtonTriangleDD.Bounds = New System.Drawing.Rectangle(198, 128, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonTriangleDD)
        Me.Label36.Bounds = New System.Drawing.Rectangle(254, 134, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label36)
        Me.SymbolButtonTriangleDL.Bounds = New System.Drawing.Rectangle(388, 128, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonTriangleDL)
        Me.Label129.Bounds = New System.Drawing.Rectangle(444, 134, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label129)
        Me.SymbolButtonTriangleDR.Bounds = New System.Drawing.Rectangle(8, 168, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonTriangleDR)
        Me.Label37.Bounds = New System.Drawing.Rectangle(64, 174, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label37)
        Me.SymbolButtonHexagonUToR.Bounds = New System.Drawing.Rectangle(198, 168, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonHexagonUToR)
        Me.Label130.Bounds = New System.Drawing.Rectangle(254, 174, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label130)
        Me.SymbolButtonHexagonRToD.Bounds = New System.Drawing.Rectangle(388, 168, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonHexagonRToD)
        Me.Label131.Bounds = New System.Drawing.Rectangle(444, 174, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label131)
        Me.SymbolButtonHexagonDToL.Bounds = New System.Drawing.Rectangle(8, 208, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonHexagonDToL)
        Me.Label132.Bounds = New System.Drawing.Rectangle(64, 214, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label132)
        Me.SymbolButtonHexagonLToU.Bounds = New System.Drawing.Rectangle(198, 208, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonHexagonLToU)
        Me.Label33.Bounds = New System.Drawing.Rectangle(254, 214, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label33)
        Me.SymbolButtonPentagonUToR.Bounds = New System.Drawing.Rectangle(388, 208, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonPentagonUToR)
        Me.Label32.Bounds = New System.Drawing.Rectangle(444, 214, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label32)
        Me.SymbolButtonPentagonRToD.Bounds = New System.Drawing.Rectangle(8, 248, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonPentagonRToD)
        Me.Label133.Bounds = New System.Drawing.Rectangle(64, 254, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label133)
        Me.SymbolButtonPentagonDToL.Bounds = New System.Drawing.Rectangle(198, 248, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonPentagonDToL)
        Me.Label17.Bounds = New System.Drawing.Rectangle(254, 254, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label17)
        Me.SymbolButtonPentagonLToU.Bounds = New System.Drawing.Rectangle(388, 248, 50, 32)
        Me.PanelNC2.Controls.Add(Me.SymbolButtonPentagonLToU)
        Me.Label134.Bounds = New System.Drawing.Rectangle(444, 254, 130, 20)
        Me.PanelNC2.Controls.Add(Me.Label134)
        Me.SymbolButtonZigTopRight.Bounds = New System.Drawing.Rectangle(8, 8, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonZigTopRight)
        Me.Label19.Bounds = New System.Drawing.Rectangle(64, 14, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label19)
        Me.SymbolButtonZigRightBottom.Bounds = New System.Drawing.Rectangle(198, 8, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonZigRightBottom)
        Me.Label135.Bounds = New System.Drawing.Rectangle(254, 14, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label135)
        Me.SymbolButtonZigBottomLeft.Bounds = New System.Drawing.Rectangle(388, 8, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonZigBottomLeft)
        Me.Label93.Bounds = New System.Drawing.Rectangle(444, 14, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label93)
        Me.SymbolButtonZigLeftTop.Bounds = New System.Drawing.Rectangle(8, 48, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonZigLeftTop)
        Me.Label136.Bounds = New System.Drawing.Rectangle(64, 54, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label136)
        Me.SymbolButtonQuadrantUR.Bounds = New System.Drawing.Rectangle(198, 48, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonQuadrantUR)
        Me.Label92.Bounds = New System.Drawing.Rectangle(254, 54, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label92)
        Me.SymbolButtonQuadrantLR.Bounds = New System.Drawing.Rectangle(388, 48, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonQuadrantLR)
        Me.Label91.Bounds = New System.Drawing.Rectangle(444, 54, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label91)
        Me.SymbolButtonQuadrantLL.Bounds = New System.Drawing.Rectangle(8, 88, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonQuadrantLL)
        Me.Label35.Bounds = New System.Drawing.Rectangle(64, 94, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label35)
        Me.SymbolButtonQuadrantUL.Bounds = New System.Drawing.Rectangle(198, 88, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonQuadrantUL)
        Me.Label88.Bounds = New System.Drawing.Rectangle(254, 94, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label88)
        Me.SymbolButtonQuadrantOverlapR.Bounds = New System.Drawing.Rectangle(388, 88, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonQuadrantOverlapR)
        Me.Label30.Bounds = New System.Drawing.Rectangle(444, 94, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label30)
        Me.SymbolButtonQuadrantOverlapD.Bounds = New System.Drawing.Rectangle(8, 128, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonQuadrantOverlapD)
        Me.Label89.Bounds = New System.Drawing.Rectangle(64, 134, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label89)
        Me.SymbolButtonQuadrantOverlapL.Bounds = New System.Drawing.Rectangle(198, 128, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonQuadrantOverlapL)
        Me.Label29.Bounds = New System.Drawing.Rectangle(254, 134, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label29)
        Me.SymbolButtonQuadrantOverlapU.Bounds = New System.Drawing.Rectangle(388, 128, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonQuadrantOverlapU)
        Me.Label90.Bounds = New System.Drawing.Rectangle(444, 134, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label90)
        Me.SymbolButtonQuadrantAxisU.Bounds = New System.Drawing.Rectangle(8, 168, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonQuadrantAxisU)
        Me.Label28.Bounds = New System.Drawing.Rectangle(64, 174, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label28)
        Me.SymbolButtonQuadrantAxisR.Bounds = New System.Drawing.Rectangle(198, 168, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonQuadrantAxisR)
        Me.Label94.Bounds = New System.Drawing.Rectangle(254, 174, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label94)
        Me.SymbolButtonQuadrantAxisD.Bounds = New System.Drawing.Rectangle(388, 168, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonQuadrantAxisD)
        Me.Label25.Bounds = New System.Drawing.Rectangle(444, 174, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label25)
        Me.SymbolButtonQuadrantAxisL.Bounds = New System.Drawing.Rectangle(8, 208, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonQuadrantAxisL)
        Me.Label95.Bounds = New System.Drawing.Rectangle(64, 214, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label95)
        Me.SymbolButtonHalfURased.Bounds = New System.Drawing.Rectangle(198, 208, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonHalfURased)
        Me.Label39.Bounds = New System.Drawing.Rectangle(254, 214, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label39)
        Me.SymbolButtonHalfRRased.Bounds = New System.Drawing.Rectangle(388, 208, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonHalfRRased)
        Me.Label96.Bounds = New System.Drawing.Rectangle(444, 214, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label96)
        Me.SymbolButtonHalfDRased.Bounds = New System.Drawing.Rectangle(8, 248, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonHalfDRased)
        Me.Label38.Bounds = New System.Drawing.Rectangle(64, 254, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label38)
        Me.SymbolButtonHalfLRased.Bounds = New System.Drawing.Rectangle(198, 248, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonHalfLRased)
        Me.Label97.Bounds = New System.Drawing.Rectangle(254, 254, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label97)
        Me.SymbolButtonHalfUrasedAlt.Bounds = New System.Drawing.Rectangle(388, 248, 50, 32)
        Me.PanelNC3.Controls.Add(Me.SymbolButtonHalfUrasedAlt)
        Me.Label34.Bounds = New System.Drawing.Rectangle(444, 254, 130, 20)
        Me.PanelNC3.Controls.Add(Me.Label34)
        Me.SymbolButtonHalfRrasedAlt.Bounds = New System.Drawing.Rectangle(8, 8, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonHalfRrasedAlt)
        Me.Label98.Bounds = New System.Drawing.Rectangle(64, 14, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label98)
        Me.SymbolButtonHalfDrasedAlt.Bounds = New System.Drawing.Rectangle(198, 8, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonHalfDrasedAlt)
        Me.Label31.Bounds = New System.Drawing.Rectangle(254, 14, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label31)
        Me.SymbolButtonHalfLrasedAlt.Bounds = New System.Drawing.Rectangle(388, 8, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonHalfLrasedAlt)
        Me.Label99.Bounds = New System.Drawing.Rectangle(444, 14, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label99)
        Me.SymbolButtonVertWire.Bounds = New System.Drawing.Rectangle(8, 48, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonVertWire)
        Me.Label54.Bounds = New System.Drawing.Rectangle(64, 54, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label54)
        Me.SymbolButtonHorzWire.Bounds = New System.Drawing.Rectangle(198, 48, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonHorzWire)
        Me.Label100.Bounds = New System.Drawing.Rectangle(254, 54, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label100)
        Me.SymbolButtonVertRimmedArrowUpRound.Bounds = New System.Drawing.Rectangle(388, 48, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonVertRimmedArrowUpRound)
        Me.Label53.Bounds = New System.Drawing.Rectangle(444, 54, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label53)
        Me.SymbolButtonVertRimmedArrowDownRound.Bounds = New System.Drawing.Rectangle(8, 88, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonVertRimmedArrowDownRound)
        Me.Label101.Bounds = New System.Drawing.Rectangle(64, 94, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label101)
        Me.SymbolButtonVertRoundRased.Bounds = New System.Drawing.Rectangle(198, 88, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonVertRoundRased)
        Me.Label52.Bounds = New System.Drawing.Rectangle(254, 94, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label52)
        Me.SymbolButtonVertRrased.Bounds = New System.Drawing.Rectangle(388, 88, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonVertRrased)
        Me.Label102.Bounds = New System.Drawing.Rectangle(444, 94, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label102)
        Me.SymbolButtonVertRectRased.Bounds = New System.Drawing.Rectangle(8, 128, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonVertRectRased)
        Me.Label49.Bounds = New System.Drawing.Rectangle(64, 134, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label49)
        Me.SymbolButtonVertRsharped.Bounds = New System.Drawing.Rectangle(198, 128, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonVertRsharped)
        Me.Label103.Bounds = New System.Drawing.Rectangle(254, 134, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label103)
        Me.SymbolButtonVertRtriangled.Bounds = New System.Drawing.Rectangle(388, 128, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonVertRtriangled)
        Me.Label48.Bounds = New System.Drawing.Rectangle(444, 134, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label48)
        Me.SymbolButtonVertRarrowedDown.Bounds = New System.Drawing.Rectangle(8, 168, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonVertRarrowedDown)
        Me.Label105.Bounds = New System.Drawing.Rectangle(64, 174, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label105)
        Me.SymbolButtonVertRarrowedUp.Bounds = New System.Drawing.Rectangle(198, 168, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonVertRarrowedUp)
        Me.Label46.Bounds = New System.Drawing.Rectangle(254, 174, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label46)
        Me.SymbolButtonVertMinArrowUp.Bounds = New System.Drawing.Rectangle(388, 168, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonVertMinArrowUp)
        Me.Label106.Bounds = New System.Drawing.Rectangle(444, 174, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label106)
        Me.SymbolButtonVertMinArrowDown.Bounds = New System.Drawing.Rectangle(8, 208, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonVertMinArrowDown)
        Me.Label40.Bounds = New System.Drawing.Rectangle(64, 214, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label40)
        Me.SymbolButtonHorzR1rased.Bounds = New System.Drawing.Rectangle(198, 208, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonHorzR1rased)
        Me.Label110.Bounds = New System.Drawing.Rectangle(254, 214, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label110)
        Me.SymbolButtonHorzR2rased.Bounds = New System.Drawing.Rectangle(388, 208, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonHorzR2rased)
        Me.Label27.Bounds = New System.Drawing.Rectangle(444, 214, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label27)
        Me.SymbolButtonHorzR3rased.Bounds = New System.Drawing.Rectangle(8, 248, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonHorzR3rased)
        Me.Label112.Bounds = New System.Drawing.Rectangle(64, 254, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label112)
        Me.SymbolButtonHorzR1rsharped.Bounds = New System.Drawing.Rectangle(198, 248, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonHorzR1rsharped)
        Me.Label63.Bounds = New System.Drawing.Rectangle(254, 254, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label63)
        Me.SymbolButtonHorzR2rsharped.Bounds = New System.Drawing.Rectangle(388, 248, 50, 32)
        Me.PanelNC4.Controls.Add(Me.SymbolButtonHorzR2rsharped)
        Me.Label114.Bounds = New System.Drawing.Rectangle(444, 254, 130, 20)
        Me.PanelNC4.Controls.Add(Me.Label114)
        Me.SymbolButtonHorzR3rsharped.Bounds = New System.Drawing.Rectangle(8, 8, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonHorzR3rsharped)
        Me.Label62.Bounds = New System.Drawing.Rectangle(64, 14, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label62)
        Me.SymbolButtonHorzRarrowedLeft.Bounds = New System.Drawing.Rectangle(198, 8, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonHorzRarrowedLeft)
        Me.Label115.Bounds = New System.Drawing.Rectangle(254, 14, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label115)
        Me.SymbolButtonHorzRarrowedRight.Bounds = New System.Drawing.Rectangle(388, 8, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonHorzRarrowedRight)
        Me.Label61.Bounds = New System.Drawing.Rectangle(444, 14, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label61)
        Me.SymbolButtonHorzMarrowedLeft.Bounds = New System.Drawing.Rectangle(8, 48, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonHorzMarrowedLeft)
        Me.Label116.Bounds = New System.Drawing.Rectangle(64, 54, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label116)
        Me.SymbolButtonHorzMarrowedRight.Bounds = New System.Drawing.Rectangle(198, 48, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonHorzMarrowedRight)
        Me.Label60.Bounds = New System.Drawing.Rectangle(254, 54, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label60)
        Me.SymbolButtonXCross.Bounds = New System.Drawing.Rectangle(388, 48, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonXCross)
        Me.Label117.Bounds = New System.Drawing.Rectangle(444, 54, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label117)
        Me.SymbolButtonXCrossRound.Bounds = New System.Drawing.Rectangle(8, 88, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonXCrossRound)
        Me.Label59.Bounds = New System.Drawing.Rectangle(64, 94, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label59)
        Me.SymbolButtonXCrossRounded.Bounds = New System.Drawing.Rectangle(198, 88, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonXCrossRounded)
        Me.Label119.Bounds = New System.Drawing.Rectangle(254, 94, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label119)
        Me.SymbolButtonXCrossMinRound.Bounds = New System.Drawing.Rectangle(388, 88, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonXCrossMinRound)
        Me.Label58.Bounds = New System.Drawing.Rectangle(444, 94, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label58)
        Me.SymbolButtonDiamondRound.Bounds = New System.Drawing.Rectangle(8, 128, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonDiamondRound)
        Me.Label120.Bounds = New System.Drawing.Rectangle(64, 134, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label120)
        Me.SymbolButtonDiamondRounded.Bounds = New System.Drawing.Rectangle(198, 128, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonDiamondRounded)
        Me.Label57.Bounds = New System.Drawing.Rectangle(254, 134, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label57)
        Me.SymbolButtonRectVert.Bounds = New System.Drawing.Rectangle(388, 128, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonRectVert)
        Me.Label121.Bounds = New System.Drawing.Rectangle(444, 134, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label121)
        Me.SymbolButtonRectHorz.Bounds = New System.Drawing.Rectangle(8, 168, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonRectHorz)
        Me.Label55.Bounds = New System.Drawing.Rectangle(64, 174, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label55)
        Me.SymbolButtonRectVertRounded.Bounds = New System.Drawing.Rectangle(198, 168, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonRectVertRounded)
        Me.Label64.Bounds = New System.Drawing.Rectangle(254, 174, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label64)
        Me.SymbolButtonSquareVert.Bounds = New System.Drawing.Rectangle(388, 168, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonSquareVert)
        Me.Label87.Bounds = New System.Drawing.Rectangle(444, 174, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label87)
        Me.SymbolButtonSquirc.Bounds = New System.Drawing.Rectangle(8, 208, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonSquirc)
        Me.Label65.Bounds = New System.Drawing.Rectangle(64, 214, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label65)
        Me.SymbolButtonPlus.Bounds = New System.Drawing.Rectangle(198, 208, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonPlus)
        Me.Label86.Bounds = New System.Drawing.Rectangle(254, 214, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label86)
        Me.SymbolButtonPlusRound.Bounds = New System.Drawing.Rectangle(388, 208, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonPlusRound)
        Me.Label66.Bounds = New System.Drawing.Rectangle(444, 214, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label66)
        Me.SymbolButtonPlusRounded.Bounds = New System.Drawing.Rectangle(8, 248, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonPlusRounded)
        Me.Label85.Bounds = New System.Drawing.Rectangle(64, 254, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label85)
        Me.SymbolButtonPlusMinRound.Bounds = New System.Drawing.Rectangle(198, 248, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonPlusMinRound)
        Me.Label67.Bounds = New System.Drawing.Rectangle(254, 254, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label67)
        Me.SymbolButtonCirc.Bounds = New System.Drawing.Rectangle(388, 248, 50, 32)
        Me.PanelNC5.Controls.Add(Me.SymbolButtonCirc)
        Me.Label84.Bounds = New System.Drawing.Rectangle(444, 254, 130, 20)
        Me.PanelNC5.Controls.Add(Me.Label84)
        Me.SymbolButtonCircDot.Bounds = New System.Drawing.Rectangle(8, 8, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonCircDot)
        Me.Label68.Bounds = New System.Drawing.Rectangle(64, 14, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label68)
        Me.SymbolButtonCircX.Bounds = New System.Drawing.Rectangle(198, 8, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonCircX)
        Me.Label83.Bounds = New System.Drawing.Rectangle(254, 14, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label83)
        Me.SymbolButtonCircXCross.Bounds = New System.Drawing.Rectangle(388, 8, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonCircXCross)
        Me.Label69.Bounds = New System.Drawing.Rectangle(444, 14, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label69)
        Me.SymbolButtonCircPlus.Bounds = New System.Drawing.Rectangle(8, 48, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonCircPlus)
        Me.Label82.Bounds = New System.Drawing.Rectangle(64, 54, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label82)
        Me.SymbolButtonCircPlusBar.Bounds = New System.Drawing.Rectangle(198, 48, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonCircPlusBar)
        Me.Label70.Bounds = New System.Drawing.Rectangle(254, 54, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label70)
        Me.SymbolButtonCurveU.Bounds = New System.Drawing.Rectangle(388, 48, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonCurveU)
        Me.Label81.Bounds = New System.Drawing.Rectangle(444, 54, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label81)
        Me.SymbolButtonCurveHarpoonU.Bounds = New System.Drawing.Rectangle(8, 88, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonCurveHarpoonU)
        Me.Label71.Bounds = New System.Drawing.Rectangle(64, 94, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label71)
        Me.SymbolButtonCurveR.Bounds = New System.Drawing.Rectangle(198, 88, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonCurveR)
        Me.Label80.Bounds = New System.Drawing.Rectangle(254, 94, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label80)
        Me.SymbolButtonCurveHarpoonR.Bounds = New System.Drawing.Rectangle(388, 88, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonCurveHarpoonR)
        Me.Label72.Bounds = New System.Drawing.Rectangle(444, 94, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label72)
        Me.SymbolButtonCurveD.Bounds = New System.Drawing.Rectangle(8, 128, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonCurveD)
        Me.Label79.Bounds = New System.Drawing.Rectangle(64, 134, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label79)
        Me.SymbolButtonCurveHarpoonD.Bounds = New System.Drawing.Rectangle(198, 128, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonCurveHarpoonD)
        Me.Label73.Bounds = New System.Drawing.Rectangle(254, 134, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label73)
        Me.SymbolButtonCurveL.Bounds = New System.Drawing.Rectangle(388, 128, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonCurveL)
        Me.Label78.Bounds = New System.Drawing.Rectangle(444, 134, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label78)
        Me.SymbolButtonCurveHarpoonL.Bounds = New System.Drawing.Rectangle(8, 168, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonCurveHarpoonL)
        Me.Label74.Bounds = New System.Drawing.Rectangle(64, 174, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label74)
        Me.SymbolButtonBarL.Bounds = New System.Drawing.Rectangle(198, 168, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonBarL)
        Me.Label77.Bounds = New System.Drawing.Rectangle(254, 174, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label77)
        Me.SymbolButtonBarU.Bounds = New System.Drawing.Rectangle(388, 168, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonBarU)
        Me.Label75.Bounds = New System.Drawing.Rectangle(444, 174, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label75)
        Me.SymbolButtonBarR.Bounds = New System.Drawing.Rectangle(8, 208, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonBarR)
        Me.Label76.Bounds = New System.Drawing.Rectangle(64, 214, 130, 20)
        Me.PanelNC6.Controls.Add(Me.Label76)
        Me.SymbolButtonBarD.Bounds = New System.Drawing.Rectangle(198, 208, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonBarD)
        Me.SymbolButtonPolygon3.Bounds = New System.Drawing.Rectangle(388, 208, 50, 32)
        Me.PanelNC6.Controls.Add(Me.SymbolButtonPolygon3)
        Me.MultiplePanel.Controls.Add(Me.TabControlNC1)
        ' The remaining panels back the source panels
        Me.PanelFormBack1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelFormBack1.Controls.AddRange(New System.Windows.Forms.Control() {Me.MultiplePanel, Me.GroupFormatPanel, Me.SingleBasePanel})
        Me.PanelBlueBorder1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder1.Controls.Add(Me.PanelFormBack1)
        Me.FormatSplitContainer.Panel2.Controls.Add(Me.PanelBlueBorder1)
        Me.PanelNC7.Visible = False
        Me.PanelNC9.Visible = False
        Me.PanelNC10.Visible = False
        Me.FormatSplitContainer.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelNC7, Me.PanelNC9, Me.PanelNC10})
        ' The form
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(800, 620)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.FormatSplitContainer, Me.Panel1, Me.PanelMenuStrip})
        Me.MainMenuStrip = Me.MenuStrip1
        Me.AcceptButton = Me.Btn_OK
        Me.CancelButton = Me.Btn_Cancel
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "SymbolFormatFrm"
        ' SetupForm runs on Load; it starts FormatTimer, whose first tick sets up the buttons once.
        AddHandler Me.Load, AddressOf Me.SetupForm
        AddHandler Me.FormatTimer.Tick, Sub(sender As Object, e As System.EventArgs)
                                            Me.FormatTimer.Enabled = False
                                            Me.InitializeButtons(sender, e)
                                        End Sub
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Declared after InitializeComponent but created and placed inside it. VB class fields are in
    ''' scope throughout the class, so declaration order does not matter. It sits at (112, 66) under
    ''' XRadiusMinNC, with no caption label or handler wired here.
    ''' </summary>
    Friend WithEvents SpinBoxNCSymbolCount As RENLEVO1.SpinBoxNC

End Class
End Namespace

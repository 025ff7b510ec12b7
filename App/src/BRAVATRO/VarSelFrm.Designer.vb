Namespace BRAVATRO
Partial Public NotInheritable Class VarSelFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents pan As RENLEVO1.PanelFormBack
    Friend WithEvents panBlueBorder As RENLEVO1.PanelBlueBorder
    Friend WithEvents panVarSelTopMid As RENLEVO1.PanelNC
    Friend WithEvents splVarSelTopMid As RENLEVO1.SplitContainerNC
    Friend WithEvents panVarSelTop As RENLEVO1.PanelNC
    Friend WithEvents panVarAvailable As RENLEVO1.PanelCurvedNC
    Friend WithEvents panVarSelected As RENLEVO1.PanelCurvedNC
    Friend WithEvents panVarMidButtons As RENLEVO1.PanelNC
    Friend WithEvents lblVarSelSelected As RENLEVO1.LabelNC
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip2 As System.Windows.Forms.MenuStrip
    Friend WithEvents SettingsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip4 As System.Windows.Forms.MenuStrip
    Friend WithEvents SettingsToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip5 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuSelView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSel2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSel3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSel4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSel7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSel8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSepA As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSel5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSel6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panVarSelBottom As RENLEVO1.PanelNC
    Friend WithEvents cmdSelSelect As RENLEVO1.ButtonNC
    Friend WithEvents cmdSelRemove As RENLEVO1.ButtonNC
    Friend WithEvents panUpDashboard As RENLEVO1.PanelCurvedNC
    Friend WithEvents panVarDash As RENLEVO1.PanelCurvedNC
    Friend WithEvents pnlVarsMain As RENLEVO1.PanelNC
    Friend WithEvents panVarsRightLine As RENLEVO1.PanelNC
    Friend WithEvents panVarsTopLine As RENLEVO1.PanelNC
    Friend WithEvents panVarBtnShadow As RENLEVO1.PanelCurvedNC
    Friend WithEvents cmdSelAdd As RENLEVO1.ButtonNC
    Friend WithEvents cmdSelRemoveAll As RENLEVO1.ButtonNC
    Friend WithEvents panVarSelBotMid As RENLEVO1.PanelNC
    Friend WithEvents cmdSelDown As RENLEVO1.ButtonNC
    Friend WithEvents cmdSelDelete As RENLEVO1.ButtonNC
    Friend WithEvents cmdSelUp As RENLEVO1.ButtonNC
    Friend WithEvents cmdSelTop As RENLEVO1.ButtonNC
    Friend WithEvents pnlVarSelTopButtons As RENLEVO1.PanelNC
    Friend WithEvents MenuStrip3 As System.Windows.Forms.MenuStrip
    Friend WithEvents VariableNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VariableLabelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SortToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SortByToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SortUpToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SortDownToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblVarAvail As RENLEVO1.LabelNC
    Friend WithEvents panVarSplitGap As RENLEVO1.PanelNC
    Friend WithEvents panVars As RENLEVO1.PanelCurvedNC
    Friend WithEvents panVarGrid As RENLEVO1.PanelCurvedNC
    Friend WithEvents panBlueBorderGrid As RENLEVO1.PanelBlueBorder
    Friend WithEvents fpUnit As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpunit_Sheet2 As FarPoint.Win.Spread.SheetView
    Friend WithEvents panVarDescription As RENLEVO1.PanelNC
    Friend WithEvents panVarSelectTitle As RENLEVO1.PanelNC
    Friend WithEvents btnCancel As RENLEVO1.ButtonNC
    Friend WithEvents MenuStrip6 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuStrip6Item As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip6Item1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip6Item2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuStrip6Item3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip6Item4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnOK As RENLEVO1.ButtonNC
    Friend WithEvents instructionLabel As RENLEVO1.LabelNC
    Friend WithEvents selectionIcon As System.Windows.Forms.PictureBox
    Friend WithEvents cutpointsLinkLBL As System.Windows.Forms.LinkLabel
    Friend WithEvents FindPreviousButton As RENLEVO1.ButtonNC
    Friend WithEvents FindNextButton As RENLEVO1.ButtonNC
    Friend WithEvents DataVar_ZoomIn_ButtonNC As RENLEVO1.ButtonNC
    Friend WithEvents DataVar_ZoomMax_ButtonNC As RENLEVO1.ButtonNC
    Friend WithEvents ZoomIn_DataVarNumber_ButtonNC As RENLEVO1.ButtonNC
    Friend WithEvents ZoomMax_DataVarNumber_ButtonNC As RENLEVO1.ButtonNC
    Friend WithEvents ToolTip As RENLEVO1.ToolTipNC

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.VarsListBox = New RENLEVO1.ListBoxNC()
        Me.pan = New RENLEVO1.PanelFormBack()
        Me.panBlueBorder = New RENLEVO1.PanelBlueBorder()
        Me.panVarSelTopMid = New RENLEVO1.PanelNC()
        Me.splVarSelTopMid = New RENLEVO1.SplitContainerNC()
        Me.panVarSelTop = New RENLEVO1.PanelNC()
        Me.panVarAvailable = New RENLEVO1.PanelCurvedNC()
        Me.panVarSelected = New RENLEVO1.PanelCurvedNC()
        Me.panVarMidButtons = New RENLEVO1.PanelNC()
        Me.lblVarSelSelected = New RENLEVO1.LabelNC()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip2 = New System.Windows.Forms.MenuStrip()
        Me.SettingsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip4 = New System.Windows.Forms.MenuStrip()
        Me.SettingsToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip5 = New System.Windows.Forms.MenuStrip()
        Me.MenuSelView = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSel2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSel3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSel4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSel7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSel8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSepA = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuSel5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSel6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.panVarSelBottom = New RENLEVO1.PanelNC()
        Me.cmdSelSelect = New RENLEVO1.ButtonNC()
        Me.cmdSelRemove = New RENLEVO1.ButtonNC()
        Me.panUpDashboard = New RENLEVO1.PanelCurvedNC()
        Me.panVarDash = New RENLEVO1.PanelCurvedNC()
        Me.pnlVarsMain = New RENLEVO1.PanelNC()
        Me.SelectedVarsListBox = New RENLEVO1.ListBoxNC()
        Me.panVarsRightLine = New RENLEVO1.PanelNC()
        Me.panVarsTopLine = New RENLEVO1.PanelNC()
        Me.panVarBtnShadow = New RENLEVO1.PanelCurvedNC()
        Me.cmdSelAdd = New RENLEVO1.ButtonNC()
        Me.cmdSelRemoveAll = New RENLEVO1.ButtonNC()
        Me.panVarSelBotMid = New RENLEVO1.PanelNC()
        Me.cmdSelDown = New RENLEVO1.ButtonNC()
        Me.cmdSelDelete = New RENLEVO1.ButtonNC()
        Me.cmdSelUp = New RENLEVO1.ButtonNC()
        Me.cmdSelTop = New RENLEVO1.ButtonNC()
        Me.pnlVarSelTopButtons = New RENLEVO1.PanelNC()
        Me.MenuStrip3 = New System.Windows.Forms.MenuStrip()
        Me.VariableNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VariableLabelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SortToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SortByToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.SortUpToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SortDownToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblVarAvail = New RENLEVO1.LabelNC()
        Me.panVarSplitGap = New RENLEVO1.PanelNC()
        Me.panVars = New RENLEVO1.PanelCurvedNC()
        Me.ClosedPreviewButton = New RENLEVO1.ButtonNC()
        Me.panVarGrid = New RENLEVO1.PanelCurvedNC()
        Me.panBlueBorderGrid = New RENLEVO1.PanelBlueBorder()
        Me.fpUnit = New FarPoint.Win.Spread.FpSpread()
        Me.fpunit_Sheet2 = New FarPoint.Win.Spread.SheetView()
        Me.OpenPreviewButton = New RENLEVO1.ButtonNC()
        Me.panVarDescription = New RENLEVO1.PanelNC()
        Me.panVarSelectTitle = New RENLEVO1.PanelNC()
        Me.btnCancel = New RENLEVO1.ButtonNC()
        Me.MenuStrip6 = New System.Windows.Forms.MenuStrip()
        Me.MenuStrip6Item = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip6Item1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip6Item2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuStrip6Item3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip6Item4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnOK = New RENLEVO1.ButtonNC()
        Me.ToolTip = New RENLEVO1.ToolTipNC()
        Me.instructionLabel = New RENLEVO1.LabelNC()
        Me.selectionIcon = New System.Windows.Forms.PictureBox()
        Me.cutpointsLinkLBL = New System.Windows.Forms.LinkLabel()
        Me.FindPreviousButton = New RENLEVO1.ButtonNC()
        Me.FindNextButton = New RENLEVO1.ButtonNC()
        Me.DataVar_ZoomIn_ButtonNC = New RENLEVO1.ButtonNC()
        Me.DataVar_ZoomMax_ButtonNC = New RENLEVO1.ButtonNC()
        Me.ZoomIn_DataVarNumber_ButtonNC = New RENLEVO1.ButtonNC()
        Me.ZoomMax_DataVarNumber_ButtonNC = New RENLEVO1.ButtonNC()
        Me.pan.SuspendLayout()
        Me.panBlueBorder.SuspendLayout()
        Me.panVarSelTopMid.SuspendLayout()
        Me.splVarSelTopMid.Panel1.SuspendLayout()
        Me.splVarSelTopMid.Panel2.SuspendLayout()
        Me.splVarSelTopMid.SuspendLayout()
        Me.panVarSelTop.SuspendLayout()
        Me.panVarAvailable.SuspendLayout()
        Me.panVarSelected.SuspendLayout()
        Me.panVarMidButtons.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.MenuStrip2.SuspendLayout()
        Me.MenuStrip4.SuspendLayout()
        Me.MenuStrip5.SuspendLayout()
        Me.panVarSelBottom.SuspendLayout()
        Me.panUpDashboard.SuspendLayout()
        Me.panVarDash.SuspendLayout()
        Me.pnlVarsMain.SuspendLayout()
        Me.panVarBtnShadow.SuspendLayout()
        Me.pnlVarSelTopButtons.SuspendLayout()
        Me.MenuStrip3.SuspendLayout()
        Me.panVars.SuspendLayout()
        Me.panVarGrid.SuspendLayout()
        Me.panBlueBorderGrid.SuspendLayout()
        CType(Me.fpUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpunit_Sheet2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panVarSelectTitle.SuspendLayout()
        Me.MenuStrip6.SuspendLayout()
        Me.SuspendLayout()
        '
        'VarsListBox
        '
        Me.VarsListBox.BackColor = System.Drawing.Color.White
        Me.VarsListBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.VarsListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VarsListBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.VarsListBox.IntegralHeight = False
        Me.VarsListBox.ItemHeight = 18
        Me.VarsListBox.Location = New System.Drawing.Point(2, 2)
        Me.VarsListBox.Name = "cbx"
        Me.VarsListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.VarsListBox.Size = New System.Drawing.Size(628, 401)
        Me.VarsListBox.TabIndex = 0
        Me.VarsListBox.Tag = ""
        '
        'pan
        '
        Me.pan.Controls.Add(Me.panBlueBorder)
        Me.pan.Controls.Add(Me.panVarSelectTitle)
        Me.pan.Location = New System.Drawing.Point(0, 0)
        Me.pan.Name = "pan"
        Me.pan.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
        Me.pan.Size = New System.Drawing.Size(999, 754)
        Me.pan.TabIndex = 16
        '
        'panBlueBorder
        '
        Me.panBlueBorder.Controls.Add(Me.panVarSelTopMid)
        Me.panBlueBorder.Location = New System.Drawing.Point(5, 5)
        Me.panBlueBorder.Name = "panBlueBorder"
        Me.panBlueBorder.Padding = New System.Windows.Forms.Padding(1)
        Me.panBlueBorder.Size = New System.Drawing.Size(989, 704)
        Me.panBlueBorder.TabIndex = 0
        '
        'panVarSelTopMid
        '
        Me.panVarSelTopMid.BackColor = System.Drawing.Color.White
        Me.panVarSelTopMid.Controls.Add(Me.splVarSelTopMid)
        Me.panVarSelTopMid.Controls.Add(Me.panVarDescription)
        Me.panVarSelTopMid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panVarSelTopMid.Location = New System.Drawing.Point(1, 1)
        Me.panVarSelTopMid.Name = "panVarSelTopMid"
        Me.panVarSelTopMid.Padding = New System.Windows.Forms.Padding(10)
        Me.panVarSelTopMid.Size = New System.Drawing.Size(987, 702)
        Me.panVarSelTopMid.TabIndex = 0
        '
        'splVarSelTopMid
        '
        Me.splVarSelTopMid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splVarSelTopMid.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splVarSelTopMid.Location = New System.Drawing.Point(10, 10)
        Me.splVarSelTopMid.Name = "splVarSelTopMid"
        Me.splVarSelTopMid.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splVarSelTopMid.Panel1
        '
        Me.splVarSelTopMid.Panel1.Controls.Add(Me.panVarSelTop)
        Me.splVarSelTopMid.Panel1.Controls.Add(Me.panVarSplitGap)
        Me.splVarSelTopMid.Panel1.Controls.Add(Me.panVars)
        Me.splVarSelTopMid.Panel1MinSize = 320
        '
        'splVarSelTopMid.Panel2
        '
        Me.splVarSelTopMid.Panel2.Controls.Add(Me.panVarGrid)
        Me.splVarSelTopMid.Panel2MinSize = 144
        Me.splVarSelTopMid.Size = New System.Drawing.Size(967, 682)
        Me.splVarSelTopMid.SplitterDistance = 481
        Me.splVarSelTopMid.SplitterWidth = 15
        Me.splVarSelTopMid.TabIndex = 46
        '
        'panVarSelTop
        '
        Me.panVarSelTop.Controls.Add(Me.panVarAvailable)
        Me.panVarSelTop.Controls.Add(Me.panVarSelBottom)
        Me.panVarSelTop.Controls.Add(Me.panUpDashboard)
        Me.panVarSelTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panVarSelTop.Location = New System.Drawing.Point(0, 0)
        Me.panVarSelTop.Name = "panVarSelTop"
        Me.panVarSelTop.Size = New System.Drawing.Size(967, 434)
        Me.panVarSelTop.TabIndex = 0
        '
        'panVarAvailable
        '
        Me.panVarAvailable.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.panVarAvailable.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.panVarAvailable.BorderColor = System.Drawing.Color.Silver
        Me.panVarAvailable.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panVarAvailable.Controls.Add(Me.panVarSelected)
        Me.panVarAvailable.Controls.Add(Me.panVarMidButtons)
        Me.panVarAvailable.Curvature = 5
        Me.panVarAvailable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panVarAvailable.Location = New System.Drawing.Point(0, 0)
        Me.panVarAvailable.Name = "panVarAvailable"
        Me.panVarAvailable.Size = New System.Drawing.Size(632, 434)
        Me.panVarAvailable.TabIndex = 0
        '
        'panVarSelected
        '
        Me.panVarSelected.BackColor = System.Drawing.Color.White
        Me.panVarSelected.BackColor2 = System.Drawing.Color.White
        Me.panVarSelected.BorderColor = System.Drawing.Color.Silver
        Me.panVarSelected.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panVarSelected.Controls.Add(Me.VarsListBox)
        Me.panVarSelected.Curvature = 5
        Me.panVarSelected.CurveMode = CType((RENLEVO1.CornerCurveMode.BottomLeft Or RENLEVO1.CornerCurveMode.BottomRight), RENLEVO1.CornerCurveMode)
        Me.panVarSelected.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panVarSelected.Location = New System.Drawing.Point(0, 29)
        Me.panVarSelected.Name = "panVarSelected"
        Me.panVarSelected.Padding = New System.Windows.Forms.Padding(2)
        Me.panVarSelected.Size = New System.Drawing.Size(632, 405)
        Me.panVarSelected.TabIndex = 38
        '
        'panVarMidButtons
        '
        Me.panVarMidButtons.AutoSize = True
        Me.panVarMidButtons.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panVarMidButtons.Controls.Add(Me.lblVarSelSelected)
        Me.panVarMidButtons.Controls.Add(Me.MenuStrip1)
        Me.panVarMidButtons.Controls.Add(Me.MenuStrip2)
        Me.panVarMidButtons.Controls.Add(Me.MenuStrip4)
        Me.panVarMidButtons.Controls.Add(Me.MenuStrip5)
        Me.panVarMidButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.panVarMidButtons.Location = New System.Drawing.Point(0, 0)
        Me.panVarMidButtons.Name = "panVarMidButtons"
        Me.panVarMidButtons.Padding = New System.Windows.Forms.Padding(1, 2, 2, 1)
        Me.panVarMidButtons.Size = New System.Drawing.Size(632, 29)
        Me.panVarMidButtons.TabIndex = 39
        '
        'lblVarSelSelected
        '
        Me.lblVarSelSelected.AutoSize = True
        Me.lblVarSelSelected.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblVarSelSelected.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.lblVarSelSelected.Location = New System.Drawing.Point(4, 6)
        Me.lblVarSelSelected.Margin = New System.Windows.Forms.Padding(3, 0, 3, 4)
        Me.lblVarSelSelected.Name = "lblVarSelSelected"
        Me.lblVarSelSelected.Size = New System.Drawing.Size(115, 18)
        Me.lblVarSelSelected.TabIndex = 23
        Me.lblVarSelSelected.Text = "Selected Variables"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.Transparent
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.Right
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI", 7.6!)
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem})
        Me.MenuStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip1.Location = New System.Drawing.Point(471, 2)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(0, 2, 6, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(36, 26)
        Me.MenuStrip1.TabIndex = 28
        Me.MenuStrip1.Text = "MenuStrip4"
        Me.ToolTip.SetToolTip(Me.MenuStrip1, "Reorder the variables table by name")
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.Image = Global.Charting.ImageResources.Variable_Delete
        Me.SettingsToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(28, 22)
        '
        'MenuStrip2
        '
        Me.MenuStrip2.BackColor = System.Drawing.Color.Transparent
        Me.MenuStrip2.Dock = System.Windows.Forms.DockStyle.Right
        Me.MenuStrip2.Font = New System.Drawing.Font("Segoe UI", 7.6!)
        Me.MenuStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem1})
        Me.MenuStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip2.Location = New System.Drawing.Point(507, 2)
        Me.MenuStrip2.Name = "MenuStrip2"
        Me.MenuStrip2.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.MenuStrip2.Size = New System.Drawing.Size(31, 26)
        Me.MenuStrip2.TabIndex = 27
        Me.MenuStrip2.Text = "MenuStrip4"
        Me.ToolTip.SetToolTip(Me.MenuStrip2, "Reorder the variables table by columns")
        '
        'SettingsToolStripMenuItem1
        '
        Me.SettingsToolStripMenuItem1.Image = Global.Charting.ImageResources.Columns_Down
        Me.SettingsToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SettingsToolStripMenuItem1.Name = "SettingsToolStripMenuItem1"
        Me.SettingsToolStripMenuItem1.Padding = New System.Windows.Forms.Padding(0)
        Me.SettingsToolStripMenuItem1.Size = New System.Drawing.Size(29, 22)
        '
        'MenuStrip4
        '
        Me.MenuStrip4.BackColor = System.Drawing.Color.Transparent
        Me.MenuStrip4.Dock = System.Windows.Forms.DockStyle.Right
        Me.MenuStrip4.Font = New System.Drawing.Font("Segoe UI", 7.6!)
        Me.MenuStrip4.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem3})
        Me.MenuStrip4.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip4.Location = New System.Drawing.Point(538, 2)
        Me.MenuStrip4.Name = "MenuStrip4"
        Me.MenuStrip4.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.MenuStrip4.Size = New System.Drawing.Size(31, 26)
        Me.MenuStrip4.TabIndex = 26
        Me.MenuStrip4.Text = "MenuStrip4"
        Me.ToolTip.SetToolTip(Me.MenuStrip4, "Reorder the variables table by rows")
        '
        'SettingsToolStripMenuItem3
        '
        Me.SettingsToolStripMenuItem3.Image = Global.Charting.ImageResources.Columns_Up
        Me.SettingsToolStripMenuItem3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SettingsToolStripMenuItem3.Name = "SettingsToolStripMenuItem3"
        Me.SettingsToolStripMenuItem3.Padding = New System.Windows.Forms.Padding(0)
        Me.SettingsToolStripMenuItem3.Size = New System.Drawing.Size(29, 22)
        '
        'MenuStrip5
        '
        Me.MenuStrip5.BackColor = System.Drawing.Color.Transparent
        Me.MenuStrip5.Dock = System.Windows.Forms.DockStyle.Right
        Me.MenuStrip5.Font = New System.Drawing.Font("Segoe UI", 7.6!)
        Me.MenuStrip5.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSelView})
        Me.MenuStrip5.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip5.Location = New System.Drawing.Point(569, 2)
        Me.MenuStrip5.Name = "MenuStrip5"
        Me.MenuStrip5.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.MenuStrip5.Size = New System.Drawing.Size(61, 26)
        Me.MenuStrip5.TabIndex = 25
        Me.MenuStrip5.Text = "MenuStrip4"
        Me.ToolTip.SetToolTip(Me.MenuStrip5, "Change the displayed variable names")
        '
        'MenuSelView
        '
        Me.MenuSelView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSel2, Me.MenuSel3, Me.MenuSel4, Me.MenuSel7, Me.MenuSel8, Me.MenuSepA, Me.MenuSel5, Me.MenuSel6})
        Me.MenuSelView.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.MenuSelView.Image = Global.Charting.ImageResources.Arrow_Menu
        Me.MenuSelView.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.MenuSelView.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MenuSelView.Name = "MenuSelView"
        Me.MenuSelView.Size = New System.Drawing.Size(59, 22)
        Me.MenuSelView.Text = "View"
        Me.MenuSelView.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'MenuSel2
        '
        Me.MenuSel2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MenuSel2.Name = "MenuSel2"
        Me.MenuSel2.Size = New System.Drawing.Size(290, 24)
        Me.MenuSel2.Text = "All (Names, Labels, Structure, Etc.)"
        '
        'MenuSel3
        '
        Me.MenuSel3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MenuSel3.Name = "MenuSel3"
        Me.MenuSel3.Size = New System.Drawing.Size(290, 24)
        Me.MenuSel3.Text = "Variable Name Only"
        '
        'MenuSel4
        '
        Me.MenuSel4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MenuSel4.Name = "MenuSel4"
        Me.MenuSel4.Size = New System.Drawing.Size(290, 24)
        Me.MenuSel4.Text = "Variable Label with Name"
        '
        'MenuSel7
        '
        Me.MenuSel7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MenuSel7.Name = "MenuSel7"
        Me.MenuSel7.Size = New System.Drawing.Size(290, 24)
        Me.MenuSel7.Text = ""
        '
        'MenuSel8
        '
        Me.MenuSel8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MenuSel8.Name = "MenuSel8"
        Me.MenuSel8.Size = New System.Drawing.Size(290, 24)
        Me.MenuSel8.Text = ""
        '
        'MenuSepA
        '
        Me.MenuSepA.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.MenuSepA.Name = "MenuSepA"
        Me.MenuSepA.Size = New System.Drawing.Size(287, 6)
        '
        'MenuSel5
        '
        Me.MenuSel5.Image = Global.Charting.ImageResources.VarName_SortNum
        Me.MenuSel5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MenuSel5.Name = "MenuSel5"
        Me.MenuSel5.Size = New System.Drawing.Size(290, 24)
        Me.MenuSel5.Text = "Reorder: Sort by Number then Alphabet"
        '
        'MenuSel6
        '
        Me.MenuSel6.Image = Global.Charting.ImageResources.VarName_Sort
        Me.MenuSel6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MenuSel6.Name = "MenuSel6"
        Me.MenuSel6.Size = New System.Drawing.Size(290, 24)
        Me.MenuSel6.Text = "Reorder: Sort Alphanumerically"
        '
        'panVarSelBottom
        '
        Me.panVarSelBottom.Controls.Add(Me.cmdSelSelect)
        Me.panVarSelBottom.Controls.Add(Me.cmdSelRemove)
        Me.panVarSelBottom.Dock = System.Windows.Forms.DockStyle.Right
        Me.panVarSelBottom.Location = New System.Drawing.Point(632, 0)
        Me.panVarSelBottom.Name = "panVarSelBottom"
        Me.panVarSelBottom.Size = New System.Drawing.Size(85, 434)
        Me.panVarSelBottom.TabIndex = 1
        '
        'cmdSelSelect
        '
        Me.cmdSelSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelSelect.Enabled = False
        Me.cmdSelSelect.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.cmdSelSelect.Image = Global.Charting.ImageResources.Variable_Right2
        Me.cmdSelSelect.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSelSelect.Location = New System.Drawing.Point(2, 219)
        Me.cmdSelSelect.Name = "cmdSelSelect"
        Me.cmdSelSelect.Size = New System.Drawing.Size(81, DefaultRowCount)
        Me.cmdSelSelect.TabIndex = 1
        Me.cmdSelSelect.Tag = ""
        Me.cmdSelSelect.Text = "Select"
        Me.cmdSelSelect.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.ToolTip.SetToolTip(Me.cmdSelSelect, "Select the highlighted variables")
        Me.cmdSelSelect.UseVisualStyleBackColor = True
        '
        'cmdSelRemove
        '
        Me.cmdSelRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelRemove.Enabled = False
        Me.cmdSelRemove.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.cmdSelRemove.Image = Global.Charting.ImageResources.Variable_Right2
        Me.cmdSelRemove.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSelRemove.Location = New System.Drawing.Point(2, 166)
        Me.cmdSelRemove.Name = "cmdSelRemove"
        Me.cmdSelRemove.Size = New System.Drawing.Size(81, DefaultRowCount)
        Me.cmdSelRemove.TabIndex = 0
        Me.cmdSelRemove.Tag = ""
        Me.cmdSelRemove.Text = "Remove"
        Me.cmdSelRemove.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.ToolTip.SetToolTip(Me.cmdSelRemove, "Remove the highlighted variables")
        Me.cmdSelRemove.UseVisualStyleBackColor = True
        '
        'panUpDashboard
        '
        Me.panUpDashboard.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.panUpDashboard.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.panUpDashboard.BorderColor = System.Drawing.Color.Silver
        Me.panUpDashboard.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panUpDashboard.Controls.Add(Me.panVarDash)
        Me.panUpDashboard.Controls.Add(Me.panVarBtnShadow)
        Me.panUpDashboard.Controls.Add(Me.pnlVarSelTopButtons)
        Me.panUpDashboard.Curvature = 5
        Me.panUpDashboard.Dock = System.Windows.Forms.DockStyle.Right
        Me.panUpDashboard.Location = New System.Drawing.Point(717, 0)
        Me.panUpDashboard.Name = "panUpDashboard"
        Me.panUpDashboard.Size = New System.Drawing.Size(250, 434)
        Me.panUpDashboard.TabIndex = 2
        '
        'panVarDash
        '
        Me.panVarDash.BackColor = System.Drawing.Color.White
        Me.panVarDash.BackColor2 = System.Drawing.Color.White
        Me.panVarDash.BorderColor = System.Drawing.Color.Silver
        Me.panVarDash.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panVarDash.Controls.Add(Me.pnlVarsMain)
        Me.panVarDash.Controls.Add(Me.panVarsRightLine)
        Me.panVarDash.Controls.Add(Me.panVarsTopLine)
        Me.panVarDash.Curvature = 5
        Me.panVarDash.CurveMode = RENLEVO1.CornerCurveMode.BottomLeft
        Me.panVarDash.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panVarDash.Location = New System.Drawing.Point(0, 29)
        Me.panVarDash.Name = "panVarDash"
        Me.panVarDash.Padding = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.panVarDash.Size = New System.Drawing.Size(220, 405)
        Me.panVarDash.TabIndex = 0
        '
        'pnlVarsMain
        '
        Me.pnlVarsMain.Controls.Add(Me.SelectedVarsListBox)
        Me.pnlVarsMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlVarsMain.Location = New System.Drawing.Point(0, 1)
        Me.pnlVarsMain.Name = "pnlVarsMain"
        Me.pnlVarsMain.Padding = New System.Windows.Forms.Padding(2, 1, 0, 1)
        Me.pnlVarsMain.Size = New System.Drawing.Size(219, 403)
        Me.pnlVarsMain.TabIndex = 3
        '
        'SelectedVarsListBox
        '
        Me.SelectedVarsListBox.BackColor = System.Drawing.Color.White
        Me.SelectedVarsListBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SelectedVarsListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectedVarsListBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SelectedVarsListBox.IntegralHeight = False
        Me.SelectedVarsListBox.ItemHeight = 16
        Me.SelectedVarsListBox.Location = New System.Drawing.Point(2, 1)
        Me.SelectedVarsListBox.Name = "lbx"
        Me.SelectedVarsListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.SelectedVarsListBox.Size = New System.Drawing.Size(217, 401)
        Me.SelectedVarsListBox.TabIndex = 0
        Me.SelectedVarsListBox.Tag = ""
        '
        'panVarsRightLine
        '
        Me.panVarsRightLine.BackColor = System.Drawing.Color.White
        Me.panVarsRightLine.Dock = System.Windows.Forms.DockStyle.Right
        Me.panVarsRightLine.Location = New System.Drawing.Point(219, 1)
        Me.panVarsRightLine.Name = "panVarsRightLine"
        Me.panVarsRightLine.Padding = New System.Windows.Forms.Padding(1)
        Me.panVarsRightLine.Size = New System.Drawing.Size(1, 403)
        Me.panVarsRightLine.TabIndex = 1
        '
        'panVarsTopLine
        '
        Me.panVarsTopLine.BackColor = System.Drawing.Color.Silver
        Me.panVarsTopLine.Dock = System.Windows.Forms.DockStyle.Top
        Me.panVarsTopLine.Location = New System.Drawing.Point(0, 0)
        Me.panVarsTopLine.Name = "panVarsTopLine"
        Me.panVarsTopLine.Padding = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.panVarsTopLine.Size = New System.Drawing.Size(220, 1)
        Me.panVarsTopLine.TabIndex = 2
        '
        'panVarBtnShadow
        '
        Me.panVarBtnShadow.BackColor = System.Drawing.Color.White
        Me.panVarBtnShadow.BackColor2 = System.Drawing.Color.White
        Me.panVarBtnShadow.BorderColor = System.Drawing.Color.Silver
        Me.panVarBtnShadow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panVarBtnShadow.Controls.Add(Me.cmdSelAdd)
        Me.panVarBtnShadow.Controls.Add(Me.cmdSelRemoveAll)
        Me.panVarBtnShadow.Controls.Add(Me.panVarSelBotMid)
        Me.panVarBtnShadow.Controls.Add(Me.cmdSelDown)
        Me.panVarBtnShadow.Controls.Add(Me.cmdSelDelete)
        Me.panVarBtnShadow.Controls.Add(Me.cmdSelUp)
        Me.panVarBtnShadow.Controls.Add(Me.cmdSelTop)
        Me.panVarBtnShadow.Curvature = 5
        Me.panVarBtnShadow.CurveMode = RENLEVO1.CornerCurveMode.BottomRight
        Me.panVarBtnShadow.Dock = System.Windows.Forms.DockStyle.Right
        Me.panVarBtnShadow.Location = New System.Drawing.Point(220, 29)
        Me.panVarBtnShadow.Name = "panVarBtnShadow"
        Me.panVarBtnShadow.Size = New System.Drawing.Size(30, 405)
        Me.panVarBtnShadow.TabIndex = 1
        '
        'cmdSelAdd
        '
        Me.cmdSelAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelAdd.Image = Global.Charting.ImageResources.Delete_All
        Me.cmdSelAdd.Location = New System.Drawing.Point(2, 31)
        Me.cmdSelAdd.Name = "cmdSelAdd"
        Me.cmdSelAdd.Size = New System.Drawing.Size(26, 26)
        Me.cmdSelAdd.TabIndex = 1
        Me.cmdSelAdd.Tag = ""
        Me.ToolTip.SetToolTip(Me.cmdSelAdd, "Add all the variables from above to the selected list")
        Me.cmdSelAdd.UseVisualStyleBackColor = True
        '
        'cmdSelRemoveAll
        '
        Me.cmdSelRemoveAll.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.cmdSelRemoveAll.ForeColor = System.Drawing.Color.Transparent
        Me.cmdSelRemoveAll.Image = Global.Charting.ImageResources.Variable_Bottom
        Me.cmdSelRemoveAll.Location = New System.Drawing.Point(2, 264)
        Me.cmdSelRemoveAll.Name = "cmdSelRemoveAll"
        Me.cmdSelRemoveAll.Size = New System.Drawing.Size(26, 26)
        Me.cmdSelRemoveAll.TabIndex = 13
        Me.ToolTip.SetToolTip(Me.cmdSelRemoveAll, "Move highlighted variables to end of list.")
        Me.cmdSelRemoveAll.UseVisualStyleBackColor = True
        '
        'panVarSelBotMid
        '
        Me.panVarSelBotMid.BackColor = System.Drawing.Color.Silver
        Me.panVarSelBotMid.Dock = System.Windows.Forms.DockStyle.Top
        Me.panVarSelBotMid.Location = New System.Drawing.Point(0, 0)
        Me.panVarSelBotMid.Name = "panVarSelBotMid"
        Me.panVarSelBotMid.Padding = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.panVarSelBotMid.Size = New System.Drawing.Size(30, 1)
        Me.panVarSelBotMid.TabIndex = 3
        '
        'cmdSelDown
        '
        Me.cmdSelDown.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.cmdSelDown.ForeColor = System.Drawing.Color.Transparent
        Me.cmdSelDown.Image = Global.Charting.ImageResources.Variable_Down
        Me.cmdSelDown.Location = New System.Drawing.Point(2, 229)
        Me.cmdSelDown.Name = "cmdSelDown"
        Me.cmdSelDown.Size = New System.Drawing.Size(26, 26)
        Me.cmdSelDown.TabIndex = 12
        Me.ToolTip.SetToolTip(Me.cmdSelDown, "")
        Me.cmdSelDown.UseVisualStyleBackColor = True
        '
        'cmdSelDelete
        '
        Me.cmdSelDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelDelete.Image = Global.Charting.ImageResources.Variable_Delete
        Me.cmdSelDelete.Location = New System.Drawing.Point(2, 2)
        Me.cmdSelDelete.Name = "cmdSelDelete"
        Me.cmdSelDelete.Size = New System.Drawing.Size(26, 26)
        Me.cmdSelDelete.TabIndex = 0
        Me.ToolTip.SetToolTip(Me.cmdSelDelete, "")
        Me.cmdSelDelete.UseVisualStyleBackColor = True
        '
        'cmdSelUp
        '
        Me.cmdSelUp.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.cmdSelUp.ForeColor = System.Drawing.Color.Transparent
        Me.cmdSelUp.Image = Global.Charting.ImageResources.Variable_Up
        Me.cmdSelUp.Location = New System.Drawing.Point(2, HighlightTone)
        Me.cmdSelUp.Name = "cmdSelUp"
        Me.cmdSelUp.Size = New System.Drawing.Size(26, 26)
        Me.cmdSelUp.TabIndex = 11
        Me.ToolTip.SetToolTip(Me.cmdSelUp, "")
        Me.cmdSelUp.UseVisualStyleBackColor = True
        '
        'cmdSelTop
        '
        Me.cmdSelTop.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.cmdSelTop.ForeColor = System.Drawing.Color.Transparent
        Me.cmdSelTop.Image = Global.Charting.ImageResources.Variable_Top
        Me.cmdSelTop.Location = New System.Drawing.Point(2, 165)
        Me.cmdSelTop.Name = "cmdSelTop"
        Me.cmdSelTop.Size = New System.Drawing.Size(26, 26)
        Me.cmdSelTop.TabIndex = 10
        Me.ToolTip.SetToolTip(Me.cmdSelTop, "")
        Me.cmdSelTop.UseVisualStyleBackColor = True
        '
        'pnlVarSelTopButtons
        '
        Me.pnlVarSelTopButtons.AutoSize = True
        Me.pnlVarSelTopButtons.Controls.Add(Me.MenuStrip3)
        Me.pnlVarSelTopButtons.Controls.Add(Me.lblVarAvail)
        Me.pnlVarSelTopButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlVarSelTopButtons.Location = New System.Drawing.Point(0, 0)
        Me.pnlVarSelTopButtons.Name = "pnlVarSelTopButtons"
        Me.pnlVarSelTopButtons.Padding = New System.Windows.Forms.Padding(1, 2, 2, 1)
        Me.pnlVarSelTopButtons.Size = New System.Drawing.Size(250, 29)
        Me.pnlVarSelTopButtons.TabIndex = 39
        '
        'MenuStrip3
        '
        Me.MenuStrip3.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.MenuStrip3.Dock = System.Windows.Forms.DockStyle.Right
        Me.MenuStrip3.Font = New System.Drawing.Font("Segoe UI", 7.6!)
        Me.MenuStrip3.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VariableNameToolStripMenuItem})
        Me.MenuStrip3.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip3.Location = New System.Drawing.Point(188, 2)
        Me.MenuStrip3.Name = "MenuStrip3"
        Me.MenuStrip3.Size = New System.Drawing.Size(60, 26)
        Me.MenuStrip3.TabIndex = 26
        Me.MenuStrip3.Text = "MenuStrip4"
        Me.ToolTip.SetToolTip(Me.MenuStrip3, "Reorder the variables table by rows")
        '
        'VariableNameToolStripMenuItem
        '
        Me.VariableNameToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VariableLabelToolStripMenuItem, Me.ToolStripSeparator3, Me.SortToolStripMenuItem1, Me.SortByToolStripMenuItem, Me.ToolStripSeparator4, Me.SortUpToolStripMenuItem2, Me.SortDownToolStripMenuItem3})
        Me.VariableNameToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.VariableNameToolStripMenuItem.Image = Global.Charting.ImageResources.Arrow_Menu
        Me.VariableNameToolStripMenuItem.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.VariableNameToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.VariableNameToolStripMenuItem.Name = "VariableNameToolStripMenuItem"
        Me.VariableNameToolStripMenuItem.Size = New System.Drawing.Size(52, 22)
        Me.VariableNameToolStripMenuItem.Text = "Sort"
        Me.VariableNameToolStripMenuItem.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'VariableLabelToolStripMenuItem
        '
        Me.VariableLabelToolStripMenuItem.Image = Global.Charting.ImageResources.Select_All
        Me.VariableLabelToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.VariableLabelToolStripMenuItem.Name = "VariableLabelToolStripMenuItem"
        Me.VariableLabelToolStripMenuItem.Size = New System.Drawing.Size(286, 26)
        Me.VariableLabelToolStripMenuItem.Text = "Select All"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(283, 6)
        '
        'SortToolStripMenuItem1
        '
        Me.SortToolStripMenuItem1.Image = Global.Charting.ImageResources.Variable_Delete
        Me.SortToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SortToolStripMenuItem1.Name = "SortToolStripMenuItem1"
        Me.SortToolStripMenuItem1.Size = New System.Drawing.Size(286, 26)
        Me.SortToolStripMenuItem1.Text = "Unselect All"
        '
        'SortByToolStripMenuItem
        '
        Me.SortByToolStripMenuItem.Image = Global.Charting.ImageResources.Delete_All
        Me.SortByToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SortByToolStripMenuItem.Name = "SortByToolStripMenuItem"
        Me.SortByToolStripMenuItem.Size = New System.Drawing.Size(286, 26)
        Me.SortByToolStripMenuItem.Text = "Add All Variables"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(283, 6)
        '
        'SortUpToolStripMenuItem2
        '
        Me.SortUpToolStripMenuItem2.Image = Global.Charting.ImageResources.VarName_SortNum
        Me.SortUpToolStripMenuItem2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SortUpToolStripMenuItem2.Name = "SortUpToolStripMenuItem2"
        Me.SortUpToolStripMenuItem2.Size = New System.Drawing.Size(286, 26)
        Me.SortUpToolStripMenuItem2.Text = "Sort: Number then Alphabet"
        '
        'SortDownToolStripMenuItem3
        '
        Me.SortDownToolStripMenuItem3.Image = Global.Charting.ImageResources.VarName_Sort
        Me.SortDownToolStripMenuItem3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SortDownToolStripMenuItem3.Name = "SortDownToolStripMenuItem3"
        Me.SortDownToolStripMenuItem3.Size = New System.Drawing.Size(286, 26)
        Me.SortDownToolStripMenuItem3.Text = "Reorder: Sort Alphanumerically"
        '
        'lblVarAvail
        '
        Me.lblVarAvail.AutoSize = True
        Me.lblVarAvail.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblVarAvail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.lblVarAvail.Location = New System.Drawing.Point(4, 6)
        Me.lblVarAvail.Margin = New System.Windows.Forms.Padding(3, 0, 3, 4)
        Me.lblVarAvail.Name = "lblVarAvail"
        Me.lblVarAvail.Size = New System.Drawing.Size(145, 18)
        Me.lblVarAvail.TabIndex = 23
        Me.lblVarAvail.Text = "Available Variables"
        '
        'panVarSplitGap
        '
        Me.panVarSplitGap.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panVarSplitGap.Location = New System.Drawing.Point(0, 434)
        Me.panVarSplitGap.Name = "panVarSplitGap"
        Me.panVarSplitGap.Size = New System.Drawing.Size(967, 15)
        Me.panVarSplitGap.TabIndex = 47
        '
        'panVars
        '
        Me.panVars.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.panVars.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.panVars.BorderColor = System.Drawing.Color.Silver
        Me.panVars.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panVars.Controls.Add(Me.ClosedPreviewButton)
        Me.panVars.Curvature = 5
        Me.panVars.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panVars.GradientMode = RENLEVO1.LinearGradientMode.Vertical
        Me.panVars.Location = New System.Drawing.Point(0, 449)
        Me.panVars.Name = "panVars"
        Me.panVars.Size = New System.Drawing.Size(967, 32)
        Me.panVars.TabIndex = 3003
        '
        'ClosedPreviewButton
        '
        Me.ClosedPreviewButton.BackColor = System.Drawing.Color.Transparent
        Me.ClosedPreviewButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ClosedPreviewButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.ClosedPreviewButton.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ClosedPreviewButton.FlatAppearance.BorderSize = 0
        Me.ClosedPreviewButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ClosedPreviewButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ClosedPreviewButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ClosedPreviewButton.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ClosedPreviewButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.ClosedPreviewButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ClosedPreviewButton.Location = New System.Drawing.Point(0, 0)
        Me.ClosedPreviewButton.Margin = New System.Windows.Forms.Padding(0)
        Me.ClosedPreviewButton.Name = "btnSelCollapse"
        Me.ClosedPreviewButton.Size = New System.Drawing.Size(967, 32)
        Me.ClosedPreviewButton.TabIndex = 1
        Me.ClosedPreviewButton.Tag = ""
        Me.ClosedPreviewButton.Text = "Selected Variables"
        Me.ToolTip.SetToolTip(Me.ClosedPreviewButton, "Show or hide the detailed data grid")
        Me.ClosedPreviewButton.UseVisualStyleBackColor = False
        '
        'panVarGrid
        '
        Me.panVarGrid.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.panVarGrid.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.panVarGrid.BorderColor = System.Drawing.Color.Silver
        Me.panVarGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panVarGrid.Controls.Add(Me.panBlueBorderGrid)
        Me.panVarGrid.Controls.Add(Me.OpenPreviewButton)
        Me.panVarGrid.Curvature = 5
        Me.panVarGrid.CurveMode = CType((RENLEVO1.CornerCurveMode.TopLeft Or RENLEVO1.CornerCurveMode.TopRight), RENLEVO1.CornerCurveMode)
        Me.panVarGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panVarGrid.Location = New System.Drawing.Point(0, 0)
        Me.panVarGrid.Name = "panVarGrid"
        Me.panVarGrid.Size = New System.Drawing.Size(967, 186)
        Me.panVarGrid.TabIndex = 0
        '
        'panBlueBorderGrid
        '
        Me.panBlueBorderGrid.BackColor = System.Drawing.Color.Silver
        Me.panBlueBorderGrid.Controls.Add(Me.fpUnit)
        Me.panBlueBorderGrid.Location = New System.Drawing.Point(0, 32)
        Me.panBlueBorderGrid.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.panBlueBorderGrid.Name = "panBlueBorderGrid"
        Me.panBlueBorderGrid.Padding = New System.Windows.Forms.Padding(1)
        Me.panBlueBorderGrid.Size = New System.Drawing.Size(967, 154)
        Me.panBlueBorderGrid.TabIndex = 31
        '
        'fpUnit
        '
        Me.fpUnit.AccessibleDescription = "fpUnit, Sheet2, Row 0, Column 2, <NULL>"
        Me.fpUnit.AllowUndo = False
        Me.fpUnit.AllowUserZoom = False
        Me.fpUnit.AutoClipboard = False
        Me.fpUnit.BorderCollapse = FarPoint.Win.Spread.BorderCollapse.Separate
        Me.fpUnit.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.fpUnit.CellNoteIndicatorVisible = False
        Me.fpUnit.ClipboardOptions = FarPoint.Win.Spread.ClipboardOptions.NoHeaders
        Me.fpUnit.ColumnSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
        Me.fpUnit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpUnit.EnableCrossSheetReference = False
        Me.fpUnit.Location = New System.Drawing.Point(1, 1)
        Me.fpUnit.Name = "fpUnit"
        Me.fpUnit.RowSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
        Me.fpUnit.ScrollBarTrackPolicy = FarPoint.Win.Spread.ScrollBarTrackPolicy.Both
        Me.fpUnit.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Rows
        Me.fpUnit.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpunit_Sheet2})
        Me.fpUnit.Size = New System.Drawing.Size(965, 152)
        Me.fpUnit.SuspendAnimations = True
        Me.fpUnit.TabIndex = 1
        '
        'fpunit_Sheet2
        '
        Me.fpunit_Sheet2.Reset()
        Me.fpunit_Sheet2.SheetName = "Sheet2"
        'Formulas and custom names must be loaded with R1C1 reference style
        Me.fpunit_Sheet2.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fpunit_Sheet2.ColumnCount = 100
        Me.fpunit_Sheet2.RowCount = 98
        Me.fpunit_Sheet2.AutoCalculation = False
        Me.fpunit_Sheet2.AutoUpdateNotes = False
        Me.fpunit_Sheet2.ColumnFooter.Columns.Default.Resizable = True
        Me.fpunit_Sheet2.ColumnHeader.Columns.Default.Resizable = True
        Me.fpunit_Sheet2.Columns.Default.Resizable = True
        Me.fpunit_Sheet2.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.fpunit_Sheet2.DefaultStyle.Parent = "Default"
        Me.fpunit_Sheet2.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpunit_Sheet2.RowHeader.Cells.Get(0, 0).Value = "A"
        Me.fpunit_Sheet2.RowHeader.Cells.Get(1, 0).Value = "B"
        Me.fpunit_Sheet2.RowHeader.Cells.Get(2, 0).Value = "C"
        Me.fpunit_Sheet2.RowHeader.Columns.Default.Resizable = False
        Me.fpunit_Sheet2.RowHeader.Columns.Get(0).Width = 103.0!
        Me.fpunit_Sheet2.RowHeader.Rows.Default.Resizable = False
        Me.fpunit_Sheet2.Rows.Default.Resizable = False
        Me.fpunit_Sheet2.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
        Me.fpunit_Sheet2.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Column
        Me.fpunit_Sheet2.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'OpenPreviewButton
        '
        Me.OpenPreviewButton.BackColor = System.Drawing.Color.Transparent
        Me.OpenPreviewButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.OpenPreviewButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.OpenPreviewButton.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.OpenPreviewButton.FlatAppearance.BorderSize = 0
        Me.OpenPreviewButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.OpenPreviewButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.OpenPreviewButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OpenPreviewButton.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.OpenPreviewButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.OpenPreviewButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OpenPreviewButton.Location = New System.Drawing.Point(0, 0)
        Me.OpenPreviewButton.Margin = New System.Windows.Forms.Padding(0)
        Me.OpenPreviewButton.Name = "btnSelExpand"
        Me.OpenPreviewButton.Size = New System.Drawing.Size(967, 32)
        Me.OpenPreviewButton.TabIndex = 0
        Me.OpenPreviewButton.Tag = ""
        Me.OpenPreviewButton.Text = "Selected Variables"
        Me.ToolTip.SetToolTip(Me.OpenPreviewButton, "Show or hide the detailed data grid")
        Me.OpenPreviewButton.UseVisualStyleBackColor = False
        '
        'panVarDescription
        '
        Me.panVarDescription.AutoSize = True
        Me.panVarDescription.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panVarDescription.Location = New System.Drawing.Point(10, 586)
        Me.panVarDescription.Name = "panVarDescription"
        Me.panVarDescription.Size = New System.Drawing.Size(0, 0)
        Me.panVarDescription.TabIndex = 2
        Me.panVarDescription.Controls.Add(Me.selectionIcon)
        Me.panVarDescription.Controls.Add(Me.instructionLabel)
        Me.panVarDescription.Controls.Add(Me.FindPreviousButton)
        Me.panVarDescription.Controls.Add(Me.FindNextButton)
        Me.panVarDescription.Controls.Add(Me.cutpointsLinkLBL)
        '
        'selectionIcon
        '
        Me.selectionIcon.Image = Global.Charting.ImageResources.Arrow_Menu
        Me.selectionIcon.Location = New System.Drawing.Point(0, 2)
        Me.selectionIcon.Name = "selectionIcon"
        Me.selectionIcon.Size = New System.Drawing.Size(20, 20)
        Me.selectionIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.selectionIcon.TabStop = False
        '
        'instructionLabel
        '
        Me.instructionLabel.AutoSize = True
        Me.instructionLabel.Location = New System.Drawing.Point(24, 5)
        Me.instructionLabel.Name = "instructionLabel"
        Me.instructionLabel.Size = New System.Drawing.Size(300, 15)
        Me.instructionLabel.TabIndex = 0
        '
        'FindPreviousButton
        '
        Me.FindPreviousButton.Location = New System.Drawing.Point(420, 0)
        Me.FindPreviousButton.Name = "FindPreviousButton"
        Me.FindPreviousButton.Size = New System.Drawing.Size(26, 26)
        Me.FindPreviousButton.TabIndex = 1
        Me.FindPreviousButton.UseVisualStyleBackColor = True
        '
        'FindNextButton
        '
        Me.FindNextButton.Location = New System.Drawing.Point(450, 0)
        Me.FindNextButton.Name = "FindNextButton"
        Me.FindNextButton.Size = New System.Drawing.Size(26, 26)
        Me.FindNextButton.TabIndex = 2
        Me.FindNextButton.UseVisualStyleBackColor = True
        '
        'cutpointsLinkLBL
        '
        Me.cutpointsLinkLBL.AutoSize = True
        Me.cutpointsLinkLBL.Location = New System.Drawing.Point(490, 5)
        Me.cutpointsLinkLBL.Name = "cutpointsLinkLBL"
        Me.cutpointsLinkLBL.Size = New System.Drawing.Size(100, 15)
        Me.cutpointsLinkLBL.TabIndex = 3
        Me.cutpointsLinkLBL.TabStop = True
        '
        'DataVar_ZoomIn_ButtonNC
        '
        Me.pnlVarSelTopButtons.Controls.Add(Me.DataVar_ZoomIn_ButtonNC)
        Me.DataVar_ZoomIn_ButtonNC.Dock = System.Windows.Forms.DockStyle.Right
        Me.DataVar_ZoomIn_ButtonNC.Image = Global.Charting.ImageResources.Zoom_Minus_Red
        Me.DataVar_ZoomIn_ButtonNC.Name = "DataVar_ZoomIn_ButtonNC"
        Me.DataVar_ZoomIn_ButtonNC.Size = New System.Drawing.Size(26, 26)
        Me.DataVar_ZoomIn_ButtonNC.TabIndex = 40
        Me.DataVar_ZoomIn_ButtonNC.UseVisualStyleBackColor = True
        '
        'DataVar_ZoomMax_ButtonNC
        '
        Me.pnlVarSelTopButtons.Controls.Add(Me.DataVar_ZoomMax_ButtonNC)
        Me.DataVar_ZoomMax_ButtonNC.Dock = System.Windows.Forms.DockStyle.Right
        Me.DataVar_ZoomMax_ButtonNC.Image = Global.Charting.ImageResources.Zoom_Plus_Red
        Me.DataVar_ZoomMax_ButtonNC.Name = "DataVar_ZoomMax_ButtonNC"
        Me.DataVar_ZoomMax_ButtonNC.Size = New System.Drawing.Size(26, 26)
        Me.DataVar_ZoomMax_ButtonNC.TabIndex = 41
        Me.DataVar_ZoomMax_ButtonNC.UseVisualStyleBackColor = True
        '
        'ZoomIn_DataVarNumber_ButtonNC
        '
        Me.panVarDash.Controls.Add(Me.ZoomIn_DataVarNumber_ButtonNC)
        Me.ZoomIn_DataVarNumber_ButtonNC.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ZoomIn_DataVarNumber_ButtonNC.Image = Global.Charting.ImageResources.Zoom_Minus_Red
        Me.ZoomIn_DataVarNumber_ButtonNC.Name = "ZoomIn_DataVarNumber_ButtonNC"
        Me.ZoomIn_DataVarNumber_ButtonNC.Size = New System.Drawing.Size(26, 26)
        Me.ZoomIn_DataVarNumber_ButtonNC.TabIndex = 42
        Me.ZoomIn_DataVarNumber_ButtonNC.UseVisualStyleBackColor = True
        '
        'ZoomMax_DataVarNumber_ButtonNC
        '
        Me.panVarDash.Controls.Add(Me.ZoomMax_DataVarNumber_ButtonNC)
        Me.ZoomMax_DataVarNumber_ButtonNC.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ZoomMax_DataVarNumber_ButtonNC.Image = Global.Charting.ImageResources.Zoom_Plus_Red
        Me.ZoomMax_DataVarNumber_ButtonNC.Name = "ZoomMax_DataVarNumber_ButtonNC"
        Me.ZoomMax_DataVarNumber_ButtonNC.Size = New System.Drawing.Size(26, 26)
        Me.ZoomMax_DataVarNumber_ButtonNC.TabIndex = 43
        Me.ZoomMax_DataVarNumber_ButtonNC.UseVisualStyleBackColor = True
        '
        'panVarSelectTitle
        '
        Me.panVarSelectTitle.Controls.Add(Me.btnCancel)
        Me.panVarSelectTitle.Controls.Add(Me.MenuStrip6)
        Me.panVarSelectTitle.Controls.Add(Me.btnOK)
        Me.panVarSelectTitle.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panVarSelectTitle.Location = New System.Drawing.Point(5, 709)
        Me.panVarSelectTitle.Name = "panVarSelectTitle"
        Me.panVarSelectTitle.Size = New System.Drawing.Size(989, 45)
        Me.panVarSelectTitle.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(889, 5)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 35)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = ""
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'MenuStrip6
        '
        Me.MenuStrip6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.MenuStrip6.Dock = System.Windows.Forms.DockStyle.None
        Me.MenuStrip6.Font = New System.Drawing.Font("Segoe UI", 7.6!)
        Me.MenuStrip6.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuStrip6Item})
        Me.MenuStrip6.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip6.Location = New System.Drawing.Point(0, 11)
        Me.MenuStrip6.Name = "MenuStrip6"
        Me.MenuStrip6.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.MenuStrip6.Size = New System.Drawing.Size(96, 24)
        Me.MenuStrip6.TabIndex = 28
        Me.MenuStrip6.Text = "MenuStrip4"
        Me.ToolTip.SetToolTip(Me.MenuStrip6, "")
        '
        'MenuStrip6Item
        '
        Me.MenuStrip6Item.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuStrip6Item1, Me.MenuStrip6Item2, Me.ToolStripSeparator10, Me.MenuStrip6Item3, Me.MenuStrip6Item4})
        Me.MenuStrip6Item.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.MenuStrip6Item.Image = Global.Charting.ImageResources.Arrow_Menu
        Me.MenuStrip6Item.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.MenuStrip6Item.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MenuStrip6Item.Name = "MenuStrip6Item"
        Me.MenuStrip6Item.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.MenuStrip6Item.Size = New System.Drawing.Size(94, 20)
        Me.MenuStrip6Item.Text = ""
        Me.MenuStrip6Item.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'MenuStrip6Item1
        '
        Me.MenuStrip6Item1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MenuStrip6Item1.Name = "MenuStrip6Item1"
        Me.MenuStrip6Item1.Size = New System.Drawing.Size(399, 22)
        Me.MenuStrip6Item1.Text = ""
        '
        'MenuStrip6Item2
        '
        Me.MenuStrip6Item2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MenuStrip6Item2.Name = "MenuStrip6Item2"
        Me.MenuStrip6Item2.Size = New System.Drawing.Size(399, 22)
        Me.MenuStrip6Item2.Text = ""
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(396, 6)
        '
        'MenuStrip6Item3
        '
        Me.MenuStrip6Item3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MenuStrip6Item3.Name = "MenuStrip6Item3"
        Me.MenuStrip6Item3.Size = New System.Drawing.Size(399, 22)
        Me.MenuStrip6Item3.Text = ""
        '
        'MenuStrip6Item4
        '
        Me.MenuStrip6Item4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MenuStrip6Item4.Name = "MenuStrip6Item4"
        Me.MenuStrip6Item4.Size = New System.Drawing.Size(399, 22)
        Me.MenuStrip6Item4.Text = ""
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(784, 5)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 35)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = ""
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'ToolTip
        '
        Me.ToolTip.AutomaticDelay = 1500
        '
        'VarSelFrm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(999, 754)
        Me.Controls.Add(Me.pan)
        Me.MainMenuStrip = Me.MenuStrip5
        Me.MinimizeBox = False
        Me.Name = "VarSelFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "RENLEVO 11 Variable Grid"
        Me.pan.ResumeLayout(False)
        Me.panBlueBorder.ResumeLayout(False)
        Me.panVarSelTopMid.ResumeLayout(False)
        Me.panVarSelTopMid.PerformLayout()
        Me.splVarSelTopMid.Panel1.ResumeLayout(False)
        Me.splVarSelTopMid.Panel2.ResumeLayout(False)
        Me.splVarSelTopMid.ResumeLayout(False)
        Me.panVarSelTop.ResumeLayout(False)
        Me.panVarAvailable.ResumeLayout(False)
        Me.panVarAvailable.PerformLayout()
        Me.panVarSelected.ResumeLayout(False)
        Me.panVarMidButtons.ResumeLayout(False)
        Me.panVarMidButtons.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.MenuStrip2.ResumeLayout(False)
        Me.MenuStrip2.PerformLayout()
        Me.MenuStrip4.ResumeLayout(False)
        Me.MenuStrip4.PerformLayout()
        Me.MenuStrip5.ResumeLayout(False)
        Me.MenuStrip5.PerformLayout()
        Me.panVarSelBottom.ResumeLayout(False)
        Me.panUpDashboard.ResumeLayout(False)
        Me.panUpDashboard.PerformLayout()
        Me.panVarDash.ResumeLayout(False)
        Me.pnlVarsMain.ResumeLayout(False)
        Me.panVarBtnShadow.ResumeLayout(False)
        Me.pnlVarSelTopButtons.ResumeLayout(False)
        Me.pnlVarSelTopButtons.PerformLayout()
        Me.MenuStrip3.ResumeLayout(False)
        Me.MenuStrip3.PerformLayout()
        Me.panVars.ResumeLayout(False)
        Me.panVarGrid.ResumeLayout(False)
        Me.panBlueBorderGrid.ResumeLayout(False)
        CType(Me.fpUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpunit_Sheet2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panVarSelectTitle.ResumeLayout(False)
        Me.panVarSelectTitle.PerformLayout()
        Me.MenuStrip6.ResumeLayout(False)
        Me.MenuStrip6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

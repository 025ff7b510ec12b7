Namespace BRAVATRO
Partial Public NotInheritable Class ValueLabelFrm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ValueLabelFrm))
        Me.PanelFormBack1 = New RENLEVO1.PanelFormBack
        Me.PanelBlueBorder1 = New RENLEVO1.PanelBlueBorder
        Me.PanelNC1 = New RENLEVO1.PanelNC
        Me.PanelNC3 = New RENLEVO1.PanelNC
        Me.tabMain = New RENLEVO1.TabControlNC
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.PanelNC7 = New RENLEVO1.PanelNC
        Me.PanelNC8 = New RENLEVO1.PanelNC
        Me.PanelBlueBorder2 = New RENLEVO1.PanelBlueBorder
        Me.Spread = New FarPoint.Win.Spread.FpSpread
        Me.cmsRight = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.Undo2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Undo1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCut = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ClearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SheetView2 = New FarPoint.Win.Spread.SheetView
        Me.PanelNC16 = New RENLEVO1.PanelNC
        Me.lblLowerLimitOutput = New RENLEVO1.LabelNC
        Me.PanelNC4 = New RENLEVO1.PanelNC
        Me.btnOK = New RENLEVO1.ButtonNC
        Me.btnCancel = New RENLEVO1.ButtonNC
        Me.btnHelp = New RENLEVO1.ButtonNC
        Me.HeadingUnderline3 = New RENLEVO1.HeadingUnderline
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.PanelNC10 = New RENLEVO1.PanelNC
        Me.PanelNC11 = New RENLEVO1.PanelNC
        Me.HeadingUnderline2 = New RENLEVO1.HeadingUnderline
        Me.LabelNC24 = New RENLEVO1.LabelNC
        Me.btnFilterPopup = New RENLEVO1.ButtonNC
        Me.lstExisting = New RENLEVO1.ListBoxNC
        Me.btnAdd = New RENLEVO1.ButtonNC
        Me.btnRemove = New RENLEVO1.ButtonNC
        Me.btnEdit = New RENLEVO1.ButtonNC
        Me.btnDelete = New RENLEVO1.ButtonNC
        Me.btnClearLabels = New RENLEVO1.ButtonNC
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.PanelNC2 = New RENLEVO1.PanelNC
        Me.LabelNC25 = New RENLEVO1.LabelNC
        Me.LabelNC1 = New RENLEVO1.LabelNC
        Me.LabelNC18 = New RENLEVO1.LabelNC
        Me.RadioLabelLocationSub = New RENLEVO1.RadioButtonNC
        Me.LabelNC19 = New RENLEVO1.LabelNC
        Me.btnOutFont = New RENLEVO1.ButtonNC
        Me.HeadingUnderline4 = New RENLEVO1.HeadingUnderline
        Me.btnTableSubTitleColor = New RENLEVO1.ButtonNC
        Me.txtTableSubTitle = New RENLEVO1.TextBoxNC
        Me.LabelNC13 = New RENLEVO1.LabelNC
        Me.txtOutputSuffix = New RENLEVO1.TextBoxNC
        Me.RadioFileNameSuffix = New RENLEVO1.RadioButtonNC
        Me.PanelNC6 = New RENLEVO1.PanelNC
        Me.LabelNC27 = New RENLEVO1.LabelNC
        Me.LabelNC28 = New RENLEVO1.LabelNC
        Me.LabelNC29 = New RENLEVO1.LabelNC
        Me.RadioSortHigh = New RENLEVO1.RadioButtonNC
        Me.RadioSortLow = New RENLEVO1.RadioButtonNC
        Me.RadioSortNone = New RENLEVO1.RadioButtonNC
        Me.LabelNC30 = New RENLEVO1.LabelNC
        Me.PanelNC9 = New RENLEVO1.PanelNC
        Me.LabelNC23 = New RENLEVO1.LabelNC
        Me.PanelNC12 = New RENLEVO1.PanelNC
        Me.btnOK2 = New RENLEVO1.ButtonNC
        Me.btnCancel2 = New RENLEVO1.ButtonNC
        Me.btnVideoValueLabel = New RENLEVO1.ButtonOrange
        Me.PanelFormBack1.SuspendLayout()
        Me.PanelBlueBorder1.SuspendLayout()
        Me.PanelNC1.SuspendLayout()
        Me.PanelNC3.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.PanelNC7.SuspendLayout()
        Me.PanelNC8.SuspendLayout()
        Me.PanelBlueBorder2.SuspendLayout()
        CType(Me.Spread, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsRight.SuspendLayout()
        CType(Me.SheetView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelNC16.SuspendLayout()
        Me.PanelNC4.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.PanelNC10.SuspendLayout()
        Me.PanelNC11.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.PanelNC2.SuspendLayout()
        Me.PanelNC6.SuspendLayout()
        Me.PanelNC9.SuspendLayout()
        Me.PanelNC12.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelFormBack1
        '
        Me.PanelFormBack1.Controls.Add(Me.PanelBlueBorder1)
        Me.PanelFormBack1.Controls.Add(Me.PanelNC12)
        Me.PanelFormBack1.Location = New System.Drawing.Point(0, 0)
        Me.PanelFormBack1.Name = "PanelFormBack1"
        Me.PanelFormBack1.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
        Me.PanelFormBack1.Size = New System.Drawing.Size(613, 737)
        Me.PanelFormBack1.TabIndex = 125
        '
        'PanelBlueBorder1
        '
        Me.PanelBlueBorder1.Controls.Add(Me.PanelNC1)
        Me.PanelBlueBorder1.Location = New System.Drawing.Point(5, 5)
        Me.PanelBlueBorder1.Name = "PanelBlueBorder1"
        Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder1.Size = New System.Drawing.Size(603, 687)
        Me.PanelBlueBorder1.TabIndex = 0
        '
        'PanelNC1
        '
        Me.PanelNC1.BackColor = System.Drawing.Color.White
        Me.PanelNC1.Controls.Add(Me.PanelNC3)
        Me.PanelNC1.Controls.Add(Me.PanelNC9)
        Me.PanelNC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC1.Location = New System.Drawing.Point(1, 1)
        Me.PanelNC1.Name = "PanelNC1"
        Me.PanelNC1.Size = New System.Drawing.Size(601, 685)
        Me.PanelNC1.TabIndex = 4
        '
        'PanelNC3
        '
        Me.PanelNC3.BackColor = System.Drawing.Color.White
        Me.PanelNC3.Controls.Add(Me.tabMain)
        Me.PanelNC3.Controls.Add(Me.PanelNC6)
        Me.PanelNC3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC3.Location = New System.Drawing.Point(0, 46)
        Me.PanelNC3.Name = "PanelNC3"
        Me.PanelNC3.Padding = New System.Windows.Forms.Padding(10)
        Me.PanelNC3.Size = New System.Drawing.Size(601, 639)
        Me.PanelNC3.TabIndex = 3
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.TabPage1)
        Me.tabMain.Controls.Add(Me.TabPage2)
        Me.tabMain.Controls.Add(Me.TabPage3)
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.ItemSize = New System.Drawing.Size(100, 21)
        Me.tabMain.Location = New System.Drawing.Point(10, 149)
        Me.tabMain.Margin = New System.Windows.Forms.Padding(5)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(581, 480)
        Me.tabMain.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabMain.TabIndex = 8
        Me.tabMain.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PanelNC7)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(573, 451)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Chart"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'PanelNC7
        '
        Me.PanelNC7.Controls.Add(Me.PanelNC8)
        Me.PanelNC7.Controls.Add(Me.PanelNC4)
        Me.PanelNC7.Controls.Add(Me.HeadingUnderline3)
        Me.PanelNC7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC7.Location = New System.Drawing.Point(3, 3)
        Me.PanelNC7.Name = "PanelNC7"
        Me.PanelNC7.Size = New System.Drawing.Size(567, 445)
        Me.PanelNC7.TabIndex = 2
        '
        'PanelNC8
        '
        Me.PanelNC8.Controls.Add(Me.PanelBlueBorder2)
        Me.PanelNC8.Controls.Add(Me.PanelNC16)
        Me.PanelNC8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC8.Location = New System.Drawing.Point(0, 21)
        Me.PanelNC8.Name = "PanelNC8"
        Me.PanelNC8.Padding = New System.Windows.Forms.Padding(10, 0, 10, 10)
        Me.PanelNC8.Size = New System.Drawing.Size(567, 381)
        Me.PanelNC8.TabIndex = 1
        '
        'PanelBlueBorder2
        '
        Me.PanelBlueBorder2.Controls.Add(Me.Spread)
        Me.PanelBlueBorder2.Location = New System.Drawing.Point(10, 29)
        Me.PanelBlueBorder2.Name = "PanelBlueBorder2"
        Me.PanelBlueBorder2.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder2.Size = New System.Drawing.Size(547, 342)
        Me.PanelBlueBorder2.TabIndex = 2
        '
        'Spread
        '
        Me.Spread.AccessibleDescription = ""
        Me.Spread.AllowUserZoom = False
        Me.Spread.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Spread.ColumnSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
        Me.Spread.ContextMenuStrip = Me.cmsRight
        Me.Spread.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Spread.Location = New System.Drawing.Point(1, 1)
        Me.Spread.Name = "spdChart"
        Me.Spread.RowSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
        Me.Spread.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.SheetView2})
        Me.Spread.Size = New System.Drawing.Size(545, 340)
        Me.Spread.TabIndex = 2
        '
        'cmsRight
        '
        Me.cmsRight.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.cmsRight.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Undo2ToolStripMenuItem, Me.Undo1ToolStripMenuItem, Me.ToolStripSeparator3, Me.mnuCut, Me.mnuCopy, Me.mnuPaste, Me.ToolStripSeparator2, Me.ClearToolStripMenuItem})
        Me.cmsRight.Name = "cmsRight"
        Me.cmsRight.ShowImageMargin = False
        Me.cmsRight.Size = New System.Drawing.Size(139, 148)
        '
        'Undo2ToolStripMenuItem
        '
        Me.Undo2ToolStripMenuItem.Name = "Undo2ToolStripMenuItem"
        Me.Undo2ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.Undo2ToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.Undo2ToolStripMenuItem.Text = "Undo"
        '
        'Undo1ToolStripMenuItem
        '
        Me.Undo1ToolStripMenuItem.Name = "Undo1ToolStripMenuItem"
        Me.Undo1ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.Undo1ToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.Undo1ToolStripMenuItem.Text = "Redo"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(135, 6)
        '
        'mnuCut
        '
        Me.mnuCut.Name = "mnuCut"
        Me.mnuCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.mnuCut.Size = New System.Drawing.Size(138, 22)
        Me.mnuCut.Text = "Cut"
        '
        'mnuCopy
        '
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuCopy.Size = New System.Drawing.Size(138, 22)
        Me.mnuCopy.Text = "Copy"
        '
        'mnuPaste
        '
        Me.mnuPaste.Name = "mnuPaste"
        Me.mnuPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnuPaste.Size = New System.Drawing.Size(138, 22)
        Me.mnuPaste.Text = "Paste"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(135, 6)
        '
        'ClearToolStripMenuItem
        '
        Me.ClearToolStripMenuItem.Name = "ClearToolStripMenuItem"
        Me.ClearToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.ClearToolStripMenuItem.Text = "Clear"
        '
        'SheetView2
        '
        Me.SheetView2.Reset()
        Me.SheetView2.SheetName = "Sheet1"
        Me.SheetView2.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.SheetView2.ColumnCount = 2
        Me.SheetView2.GrayAreaBackColor = System.Drawing.Color.Gray
        Me.SheetView2.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'PanelNC16
        '
        Me.PanelNC16.AutoSize = True
        Me.PanelNC16.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelNC16.Controls.Add(Me.lblLowerLimitOutput)
        Me.PanelNC16.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC16.Location = New System.Drawing.Point(10, 0)
        Me.PanelNC16.Name = "PanelNC16"
        Me.PanelNC16.Size = New System.Drawing.Size(547, 29)
        Me.PanelNC16.TabIndex = 82
        '
        'lblLowerLimitOutput
        '
        Me.lblLowerLimitOutput.AutoSize = True
        Me.lblLowerLimitOutput.Location = New System.Drawing.Point(-3, 8)
        Me.lblLowerLimitOutput.Margin = New System.Windows.Forms.Padding(5)
        Me.lblLowerLimitOutput.Name = "lblLowerLimitOutput"
        Me.lblLowerLimitOutput.Size = New System.Drawing.Size(509, 16)
        Me.lblLowerLimitOutput.TabIndex = 1
        Me.lblLowerLimitOutput.Text = "The below chart is only a sample.  It was generated using a reflex normal std d" & _
            "istribution with the mean and standard deviation provided."
        '
        'PanelNC4
        '
        Me.PanelNC4.Controls.Add(Me.btnOK)
        Me.PanelNC4.Controls.Add(Me.btnCancel)
        Me.PanelNC4.Controls.Add(Me.btnHelp)
        Me.PanelNC4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelNC4.Location = New System.Drawing.Point(0, 402)
        Me.PanelNC4.Name = "PanelNC4"
        Me.PanelNC4.Size = New System.Drawing.Size(567, 43)
        Me.PanelNC4.TabIndex = 5
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(9, 0)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(213, 31)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(228, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(171, 31)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(423, 0)
        Me.btnHelp.Margin = New System.Windows.Forms.Padding(5)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(135, 31)
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'HeadingUnderline3
        '
        Me.HeadingUnderline3.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingUnderline3.LabelText = "Chart"
        Me.HeadingUnderline3.Location = New System.Drawing.Point(0, 0)
        Me.HeadingUnderline3.Name = "HeadingUnderline3"
        Me.HeadingUnderline3.Size = New System.Drawing.Size(567, 21)
        Me.HeadingUnderline3.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.PanelNC10)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(573, 451)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Labels"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'PanelNC10
        '
        Me.PanelNC10.Controls.Add(Me.PanelNC11)
        Me.PanelNC10.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC10.Location = New System.Drawing.Point(3, 3)
        Me.PanelNC10.Name = "PanelNC10"
        Me.PanelNC10.Size = New System.Drawing.Size(567, 225)
        Me.PanelNC10.TabIndex = 2
        '
        'PanelNC11
        '
        Me.PanelNC11.Controls.Add(Me.HeadingUnderline2)
        Me.PanelNC11.Controls.Add(Me.LabelNC24)
        Me.PanelNC11.Controls.Add(Me.btnFilterPopup)
        Me.PanelNC11.Controls.Add(Me.lstExisting)
        Me.PanelNC11.Controls.Add(Me.btnAdd)
        Me.PanelNC11.Controls.Add(Me.btnRemove)
        Me.PanelNC11.Controls.Add(Me.btnEdit)
        Me.PanelNC11.Controls.Add(Me.btnDelete)
        Me.PanelNC11.Controls.Add(Me.btnClearLabels)
        Me.PanelNC11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC11.Location = New System.Drawing.Point(0, 0)
        Me.PanelNC11.Name = "PanelNC11"
        Me.PanelNC11.Size = New System.Drawing.Size(567, 225)
        Me.PanelNC11.TabIndex = 82
        '
        'HeadingUnderline2
        '
        Me.HeadingUnderline2.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingUnderline2.LabelText = "Labels"
        Me.HeadingUnderline2.Location = New System.Drawing.Point(0, 0)
        Me.HeadingUnderline2.Name = "HeadingUnderline2"
        Me.HeadingUnderline2.Size = New System.Drawing.Size(567, 21)
        Me.HeadingUnderline2.TabIndex = 81
        '
        'LabelNC24
        '
        Me.LabelNC24.AutoSize = True
        Me.LabelNC24.Location = New System.Drawing.Point(7, 29)
        Me.LabelNC24.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelNC24.Name = "LabelNC24"
        Me.LabelNC24.Size = New System.Drawing.Size(194, 16)
        Me.LabelNC24.TabIndex = 1
        Me.LabelNC24.Text = "The following labels will be used."
        '
        'btnFilterPopup
        '
        Me.btnFilterPopup.Location = New System.Drawing.Point(450, 84)
        Me.btnFilterPopup.Margin = New System.Windows.Forms.Padding(5)
        Me.btnFilterPopup.Name = "btnFilterPopup"
        Me.btnFilterPopup.Size = New System.Drawing.Size(93, 30)
        Me.btnFilterPopup.TabIndex = 6
        Me.btnFilterPopup.Text = "Filter ..."
        Me.btnFilterPopup.UseVisualStyleBackColor = True
        '
        'lstExisting
        '
        Me.lstExisting.FormattingEnabled = True
        Me.lstExisting.ItemHeight = 16
        Me.lstExisting.Location = New System.Drawing.Point(10, 49)
        Me.lstExisting.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lstExisting.Name = "lstExisting"
        Me.lstExisting.ScrollAlwaysVisible = True
        Me.lstExisting.Size = New System.Drawing.Size(332, 164)
        Me.lstExisting.TabIndex = 2
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(351, 48)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(5)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(93, 30)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.Text = "Add ..."
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(450, 48)
        Me.btnRemove.Margin = New System.Windows.Forms.Padding(5)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(93, 30)
        Me.btnRemove.TabIndex = 4
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Location = New System.Drawing.Point(350, 131)
        Me.btnEdit.Margin = New System.Windows.Forms.Padding(5)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(193, 30)
        Me.btnEdit.TabIndex = 7
        Me.btnEdit.Text = "Edit Label"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(350, 168)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(5)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(193, 46)
        Me.btnDelete.TabIndex = 8
        Me.btnDelete.Text = "Delete Label from List"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnClearLabels
        '
        Me.btnClearLabels.Location = New System.Drawing.Point(351, 84)
        Me.btnClearLabels.Margin = New System.Windows.Forms.Padding(5)
        Me.btnClearLabels.Name = "btnClearLabels"
        Me.btnClearLabels.Size = New System.Drawing.Size(93, 30)
        Me.btnClearLabels.TabIndex = 5
        Me.btnClearLabels.Text = "Clear"
        Me.btnClearLabels.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.PanelNC2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(573, 451)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Other"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'PanelNC2
        '
        Me.PanelNC2.Controls.Add(Me.LabelNC25)
        Me.PanelNC2.Controls.Add(Me.LabelNC1)
        Me.PanelNC2.Controls.Add(Me.LabelNC18)
        Me.PanelNC2.Controls.Add(Me.RadioLabelLocationSub)
        Me.PanelNC2.Controls.Add(Me.LabelNC19)
        Me.PanelNC2.Controls.Add(Me.btnOutFont)
        Me.PanelNC2.Controls.Add(Me.HeadingUnderline4)
        Me.PanelNC2.Controls.Add(Me.btnTableSubTitleColor)
        Me.PanelNC2.Controls.Add(Me.txtTableSubTitle)
        Me.PanelNC2.Controls.Add(Me.LabelNC13)
        Me.PanelNC2.Controls.Add(Me.txtOutputSuffix)
        Me.PanelNC2.Controls.Add(Me.RadioFileNameSuffix)
        Me.PanelNC2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC2.Location = New System.Drawing.Point(3, 3)
        Me.PanelNC2.Name = "PanelNC2"
        Me.PanelNC2.Size = New System.Drawing.Size(567, 445)
        Me.PanelNC2.TabIndex = 2
        '
        'LabelNC25
        '
        Me.LabelNC25.AutoSize = True
        Me.LabelNC25.Location = New System.Drawing.Point(30, 411)
        Me.LabelNC25.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelNC25.Name = "LabelNC25"
        Me.LabelNC25.Size = New System.Drawing.Size(518, 48)
        Me.LabelNC25.TabIndex = 79
        Me.LabelNC25.Text = "The suffix is added to the end of the output file name."
        '
        'LabelNC1
        '
        Me.LabelNC1.AutoSize = True
        Me.LabelNC1.Location = New System.Drawing.Point(30, 324)
        Me.LabelNC1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelNC1.Name = "LabelNC1"
        Me.LabelNC1.Size = New System.Drawing.Size(522, 48)
        Me.LabelNC1.TabIndex = 78
        Me.LabelNC1.Text = resources.GetString("LabelNC1.Text")
        '
        'LabelNC18
        '
        Me.LabelNC18.ForeColor = System.Drawing.Color.Purple
        Me.LabelNC18.Location = New System.Drawing.Point(310, 156)
        Me.LabelNC18.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelNC18.Name = "LabelNC18"
        Me.LabelNC18.Size = New System.Drawing.Size(250, 136)
        Me.LabelNC18.TabIndex = 77
        Me.LabelNC18.Text = resources.GetString("LabelNC18.Text")
        '
        'RadioLabelLocationSub
        '
        Me.RadioLabelLocationSub.AutoSize = True
        Me.RadioLabelLocationSub.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.RadioLabelLocationSub.Checked = True
        Me.RadioLabelLocationSub.Location = New System.Drawing.Point(10, 299)
        Me.RadioLabelLocationSub.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioLabelLocationSub.MaximumSize = New System.Drawing.Size(435, 0)
        Me.RadioLabelLocationSub.Name = "RadioLabelLocationSub"
        Me.RadioLabelLocationSub.Size = New System.Drawing.Size(286, 20)
        Me.RadioLabelLocationSub.TabIndex = 5
        Me.RadioLabelLocationSub.TabStop = True
        Me.RadioLabelLocationSub.Text = "Subtitle"
        Me.RadioLabelLocationSub.UseVisualStyleBackColor = True
        '
        'LabelNC19
        '
        Me.LabelNC19.AutoSize = True
        Me.LabelNC19.Location = New System.Drawing.Point(7, 29)
        Me.LabelNC19.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelNC19.Name = "LabelNC19"
        Me.LabelNC19.Size = New System.Drawing.Size(140, 16)
        Me.LabelNC19.TabIndex = 1
        Me.LabelNC19.Text = "Place labels in left column (after table 2a header).  Place table subtitle point" & _
            "ed to by left column of values at base of table 2a."
        '
        'btnOutFont
        '
        Me.btnOutFont.Location = New System.Drawing.Point(310, 117)
        Me.btnOutFont.Margin = New System.Windows.Forms.Padding(5)
        Me.btnOutFont.Name = "btnOutFont"
        Me.btnOutFont.Size = New System.Drawing.Size(220, 30)
        Me.btnOutFont.TabIndex = 4
        Me.btnOutFont.Text = "<<NAME OF FONT GOES HERE>>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<<OF SELECTED OUTPUT>>"
        Me.btnOutFont.UseVisualStyleBackColor = True
        '
        'HeadingUnderline4
        '
        Me.HeadingUnderline4.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingUnderline4.LabelText = "Other"
        Me.HeadingUnderline4.Location = New System.Drawing.Point(0, 0)
        Me.HeadingUnderline4.Name = "HeadingUnderline4"
        Me.HeadingUnderline4.Size = New System.Drawing.Size(567, 21)
        Me.HeadingUnderline4.TabIndex = 76
        '
        'btnTableSubTitleColor
        '
        Me.btnTableSubTitleColor.Location = New System.Drawing.Point(485, 47)
        Me.btnTableSubTitleColor.Margin = New System.Windows.Forms.Padding(5)
        Me.btnTableSubTitleColor.Name = "btnTableSubTitleColor"
        Me.btnTableSubTitleColor.Size = New System.Drawing.Size(75, 30)
        Me.btnTableSubTitleColor.TabIndex = 2
        Me.btnTableSubTitleColor.Text = "Color"
        Me.btnTableSubTitleColor.UseVisualStyleBackColor = True
        '
        'txtTableSubTitle
        '
        Me.txtTableSubTitle.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtTableSubTitle.Cursor = System.Windows.Forms.Cursors.No
        Me.txtTableSubTitle.Location = New System.Drawing.Point(10, 118)
        Me.txtTableSubTitle.Margin = New System.Windows.Forms.Padding(5)
        Me.txtTableSubTitle.Multiline = True
        Me.txtTableSubTitle.Name = "txtTableSubTitle"
        Me.txtTableSubTitle.ReadOnly = True
        Me.txtTableSubTitle.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtTableSubTitle.Size = New System.Drawing.Size(290, 166)
        Me.txtTableSubTitle.TabIndex = 3
        Me.txtTableSubTitle.TabStop = False
        '
        'LabelNC13
        '
        Me.LabelNC13.AutoSize = True
        Me.LabelNC13.Location = New System.Drawing.Point(7, 98)
        Me.LabelNC13.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LabelNC13.Name = "LabelNC13"
        Me.LabelNC13.Size = New System.Drawing.Size(58, 16)
        Me.LabelNC13.TabIndex = 7
        Me.LabelNC13.Text = "Preview"
        '
        'txtOutputSuffix
        '
        Me.txtOutputSuffix.BackColor = System.Drawing.Color.White
        Me.txtOutputSuffix.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOutputSuffix.Location = New System.Drawing.Point(10, 48)
        Me.txtOutputSuffix.Margin = New System.Windows.Forms.Padding(5)
        Me.txtOutputSuffix.Multiline = True
        Me.txtOutputSuffix.Name = "txtOutputSuffix"
        Me.txtOutputSuffix.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOutputSuffix.Size = New System.Drawing.Size(465, 40)
        Me.txtOutputSuffix.TabIndex = 1
        '
        'RadioFileNameSuffix
        '
        Me.RadioFileNameSuffix.AutoSize = True
        Me.RadioFileNameSuffix.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.RadioFileNameSuffix.Location = New System.Drawing.Point(11, 386)
        Me.RadioFileNameSuffix.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioFileNameSuffix.Name = "RadioFileNameSuffix"
        Me.RadioFileNameSuffix.Size = New System.Drawing.Size(335, 20)
        Me.RadioFileNameSuffix.TabIndex = 6
        Me.RadioFileNameSuffix.Text = "File name suffix to add to end of run-specific name"
        Me.RadioFileNameSuffix.UseVisualStyleBackColor = True
        '
        'PanelNC6
        '
        Me.PanelNC6.Controls.Add(Me.LabelNC27)
        Me.PanelNC6.Controls.Add(Me.LabelNC28)
        Me.PanelNC6.Controls.Add(Me.LabelNC29)
        Me.PanelNC6.Controls.Add(Me.RadioSortHigh)
        Me.PanelNC6.Controls.Add(Me.RadioSortLow)
        Me.PanelNC6.Controls.Add(Me.RadioSortNone)
        Me.PanelNC6.Controls.Add(Me.LabelNC30)
        Me.PanelNC6.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC6.Location = New System.Drawing.Point(10, 10)
        Me.PanelNC6.Name = "PanelNC6"
        Me.PanelNC6.Size = New System.Drawing.Size(581, 139)
        Me.PanelNC6.TabIndex = 1
        '
        'LabelNC27
        '
        Me.LabelNC27.AutoSize = True
        Me.LabelNC27.Location = New System.Drawing.Point(140, 100)
        Me.LabelNC27.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC27.Name = "LabelNC27"
        Me.LabelNC27.Size = New System.Drawing.Size(371, 16)
        Me.LabelNC27.TabIndex = 10
        Me.LabelNC27.Text = "Table &subtitle to appear below the report title (table 2a/2b only)."
        '
        'LabelNC28
        '
        Me.LabelNC28.AutoSize = True
        Me.LabelNC28.Location = New System.Drawing.Point(140, 58)
        Me.LabelNC28.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC28.Name = "LabelNC28"
        Me.LabelNC28.Size = New System.Drawing.Size(429, 32)
        Me.LabelNC28.TabIndex = 9
        Me.LabelNC28.Text = "Place labels in left column (after table 2a header).  Place table subtitle point" & _
            "ed to by left column of values at base of table 2a."
        '
        'LabelNC29
        '
        Me.LabelNC29.AutoSize = True
        Me.LabelNC29.Location = New System.Drawing.Point(140, 28)
        Me.LabelNC29.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC29.Name = "LabelNC29"
        Me.LabelNC29.Size = New System.Drawing.Size(405, 16)
        Me.LabelNC29.TabIndex = 8
        Me.LabelNC29.Text = "A numeric column with labels will be used to determine the plotting order."
        '
        'RadioSortHigh
        '
        Me.RadioSortHigh.AutoSize = True
        Me.RadioSortHigh.Location = New System.Drawing.Point(10, 98)
        Me.RadioSortHigh.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioSortHigh.Name = "RadioSortHigh"
        Me.RadioSortHigh.Size = New System.Drawing.Size(49, 20)
        Me.RadioSortHigh.TabIndex = 7
        Me.RadioSortHigh.Text = "Other"
        Me.RadioSortHigh.UseVisualStyleBackColor = True
        '
        'RadioSortLow
        '
        Me.RadioSortLow.AutoSize = True
        Me.RadioSortLow.Location = New System.Drawing.Point(10, 62)
        Me.RadioSortLow.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioSortLow.Name = "RadioSortLow"
        Me.RadioSortLow.Size = New System.Drawing.Size(92, 20)
        Me.RadioSortLow.TabIndex = 6
        Me.RadioSortLow.Text = "Labels"
        Me.RadioSortLow.UseVisualStyleBackColor = True
        '
        'RadioSortNone
        '
        Me.RadioSortNone.AutoSize = True
        Me.RadioSortNone.Location = New System.Drawing.Point(10, 26)
        Me.RadioSortNone.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioSortNone.Name = "RadioSortNone"
        Me.RadioSortNone.Size = New System.Drawing.Size(48, 20)
        Me.RadioSortNone.TabIndex = 5
        Me.RadioSortNone.Text = "Chart"
        Me.RadioSortNone.UseVisualStyleBackColor = True
        '
        'LabelNC30
        '
        Me.LabelNC30.AutoSize = True
        Me.LabelNC30.Location = New System.Drawing.Point(-3, 0)
        Me.LabelNC30.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC30.Name = "LabelNC30"
        Me.LabelNC30.Size = New System.Drawing.Size(165, 16)
        Me.LabelNC30.TabIndex = 4
        Me.LabelNC30.Text = "Sort &Plotting Order Using"
        '
        'PanelNC9
        '
        Me.PanelNC9.AutoSize = True
        Me.PanelNC9.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelNC9.Controls.Add(Me.btnVideoValueLabel)
        Me.PanelNC9.Controls.Add(Me.LabelNC23)
        Me.PanelNC9.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC9.Location = New System.Drawing.Point(0, 0)
        Me.PanelNC9.Name = "PanelNC9"
        Me.PanelNC9.Size = New System.Drawing.Size(601, 46)
        Me.PanelNC9.TabIndex = 83
        '
        'LabelNC23
        '
        Me.LabelNC23.AutoSize = True
        Me.LabelNC23.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelNC23.ForeColor = System.Drawing.Color.DarkBlue
        Me.LabelNC23.Location = New System.Drawing.Point(6, 10)
        Me.LabelNC23.Margin = New System.Windows.Forms.Padding(3, 0, 3, 15)
        Me.LabelNC23.Name = "LabelNC23"
        Me.LabelNC23.Size = New System.Drawing.Size(117, 21)
        Me.LabelNC23.TabIndex = 152
        Me.LabelNC23.Text = "Value Labels"
        '
        'PanelNC12
        '
        Me.PanelNC12.Controls.Add(Me.btnOK2)
        Me.PanelNC12.Controls.Add(Me.btnCancel2)
        Me.PanelNC12.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelNC12.Location = New System.Drawing.Point(5, 692)
        Me.PanelNC12.Name = "PanelNC12"
        Me.PanelNC12.Size = New System.Drawing.Size(603, 45)
        Me.PanelNC12.TabIndex = 2
        '
        'btnOK2
        '
        Me.btnOK2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK2.Location = New System.Drawing.Point(503, 5)
        Me.btnOK2.Margin = New System.Windows.Forms.Padding(5)
        Me.btnOK2.Name = "btnOK2"
        Me.btnOK2.Size = New System.Drawing.Size(100, 35)
        Me.btnOK2.TabIndex = 2
        Me.btnOK2.Text = "OK"
        Me.btnOK2.UseVisualStyleBackColor = True
        '
        'btnCancel2
        '
        Me.btnCancel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel2.Location = New System.Drawing.Point(398, 5)
        Me.btnCancel2.Margin = New System.Windows.Forms.Padding(5)
        Me.btnCancel2.Name = "btnCancel2"
        Me.btnCancel2.Size = New System.Drawing.Size(100, 35)
        Me.btnCancel2.TabIndex = 1
        Me.btnCancel2.Text = "Cancel"
        Me.btnCancel2.UseVisualStyleBackColor = True
        '
        'btnVideoValueLabel
        '
        Me.btnVideoValueLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnVideoValueLabel.BackColor = System.Drawing.Color.Transparent
        Me.btnVideoValueLabel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnVideoValueLabel.FlatAppearance.BorderSize = 0
        Me.btnVideoValueLabel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnVideoValueLabel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnVideoValueLabel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVideoValueLabel.Font = New System.Drawing.Font("Tahoma", 6.2!)
        Me.btnVideoValueLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.btnVideoValueLabel.Image = Global.Charting.ImageResources.Video_Small
        Me.btnVideoValueLabel.Location = New System.Drawing.Point(574, 1)
        Me.btnVideoValueLabel.Name = "btnVideoValueLabel"
        Me.btnVideoValueLabel.Size = New System.Drawing.Size(26, 26)
        Me.btnVideoValueLabel.TabIndex = 210
        Me.btnVideoValueLabel.TabStop = False
        Me.btnVideoValueLabel.Tag = ""
        Me.btnVideoValueLabel.UseVisualStyleBackColor = True
        '
        'ValueLabelFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(613, 737)
        Me.Controls.Add(Me.PanelFormBack1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ValueLabelFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Value Labels"
        Me.PanelFormBack1.ResumeLayout(False)
        Me.PanelBlueBorder1.ResumeLayout(False)
        Me.PanelNC1.ResumeLayout(False)
        Me.PanelNC1.PerformLayout()
        Me.PanelNC3.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.PanelNC7.ResumeLayout(False)
        Me.PanelNC8.ResumeLayout(False)
        Me.PanelNC8.PerformLayout()
        Me.PanelBlueBorder2.ResumeLayout(False)
        CType(Me.Spread, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsRight.ResumeLayout(False)
        CType(Me.SheetView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelNC16.ResumeLayout(False)
        Me.PanelNC16.PerformLayout()
        Me.PanelNC4.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.PanelNC10.ResumeLayout(False)
        Me.PanelNC11.ResumeLayout(False)
        Me.PanelNC11.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.PanelNC2.ResumeLayout(False)
        Me.PanelNC2.PerformLayout()
        Me.PanelNC6.ResumeLayout(False)
        Me.PanelNC6.PerformLayout()
        Me.PanelNC9.ResumeLayout(False)
        Me.PanelNC9.PerformLayout()
        Me.PanelNC12.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace

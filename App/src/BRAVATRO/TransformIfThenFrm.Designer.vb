Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TransformIfThenFrm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TransformIfThenFrm))
        Me.PanelFormBack1 = New RENLEVO1.PanelFormBack
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.PanelBlueBorder1 = New RENLEVO1.PanelBlueBorder
        Me.PanelNC1 = New RENLEVO1.PanelNC
        Me.PanelNC2 = New RENLEVO1.PanelNC
        Me.PanelBlueBorder2 = New RENLEVO1.PanelBlueBorder
        Me.Btn_EditTransInfo = New RENLEVO1.ButtonOrange
        Me.FpSpread1 = New FarPoint.Win.Spread.FpSpread
        Me.Context_Edit = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Menu_Undo = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Redo = New System.Windows.Forms.ToolStripMenuItem
        Me.Context_Menu_Separator2 = New System.Windows.Forms.ToolStripSeparator
        Me.Menu_Cut = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Copy = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu_Paste = New System.Windows.Forms.ToolStripMenuItem
        Me.Context_Menu_Separator1 = New System.Windows.Forms.ToolStripSeparator
        Me.Menu_Delete = New System.Windows.Forms.ToolStripMenuItem
        Me.FpSpread1_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.Panel_ControlsBack = New RENLEVO1.PanelNC
        Me.Label_Title = New RENLEVO1.LabelNC
        Me.PanelNC3 = New RENLEVO1.PanelNC
        Me.Btn_RenameResultVar = New RENLEVO1.ButtonNC
        Me.Btn_Reset = New RENLEVO1.ButtonNC
        Me.Btn_InsertValues = New RENLEVO1.ButtonNC
        Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel
        Me.Panel_ResultVar = New RENLEVO1.PanelNC
        Me.LabelNC2 = New RENLEVO1.LabelNC
        Me.TB_ResultVar = New RENLEVO1.TextBoxNC
        Me.Btn_Clear = New RENLEVO1.ButtonNC
        Me.Panel_RecodeVar = New RENLEVO1.PanelNC
        Me.CheckBox_TransActive = New RENLEVO1.CheckBoxNC
        Me.TB_RecodeVar = New RENLEVO1.TextBoxNC
        Me.Btn_RecodeVar = New RENLEVO1.ButtonNC
        Me.LabelNC1 = New RENLEVO1.LabelNC
        Me.PanelNC17 = New RENLEVO1.PanelNC
        Me.Label_Spreadsheet = New RENLEVO1.LabelNC
        Me.PanelBlueBorder3 = New RENLEVO1.PanelBlueBorder
        Me.Panel_Help = New RENLEVO1.PanelNC
        Me.RichTextBox_Notes = New System.Windows.Forms.RichTextBox
        Me.Panel_Bottom = New RENLEVO1.PanelNC
        Me.Btn_Cancel = New RENLEVO1.ButtonNC
        Me.Btn_OK = New RENLEVO1.ButtonNC
        Me.NavButtonsPanel = New RENLEVO1.PanelNC
        Me.Btn_Help = New RENLEVO1.ButtonOrange
        Me.PanelFormBack1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.PanelBlueBorder1.SuspendLayout()
        Me.PanelNC1.SuspendLayout()
        Me.PanelNC2.SuspendLayout()
        Me.PanelBlueBorder2.SuspendLayout()
        CType(Me.FpSpread1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Context_Edit.SuspendLayout()
        CType(Me.FpSpread1_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_ControlsBack.SuspendLayout()
        Me.PanelNC3.SuspendLayout()
        Me.Panel_ResultVar.SuspendLayout()
        Me.Panel_RecodeVar.SuspendLayout()
        Me.PanelNC17.SuspendLayout()
        Me.PanelBlueBorder3.SuspendLayout()
        Me.Panel_Help.SuspendLayout()
        Me.Panel_Bottom.SuspendLayout()
        Me.NavButtonsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelFormBack1
        '
        Me.PanelFormBack1.Controls.Add(Me.SplitContainer1)
        Me.PanelFormBack1.Controls.Add(Me.Panel_Bottom)
        Me.PanelFormBack1.Controls.Add(Me.NavButtonsPanel)
        Me.PanelFormBack1.Location = New System.Drawing.Point(0, 0)
        Me.PanelFormBack1.Name = "PanelFormBack1"
        Me.PanelFormBack1.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.PanelFormBack1.Size = New System.Drawing.Size(911, 618)
        Me.PanelFormBack1.TabIndex = 125
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(5, 28)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelBlueBorder1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelBlueBorder3)
        Me.SplitContainer1.Size = New System.Drawing.Size(901, 545)
        Me.SplitContainer1.SplitterDistance = 642
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 1
        '
        'PanelBlueBorder1
        '
        Me.PanelBlueBorder1.Controls.Add(Me.PanelNC1)
        Me.PanelBlueBorder1.Location = New System.Drawing.Point(0, 0)
        Me.PanelBlueBorder1.Name = "PanelBlueBorder1"
        Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder1.Size = New System.Drawing.Size(642, 545)
        Me.PanelBlueBorder1.TabIndex = 0
        '
        'PanelNC1
        '
        Me.PanelNC1.BackColor = System.Drawing.Color.White
        Me.PanelNC1.Controls.Add(Me.PanelNC2)
        Me.PanelNC1.Controls.Add(Me.Panel_ControlsBack)
        Me.PanelNC1.Controls.Add(Me.PanelNC3)
        Me.PanelNC1.Controls.Add(Me.FlowLayoutPanel3)
        Me.PanelNC1.Controls.Add(Me.Panel_ResultVar)
        Me.PanelNC1.Controls.Add(Me.Panel_RecodeVar)
        Me.PanelNC1.Controls.Add(Me.PanelNC17)
        Me.PanelNC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC1.Location = New System.Drawing.Point(1, 1)
        Me.PanelNC1.Name = "PanelNC1"
        Me.PanelNC1.Size = New System.Drawing.Size(640, 543)
        Me.PanelNC1.TabIndex = 3
        '
        'PanelNC2
        '
        Me.PanelNC2.Controls.Add(Me.PanelBlueBorder2)
        Me.PanelNC2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC2.Location = New System.Drawing.Point(0, 141)
        Me.PanelNC2.Name = "PanelNC2"
        Me.PanelNC2.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.PanelNC2.Size = New System.Drawing.Size(640, 362)
        Me.PanelNC2.TabIndex = 5
        '
        'PanelBlueBorder2
        '
        Me.PanelBlueBorder2.Controls.Add(Me.Btn_EditTransInfo)
        Me.PanelBlueBorder2.Controls.Add(Me.FpSpread1)
        Me.PanelBlueBorder2.Location = New System.Drawing.Point(10, 0)
        Me.PanelBlueBorder2.Name = "PanelBlueBorder2"
        Me.PanelBlueBorder2.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder2.Size = New System.Drawing.Size(620, 362)
        Me.PanelBlueBorder2.TabIndex = 2
        '
        'Btn_EditTransInfo
        '
        Me.Btn_EditTransInfo.BackColor = System.Drawing.Color.White
        Me.Btn_EditTransInfo.BackgroundImage = CType(resources.GetObject("Btn_EditTransInfo.BackgroundImage"), System.Drawing.Image)
        Me.Btn_EditTransInfo.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Btn_EditTransInfo.FlatAppearance.BorderSize = 0
        Me.Btn_EditTransInfo.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.Btn_EditTransInfo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.White
        Me.Btn_EditTransInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_EditTransInfo.Location = New System.Drawing.Point(76, 22)
        Me.Btn_EditTransInfo.Name = "Btn_EditTransInfo"
        Me.Btn_EditTransInfo.NormalBackgroundState = RENLEVO1.ButtonNormalState.LightOrange
        Me.Btn_EditTransInfo.Size = New System.Drawing.Size(17, 17)
        Me.Btn_EditTransInfo.TabIndex = 167
        Me.Btn_EditTransInfo.TabStop = False
        Me.Btn_EditTransInfo.UseVisualStyleBackColor = False
        '
        'FpSpread1
        '
        Me.FpSpread1.AccessibleDescription = ""
        Me.FpSpread1.AllowUserZoom = False
        Me.FpSpread1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.FpSpread1.ClipboardOptions = FarPoint.Win.Spread.ClipboardOptions.NoHeaders
        Me.FpSpread1.ColumnSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
        Me.FpSpread1.ContextMenuStrip = Me.Context_Edit
        Me.FpSpread1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FpSpread1.Location = New System.Drawing.Point(1, 1)
        Me.FpSpread1.Name = "FpSpread1"
        Me.FpSpread1.RowSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
        Me.FpSpread1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpSpread1_Sheet1})
        Me.FpSpread1.Size = New System.Drawing.Size(618, 360)
        Me.FpSpread1.TabIndex = 2
        '
        'Context_Edit
        '
        Me.Context_Edit.Font = New System.Drawing.Font("Tahoma", 7.6!)
        Me.Context_Edit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Undo, Me.Menu_Redo, Me.Context_Menu_Separator2, Me.Menu_Cut, Me.Menu_Copy, Me.Menu_Paste, Me.Context_Menu_Separator1, Me.Menu_Delete})
        Me.Context_Edit.Name = "ContextMenu_Edit"
        Me.Context_Edit.ShowImageMargin = False
        Me.Context_Edit.Size = New System.Drawing.Size(127, 148)
        '
        'Menu_Undo
        '
        Me.Menu_Undo.Name = "Menu_Undo"
        Me.Menu_Undo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.Menu_Undo.Size = New System.Drawing.Size(126, 22)
        Me.Menu_Undo.Text = "Undo"
        '
        'Menu_Redo
        '
        Me.Menu_Redo.Name = "Menu_Redo"
        Me.Menu_Redo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.Menu_Redo.Size = New System.Drawing.Size(126, 22)
        Me.Menu_Redo.Text = "Repeat"
        '
        'Context_Menu_Separator2
        '
        Me.Context_Menu_Separator2.Name = "Context_Menu_Separator2"
        Me.Context_Menu_Separator2.Size = New System.Drawing.Size(123, 6)
        '
        'Menu_Cut
        '
        Me.Menu_Cut.Name = "Menu_Cut"
        Me.Menu_Cut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.Menu_Cut.Size = New System.Drawing.Size(126, 22)
        Me.Menu_Cut.Text = "Cut"
        '
        'Menu_Copy
        '
        Me.Menu_Copy.Name = "Menu_Copy"
        Me.Menu_Copy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.Menu_Copy.Size = New System.Drawing.Size(126, 22)
        Me.Menu_Copy.Text = "Copy"
        '
        'Menu_Paste
        '
        Me.Menu_Paste.Name = "Menu_Paste"
        Me.Menu_Paste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.Menu_Paste.Size = New System.Drawing.Size(126, 22)
        Me.Menu_Paste.Text = "Paste"
        '
        'Context_Menu_Separator1
        '
        Me.Context_Menu_Separator1.Name = "Context_Menu_Separator1"
        Me.Context_Menu_Separator1.Size = New System.Drawing.Size(123, 6)
        '
        'Menu_Delete
        '
        Me.Menu_Delete.Name = "Menu_Delete"
        Me.Menu_Delete.Size = New System.Drawing.Size(126, 22)
        Me.Menu_Delete.Text = "Clear Contents"
        '
        'FpSpread1_Sheet1
        '
        Me.FpSpread1_Sheet1.Reset()
        Me.FpSpread1_Sheet1.SheetName = "Sheet1"
        Me.FpSpread1_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.FpSpread1_Sheet1.ColumnCount = 2
        Me.FpSpread1_Sheet1.ColumnFooter.Columns.Default.Resizable = True
        Me.FpSpread1_Sheet1.ColumnHeader.Columns.Default.Resizable = True
        Me.FpSpread1_Sheet1.Columns.Default.Resizable = True
        Me.FpSpread1_Sheet1.GrayAreaBackColor = System.Drawing.Color.Gainsboro
        Me.FpSpread1_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'Panel_ControlsBack
        '
        Me.Panel_ControlsBack.AutoSize = True
        Me.Panel_ControlsBack.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_ControlsBack.Controls.Add(Me.Label_Title)
        Me.Panel_ControlsBack.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_ControlsBack.Location = New System.Drawing.Point(0, 109)
        Me.Panel_ControlsBack.Name = "Panel_ControlsBack"
        Me.Panel_ControlsBack.Size = New System.Drawing.Size(640, 32)
        Me.Panel_ControlsBack.TabIndex = 4
        '
        'Label_Title
        '
        Me.Label_Title.AutoSize = True
        Me.Label_Title.Location = New System.Drawing.Point(7, 13)
        Me.Label_Title.Margin = New System.Windows.Forms.Padding(0, 10, 0, 3)
        Me.Label_Title.MinimumSize = New System.Drawing.Size(100, 0)
        Me.Label_Title.Name = "Label_Title"
        Me.Label_Title.Size = New System.Drawing.Size(403, 16)
        Me.Label_Title.TabIndex = 164
        Me.Label_Title.Text = "Click on the Values or Labels column and type your values or use the "
        '
        'PanelNC3
        '
        Me.PanelNC3.Controls.Add(Me.Btn_RenameResultVar)
        Me.PanelNC3.Controls.Add(Me.Btn_Reset)
        Me.PanelNC3.Controls.Add(Me.Btn_InsertValues)
        Me.PanelNC3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelNC3.Location = New System.Drawing.Point(0, 503)
        Me.PanelNC3.Name = "PanelNC3"
        Me.PanelNC3.Size = New System.Drawing.Size(640, 40)
        Me.PanelNC3.TabIndex = 6
        '
        'Btn_RenameResultVar
        '
        Me.Btn_RenameResultVar.Location = New System.Drawing.Point(9, 3)
        Me.Btn_RenameResultVar.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_RenameResultVar.Name = "Btn_RenameResultVar"
        Me.Btn_RenameResultVar.Size = New System.Drawing.Size(334, 26)
        Me.Btn_RenameResultVar.TabIndex = 1
        Me.Btn_RenameResultVar.Tag = "GenRenResVarBtn"
        Me.Btn_RenameResultVar.Text = "Rename Result Variable (Double Click)"
        Me.Btn_RenameResultVar.UseVisualStyleBackColor = True
        '
        'Btn_Reset
        '
        Me.Btn_Reset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Reset.Location = New System.Drawing.Point(560, 3)
        Me.Btn_Reset.Margin = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.Btn_Reset.Name = "Btn_Reset"
        Me.Btn_Reset.Size = New System.Drawing.Size(71, 26)
        Me.Btn_Reset.TabIndex = 3
        Me.Btn_Reset.Tag = "TransResetBtn"
        Me.Btn_Reset.Text = "Reset"
        Me.Btn_Reset.UseVisualStyleBackColor = True
        '
        'Btn_InsertValues
        '
        Me.Btn_InsertValues.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_InsertValues.Location = New System.Drawing.Point(488, 3)
        Me.Btn_InsertValues.Margin = New System.Windows.Forms.Padding(0, 0, 1, 1)
        Me.Btn_InsertValues.Name = "Btn_InsertValues"
        Me.Btn_InsertValues.Size = New System.Drawing.Size(71, 26)
        Me.Btn_InsertValues.TabIndex = 2
        Me.Btn_InsertValues.Tag = "TransValuesBtn"
        Me.Btn_InsertValues.Text = "Insert Values"
        Me.Btn_InsertValues.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.AutoSize = True
        Me.FlowLayoutPanel3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FlowLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.FlowLayoutPanel3.Location = New System.Drawing.Point(0, 109)
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        Me.FlowLayoutPanel3.Size = New System.Drawing.Size(640, 0)
        Me.FlowLayoutPanel3.TabIndex = 175
        '
        'Panel_ResultVar
        '
        Me.Panel_ResultVar.AutoSize = True
        Me.Panel_ResultVar.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_ResultVar.Controls.Add(Me.LabelNC2)
        Me.Panel_ResultVar.Controls.Add(Me.TB_ResultVar)
        Me.Panel_ResultVar.Controls.Add(Me.Btn_Clear)
        Me.Panel_ResultVar.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_ResultVar.Location = New System.Drawing.Point(0, 81)
        Me.Panel_ResultVar.Name = "Panel_ResultVar"
        Me.Panel_ResultVar.Size = New System.Drawing.Size(640, 28)
        Me.Panel_ResultVar.TabIndex = 3
        '
        'LabelNC2
        '
        Me.LabelNC2.AutoSize = True
        Me.LabelNC2.Location = New System.Drawing.Point(8, 4)
        Me.LabelNC2.Name = "LabelNC2"
        Me.LabelNC2.Size = New System.Drawing.Size(117, 16)
        Me.LabelNC2.TabIndex = 0
        Me.LabelNC2.Text = "Result Variable"
        '
        'TB_ResultVar
        '
        Me.TB_ResultVar.Location = New System.Drawing.Point(137, 1)
        Me.TB_ResultVar.Name = "TB_ResultVar"
        Me.TB_ResultVar.Size = New System.Drawing.Size(222, 24)
        Me.TB_ResultVar.TabIndex = 1
        Me.TB_ResultVar.Tag = "ResultVarTB"
        '
        'Btn_Clear
        '
        Me.Btn_Clear.Image = Global.Charting.ImageResources.Variable_Selection_Button
        Me.Btn_Clear.Location = New System.Drawing.Point(361, 0)
        Me.Btn_Clear.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Btn_Clear.Name = "Btn_Clear"
        Me.Btn_Clear.Size = New System.Drawing.Size(26, 26)
        Me.Btn_Clear.TabIndex = 2
        Me.Btn_Clear.Tag = "TransClearBtn"
        Me.Btn_Clear.UseVisualStyleBackColor = True
        '
        'Panel_RecodeVar
        '
        Me.Panel_RecodeVar.AutoSize = True
        Me.Panel_RecodeVar.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_RecodeVar.Controls.Add(Me.CheckBox_TransActive)
        Me.Panel_RecodeVar.Controls.Add(Me.TB_RecodeVar)
        Me.Panel_RecodeVar.Controls.Add(Me.Btn_RecodeVar)
        Me.Panel_RecodeVar.Controls.Add(Me.LabelNC1)
        Me.Panel_RecodeVar.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_RecodeVar.Location = New System.Drawing.Point(0, 46)
        Me.Panel_RecodeVar.Name = "Panel_RecodeVar"
        Me.Panel_RecodeVar.Size = New System.Drawing.Size(640, 35)
        Me.Panel_RecodeVar.TabIndex = 2
        '
        'CheckBox_TransActive
        '
        Me.CheckBox_TransActive.AutoSize = True
        Me.CheckBox_TransActive.Location = New System.Drawing.Point(426, 3)
        Me.CheckBox_TransActive.Name = "CheckBox_TransActive"
        Me.CheckBox_TransActive.Size = New System.Drawing.Size(181, 20)
        Me.CheckBox_TransActive.TabIndex = 169
        Me.CheckBox_TransActive.Tag = "TransSyntaxCB"
        Me.CheckBox_TransActive.Text = "Return all records regardless"
        Me.CheckBox_TransActive.UseVisualStyleBackColor = True
        '
        'TB_RecodeVar
        '
        Me.TB_RecodeVar.Cursor = System.Windows.Forms.Cursors.Default
        Me.TB_RecodeVar.Location = New System.Drawing.Point(112, 1)
        Me.TB_RecodeVar.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.TB_RecodeVar.Name = "TB_RecodeVar"
        Me.TB_RecodeVar.ReadOnly = True
        Me.TB_RecodeVar.Size = New System.Drawing.Size(222, 24)
        Me.TB_RecodeVar.TabIndex = 167
        Me.TB_RecodeVar.TabStop = False
        Me.TB_RecodeVar.Tag = "RecodeVarTB"
        '
        'Btn_RecodeVar
        '
        Me.Btn_RecodeVar.Location = New System.Drawing.Point(336, 0)
        Me.Btn_RecodeVar.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Btn_RecodeVar.Name = "Btn_RecodeVar"
        Me.Btn_RecodeVar.Size = New System.Drawing.Size(81, 26)
        Me.Btn_RecodeVar.TabIndex = 166
        Me.Btn_RecodeVar.Tag = "RecodeVarBtn"
        Me.Btn_RecodeVar.Text = "Launch"
        Me.Btn_RecodeVar.UseVisualStyleBackColor = True
        '
        'LabelNC1
        '
        Me.LabelNC1.AutoSize = True
        Me.LabelNC1.Location = New System.Drawing.Point(7, 4)
        Me.LabelNC1.Name = "LabelNC1"
        Me.LabelNC1.Size = New System.Drawing.Size(95, 16)
        Me.LabelNC1.TabIndex = 0
        Me.LabelNC1.Text = "Label Newest"
        '
        'PanelNC17
        '
        Me.PanelNC17.AutoSize = True
        Me.PanelNC17.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelNC17.Controls.Add(Me.Label_Spreadsheet)
        Me.PanelNC17.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC17.Location = New System.Drawing.Point(0, 0)
        Me.PanelNC17.Name = "PanelNC17"
        Me.PanelNC17.Size = New System.Drawing.Size(640, 46)
        Me.PanelNC17.TabIndex = 1
        '
        'Label_Spreadsheet
        '
        Me.Label_Spreadsheet.AutoSize = True
        Me.Label_Spreadsheet.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label_Spreadsheet.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label_Spreadsheet.Location = New System.Drawing.Point(6, 10)
        Me.Label_Spreadsheet.Margin = New System.Windows.Forms.Padding(3, 0, 3, 15)
        Me.Label_Spreadsheet.MinimumSize = New System.Drawing.Size(210, 0)
        Me.Label_Spreadsheet.Name = "Label_Spreadsheet"
        Me.Label_Spreadsheet.Size = New System.Drawing.Size(245, 21)
        Me.Label_Spreadsheet.TabIndex = 152
        Me.Label_Spreadsheet.Text = "Original Transformation Table Values"
        '
        'PanelBlueBorder3
        '
        Me.PanelBlueBorder3.Controls.Add(Me.Panel_Help)
        Me.PanelBlueBorder3.Location = New System.Drawing.Point(0, 0)
        Me.PanelBlueBorder3.Name = "PanelBlueBorder3"
        Me.PanelBlueBorder3.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder3.Size = New System.Drawing.Size(254, 545)
        Me.PanelBlueBorder3.TabIndex = 4
        '
        'Panel_Help
        '
        Me.Panel_Help.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.Panel_Help.Controls.Add(Me.RichTextBox_Notes)
        Me.Panel_Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Help.Location = New System.Drawing.Point(1, 1)
        Me.Panel_Help.Name = "Panel_Help"
        Me.Panel_Help.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel_Help.Size = New System.Drawing.Size(252, 543)
        Me.Panel_Help.TabIndex = 4
        '
        'RichTextBox_Notes
        '
        Me.RichTextBox_Notes.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.RichTextBox_Notes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_Notes.DetectUrls = False
        Me.RichTextBox_Notes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_Notes.Location = New System.Drawing.Point(5, 5)
        Me.RichTextBox_Notes.Name = "RichTextBox_Notes"
        Me.RichTextBox_Notes.ReadOnly = True
        Me.RichTextBox_Notes.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RichTextBox_Notes.Size = New System.Drawing.Size(242, 533)
        Me.RichTextBox_Notes.TabIndex = 0
        Me.RichTextBox_Notes.TabStop = False
        Me.RichTextBox_Notes.Text = ""
        '
        'Panel_Bottom
        '
        Me.Panel_Bottom.Controls.Add(Me.Btn_Cancel)
        Me.Panel_Bottom.Controls.Add(Me.Btn_OK)
        Me.Panel_Bottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Bottom.Location = New System.Drawing.Point(5, 573)
        Me.Panel_Bottom.Name = "Panel_Bottom"
        Me.Panel_Bottom.Size = New System.Drawing.Size(901, 45)
        Me.Panel_Bottom.TabIndex = 3
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Cancel.Location = New System.Drawing.Point(801, 5)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 35)
        Me.Btn_Cancel.TabIndex = 2
        Me.Btn_Cancel.Text = "Cancel (Alt + C)"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_OK.Location = New System.Drawing.Point(696, 5)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Btn_OK.Size = New System.Drawing.Size(100, 35)
        Me.Btn_OK.TabIndex = 1
        Me.Btn_OK.Text = "Ok (Alt + O)"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'NavButtonsPanel
        '
        Me.NavButtonsPanel.Controls.Add(Me.Btn_Help)
        Me.NavButtonsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.NavButtonsPanel.Location = New System.Drawing.Point(5, 0)
        Me.NavButtonsPanel.Name = "NavButtonsPanel"
        Me.NavButtonsPanel.Padding = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.NavButtonsPanel.Size = New System.Drawing.Size(901, 28)
        Me.NavButtonsPanel.TabIndex = 2
        '
        'Btn_Help
        '
        Me.Btn_Help.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Help.BackColor = System.Drawing.Color.Transparent
        Me.Btn_Help.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Btn_Help.FlatAppearance.BorderSize = 0
        Me.Btn_Help.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Btn_Help.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Btn_Help.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Help.Image = Global.Charting.ImageResources.Help_Small
        Me.Btn_Help.Location = New System.Drawing.Point(872, 1)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(26, 26)
        Me.Btn_Help.TabIndex = 2
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'TransformIfThenFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(911, 618)
        Me.Controls.Add(Me.PanelFormBack1)
        Me.MinimizeBox = False
        Me.Name = "TransformIfThenFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "If and Then Transformation"
        Me.PanelFormBack1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.PanelBlueBorder1.ResumeLayout(False)
        Me.PanelNC1.ResumeLayout(False)
        Me.PanelNC1.PerformLayout()
        Me.PanelNC2.ResumeLayout(False)
        Me.PanelBlueBorder2.ResumeLayout(False)
        CType(Me.FpSpread1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Context_Edit.ResumeLayout(False)
        CType(Me.FpSpread1_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_ControlsBack.ResumeLayout(False)
        Me.Panel_ControlsBack.PerformLayout()
        Me.PanelNC3.ResumeLayout(False)
        Me.Panel_ResultVar.ResumeLayout(False)
        Me.Panel_ResultVar.PerformLayout()
        Me.Panel_RecodeVar.ResumeLayout(False)
        Me.Panel_RecodeVar.PerformLayout()
        Me.PanelNC17.ResumeLayout(False)
        Me.PanelNC17.PerformLayout()
        Me.PanelBlueBorder3.ResumeLayout(False)
        Me.Panel_Help.ResumeLayout(False)
        Me.Panel_Bottom.ResumeLayout(False)
        Me.NavButtonsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelFormBack1 As RENLEVO1.PanelFormBack
    Friend WithEvents NavButtonsPanel As RENLEVO1.PanelNC
    Friend WithEvents Btn_Cancel As RENLEVO1.ButtonNC
    Friend WithEvents Btn_OK As RENLEVO1.ButtonNC
    Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelBlueBorder2 As RENLEVO1.PanelBlueBorder
    Friend WithEvents FpSpread1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpread1_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Context_Edit As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Menu_Cut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Menu_Separator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Context_Menu_Separator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Undo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Redo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Btn_InsertValues As RENLEVO1.ButtonNC
    Friend WithEvents Panel_ControlsBack As RENLEVO1.PanelNC
    Friend WithEvents PanelNC3 As RENLEVO1.PanelNC
    Friend WithEvents Label_Title As RENLEVO1.LabelNC
    Friend WithEvents Btn_RenameResultVar As RENLEVO1.ButtonNC
    Friend WithEvents Panel_Help As RENLEVO1.PanelNC
    Friend WithEvents Btn_Help As RENLEVO1.ButtonOrange
    Friend WithEvents Btn_EditTransInfo As RENLEVO1.ButtonOrange
    Friend WithEvents Btn_Reset As RENLEVO1.ButtonNC
    Friend WithEvents Btn_Clear As RENLEVO1.ButtonNC
    Friend WithEvents PanelBlueBorder3 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelNC17 As RENLEVO1.PanelNC
    Friend WithEvents RichTextBox_Notes As System.Windows.Forms.RichTextBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label_Spreadsheet As RENLEVO1.LabelNC
    Friend WithEvents Panel_Bottom As RENLEVO1.PanelNC
    Friend WithEvents LabelNC2 As RENLEVO1.LabelNC
    Friend WithEvents Panel_ResultVar As RENLEVO1.PanelNC
    Friend WithEvents TB_RecodeVar As RENLEVO1.TextBoxNC
    Friend WithEvents Btn_RecodeVar As RENLEVO1.ButtonNC
    Friend WithEvents FlowLayoutPanel3 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents PanelNC2 As RENLEVO1.PanelNC
    Friend WithEvents LabelNC1 As RENLEVO1.LabelNC
    Friend WithEvents TB_ResultVar As RENLEVO1.TextBoxNC
    Friend WithEvents Panel_RecodeVar As RENLEVO1.PanelNC
    Friend WithEvents PanelNC1 As RENLEVO1.PanelNC
    Friend WithEvents CheckBox_TransActive As RENLEVO1.CheckBoxNC
End Class
End Namespace

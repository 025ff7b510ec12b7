Imports Charting

Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TransformEditFrm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Btn_Help = New NCSS1.ButtonOrange()
        Me.Btn_IfThenTrans = New NCSS1.ButtonNC()
        Me.Btn_RecodeTrans = New NCSS1.ButtonNC()
        Me.Btn_Cancel = New NCSS1.ButtonNC()
        Me.Btn_OK = New NCSS1.ButtonNC()
        Me.Btn_InsertFunction = New NCSS1.ButtonNC()
        Me.Btn_InsertVariable = New NCSS1.ButtonNC()
        Me.Btn_Reset = New NCSS1.ButtonNC()
        Me.CheckBox_TransActive = New NCSS1.CheckBoxNC()
        Me.Btn_RenameResultVar = New NCSS1.ButtonNC()
        Me.CB_Sorted = New NCSS1.CheckBoxNC()
        Me.Btn_Clear = New NCSS1.ButtonNC()
        Me.Panel1 = New NCSS1.PanelNC()
        Me.PanelBlueBorder1 = New NCSS1.PanelBlueBorder()
        Me.PanelNC2 = New NCSS1.PanelNC()
        Me.Panel_Transformation = New NCSS1.PanelNC()
        Me.LabelNC8 = New NCSS1.LabelNC()
        Me.PanelCurvedNC3 = New NCSS1.PanelCurvedNC()
        Me.LabelNC3 = New NCSS1.LabelNC()
        Me.VariablesListBox = New NCSS1.ListBoxNC()
        Me.LabelNC2 = New NCSS1.LabelNC()
        Me.PanelBlueBorder2 = New NCSS1.PanelBlueBorder()
        Me.PanelNC4 = New NCSS1.PanelNC()
        Me.RTB_Formula = New System.Windows.Forms.RichTextBox()
        Me.PanelCurvedNC2 = New NCSS1.PanelCurvedNC()
        Me.LabelNC1 = New NCSS1.LabelNC()
        Me.FunctionCatBox = New NCSS1.ComboBoxNC()
        Me.Panel_FunctionNotes = New NCSS1.PanelBlueBorder()
        Me.PanelNC6 = New NCSS1.PanelNC()
        Me.RichTextBox_Formulas = New System.Windows.Forms.RichTextBox()
        Me.FunctionsListBox = New NCSS1.ListBoxNC()
        Me.Panel_ChangeTransType = New NCSS1.PanelNC()
        Me.Panel_ResultVar = New NCSS1.PanelNC()
        Me.TB_ResultVar = New NCSS1.TextBoxNC()
        Me.LabelNC4 = New NCSS1.LabelNC()
        Me.Panel_Title = New NCSS1.PanelNC()
        Me.Label_Title = New NCSS1.LabelNC()
        Me.PanelFormBack1 = New NCSS1.PanelFormBack()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PanelBlueBorder5 = New NCSS1.PanelBlueBorder()
        Me.PanelNC17 = New NCSS1.PanelNC()
        Me.RichTextBox_Notes = New System.Windows.Forms.RichTextBox()
        Me.Panel_Help = New NCSS1.PanelNC()
        Me.Btn_Video = New NCSS1.ButtonOrange()
        Me.ContextMenuStrip_Formula = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Panel1.SuspendLayout()
        Me.PanelBlueBorder1.SuspendLayout()
        Me.PanelNC2.SuspendLayout()
        Me.Panel_Transformation.SuspendLayout()
        Me.PanelCurvedNC3.SuspendLayout()
        Me.PanelBlueBorder2.SuspendLayout()
        Me.PanelNC4.SuspendLayout()
        Me.PanelCurvedNC2.SuspendLayout()
        Me.Panel_FunctionNotes.SuspendLayout()
        Me.PanelNC6.SuspendLayout()
        Me.Panel_ChangeTransType.SuspendLayout()
        Me.Panel_ResultVar.SuspendLayout()
        Me.Panel_Title.SuspendLayout()
        Me.PanelFormBack1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.PanelBlueBorder5.SuspendLayout()
        Me.PanelNC17.SuspendLayout()
        Me.Panel_Help.SuspendLayout()
        Me.ContextMenuStrip_Formula.SuspendLayout()
        Me.SuspendLayout()
        '
        'Btn_Help
        '
        Me.Btn_Help.BackColor = System.Drawing.Color.Transparent
        Me.Btn_Help.Dock = System.Windows.Forms.DockStyle.Right
        Me.Btn_Help.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(0, 0, 0, 0)
        Me.Btn_Help.FlatAppearance.BorderSize = 0
        Me.Btn_Help.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Btn_Help.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Btn_Help.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Help.Image = CType(ImageResources.Help_Small, System.Drawing.Image)
        Me.Btn_Help.Location = New System.Drawing.Point(950, 1)
        Me.Btn_Help.Name = StringTable2.GetText(45062)
        Me.Btn_Help.Size = New System.Drawing.Size(26, 26)
        Me.Btn_Help.TabIndex = 2
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_IfThenTrans
        '
        Me.Btn_IfThenTrans.Location = New System.Drawing.Point(0, 0)
        Me.Btn_IfThenTrans.Margin = New System.Windows.Forms.Padding(1)
        Me.Btn_IfThenTrans.Name = StringTable2.GetText(311735)
        Me.Btn_IfThenTrans.Size = New System.Drawing.Size(121, 30)
        Me.Btn_IfThenTrans.TabIndex = 1
        Me.Btn_IfThenTrans.Tag = StringTable2.GetText(311766)
        Me.Btn_IfThenTrans.Text = StringTable2.GetText(311773)
        Me.Btn_IfThenTrans.UseVisualStyleBackColor = True
        '
        'Btn_RecodeTrans
        '
        Me.Btn_RecodeTrans.Location = New System.Drawing.Point(123, 0)
        Me.Btn_RecodeTrans.Margin = New System.Windows.Forms.Padding(1)
        Me.Btn_RecodeTrans.Name = StringTable2.GetText(311798)
        Me.Btn_RecodeTrans.Size = New System.Drawing.Size(121, 30)
        Me.Btn_RecodeTrans.TabIndex = 2
        Me.Btn_RecodeTrans.Tag = StringTable2.GetText(311829)
        Me.Btn_RecodeTrans.Text = StringTable2.GetText(311836)
        Me.Btn_RecodeTrans.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.Location = New System.Drawing.Point(876, 5)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Cancel.Name = StringTable2.GetText(44115)
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 35)
        Me.Btn_Cancel.TabIndex = 101
        Me.Btn_Cancel.Text = StringTable2.GetText(44143)
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_OK.Location = New System.Drawing.Point(771, 5)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_OK.Name = StringTable2.GetText(44158)
        Me.Btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Btn_OK.Size = New System.Drawing.Size(100, 35)
        Me.Btn_OK.TabIndex = 100
        Me.Btn_OK.Text = StringTable2.GetText(44178)
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_InsertFunction
        '
        Me.Btn_InsertFunction.Image = CType(ImageResources.Arrow_Up, System.Drawing.Image)
        Me.Btn_InsertFunction.Location = New System.Drawing.Point(297, 156)
        Me.Btn_InsertFunction.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_InsertFunction.Name = StringTable2.GetText(311859)
        Me.Btn_InsertFunction.Size = New System.Drawing.Size(36, 36)
        Me.Btn_InsertFunction.TabIndex = 7
        Me.Btn_InsertFunction.Tag = StringTable2.GetText(311896)
        Me.Btn_InsertFunction.UseVisualStyleBackColor = True
        '
        'Btn_InsertVariable
        '
        Me.Btn_InsertVariable.Image = CType(ImageResources.Arrow_Up, System.Drawing.Image)
        Me.Btn_InsertVariable.Location = New System.Drawing.Point(75, 157)
        Me.Btn_InsertVariable.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_InsertVariable.Name = StringTable2.GetText(182001)
        Me.Btn_InsertVariable.Size = New System.Drawing.Size(36, 36)
        Me.Btn_InsertVariable.TabIndex = 5
        Me.Btn_InsertVariable.Tag = StringTable2.GetText(311903)
        Me.Btn_InsertVariable.UseVisualStyleBackColor = True
        '
        'Btn_Reset
        '
        Me.Btn_Reset.Location = New System.Drawing.Point(542, 152)
        Me.Btn_Reset.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Reset.Name = StringTable2.GetText(181739)
        Me.Btn_Reset.Size = New System.Drawing.Size(71, 25)
        Me.Btn_Reset.TabIndex = 2
        Me.Btn_Reset.Tag = StringTable2.GetText(5917)
        Me.Btn_Reset.Text = StringTable2.GetText(181765)
        Me.Btn_Reset.UseVisualStyleBackColor = True
        '
        'CheckBox_TransActive
        '
        Me.CheckBox_TransActive.AutoSize = True
        Me.CheckBox_TransActive.Location = New System.Drawing.Point(448, 3)
        Me.CheckBox_TransActive.Name = StringTable2.GetText(311910)
        Me.CheckBox_TransActive.Size = New System.Drawing.Size(181, 20)
        Me.CheckBox_TransActive.TabIndex = 2
        Me.CheckBox_TransActive.Tag = StringTable2.GetText(311951)
        Me.CheckBox_TransActive.Text = StringTable2.GetText(311958)
        Me.CheckBox_TransActive.UseVisualStyleBackColor = True
        '
        'Btn_RenameResultVar
        '
        Me.Btn_RenameResultVar.Location = New System.Drawing.Point(336, 0)
        Me.Btn_RenameResultVar.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_RenameResultVar.Name = StringTable2.GetText(312009)
        Me.Btn_RenameResultVar.Size = New System.Drawing.Size(81, 26)
        Me.Btn_RenameResultVar.TabIndex = 1
        Me.Btn_RenameResultVar.Tag = StringTable2.GetText(312048)
        Me.Btn_RenameResultVar.Text = StringTable2.GetText(290787)
        Me.Btn_RenameResultVar.UseVisualStyleBackColor = True
        '
        'CB_Sorted
        '
        Me.CB_Sorted.AutoSize = True
        Me.CB_Sorted.Location = New System.Drawing.Point(111, 257)
        Me.CB_Sorted.Margin = New System.Windows.Forms.Padding(5)
        Me.CB_Sorted.Name = StringTable2.GetText(181933)
        Me.CB_Sorted.Size = New System.Drawing.Size(54, 20)
        Me.CB_Sorted.TabIndex = 32
        Me.CB_Sorted.Tag = StringTable2.GetText(312055)
        Me.CB_Sorted.Text = StringTable2.GetText(181959)
        Me.CB_Sorted.UseVisualStyleBackColor = True
        '
        'Btn_Clear
        '
        Me.Btn_Clear.Location = New System.Drawing.Point(614, 152)
        Me.Btn_Clear.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Clear.Name = StringTable2.GetText(181700)
        Me.Btn_Clear.Size = New System.Drawing.Size(71, 25)
        Me.Btn_Clear.TabIndex = 3
        Me.Btn_Clear.Tag = StringTable2.GetText(312062)
        Me.Btn_Clear.Text = StringTable2.GetText(181726)
        Me.Btn_Clear.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Btn_Cancel)
        Me.Panel1.Controls.Add(Me.Btn_OK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(5, 607)
        Me.Panel1.Name = StringTable2.GetText(1496)
        Me.Panel1.Size = New System.Drawing.Size(976, 45)
        Me.Panel1.TabIndex = 3
        '
        'PanelBlueBorder1
        '
        Me.PanelBlueBorder1.Controls.Add(Me.PanelNC2)
        Me.PanelBlueBorder1.Location = New System.Drawing.Point(0, 0)
        Me.PanelBlueBorder1.Name = StringTable2.GetText(211)
        Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder1.Size = New System.Drawing.Size(697, 579)
        Me.PanelBlueBorder1.TabIndex = 2
        '
        'PanelNC2
        '
        Me.PanelNC2.BackColor = System.Drawing.Color.White
        Me.PanelNC2.Controls.Add(Me.Panel_Transformation)
        Me.PanelNC2.Controls.Add(Me.Panel_ResultVar)
        Me.PanelNC2.Controls.Add(Me.Panel_Title)
        Me.PanelNC2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC2.Location = New System.Drawing.Point(1, 1)
        Me.PanelNC2.Name = StringTable2.GetText(244)
        Me.PanelNC2.Size = New System.Drawing.Size(695, 577)
        Me.PanelNC2.TabIndex = 0
        '
        'Panel_Transformation
        '
        Me.Panel_Transformation.Controls.Add(Me.LabelNC8)
        Me.Panel_Transformation.Controls.Add(Me.Btn_InsertFunction)
        Me.Panel_Transformation.Controls.Add(Me.Btn_InsertVariable)
        Me.Panel_Transformation.Controls.Add(Me.PanelCurvedNC3)
        Me.Panel_Transformation.Controls.Add(Me.Btn_Reset)
        Me.Panel_Transformation.Controls.Add(Me.PanelBlueBorder2)
        Me.Panel_Transformation.Controls.Add(Me.Btn_Clear)
        Me.Panel_Transformation.Controls.Add(Me.PanelCurvedNC2)
        Me.Panel_Transformation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Transformation.Location = New System.Drawing.Point(0, 77)
        Me.Panel_Transformation.Name = StringTable2.GetText(312069)
        Me.Panel_Transformation.Size = New System.Drawing.Size(695, 500)
        Me.Panel_Transformation.TabIndex = 3
        '
        'LabelNC8
        '
        Me.LabelNC8.AutoSize = True
        Me.LabelNC8.Location = New System.Drawing.Point(7, 11)
        Me.LabelNC8.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC8.Name = StringTable2.GetText(2530)
        Me.LabelNC8.Size = New System.Drawing.Size(152, 16)
        Me.LabelNC8.TabIndex = 165
        Me.LabelNC8.Text = StringTable2.GetText(312110)
        '
        'PanelCurvedNC3
        '
        Me.PanelCurvedNC3.BackColor = System.Drawing.Color.Gainsboro
        Me.PanelCurvedNC3.BorderColor = System.Drawing.Color.Gray
        Me.PanelCurvedNC3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCurvedNC3.Controls.Add(Me.LabelNC3)
        Me.PanelCurvedNC3.Controls.Add(Me.VariablesListBox)
        Me.PanelCurvedNC3.Controls.Add(Me.CB_Sorted)
        Me.PanelCurvedNC3.Controls.Add(Me.LabelNC2)
        Me.PanelCurvedNC3.Curvature = 3
        Me.PanelCurvedNC3.Location = New System.Drawing.Point(10, 200)
        Me.PanelCurvedNC3.Margin = New System.Windows.Forms.Padding(3, 3, 3, 25)
        Me.PanelCurvedNC3.Name = StringTable2.GetText(181778)
        Me.PanelCurvedNC3.Size = New System.Drawing.Size(166, 289)
        Me.PanelCurvedNC3.TabIndex = 4
        '
        'LabelNC3
        '
        Me.LabelNC3.AutoSize = True
        Me.LabelNC3.Location = New System.Drawing.Point(5, 5)
        Me.LabelNC3.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC3.Name = StringTable2.GetText(464)
        Me.LabelNC3.Size = New System.Drawing.Size(62, 16)
        Me.LabelNC3.TabIndex = 8
        Me.LabelNC3.Text = StringTable2.GetText(312157)
        '
        'VariablesListBox
        '
        Me.VariablesListBox.BackColor = System.Drawing.Color.FromArgb(255, 255, 229)
        Me.VariablesListBox.FormattingEnabled = True
        Me.VariablesListBox.ItemHeight = 16
        Me.VariablesListBox.Location = New System.Drawing.Point(8, 25)
        Me.VariablesListBox.Margin = New System.Windows.Forms.Padding(5)
        Me.VariablesListBox.Name = StringTable2.GetText(312176)
        Me.VariablesListBox.ScrollAlwaysVisible = True
        Me.VariablesListBox.Size = New System.Drawing.Size(150, 228)
        Me.VariablesListBox.TabIndex = 7
        Me.VariablesListBox.Tag = StringTable2.GetText(312209)
        '
        'LabelNC2
        '
        Me.LabelNC2.AutoSize = True
        Me.LabelNC2.Location = New System.Drawing.Point(5, 258)
        Me.LabelNC2.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC2.Name = StringTable2.GetText(1565)
        Me.LabelNC2.Size = New System.Drawing.Size(68, 16)
        Me.LabelNC2.TabIndex = 43
        Me.LabelNC2.Text = StringTable2.GetText(312216)
        '
        'PanelBlueBorder2
        '
        Me.PanelBlueBorder2.Controls.Add(Me.PanelNC4)
        Me.PanelBlueBorder2.Dock = System.Windows.Forms.DockStyle.None
        Me.PanelBlueBorder2.Location = New System.Drawing.Point(10, 30)
        Me.PanelBlueBorder2.Margin = New System.Windows.Forms.Padding(5)
        Me.PanelBlueBorder2.Name = StringTable2.GetText(7021)
        Me.PanelBlueBorder2.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder2.Size = New System.Drawing.Size(675, 120)
        Me.PanelBlueBorder2.TabIndex = 1
        '
        'PanelNC4
        '
        Me.PanelNC4.BackColor = System.Drawing.Color.White
        Me.PanelNC4.Controls.Add(Me.RTB_Formula)
        Me.PanelNC4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC4.Location = New System.Drawing.Point(1, 1)
        Me.PanelNC4.Name = StringTable2.GetText(1452)
        Me.PanelNC4.Padding = New System.Windows.Forms.Padding(3)
        Me.PanelNC4.Size = New System.Drawing.Size(673, 118)
        Me.PanelNC4.TabIndex = 165
        '
        'RTB_Formula
        '
        Me.RTB_Formula.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RTB_Formula.ContextMenuStrip = Me.ContextMenuStrip_Formula
        Me.RTB_Formula.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RTB_Formula.Font = New System.Drawing.Font(StringTable2.GetText(261), 8.0!, System.Drawing.FontStyle.Bold)
        Me.RTB_Formula.HideSelection = False
        Me.RTB_Formula.Location = New System.Drawing.Point(3, 3)
        Me.RTB_Formula.Margin = New System.Windows.Forms.Padding(5)
        Me.RTB_Formula.Name = StringTable2.GetText(312235)
        Me.RTB_Formula.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RTB_Formula.Size = New System.Drawing.Size(667, 112)
        Me.RTB_Formula.TabIndex = 2
        Me.RTB_Formula.Tag = StringTable2.GetText(312258)
        Me.RTB_Formula.Text = ""
        '
        'PanelCurvedNC2
        '
        Me.PanelCurvedNC2.BackColor = System.Drawing.Color.Gainsboro
        Me.PanelCurvedNC2.BorderColor = System.Drawing.Color.Gray
        Me.PanelCurvedNC2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCurvedNC2.Controls.Add(Me.LabelNC1)
        Me.PanelCurvedNC2.Controls.Add(Me.FunctionCatBox)
        Me.PanelCurvedNC2.Controls.Add(Me.Panel_FunctionNotes)
        Me.PanelCurvedNC2.Controls.Add(Me.FunctionsListBox)
        Me.PanelCurvedNC2.Controls.Add(Me.Panel_ChangeTransType)
        Me.PanelCurvedNC2.Curvature = 3
        Me.PanelCurvedNC2.Location = New System.Drawing.Point(186, 200)
        Me.PanelCurvedNC2.Margin = New System.Windows.Forms.Padding(3, 3, 3, 25)
        Me.PanelCurvedNC2.Name = StringTable2.GetText(312265)
        Me.PanelCurvedNC2.Size = New System.Drawing.Size(499, 289)
        Me.PanelCurvedNC2.TabIndex = 6
        '
        'LabelNC1
        '
        Me.LabelNC1.AutoSize = True
        Me.LabelNC1.Location = New System.Drawing.Point(5, 5)
        Me.LabelNC1.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC1.Name = StringTable2.GetText(500)
        Me.LabelNC1.Size = New System.Drawing.Size(67, 16)
        Me.LabelNC1.TabIndex = 5
        Me.LabelNC1.Text = StringTable2.GetText(312294)
        '
        'FunctionCatBox
        '
        Me.FunctionCatBox.BackColor = System.Drawing.Color.FromArgb(255, 255, 229)
        Me.FunctionCatBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunctionCatBox.FormattingEnabled = True
        Me.FunctionCatBox.Location = New System.Drawing.Point(8, 25)
        Me.FunctionCatBox.Margin = New System.Windows.Forms.Padding(5)
        Me.FunctionCatBox.Name = StringTable2.GetText(312317)
        Me.FunctionCatBox.Size = New System.Drawing.Size(242, 24)
        Me.FunctionCatBox.TabIndex = 1
        Me.FunctionCatBox.Tag = StringTable2.GetText(312346)
        '
        'Panel_FunctionNotes
        '
        Me.Panel_FunctionNotes.Controls.Add(Me.PanelNC6)
        Me.Panel_FunctionNotes.Dock = System.Windows.Forms.DockStyle.None
        Me.Panel_FunctionNotes.Location = New System.Drawing.Point(256, 25)
        Me.Panel_FunctionNotes.Name = StringTable2.GetText(312353)
        Me.Panel_FunctionNotes.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel_FunctionNotes.Size = New System.Drawing.Size(235, 253)
        Me.Panel_FunctionNotes.TabIndex = 162
        '
        'PanelNC6
        '
        Me.PanelNC6.BackColor = System.Drawing.Color.FromArgb(251, 251, 251)
        Me.PanelNC6.Controls.Add(Me.RichTextBox_Formulas)
        Me.PanelNC6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC6.Location = New System.Drawing.Point(1, 1)
        Me.PanelNC6.Name = StringTable2.GetText(2447)
        Me.PanelNC6.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelNC6.Size = New System.Drawing.Size(233, 251)
        Me.PanelNC6.TabIndex = 4
        '
        'RichTextBox_Formulas
        '
        Me.RichTextBox_Formulas.BackColor = System.Drawing.Color.FromArgb(251, 251, 251)
        Me.RichTextBox_Formulas.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_Formulas.DetectUrls = False
        Me.RichTextBox_Formulas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_Formulas.Location = New System.Drawing.Point(5, 5)
        Me.RichTextBox_Formulas.Name = StringTable2.GetText(312392)
        Me.RichTextBox_Formulas.ReadOnly = True
        Me.RichTextBox_Formulas.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RichTextBox_Formulas.Size = New System.Drawing.Size(223, 241)
        Me.RichTextBox_Formulas.TabIndex = 0
        Me.RichTextBox_Formulas.TabStop = False
        Me.RichTextBox_Formulas.Text = ""
        '
        'FunctionsListBox
        '
        Me.FunctionsListBox.BackColor = System.Drawing.Color.FromArgb(255, 255, 229)
        Me.FunctionsListBox.FormattingEnabled = True
        Me.FunctionsListBox.ItemHeight = 16
        Me.FunctionsListBox.Location = New System.Drawing.Point(8, 50)
        Me.FunctionsListBox.Margin = New System.Windows.Forms.Padding(3, 3, 3, 25)
        Me.FunctionsListBox.Name = StringTable2.GetText(312433)
        Me.FunctionsListBox.Size = New System.Drawing.Size(242, 196)
        Me.FunctionsListBox.Sorted = True
        Me.FunctionsListBox.TabIndex = 2
        Me.FunctionsListBox.Tag = StringTable2.GetText(312466)
        '
        'Panel_ChangeTransType
        '
        Me.Panel_ChangeTransType.AutoSize = True
        Me.Panel_ChangeTransType.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_ChangeTransType.Controls.Add(Me.Btn_RecodeTrans)
        Me.Panel_ChangeTransType.Controls.Add(Me.Btn_IfThenTrans)
        Me.Panel_ChangeTransType.Location = New System.Drawing.Point(7, 249)
        Me.Panel_ChangeTransType.Name = StringTable2.GetText(312473)
        Me.Panel_ChangeTransType.Size = New System.Drawing.Size(245, 31)
        Me.Panel_ChangeTransType.TabIndex = 3
        '
        'Panel_ResultVar
        '
        Me.Panel_ResultVar.AutoSize = True
        Me.Panel_ResultVar.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_ResultVar.Controls.Add(Me.CheckBox_TransActive)
        Me.Panel_ResultVar.Controls.Add(Me.Btn_RenameResultVar)
        Me.Panel_ResultVar.Controls.Add(Me.TB_ResultVar)
        Me.Panel_ResultVar.Controls.Add(Me.LabelNC4)
        Me.Panel_ResultVar.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_ResultVar.Location = New System.Drawing.Point(0, 46)
        Me.Panel_ResultVar.Name = StringTable2.GetText(305247)
        Me.Panel_ResultVar.Size = New System.Drawing.Size(695, 31)
        Me.Panel_ResultVar.TabIndex = 2
        '
        'TB_ResultVar
        '
        Me.TB_ResultVar.Cursor = System.Windows.Forms.Cursors.Default
        Me.TB_ResultVar.Location = New System.Drawing.Point(112, 1)
        Me.TB_ResultVar.Name = StringTable2.GetText(312516)
        Me.TB_ResultVar.ReadOnly = True
        Me.TB_ResultVar.Size = New System.Drawing.Size(222, 24)
        Me.TB_ResultVar.TabIndex = 167
        Me.TB_ResultVar.TabStop = False
        Me.TB_ResultVar.Tag = StringTable2.GetText(284416)
        '
        'LabelNC4
        '
        Me.LabelNC4.AutoSize = True
        Me.LabelNC4.Location = New System.Drawing.Point(7, 4)
        Me.LabelNC4.Name = StringTable2.GetText(2607)
        Me.LabelNC4.Size = New System.Drawing.Size(95, 16)
        Me.LabelNC4.TabIndex = 0
        Me.LabelNC4.Text = StringTable2.GetText(312541)
        '
        'Panel_Title
        '
        Me.Panel_Title.AutoSize = True
        Me.Panel_Title.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_Title.Controls.Add(Me.Label_Title)
        Me.Panel_Title.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Title.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Title.Name = StringTable2.GetText(170936)
        Me.Panel_Title.Size = New System.Drawing.Size(695, 46)
        Me.Panel_Title.TabIndex = 1
        '
        'Label_Title
        '
        Me.Label_Title.AutoSize = True
        Me.Label_Title.Font = New System.Drawing.Font(StringTable2.GetText(261), 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label_Title.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label_Title.Location = New System.Drawing.Point(6, 10)
        Me.Label_Title.Margin = New System.Windows.Forms.Padding(3, 0, 3, 15)
        Me.Label_Title.Name = StringTable2.GetText(170959)
        Me.Label_Title.Size = New System.Drawing.Size(142, 21)
        Me.Label_Title.TabIndex = 152
        Me.Label_Title.Text = StringTable2.GetText(260906)
        '
        'PanelFormBack1
        '
        Me.PanelFormBack1.Controls.Add(Me.SplitContainer1)
        Me.PanelFormBack1.Controls.Add(Me.Panel_Help)
        Me.PanelFormBack1.Controls.Add(Me.Panel1)
        Me.PanelFormBack1.Location = New System.Drawing.Point(0, 0)
        Me.PanelFormBack1.Name = StringTable2.GetText(182)
        Me.PanelFormBack1.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.PanelFormBack1.Size = New System.Drawing.Size(986, 652)
        Me.PanelFormBack1.TabIndex = 125
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(5, 28)
        Me.SplitContainer1.Name = StringTable2.GetText(6034)
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelBlueBorder1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelBlueBorder5)
        Me.SplitContainer1.Size = New System.Drawing.Size(976, 579)
        Me.SplitContainer1.SplitterDistance = 697
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 506
        '
        'PanelBlueBorder5
        '
        Me.PanelBlueBorder5.Controls.Add(Me.PanelNC17)
        Me.PanelBlueBorder5.Location = New System.Drawing.Point(0, 0)
        Me.PanelBlueBorder5.Name = StringTable2.GetText(121719)
        Me.PanelBlueBorder5.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder5.Size = New System.Drawing.Size(274, 579)
        Me.PanelBlueBorder5.TabIndex = 4
        '
        'PanelNC17
        '
        Me.PanelNC17.BackColor = System.Drawing.Color.FromArgb(251, 251, 251)
        Me.PanelNC17.Controls.Add(Me.RichTextBox_Notes)
        Me.PanelNC17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC17.Location = New System.Drawing.Point(1, 1)
        Me.PanelNC17.Name = StringTable2.GetText(19905)
        Me.PanelNC17.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelNC17.Size = New System.Drawing.Size(272, 577)
        Me.PanelNC17.TabIndex = 4
        '
        'RichTextBox_Notes
        '
        Me.RichTextBox_Notes.BackColor = System.Drawing.Color.FromArgb(251, 251, 251)
        Me.RichTextBox_Notes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_Notes.DetectUrls = False
        Me.RichTextBox_Notes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_Notes.Location = New System.Drawing.Point(5, 5)
        Me.RichTextBox_Notes.Name = StringTable2.GetText(43706)
        Me.RichTextBox_Notes.ReadOnly = True
        Me.RichTextBox_Notes.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RichTextBox_Notes.Size = New System.Drawing.Size(262, 567)
        Me.RichTextBox_Notes.TabIndex = 0
        Me.RichTextBox_Notes.TabStop = False
        Me.RichTextBox_Notes.Text = ""
        '
        'Panel_Help
        '
        Me.Panel_Help.Controls.Add(Me.Btn_Video)
        Me.Panel_Help.Controls.Add(Me.Btn_Help)
        Me.Panel_Help.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Help.Location = New System.Drawing.Point(5, 0)
        Me.Panel_Help.Name = StringTable2.GetText(45041)
        Me.Panel_Help.Padding = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.Panel_Help.Size = New System.Drawing.Size(976, 28)
        Me.Panel_Help.TabIndex = 1
        '
        'Btn_Video
        '
        Me.Btn_Video.BackColor = System.Drawing.Color.Transparent
        Me.Btn_Video.Dock = System.Windows.Forms.DockStyle.Right
        Me.Btn_Video.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(0, 0, 0, 0)
        Me.Btn_Video.FlatAppearance.BorderSize = 0
        Me.Btn_Video.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Btn_Video.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Btn_Video.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Video.Font = New System.Drawing.Font(StringTable2.GetText(261), 6.2!)
        Me.Btn_Video.ForeColor = System.Drawing.Color.FromArgb(48, 82, 124)
        Me.Btn_Video.Image = CType(ImageResources.Video_Small, System.Drawing.Image)
        Me.Btn_Video.Location = New System.Drawing.Point(924, 1)
        Me.Btn_Video.Name = StringTable2.GetText(171021)
        Me.Btn_Video.Size = New System.Drawing.Size(26, 26)
        Me.Btn_Video.TabIndex = 1
        Me.Btn_Video.Tag = ""
        Me.Btn_Video.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip_Formula
        '
        Me.ContextMenuStrip_Formula.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip_Formula.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RedoToolStripMenuItem, Me.UndoToolStripMenuItem, Me.ToolStripSeparator1, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.ToolStripMenuItem1, Me.SelectAllToolStripMenuItem})
        Me.ContextMenuStrip_Formula.Name = StringTable2.GetText(5536)
        Me.ContextMenuStrip_Formula.Size = New System.Drawing.Size(193, 212)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Name = StringTable2.GetText(312570)
        Me.CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(192, 24)
        Me.CutToolStripMenuItem.Text = StringTable2.GetText(312611)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = StringTable2.GetText(312620)
        Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(192, 24)
        Me.CopyToolStripMenuItem.Text = StringTable2.GetText(312663)
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = StringTable2.GetText(312674)
        Me.PasteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(192, 24)
        Me.PasteToolStripMenuItem.Text = StringTable2.GetText(120462)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = StringTable2.GetText(312719)
        Me.DeleteToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(192, 24)
        Me.DeleteToolStripMenuItem.Text = StringTable2.GetText(183776)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = StringTable2.GetText(44309)
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(189, 6)
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = StringTable2.GetText(312766)
        Me.SelectAllToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(192, 24)
        Me.SelectAllToolStripMenuItem.Text = StringTable2.GetText(274247)
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Name = StringTable2.GetText(312819)
        Me.UndoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(192, 24)
        Me.UndoToolStripMenuItem.Text = StringTable2.GetText(120213)
        '
        'RedoToolStripMenuItem
        '
        Me.RedoToolStripMenuItem.Name = StringTable2.GetText(312862)
        Me.RedoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.RedoToolStripMenuItem.Size = New System.Drawing.Size(192, 24)
        Me.RedoToolStripMenuItem.Text = StringTable2.GetText(120263)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = StringTable2.GetText(150186)
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(189, 6)
        '
        'TransformEditFrm
        '
        Me.AcceptButton = Me.Btn_OK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.Btn_Cancel
        Me.ClientSize = New System.Drawing.Size(986, 652)
        Me.Controls.Add(Me.PanelFormBack1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = StringTable2.GetText(312905)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = StringTable2.GetText(312938)
        Me.Panel1.ResumeLayout(False)
        Me.PanelBlueBorder1.ResumeLayout(False)
        Me.PanelNC2.ResumeLayout(False)
        Me.PanelNC2.PerformLayout()
        Me.Panel_Transformation.ResumeLayout(False)
        Me.Panel_Transformation.PerformLayout()
        Me.PanelCurvedNC3.ResumeLayout(False)
        Me.PanelCurvedNC3.PerformLayout()
        Me.PanelBlueBorder2.ResumeLayout(False)
        Me.PanelNC4.ResumeLayout(False)
        Me.PanelCurvedNC2.ResumeLayout(False)
        Me.PanelCurvedNC2.PerformLayout()
        Me.Panel_FunctionNotes.ResumeLayout(False)
        Me.PanelNC6.ResumeLayout(False)
        Me.Panel_ChangeTransType.ResumeLayout(False)
        Me.Panel_ResultVar.ResumeLayout(False)
        Me.Panel_ResultVar.PerformLayout()
        Me.Panel_Title.ResumeLayout(False)
        Me.Panel_Title.PerformLayout()
        Me.PanelFormBack1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.PanelBlueBorder5.ResumeLayout(False)
        Me.PanelNC17.ResumeLayout(False)
        Me.Panel_Help.ResumeLayout(False)
        Me.ContextMenuStrip_Formula.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As NCSS1.PanelNC
    Friend WithEvents Btn_Cancel As NCSS1.ButtonNC
    Friend WithEvents Btn_OK As NCSS1.ButtonNC
    Friend WithEvents PanelBlueBorder1 As NCSS1.PanelBlueBorder
    Friend WithEvents PanelNC2 As NCSS1.PanelNC
    Friend WithEvents PanelFormBack1 As NCSS1.PanelFormBack
    Friend WithEvents FunctionCatBox As NCSS1.ComboBoxNC
    Friend WithEvents LabelNC1 As NCSS1.LabelNC
    Friend WithEvents Btn_InsertFunction As NCSS1.ButtonNC
    Friend WithEvents CB_Sorted As NCSS1.CheckBoxNC
    Friend WithEvents LabelNC2 As NCSS1.LabelNC
    Friend WithEvents RTB_Formula As System.Windows.Forms.RichTextBox
    Friend WithEvents VariablesListBox As NCSS1.ListBoxNC
    Friend WithEvents FunctionsListBox As NCSS1.ListBoxNC
    Friend WithEvents Btn_InsertVariable As NCSS1.ButtonNC
    Friend WithEvents LabelNC3 As NCSS1.LabelNC
    Friend WithEvents Btn_Clear As NCSS1.ButtonNC
    Friend WithEvents PanelBlueBorder2 As NCSS1.PanelBlueBorder
    Friend WithEvents Btn_Reset As NCSS1.ButtonNC
    Friend WithEvents Panel_Help As NCSS1.PanelNC
    Friend WithEvents Btn_Help As NCSS1.ButtonOrange
    Friend WithEvents Panel_FunctionNotes As NCSS1.PanelBlueBorder
    Friend WithEvents PanelNC6 As NCSS1.PanelNC
    Friend WithEvents RichTextBox_Formulas As System.Windows.Forms.RichTextBox
    Friend WithEvents PanelCurvedNC3 As NCSS1.PanelCurvedNC
    Friend WithEvents PanelCurvedNC2 As NCSS1.PanelCurvedNC
    Friend WithEvents PanelNC4 As NCSS1.PanelNC
    Friend WithEvents Label_Title As NCSS1.LabelNC
    Friend WithEvents LabelNC8 As NCSS1.LabelNC
    Friend WithEvents Btn_IfThenTrans As NCSS1.ButtonNC
    Friend WithEvents Btn_RenameResultVar As NCSS1.ButtonNC
    Friend WithEvents Panel_Transformation As NCSS1.PanelNC
    Friend WithEvents Panel_Title As NCSS1.PanelNC
    Friend WithEvents Btn_RecodeTrans As NCSS1.ButtonNC
    Friend WithEvents Panel_ChangeTransType As NCSS1.PanelNC
    Friend WithEvents Panel_ResultVar As NCSS1.PanelNC
    Friend WithEvents TB_ResultVar As NCSS1.TextBoxNC
    Friend WithEvents LabelNC4 As NCSS1.LabelNC
    Friend WithEvents CheckBox_TransActive As NCSS1.CheckBoxNC
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelBlueBorder5 As NCSS1.PanelBlueBorder
    Friend WithEvents PanelNC17 As NCSS1.PanelNC
    Friend WithEvents RichTextBox_Notes As System.Windows.Forms.RichTextBox
    Friend WithEvents Btn_Video As NCSS1.ButtonOrange
    Friend WithEvents ContextMenuStrip_Formula As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
End Class
End Namespace

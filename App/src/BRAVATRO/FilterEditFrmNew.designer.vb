Namespace BRAVATRO
Partial Public NotInheritable Class FilterEditFrmNew
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelFormBack1 = New RENLEVO1.PanelFormBack()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PanelBlueBorder1 = New RENLEVO1.PanelBlueBorder()
        Me.Panel_FilterBack = New RENLEVO1.PanelNC()
        Me.Panel_ConditionEditor = New RENLEVO1.PanelNC()
        Me.TabControlNC1 = New RENLEVO1.TabControlNC()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Panel_ListCondition = New RENLEVO1.PanelNC()
        Me.LabelNC6 = New RENLEVO1.LabelNC()
        Me.SpinBox_NumListCols = New RENLEVO1.SpinBoxNC()
        Me.Heading_ListCondition = New RENLEVO1.HeadingUnderline()
        Me.Label_ValNotInDatabase = New RENLEVO1.LabelNC()
        Me.Btn_ListAddValues = New RENLEVO1.ButtonNC()
        Me.Btn_ListSelectAll = New RENLEVO1.ButtonNC()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.Btn_ListClearAll = New RENLEVO1.ButtonNC()
        Me.RB_ListEq = New RENLEVO1.RadioButtonNC()
        Me.RB_ListNotEq = New RENLEVO1.RadioButtonNC()
        Me.Label_ListVar = New RENLEVO1.LabelNC()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Panel_RangeCondition = New RENLEVO1.PanelNC()
        Me.LabelNC7 = New RENLEVO1.LabelNC()
        Me.RB_RangeAnd = New RENLEVO1.RadioButtonNC()
        Me.RB_RangeOr = New RENLEVO1.RadioButtonNC()
        Me.Btn_RangeValFunction2 = New RENLEVO1.ButtonNC()
        Me.ComboBox_RangeVal2 = New RENLEVO1.ComboBoxNC()
        Me.ComboBox_RangeLogic2 = New RENLEVO1.ComboBoxNC()
        Me.Label_RangeVar = New RENLEVO1.LabelNC()
        Me.ComboBox_RangeLogic1 = New RENLEVO1.ComboBoxNC()
        Me.Btn_RangeValFunction1 = New RENLEVO1.ButtonNC()
        Me.ComboBox_RangeVal1 = New RENLEVO1.ComboBoxNC()
        Me.Heading_RangeCondition = New RENLEVO1.HeadingUnderline()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Panel_AdvancedCondition = New RENLEVO1.PanelNC()
        Me.PanelCurvedNC1 = New RENLEVO1.PanelCurvedNC()
        Me.Btn_gt = New RENLEVO1.ButtonNC()
        Me.Btn_eq = New RENLEVO1.ButtonNC()
        Me.Btn_lt = New RENLEVO1.ButtonNC()
        Me.Btn_gte = New RENLEVO1.ButtonNC()
        Me.Btn_pwr = New RENLEVO1.ButtonNC()
        Me.Btn_OR3 = New RENLEVO1.ButtonNC()
        Me.Btn_function = New RENLEVO1.ButtonNC()
        Me.Btn_ne = New RENLEVO1.ButtonNC()
        Me.Btn_lte = New RENLEVO1.ButtonNC()
        Me.Btn_AND3 = New RENLEVO1.ButtonNC()
        Me.Btn_OR2 = New RENLEVO1.ButtonNC()
        Me.Btn_quotes = New RENLEVO1.ButtonNC()
        Me.Btn_parenth = New RENLEVO1.ButtonNC()
        Me.Btn_plus = New RENLEVO1.ButtonNC()
        Me.Btn_div = New RENLEVO1.ButtonNC()
        Me.Btn_mult = New RENLEVO1.ButtonNC()
        Me.Btn_AND2 = New RENLEVO1.ButtonNC()
        Me.Btn_AND1 = New RENLEVO1.ButtonNC()
        Me.Btn_OR1 = New RENLEVO1.ButtonNC()
        Me.Btn_minus = New RENLEVO1.ButtonNC()
        Me.Btn_Reset = New RENLEVO1.ButtonNC()
        Me.Btn_Clear = New RENLEVO1.ButtonNC()
        Me.PanelCurvedNC3 = New RENLEVO1.PanelCurvedNC()
        Me.LabelNC4 = New RENLEVO1.LabelNC()
        Me.SpinBox_NumVarCols = New RENLEVO1.SpinBoxNC()
        Me.LabelNC2 = New RENLEVO1.LabelNC()
        Me.ListBox_Variables = New RENLEVO1.ListBoxNC()
        Me.CB_Sorted = New RENLEVO1.CheckBoxNC()
        Me.LabelNC1 = New RENLEVO1.LabelNC()
        Me.Btn_InsertVariable = New RENLEVO1.ButtonNC()
        Me.PanelBlueBorder2 = New RENLEVO1.PanelBlueBorder()
        Me.TextBox_AdvancedFilter = New System.Windows.Forms.RichTextBox()
        Me.Heading_AdvancedCondition = New RENLEVO1.HeadingUnderline()
        Me.Label_AdvancedCondition = New RENLEVO1.LabelNC()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Panel_NoConditions = New RENLEVO1.PanelNC()
        Me.LabelNC5 = New RENLEVO1.LabelNC()
        Me.Btn_NewAdvancedCondition2 = New RENLEVO1.ButtonNC()
        Me.Btn_NewListCondition2 = New RENLEVO1.ButtonNC()
        Me.Btn_NewRangeCondition2 = New RENLEVO1.ButtonNC()
        Me.Btn_ImportFilter = New RENLEVO1.ButtonNC()
        Me.LabelNC8 = New RENLEVO1.LabelNC()
        Me.LabelNC14 = New RENLEVO1.LabelNC()
        Me.LabelNC11 = New RENLEVO1.LabelNC()
        Me.LabelNC10 = New RENLEVO1.LabelNC()
        Me.Heading_NoConditions = New RENLEVO1.HeadingUnderline()
        Me.LabelNC13 = New RENLEVO1.LabelNC()
        Me.LabelNC12 = New RENLEVO1.LabelNC()
        Me.LabelNC9 = New RENLEVO1.LabelNC()
        Me.Btn_NewAdvancedCondition = New RENLEVO1.ButtonNC()
        Me.Label_FilterHeading = New RENLEVO1.LabelNC()
        Me.RB_Any = New RENLEVO1.RadioButtonNC()
        Me.ListBox_FilterConditions = New RENLEVO1.ListBoxNC()
        Me.RB_All = New RENLEVO1.RadioButtonNC()
        Me.Btn_DeleteCondition = New RENLEVO1.ButtonNC()
        Me.LabelNC3 = New RENLEVO1.LabelNC()
        Me.Btn_NewListCondition = New RENLEVO1.ButtonNC()
        Me.Btn_NewRangeCondition = New RENLEVO1.ButtonNC()
        Me.PanelBlueBorder3 = New RENLEVO1.PanelBlueBorder()
        Me.Panel_Help = New RENLEVO1.PanelNC()
        Me.RichTextBox_Notes = New System.Windows.Forms.RichTextBox()
        Me.PanelNC112 = New RENLEVO1.PanelNC()
        Me.PanelNC17 = New RENLEVO1.PanelNC()
        Me.Btn_Video = New RENLEVO1.ButtonOrange()
        Me.Btn_Help = New RENLEVO1.ButtonOrange()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Menu_File = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Load = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_File_Save = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Filter = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Help_Video = New System.Windows.Forms.ToolStripMenuItem()
        Me.NavButtonsPanel = New System.Windows.Forms.Panel()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.ToolTipNC1 = New RENLEVO1.ToolTipNC()
        Me.PanelFormBack1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.PanelBlueBorder1.SuspendLayout()
        Me.Panel_FilterBack.SuspendLayout()
        Me.Panel_ConditionEditor.SuspendLayout()
        Me.TabControlNC1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel_ListCondition.SuspendLayout()
        CType(Me.SpinBox_NumListCols, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.Panel_RangeCondition.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel_AdvancedCondition.SuspendLayout()
        Me.PanelCurvedNC1.SuspendLayout()
        Me.PanelCurvedNC3.SuspendLayout()
        CType(Me.SpinBox_NumVarCols, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBlueBorder2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Panel_NoConditions.SuspendLayout()
        Me.PanelBlueBorder3.SuspendLayout()
        Me.Panel_Help.SuspendLayout()
        Me.PanelNC112.SuspendLayout()
        Me.PanelNC17.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.NavButtonsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelFormBack1
        '
        Me.PanelFormBack1.Controls.Add(Me.SplitContainer1)
        Me.PanelFormBack1.Controls.Add(Me.PanelNC112)
        Me.PanelFormBack1.Controls.Add(Me.NavButtonsPanel)
        Me.PanelFormBack1.Location = New System.Drawing.Point(0, 0)
        Me.PanelFormBack1.Name = Charting.StringTable2.GetText(182)
        Me.PanelFormBack1.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.PanelFormBack1.Size = New System.Drawing.Size(1021, 741)
        Me.PanelFormBack1.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(5, 28)
        Me.SplitContainer1.Name = Charting.StringTable2.GetText(6034)
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.AutoScroll = True
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelBlueBorder1)
        Me.SplitContainer1.Panel1MinSize = 0
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelBlueBorder3)
        Me.SplitContainer1.Panel2MinSize = 0
        Me.SplitContainer1.Size = New System.Drawing.Size(1011, 668)
        Me.SplitContainer1.SplitterDistance = 735
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 505
        '
        'PanelBlueBorder1
        '
        Me.PanelBlueBorder1.Controls.Add(Me.Panel_FilterBack)
        Me.PanelBlueBorder1.Location = New System.Drawing.Point(0, 0)
        Me.PanelBlueBorder1.Name = Charting.StringTable2.GetText(211)
        Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder1.Size = New System.Drawing.Size(735, 668)
        Me.PanelBlueBorder1.TabIndex = 2
        '
        'Panel_FilterBack
        '
        Me.Panel_FilterBack.BackColor = System.Drawing.Color.White
        Me.Panel_FilterBack.Controls.Add(Me.Panel_ConditionEditor)
        Me.Panel_FilterBack.Controls.Add(Me.LabelNC9)
        Me.Panel_FilterBack.Controls.Add(Me.Btn_NewAdvancedCondition)
        Me.Panel_FilterBack.Controls.Add(Me.Label_FilterHeading)
        Me.Panel_FilterBack.Controls.Add(Me.RB_Any)
        Me.Panel_FilterBack.Controls.Add(Me.ListBox_FilterConditions)
        Me.Panel_FilterBack.Controls.Add(Me.RB_All)
        Me.Panel_FilterBack.Controls.Add(Me.Btn_DeleteCondition)
        Me.Panel_FilterBack.Controls.Add(Me.LabelNC3)
        Me.Panel_FilterBack.Controls.Add(Me.Btn_NewListCondition)
        Me.Panel_FilterBack.Controls.Add(Me.Btn_NewRangeCondition)
        Me.Panel_FilterBack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_FilterBack.Location = New System.Drawing.Point(1, 1)
        Me.Panel_FilterBack.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel_FilterBack.Name = Charting.StringTable2.GetText(178246)
        Me.Panel_FilterBack.Size = New System.Drawing.Size(733, 666)
        Me.Panel_FilterBack.TabIndex = 53
        '
        'Panel_ConditionEditor
        '
        Me.Panel_ConditionEditor.AutoSize = True
        Me.Panel_ConditionEditor.Controls.Add(Me.TabControlNC1)
        Me.Panel_ConditionEditor.Location = New System.Drawing.Point(10, 308)
        Me.Panel_ConditionEditor.Name = Charting.StringTable2.GetText(178279)
        Me.Panel_ConditionEditor.Size = New System.Drawing.Size(714, 381)
        Me.Panel_ConditionEditor.TabIndex = 172
        '
        'TabControlNC1
        '
        Me.TabControlNC1.Controls.Add(Me.TabPage1)
        Me.TabControlNC1.Controls.Add(Me.TabPage2)
        Me.TabControlNC1.Controls.Add(Me.TabPage3)
        Me.TabControlNC1.Controls.Add(Me.TabPage4)
        Me.TabControlNC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlNC1.Location = New System.Drawing.Point(0, 0)
        Me.TabControlNC1.Name = Charting.StringTable2.GetText(24225)
        Me.TabControlNC1.SelectedIndex = 0
        Me.TabControlNC1.Size = New System.Drawing.Size(714, 381)
        Me.TabControlNC1.TabIndex = 171
        Me.TabControlNC1.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel_ListCondition)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = Charting.StringTable2.GetText(36579)
        Me.TabPage1.Size = New System.Drawing.Size(706, 352)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = Charting.StringTable2.GetText(132502)
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Panel_ListCondition
        '
        Me.Panel_ListCondition.Controls.Add(Me.LabelNC6)
        Me.Panel_ListCondition.Controls.Add(Me.SpinBox_NumListCols)
        Me.Panel_ListCondition.Controls.Add(Me.Heading_ListCondition)
        Me.Panel_ListCondition.Controls.Add(Me.Label_ValNotInDatabase)
        Me.Panel_ListCondition.Controls.Add(Me.Btn_ListAddValues)
        Me.Panel_ListCondition.Controls.Add(Me.Btn_ListSelectAll)
        Me.Panel_ListCondition.Controls.Add(Me.CheckedListBox1)
        Me.Panel_ListCondition.Controls.Add(Me.Btn_ListClearAll)
        Me.Panel_ListCondition.Controls.Add(Me.RB_ListEq)
        Me.Panel_ListCondition.Controls.Add(Me.RB_ListNotEq)
        Me.Panel_ListCondition.Controls.Add(Me.Label_ListVar)
        Me.Panel_ListCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_ListCondition.Location = New System.Drawing.Point(0, 0)
        Me.Panel_ListCondition.Name = Charting.StringTable2.GetText(178322)
        Me.Panel_ListCondition.Size = New System.Drawing.Size(706, 352)
        Me.Panel_ListCondition.TabIndex = 20
        '
        'LabelNC6
        '
        Me.LabelNC6.AutoSize = True
        Me.LabelNC6.Location = New System.Drawing.Point(2, 312)
        Me.LabelNC6.Name = Charting.StringTable2.GetText(2587)
        Me.LabelNC6.Size = New System.Drawing.Size(120, 16)
        Me.LabelNC6.TabIndex = 178
        Me.LabelNC6.Text = Charting.StringTable2.GetText(178361)
        '
        'SpinBox_NumListCols
        '
        Me.SpinBox_NumListCols.Location = New System.Drawing.Point(128, 310)
        Me.SpinBox_NumListCols.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.SpinBox_NumListCols.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.SpinBox_NumListCols.Name = Charting.StringTable2.GetText(178398)
        Me.SpinBox_NumListCols.Size = New System.Drawing.Size(46, 24)
        Me.SpinBox_NumListCols.TabIndex = 27
        Me.SpinBox_NumListCols.Tag = Charting.StringTable2.GetText(178437)
        Me.SpinBox_NumListCols.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Heading_ListCondition
        '
        Me.Heading_ListCondition.Dock = System.Windows.Forms.DockStyle.Top
        Me.Heading_ListCondition.LabelText = Charting.StringTable2.GetText(178444)
        Me.Heading_ListCondition.Location = New System.Drawing.Point(0, 0)
        Me.Heading_ListCondition.Name = Charting.StringTable2.GetText(178473)
        Me.Heading_ListCondition.Size = New System.Drawing.Size(706, 21)
        Me.Heading_ListCondition.TabIndex = 166
        '
        'Label_ValNotInDatabase
        '
        Me.Label_ValNotInDatabase.AutoSize = True
        Me.Label_ValNotInDatabase.Location = New System.Drawing.Point(425, 310)
        Me.Label_ValNotInDatabase.Margin = New System.Windows.Forms.Padding(0)
        Me.Label_ValNotInDatabase.Name = Charting.StringTable2.GetText(178516)
        Me.Label_ValNotInDatabase.Size = New System.Drawing.Size(182, 16)
        Me.Label_ValNotInDatabase.TabIndex = 165
        Me.Label_ValNotInDatabase.Text = Charting.StringTable2.GetText(178561)
        '
        'Btn_ListAddValues
        '
        Me.Btn_ListAddValues.Location = New System.Drawing.Point(618, 154)
        Me.Btn_ListAddValues.Name = Charting.StringTable2.GetText(178628)
        Me.Btn_ListAddValues.Size = New System.Drawing.Size(87, 35)
        Me.Btn_ListAddValues.TabIndex = 26
        Me.Btn_ListAddValues.Tag = Charting.StringTable2.GetText(178663)
        Me.Btn_ListAddValues.Text = Charting.StringTable2.GetText(178670)
        Me.Btn_ListAddValues.UseVisualStyleBackColor = True
        '
        'Btn_ListSelectAll
        '
        Me.Btn_ListSelectAll.Location = New System.Drawing.Point(618, 50)
        Me.Btn_ListSelectAll.Name = Charting.StringTable2.GetText(178693)
        Me.Btn_ListSelectAll.Size = New System.Drawing.Size(87, 35)
        Me.Btn_ListSelectAll.TabIndex = 24
        Me.Btn_ListSelectAll.Tag = Charting.StringTable2.GetText(178728)
        Me.Btn_ListSelectAll.Text = Charting.StringTable2.GetText(178735)
        Me.Btn_ListSelectAll.UseVisualStyleBackColor = True
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.BackColor = System.Drawing.Color.White
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 7.6!)
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Location = New System.Drawing.Point(5, 51)
        Me.CheckedListBox1.MultiColumn = True
        Me.CheckedListBox1.Name = Charting.StringTable2.GetText(178758)
        Me.CheckedListBox1.Size = New System.Drawing.Size(607, 256)
        Me.CheckedListBox1.TabIndex = 23
        Me.CheckedListBox1.Tag = Charting.StringTable2.GetText(178789)
        '
        'Btn_ListClearAll
        '
        Me.Btn_ListClearAll.Location = New System.Drawing.Point(618, 91)
        Me.Btn_ListClearAll.Name = Charting.StringTable2.GetText(178796)
        Me.Btn_ListClearAll.Size = New System.Drawing.Size(87, 35)
        Me.Btn_ListClearAll.TabIndex = 25
        Me.Btn_ListClearAll.Tag = Charting.StringTable2.GetText(178829)
        Me.Btn_ListClearAll.Text = Charting.StringTable2.GetText(178836)
        Me.Btn_ListClearAll.UseVisualStyleBackColor = True
        '
        'RB_ListEq
        '
        Me.RB_ListEq.AutoSize = True
        Me.RB_ListEq.Checked = True
        Me.RB_ListEq.Location = New System.Drawing.Point(204, 29)
        Me.RB_ListEq.Name = Charting.StringTable2.GetText(178857)
        Me.RB_ListEq.Size = New System.Drawing.Size(79, 20)
        Me.RB_ListEq.TabIndex = 21
        Me.RB_ListEq.TabStop = True
        Me.RB_ListEq.Tag = Charting.StringTable2.GetText(178876)
        Me.RB_ListEq.Text = Charting.StringTable2.GetText(178883)
        Me.RB_ListEq.UseVisualStyleBackColor = True
        '
        'RB_ListNotEq
        '
        Me.RB_ListNotEq.AutoSize = True
        Me.RB_ListNotEq.Location = New System.Drawing.Point(289, 29)
        Me.RB_ListNotEq.Name = Charting.StringTable2.GetText(178900)
        Me.RB_ListNotEq.Size = New System.Drawing.Size(107, 20)
        Me.RB_ListNotEq.TabIndex = 22
        Me.RB_ListNotEq.Tag = Charting.StringTable2.GetText(178876)
        Me.RB_ListNotEq.Text = Charting.StringTable2.GetText(178925)
        Me.RB_ListNotEq.UseVisualStyleBackColor = True
        '
        'Label_ListVar
        '
        Me.Label_ListVar.AutoSize = True
        Me.Label_ListVar.Location = New System.Drawing.Point(2, 31)
        Me.Label_ListVar.Name = Charting.StringTable2.GetText(178952)
        Me.Label_ListVar.Size = New System.Drawing.Size(196, 16)
        Me.Label_ListVar.TabIndex = 177
        Me.Label_ListVar.Text = Charting.StringTable2.GetText(178979)
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Panel_RangeCondition)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Name = Charting.StringTable2.GetText(37777)
        Me.TabPage2.Size = New System.Drawing.Size(706, 352)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = Charting.StringTable2.GetText(179036)
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Panel_RangeCondition
        '
        Me.Panel_RangeCondition.Controls.Add(Me.LabelNC7)
        Me.Panel_RangeCondition.Controls.Add(Me.RB_RangeAnd)
        Me.Panel_RangeCondition.Controls.Add(Me.RB_RangeOr)
        Me.Panel_RangeCondition.Controls.Add(Me.Btn_RangeValFunction2)
        Me.Panel_RangeCondition.Controls.Add(Me.ComboBox_RangeVal2)
        Me.Panel_RangeCondition.Controls.Add(Me.ComboBox_RangeLogic2)
        Me.Panel_RangeCondition.Controls.Add(Me.Label_RangeVar)
        Me.Panel_RangeCondition.Controls.Add(Me.ComboBox_RangeLogic1)
        Me.Panel_RangeCondition.Controls.Add(Me.Btn_RangeValFunction1)
        Me.Panel_RangeCondition.Controls.Add(Me.ComboBox_RangeVal1)
        Me.Panel_RangeCondition.Controls.Add(Me.Heading_RangeCondition)
        Me.Panel_RangeCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_RangeCondition.Location = New System.Drawing.Point(0, 0)
        Me.Panel_RangeCondition.Name = Charting.StringTable2.GetText(179047)
        Me.Panel_RangeCondition.Size = New System.Drawing.Size(706, 352)
        Me.Panel_RangeCondition.TabIndex = 30
        '
        'LabelNC7
        '
        Me.LabelNC7.AutoSize = True
        Me.LabelNC7.ForeColor = System.Drawing.Color.DimGray
        Me.LabelNC7.Location = New System.Drawing.Point(466, 110)
        Me.LabelNC7.Name = Charting.StringTable2.GetText(2567)
        Me.LabelNC7.Size = New System.Drawing.Size(63, 16)
        Me.LabelNC7.TabIndex = 179
        Me.LabelNC7.Text = Charting.StringTable2.GetText(179088)
        '
        'RB_RangeAnd
        '
        Me.RB_RangeAnd.AutoSize = True
        Me.RB_RangeAnd.Checked = True
        Me.RB_RangeAnd.Location = New System.Drawing.Point(61, 81)
        Me.RB_RangeAnd.Name = Charting.StringTable2.GetText(179109)
        Me.RB_RangeAnd.Size = New System.Drawing.Size(51, 20)
        Me.RB_RangeAnd.TabIndex = 34
        Me.RB_RangeAnd.TabStop = True
        Me.RB_RangeAnd.Tag = Charting.StringTable2.GetText(179132)
        Me.RB_RangeAnd.Text = Charting.StringTable2.GetText(179139)
        Me.RB_RangeAnd.UseVisualStyleBackColor = True
        '
        'RB_RangeOr
        '
        Me.RB_RangeOr.AutoSize = True
        Me.RB_RangeOr.Location = New System.Drawing.Point(118, 81)
        Me.RB_RangeOr.Name = Charting.StringTable2.GetText(179146)
        Me.RB_RangeOr.Size = New System.Drawing.Size(43, 20)
        Me.RB_RangeOr.TabIndex = 35
        Me.RB_RangeOr.Tag = Charting.StringTable2.GetText(179132)
        Me.RB_RangeOr.Text = Charting.StringTable2.GetText(179167)
        Me.RB_RangeOr.UseVisualStyleBackColor = True
        '
        'Btn_RangeValFunction2
        '
        Me.Btn_RangeValFunction2.Image = Charting.ImageResources.Data_Transformation
        Me.Btn_RangeValFunction2.Location = New System.Drawing.Point(434, 106)
        Me.Btn_RangeValFunction2.Name = Charting.StringTable2.GetText(179172)
        Me.Btn_RangeValFunction2.Size = New System.Drawing.Size(26, 26)
        Me.Btn_RangeValFunction2.TabIndex = 38
        Me.Btn_RangeValFunction2.Tag = Charting.StringTable2.GetText(179215)
        Me.Btn_RangeValFunction2.UseVisualStyleBackColor = True
        '
        'ComboBox_RangeVal2
        '
        Me.ComboBox_RangeVal2.BackColor = System.Drawing.Color.White
        Me.ComboBox_RangeVal2.FormattingEnabled = True
        Me.ComboBox_RangeVal2.Location = New System.Drawing.Point(228, 107)
        Me.ComboBox_RangeVal2.Name = Charting.StringTable2.GetText(179222)
        Me.ComboBox_RangeVal2.Size = New System.Drawing.Size(203, 24)
        Me.ComboBox_RangeVal2.TabIndex = 37
        Me.ComboBox_RangeVal2.Tag = Charting.StringTable2.GetText(179259)
        '
        'ComboBox_RangeLogic2
        '
        Me.ComboBox_RangeLogic2.BackColor = System.Drawing.Color.White
        Me.ComboBox_RangeLogic2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_RangeLogic2.FormattingEnabled = True
        Me.ComboBox_RangeLogic2.Items.AddRange(New Object() {Charting.StringTable2.GetText(179266), Charting.StringTable2.GetText(179293), Charting.StringTable2.GetText(179346), Charting.StringTable2.GetText(179371), Charting.StringTable2.GetText(179406), Charting.StringTable2.GetText(179439)})
        Me.ComboBox_RangeLogic2.Location = New System.Drawing.Point(5, 107)
        Me.ComboBox_RangeLogic2.Name = Charting.StringTable2.GetText(179498)
        Me.ComboBox_RangeLogic2.Size = New System.Drawing.Size(217, 24)
        Me.ComboBox_RangeLogic2.TabIndex = 36
        Me.ComboBox_RangeLogic2.Tag = Charting.StringTable2.GetText(179539)
        '
        'Label_RangeVar
        '
        Me.Label_RangeVar.AutoSize = True
        Me.Label_RangeVar.Location = New System.Drawing.Point(2, 31)
        Me.Label_RangeVar.Name = Charting.StringTable2.GetText(179546)
        Me.Label_RangeVar.Size = New System.Drawing.Size(201, 16)
        Me.Label_RangeVar.TabIndex = 176
        Me.Label_RangeVar.Text = Charting.StringTable2.GetText(179575)
        '
        'ComboBox_RangeLogic1
        '
        Me.ComboBox_RangeLogic1.BackColor = System.Drawing.Color.White
        Me.ComboBox_RangeLogic1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_RangeLogic1.FormattingEnabled = True
        Me.ComboBox_RangeLogic1.Items.AddRange(New Object() {Charting.StringTable2.GetText(179266), Charting.StringTable2.GetText(179293), Charting.StringTable2.GetText(179346), Charting.StringTable2.GetText(179371), Charting.StringTable2.GetText(179406), Charting.StringTable2.GetText(179439)})
        Me.ComboBox_RangeLogic1.Location = New System.Drawing.Point(5, 51)
        Me.ComboBox_RangeLogic1.Name = Charting.StringTable2.GetText(179634)
        Me.ComboBox_RangeLogic1.Size = New System.Drawing.Size(217, 24)
        Me.ComboBox_RangeLogic1.TabIndex = 31
        Me.ComboBox_RangeLogic1.Tag = Charting.StringTable2.GetText(179539)
        '
        'Btn_RangeValFunction1
        '
        Me.Btn_RangeValFunction1.Image = Charting.ImageResources.Data_Transformation
        Me.Btn_RangeValFunction1.Location = New System.Drawing.Point(434, 50)
        Me.Btn_RangeValFunction1.Name = Charting.StringTable2.GetText(179675)
        Me.Btn_RangeValFunction1.Size = New System.Drawing.Size(26, 26)
        Me.Btn_RangeValFunction1.TabIndex = 33
        Me.Btn_RangeValFunction1.Tag = Charting.StringTable2.GetText(179215)
        Me.Btn_RangeValFunction1.UseVisualStyleBackColor = True
        '
        'ComboBox_RangeVal1
        '
        Me.ComboBox_RangeVal1.BackColor = System.Drawing.Color.White
        Me.ComboBox_RangeVal1.FormattingEnabled = True
        Me.ComboBox_RangeVal1.Location = New System.Drawing.Point(228, 51)
        Me.ComboBox_RangeVal1.Name = Charting.StringTable2.GetText(179718)
        Me.ComboBox_RangeVal1.Size = New System.Drawing.Size(203, 24)
        Me.ComboBox_RangeVal1.TabIndex = 32
        Me.ComboBox_RangeVal1.Tag = Charting.StringTable2.GetText(179259)
        '
        'Heading_RangeCondition
        '
        Me.Heading_RangeCondition.Dock = System.Windows.Forms.DockStyle.Top
        Me.Heading_RangeCondition.LabelText = Charting.StringTable2.GetText(179755)
        Me.Heading_RangeCondition.Location = New System.Drawing.Point(0, 0)
        Me.Heading_RangeCondition.Name = Charting.StringTable2.GetText(179786)
        Me.Heading_RangeCondition.Size = New System.Drawing.Size(706, 21)
        Me.Heading_RangeCondition.TabIndex = 167
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Panel_AdvancedCondition)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Name = Charting.StringTable2.GetText(108843)
        Me.TabPage3.Size = New System.Drawing.Size(706, 352)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = Charting.StringTable2.GetText(179831)
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Panel_AdvancedCondition
        '
        Me.Panel_AdvancedCondition.Controls.Add(Me.PanelCurvedNC1)
        Me.Panel_AdvancedCondition.Controls.Add(Me.Btn_Reset)
        Me.Panel_AdvancedCondition.Controls.Add(Me.Btn_Clear)
        Me.Panel_AdvancedCondition.Controls.Add(Me.PanelCurvedNC3)
        Me.Panel_AdvancedCondition.Controls.Add(Me.Btn_InsertVariable)
        Me.Panel_AdvancedCondition.Controls.Add(Me.PanelBlueBorder2)
        Me.Panel_AdvancedCondition.Controls.Add(Me.Heading_AdvancedCondition)
        Me.Panel_AdvancedCondition.Controls.Add(Me.Label_AdvancedCondition)
        Me.Panel_AdvancedCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_AdvancedCondition.Location = New System.Drawing.Point(0, 0)
        Me.Panel_AdvancedCondition.Name = Charting.StringTable2.GetText(179846)
        Me.Panel_AdvancedCondition.Size = New System.Drawing.Size(706, 352)
        Me.Panel_AdvancedCondition.TabIndex = 40
        Me.Panel_AdvancedCondition.Visible = False
        '
        'PanelCurvedNC1
        '
        Me.PanelCurvedNC1.BackColor = System.Drawing.Color.Gainsboro
        Me.PanelCurvedNC1.BorderColor = System.Drawing.Color.Gray
        Me.PanelCurvedNC1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_gt)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_eq)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_lt)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_gte)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_pwr)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_OR3)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_function)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_ne)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_lte)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_AND3)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_OR2)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_quotes)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_parenth)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_plus)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_div)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_mult)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_AND2)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_AND1)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_OR1)
        Me.PanelCurvedNC1.Controls.Add(Me.Btn_minus)
        Me.PanelCurvedNC1.Curvature = 3
        Me.PanelCurvedNC1.Location = New System.Drawing.Point(508, 115)
        Me.PanelCurvedNC1.Margin = New System.Windows.Forms.Padding(3, 3, 3, 25)
        Me.PanelCurvedNC1.Name = Charting.StringTable2.GetText(179893)
        Me.PanelCurvedNC1.Size = New System.Drawing.Size(193, 230)
        Me.PanelCurvedNC1.TabIndex = 47
        '
        'Btn_gt
        '
        Me.Btn_gt.Location = New System.Drawing.Point(41, 78)
        Me.Btn_gt.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_gt.Name = Charting.StringTable2.GetText(179922)
        Me.Btn_gt.Size = New System.Drawing.Size(37, 37)
        Me.Btn_gt.TabIndex = 11
        Me.Btn_gt.Tag = Charting.StringTable2.GetText(179935)
        Me.Btn_gt.Text = Charting.StringTable2.GetText(179942)
        Me.ToolTipNC1.SetToolTip(Me.Btn_gt, Charting.StringTable2.GetText(179945))
        Me.Btn_gt.UseVisualStyleBackColor = True
        '
        'Btn_eq
        '
        Me.Btn_eq.Location = New System.Drawing.Point(4, 4)
        Me.Btn_eq.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_eq.Name = Charting.StringTable2.GetText(179996)
        Me.Btn_eq.Size = New System.Drawing.Size(37, 37)
        Me.Btn_eq.TabIndex = 1
        Me.Btn_eq.Tag = Charting.StringTable2.GetText(180009)
        Me.Btn_eq.Text = Charting.StringTable2.GetText(180016)
        Me.ToolTipNC1.SetToolTip(Me.Btn_eq, Charting.StringTable2.GetText(180019))
        Me.Btn_eq.UseVisualStyleBackColor = True
        '
        'Btn_lt
        '
        Me.Btn_lt.Location = New System.Drawing.Point(4, 78)
        Me.Btn_lt.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_lt.Name = Charting.StringTable2.GetText(180038)
        Me.Btn_lt.Size = New System.Drawing.Size(37, 37)
        Me.Btn_lt.TabIndex = 10
        Me.Btn_lt.Tag = Charting.StringTable2.GetText(180051)
        Me.Btn_lt.Text = Charting.StringTable2.GetText(180058)
        Me.ToolTipNC1.SetToolTip(Me.Btn_lt, Charting.StringTable2.GetText(178883))
        Me.Btn_lt.UseVisualStyleBackColor = True
        '
        'Btn_gte
        '
        Me.Btn_gte.Location = New System.Drawing.Point(41, 41)
        Me.Btn_gte.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_gte.Name = Charting.StringTable2.GetText(180061)
        Me.Btn_gte.Size = New System.Drawing.Size(37, 37)
        Me.Btn_gte.TabIndex = 6
        Me.Btn_gte.Tag = Charting.StringTable2.GetText(180076)
        Me.Btn_gte.Text = Charting.StringTable2.GetText(180083)
        Me.ToolTipNC1.SetToolTip(Me.Btn_gte, Charting.StringTable2.GetText(180086))
        Me.Btn_gte.UseVisualStyleBackColor = True
        '
        'Btn_pwr
        '
        Me.Btn_pwr.Location = New System.Drawing.Point(152, 41)
        Me.Btn_pwr.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_pwr.Name = Charting.StringTable2.GetText(180161)
        Me.Btn_pwr.Size = New System.Drawing.Size(37, 37)
        Me.Btn_pwr.TabIndex = 9
        Me.Btn_pwr.Tag = Charting.StringTable2.GetText(180176)
        Me.Btn_pwr.Text = Charting.StringTable2.GetText(180183)
        Me.ToolTipNC1.SetToolTip(Me.Btn_pwr, Charting.StringTable2.GetText(180186))
        Me.Btn_pwr.UseVisualStyleBackColor = True
        '
        'Btn_OR3
        '
        Me.Btn_OR3.Location = New System.Drawing.Point(97, 189)
        Me.Btn_OR3.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_OR3.Name = Charting.StringTable2.GetText(180217)
        Me.Btn_OR3.Size = New System.Drawing.Size(92, 37)
        Me.Btn_OR3.TabIndex = 20
        Me.Btn_OR3.Tag = Charting.StringTable2.GetText(180232)
        Me.Btn_OR3.Text = Charting.StringTable2.GetText(180239)
        Me.ToolTipNC1.SetToolTip(Me.Btn_OR3, Charting.StringTable2.GetText(180262))
        Me.Btn_OR3.UseVisualStyleBackColor = True
        '
        'Btn_function
        '
        Me.Btn_function.Image = Charting.ImageResources.Data_Transformation
        Me.Btn_function.Location = New System.Drawing.Point(152, 78)
        Me.Btn_function.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_function.Name = Charting.StringTable2.GetText(180416)
        Me.Btn_function.Size = New System.Drawing.Size(37, 37)
        Me.Btn_function.TabIndex = 14
        Me.Btn_function.Tag = Charting.StringTable2.GetText(180441)
        Me.ToolTipNC1.SetToolTip(Me.Btn_function, Charting.StringTable2.GetText(180448))
        Me.Btn_function.UseVisualStyleBackColor = True
        '
        'Btn_ne
        '
        Me.Btn_ne.Location = New System.Drawing.Point(41, 4)
        Me.Btn_ne.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_ne.Name = Charting.StringTable2.GetText(180499)
        Me.Btn_ne.Size = New System.Drawing.Size(37, 37)
        Me.Btn_ne.TabIndex = 2
        Me.Btn_ne.Tag = Charting.StringTable2.GetText(180512)
        Me.Btn_ne.Text = Charting.StringTable2.GetText(180519)
        Me.ToolTipNC1.SetToolTip(Me.Btn_ne, Charting.StringTable2.GetText(180522))
        Me.Btn_ne.UseVisualStyleBackColor = True
        '
        'Btn_lte
        '
        Me.Btn_lte.Location = New System.Drawing.Point(4, 41)
        Me.Btn_lte.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_lte.Name = Charting.StringTable2.GetText(180547)
        Me.Btn_lte.Size = New System.Drawing.Size(37, 37)
        Me.Btn_lte.TabIndex = 5
        Me.Btn_lte.Tag = Charting.StringTable2.GetText(180562)
        Me.Btn_lte.Text = Charting.StringTable2.GetText(180569)
        Me.ToolTipNC1.SetToolTip(Me.Btn_lte, Charting.StringTable2.GetText(180572))
        Me.Btn_lte.UseVisualStyleBackColor = True
        '
        'Btn_AND3
        '
        Me.Btn_AND3.Location = New System.Drawing.Point(4, 189)
        Me.Btn_AND3.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_AND3.Name = Charting.StringTable2.GetText(180641)
        Me.Btn_AND3.Size = New System.Drawing.Size(93, 37)
        Me.Btn_AND3.TabIndex = 19
        Me.Btn_AND3.Tag = Charting.StringTable2.GetText(180658)
        Me.Btn_AND3.Text = Charting.StringTable2.GetText(180665)
        Me.ToolTipNC1.SetToolTip(Me.Btn_AND3, Charting.StringTable2.GetText(180690))
        Me.Btn_AND3.UseVisualStyleBackColor = True
        '
        'Btn_OR2
        '
        Me.Btn_OR2.Location = New System.Drawing.Point(97, 152)
        Me.Btn_OR2.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_OR2.Name = Charting.StringTable2.GetText(180846)
        Me.Btn_OR2.Size = New System.Drawing.Size(92, 37)
        Me.Btn_OR2.TabIndex = 18
        Me.Btn_OR2.Tag = Charting.StringTable2.GetText(180861)
        Me.Btn_OR2.Text = Charting.StringTable2.GetText(180868)
        Me.ToolTipNC1.SetToolTip(Me.Btn_OR2, Charting.StringTable2.GetText(180881))
        Me.Btn_OR2.UseVisualStyleBackColor = True
        '
        'Btn_quotes
        '
        Me.Btn_quotes.Location = New System.Drawing.Point(78, 78)
        Me.Btn_quotes.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_quotes.Name = Charting.StringTable2.GetText(180976)
        Me.Btn_quotes.Size = New System.Drawing.Size(37, 37)
        Me.Btn_quotes.TabIndex = 12
        Me.Btn_quotes.Tag = Charting.StringTable2.GetText(180997)
        Me.Btn_quotes.Text = Charting.StringTable2.GetText(181004)
        Me.ToolTipNC1.SetToolTip(Me.Btn_quotes, Charting.StringTable2.GetText(181011))
        Me.Btn_quotes.UseVisualStyleBackColor = True
        '
        'Btn_parenth
        '
        Me.Btn_parenth.Location = New System.Drawing.Point(115, 78)
        Me.Btn_parenth.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_parenth.Name = Charting.StringTable2.GetText(181098)
        Me.Btn_parenth.Size = New System.Drawing.Size(37, 37)
        Me.Btn_parenth.TabIndex = 13
        Me.Btn_parenth.Tag = Charting.StringTable2.GetText(181121)
        Me.Btn_parenth.Text = Charting.StringTable2.GetText(181128)
        Me.ToolTipNC1.SetToolTip(Me.Btn_parenth, Charting.StringTable2.GetText(181135))
        Me.Btn_parenth.UseVisualStyleBackColor = True
        '
        'Btn_plus
        '
        Me.Btn_plus.Location = New System.Drawing.Point(78, 4)
        Me.Btn_plus.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_plus.Name = Charting.StringTable2.GetText(181218)
        Me.Btn_plus.Size = New System.Drawing.Size(74, 37)
        Me.Btn_plus.TabIndex = 3
        Me.Btn_plus.Tag = Charting.StringTable2.GetText(181235)
        Me.Btn_plus.Text = Charting.StringTable2.GetText(181242)
        Me.ToolTipNC1.SetToolTip(Me.Btn_plus, Charting.StringTable2.GetText(181245))
        Me.Btn_plus.UseVisualStyleBackColor = True
        '
        'Btn_div
        '
        Me.Btn_div.Location = New System.Drawing.Point(115, 41)
        Me.Btn_div.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_div.Name = Charting.StringTable2.GetText(181254)
        Me.Btn_div.Size = New System.Drawing.Size(37, 37)
        Me.Btn_div.TabIndex = 8
        Me.Btn_div.Tag = Charting.StringTable2.GetText(181269)
        Me.Btn_div.Text = Charting.StringTable2.GetText(175667)
        Me.ToolTipNC1.SetToolTip(Me.Btn_div, Charting.StringTable2.GetText(181276))
        Me.Btn_div.UseVisualStyleBackColor = True
        '
        'Btn_mult
        '
        Me.Btn_mult.Location = New System.Drawing.Point(78, 41)
        Me.Btn_mult.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_mult.Name = Charting.StringTable2.GetText(181289)
        Me.Btn_mult.Size = New System.Drawing.Size(37, 37)
        Me.Btn_mult.TabIndex = 7
        Me.Btn_mult.Tag = Charting.StringTable2.GetText(181306)
        Me.Btn_mult.Text = Charting.StringTable2.GetText(181313)
        Me.ToolTipNC1.SetToolTip(Me.Btn_mult, Charting.StringTable2.GetText(181316))
        Me.Btn_mult.UseVisualStyleBackColor = True
        '
        'Btn_AND2
        '
        Me.Btn_AND2.Location = New System.Drawing.Point(4, 152)
        Me.Btn_AND2.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_AND2.Name = Charting.StringTable2.GetText(181333)
        Me.Btn_AND2.Size = New System.Drawing.Size(93, 37)
        Me.Btn_AND2.TabIndex = 17
        Me.Btn_AND2.Tag = Charting.StringTable2.GetText(181350)
        Me.Btn_AND2.Text = Charting.StringTable2.GetText(181357)
        Me.ToolTipNC1.SetToolTip(Me.Btn_AND2, Charting.StringTable2.GetText(181372))
        Me.Btn_AND2.UseVisualStyleBackColor = True
        '
        'Btn_AND1
        '
        Me.Btn_AND1.Location = New System.Drawing.Point(4, 115)
        Me.Btn_AND1.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_AND1.Name = Charting.StringTable2.GetText(181469)
        Me.Btn_AND1.Size = New System.Drawing.Size(93, 37)
        Me.Btn_AND1.TabIndex = 15
        Me.Btn_AND1.Tag = Charting.StringTable2.GetText(181486)
        Me.Btn_AND1.Text = Charting.StringTable2.GetText(181493)
        Me.ToolTipNC1.SetToolTip(Me.Btn_AND1, Charting.StringTable2.GetText(181500))
        Me.Btn_AND1.UseVisualStyleBackColor = True
        '
        'Btn_OR1
        '
        Me.Btn_OR1.Location = New System.Drawing.Point(97, 115)
        Me.Btn_OR1.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_OR1.Name = Charting.StringTable2.GetText(181569)
        Me.Btn_OR1.Size = New System.Drawing.Size(92, 37)
        Me.Btn_OR1.TabIndex = 16
        Me.Btn_OR1.Tag = Charting.StringTable2.GetText(181584)
        Me.Btn_OR1.Text = Charting.StringTable2.GetText(181591)
        Me.ToolTipNC1.SetToolTip(Me.Btn_OR1, Charting.StringTable2.GetText(181596))
        Me.Btn_OR1.UseVisualStyleBackColor = True
        '
        'Btn_minus
        '
        Me.Btn_minus.Location = New System.Drawing.Point(152, 4)
        Me.Btn_minus.Margin = New System.Windows.Forms.Padding(0)
        Me.Btn_minus.Name = Charting.StringTable2.GetText(181663)
        Me.Btn_minus.Size = New System.Drawing.Size(37, 37)
        Me.Btn_minus.TabIndex = 4
        Me.Btn_minus.Tag = Charting.StringTable2.GetText(181682)
        Me.Btn_minus.Text = Charting.StringTable2.GetText(171998)
        Me.ToolTipNC1.SetToolTip(Me.Btn_minus, Charting.StringTable2.GetText(181689))
        Me.Btn_minus.UseVisualStyleBackColor = True
        '
        'Btn_Reset
        '
        Me.Btn_Reset.Location = New System.Drawing.Point(631, 24)
        Me.Btn_Reset.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Reset.Name = Charting.StringTable2.GetText(181700)
        Me.Btn_Reset.Size = New System.Drawing.Size(71, 25)
        Me.Btn_Reset.TabIndex = 44
        Me.Btn_Reset.Tag = Charting.StringTable2.GetText(181719)
        Me.Btn_Reset.Text = Charting.StringTable2.GetText(181726)
        Me.Btn_Reset.UseVisualStyleBackColor = True
        '
        'Btn_Clear
        '
        Me.Btn_Clear.Location = New System.Drawing.Point(559, 24)
        Me.Btn_Clear.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Clear.Name = Charting.StringTable2.GetText(181739)
        Me.Btn_Clear.Size = New System.Drawing.Size(71, 25)
        Me.Btn_Clear.TabIndex = 43
        Me.Btn_Clear.Tag = Charting.StringTable2.GetText(181758)
        Me.Btn_Clear.Text = Charting.StringTable2.GetText(181765)
        Me.Btn_Clear.UseVisualStyleBackColor = True
        '
        'PanelCurvedNC3
        '
        Me.PanelCurvedNC3.BackColor = System.Drawing.Color.Gainsboro
        Me.PanelCurvedNC3.BorderColor = System.Drawing.Color.Gray
        Me.PanelCurvedNC3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCurvedNC3.Controls.Add(Me.LabelNC4)
        Me.PanelCurvedNC3.Controls.Add(Me.SpinBox_NumVarCols)
        Me.PanelCurvedNC3.Controls.Add(Me.LabelNC2)
        Me.PanelCurvedNC3.Controls.Add(Me.ListBox_Variables)
        Me.PanelCurvedNC3.Controls.Add(Me.CB_Sorted)
        Me.PanelCurvedNC3.Controls.Add(Me.LabelNC1)
        Me.PanelCurvedNC3.Curvature = 3
        Me.PanelCurvedNC3.Location = New System.Drawing.Point(5, 151)
        Me.PanelCurvedNC3.Margin = New System.Windows.Forms.Padding(3, 3, 3, 25)
        Me.PanelCurvedNC3.Name = Charting.StringTable2.GetText(181778)
        Me.PanelCurvedNC3.Size = New System.Drawing.Size(493, 194)
        Me.PanelCurvedNC3.TabIndex = 45
        '
        'LabelNC4
        '
        Me.LabelNC4.AutoSize = True
        Me.LabelNC4.Location = New System.Drawing.Point(5, 162)
        Me.LabelNC4.Name = Charting.StringTable2.GetText(2607)
        Me.LabelNC4.Size = New System.Drawing.Size(143, 16)
        Me.LabelNC4.TabIndex = 44
        Me.LabelNC4.Text = Charting.StringTable2.GetText(181807)
        '
        'SpinBox_NumVarCols
        '
        Me.SpinBox_NumVarCols.Location = New System.Drawing.Point(154, 160)
        Me.SpinBox_NumVarCols.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.SpinBox_NumVarCols.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.SpinBox_NumVarCols.Name = Charting.StringTable2.GetText(181854)
        Me.SpinBox_NumVarCols.Size = New System.Drawing.Size(46, 24)
        Me.SpinBox_NumVarCols.TabIndex = 2
        Me.SpinBox_NumVarCols.Tag = Charting.StringTable2.GetText(178437)
        Me.SpinBox_NumVarCols.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'LabelNC2
        '
        Me.LabelNC2.AutoSize = True
        Me.LabelNC2.Location = New System.Drawing.Point(5, 5)
        Me.LabelNC2.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC2.Name = Charting.StringTable2.GetText(464)
        Me.LabelNC2.Size = New System.Drawing.Size(62, 16)
        Me.LabelNC2.TabIndex = 8
        Me.LabelNC2.Text = Charting.StringTable2.GetText(121240)
        '
        'ListBox_Variables
        '
        Me.ListBox_Variables.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.ListBox_Variables.FormattingEnabled = True
        Me.ListBox_Variables.ItemHeight = 16
        Me.ListBox_Variables.Location = New System.Drawing.Point(8, 25)
        Me.ListBox_Variables.Margin = New System.Windows.Forms.Padding(5)
        Me.ListBox_Variables.Name = Charting.StringTable2.GetText(181891)
        Me.ListBox_Variables.ScrollAlwaysVisible = True
        Me.ListBox_Variables.Size = New System.Drawing.Size(477, 132)
        Me.ListBox_Variables.TabIndex = 1
        Me.ListBox_Variables.Tag = Charting.StringTable2.GetText(181926)
        '
        'CB_Sorted
        '
        Me.CB_Sorted.AutoSize = True
        Me.CB_Sorted.Location = New System.Drawing.Point(437, 161)
        Me.CB_Sorted.Name = Charting.StringTable2.GetText(181933)
        Me.CB_Sorted.Size = New System.Drawing.Size(54, 20)
        Me.CB_Sorted.TabIndex = 3
        Me.CB_Sorted.Tag = Charting.StringTable2.GetText(181952)
        Me.CB_Sorted.Text = Charting.StringTable2.GetText(181959)
        Me.CB_Sorted.UseVisualStyleBackColor = True
        '
        'LabelNC1
        '
        Me.LabelNC1.AutoSize = True
        Me.LabelNC1.Location = New System.Drawing.Point(310, 162)
        Me.LabelNC1.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC1.Name = Charting.StringTable2.GetText(500)
        Me.LabelNC1.Size = New System.Drawing.Size(115, 16)
        Me.LabelNC1.TabIndex = 43
        Me.LabelNC1.Text = Charting.StringTable2.GetText(181968)
        '
        'Btn_InsertVariable
        '
        Me.Btn_InsertVariable.Image = Charting.ImageResources.Arrow_Up
        Me.Btn_InsertVariable.Location = New System.Drawing.Point(233, 109)
        Me.Btn_InsertVariable.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_InsertVariable.Name = Charting.StringTable2.GetText(182001)
        Me.Btn_InsertVariable.Size = New System.Drawing.Size(36, 36)
        Me.Btn_InsertVariable.TabIndex = 46
        Me.Btn_InsertVariable.Tag = Charting.StringTable2.GetText(182038)
        Me.Btn_InsertVariable.UseVisualStyleBackColor = True
        '
        'PanelBlueBorder2
        '
        Me.PanelBlueBorder2.Controls.Add(Me.TextBox_AdvancedFilter)
        Me.PanelBlueBorder2.Dock = System.Windows.Forms.DockStyle.None
        Me.PanelBlueBorder2.Location = New System.Drawing.Point(5, 51)
        Me.PanelBlueBorder2.Margin = New System.Windows.Forms.Padding(5)
        Me.PanelBlueBorder2.Name = Charting.StringTable2.GetText(7021)
        Me.PanelBlueBorder2.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder2.Size = New System.Drawing.Size(696, 53)
        Me.PanelBlueBorder2.TabIndex = 41
        '
        'TextBox_AdvancedFilter
        '
        Me.TextBox_AdvancedFilter.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox_AdvancedFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox_AdvancedFilter.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 8.0!)
        Me.TextBox_AdvancedFilter.HideSelection = False
        Me.TextBox_AdvancedFilter.Location = New System.Drawing.Point(1, 1)
        Me.TextBox_AdvancedFilter.Margin = New System.Windows.Forms.Padding(5)
        Me.TextBox_AdvancedFilter.Name = Charting.StringTable2.GetText(182045)
        Me.TextBox_AdvancedFilter.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.TextBox_AdvancedFilter.Size = New System.Drawing.Size(694, 51)
        Me.TextBox_AdvancedFilter.TabIndex = 42
        Me.TextBox_AdvancedFilter.Tag = Charting.StringTable2.GetText(182090)
        Me.TextBox_AdvancedFilter.Text = ""
        '
        'Heading_AdvancedCondition
        '
        Me.Heading_AdvancedCondition.Dock = System.Windows.Forms.DockStyle.Top
        Me.Heading_AdvancedCondition.LabelText = Charting.StringTable2.GetText(182097)
        Me.Heading_AdvancedCondition.Location = New System.Drawing.Point(0, 0)
        Me.Heading_AdvancedCondition.Name = Charting.StringTable2.GetText(182134)
        Me.Heading_AdvancedCondition.Size = New System.Drawing.Size(706, 21)
        Me.Heading_AdvancedCondition.TabIndex = 168
        '
        'Label_AdvancedCondition
        '
        Me.Label_AdvancedCondition.AutoSize = True
        Me.Label_AdvancedCondition.Location = New System.Drawing.Point(2, 31)
        Me.Label_AdvancedCondition.Margin = New System.Windows.Forms.Padding(5)
        Me.Label_AdvancedCondition.Name = Charting.StringTable2.GetText(182185)
        Me.Label_AdvancedCondition.Size = New System.Drawing.Size(291, 16)
        Me.Label_AdvancedCondition.TabIndex = 8
        Me.Label_AdvancedCondition.Text = Charting.StringTable2.GetText(182232)
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Panel_NoConditions)
        Me.TabPage4.Location = New System.Drawing.Point(4, 25)
        Me.TabPage4.Name = Charting.StringTable2.GetText(24252)
        Me.TabPage4.Size = New System.Drawing.Size(706, 352)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = Charting.StringTable2.GetText(182329)
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Panel_NoConditions
        '
        Me.Panel_NoConditions.Controls.Add(Me.LabelNC5)
        Me.Panel_NoConditions.Controls.Add(Me.Btn_NewAdvancedCondition2)
        Me.Panel_NoConditions.Controls.Add(Me.Btn_NewListCondition2)
        Me.Panel_NoConditions.Controls.Add(Me.Btn_NewRangeCondition2)
        Me.Panel_NoConditions.Controls.Add(Me.Btn_ImportFilter)
        Me.Panel_NoConditions.Controls.Add(Me.LabelNC8)
        Me.Panel_NoConditions.Controls.Add(Me.LabelNC14)
        Me.Panel_NoConditions.Controls.Add(Me.LabelNC11)
        Me.Panel_NoConditions.Controls.Add(Me.LabelNC10)
        Me.Panel_NoConditions.Controls.Add(Me.Heading_NoConditions)
        Me.Panel_NoConditions.Controls.Add(Me.LabelNC13)
        Me.Panel_NoConditions.Controls.Add(Me.LabelNC12)
        Me.Panel_NoConditions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_NoConditions.Location = New System.Drawing.Point(0, 0)
        Me.Panel_NoConditions.Name = Charting.StringTable2.GetText(182354)
        Me.Panel_NoConditions.Size = New System.Drawing.Size(706, 352)
        Me.Panel_NoConditions.TabIndex = 50
        '
        'LabelNC5
        '
        Me.LabelNC5.AutoSize = True
        Me.LabelNC5.Location = New System.Drawing.Point(8, 72)
        Me.LabelNC5.Name = Charting.StringTable2.GetText(23007)
        Me.LabelNC5.Size = New System.Drawing.Size(162, 16)
        Me.LabelNC5.TabIndex = 176
        Me.LabelNC5.Text = Charting.StringTable2.GetText(182391)
        '
        'Btn_NewAdvancedCondition2
        '
        Me.Btn_NewAdvancedCondition2.Location = New System.Drawing.Point(231, 193)
        Me.Btn_NewAdvancedCondition2.Name = Charting.StringTable2.GetText(182444)
        Me.Btn_NewAdvancedCondition2.Size = New System.Drawing.Size(244, 35)
        Me.Btn_NewAdvancedCondition2.TabIndex = 3
        Me.Btn_NewAdvancedCondition2.Tag = Charting.StringTable2.GetText(182495)
        Me.Btn_NewAdvancedCondition2.Text = Charting.StringTable2.GetText(182502)
        Me.Btn_NewAdvancedCondition2.UseVisualStyleBackColor = True
        '
        'Btn_NewListCondition2
        '
        Me.Btn_NewListCondition2.Location = New System.Drawing.Point(231, 101)
        Me.Btn_NewListCondition2.Name = Charting.StringTable2.GetText(182561)
        Me.Btn_NewListCondition2.Size = New System.Drawing.Size(244, 35)
        Me.Btn_NewListCondition2.TabIndex = 1
        Me.Btn_NewListCondition2.Tag = Charting.StringTable2.GetText(182604)
        Me.Btn_NewListCondition2.Text = Charting.StringTable2.GetText(182611)
        Me.Btn_NewListCondition2.UseVisualStyleBackColor = True
        '
        'Btn_NewRangeCondition2
        '
        Me.Btn_NewRangeCondition2.Location = New System.Drawing.Point(231, 147)
        Me.Btn_NewRangeCondition2.Name = Charting.StringTable2.GetText(182662)
        Me.Btn_NewRangeCondition2.Size = New System.Drawing.Size(244, 35)
        Me.Btn_NewRangeCondition2.TabIndex = 2
        Me.Btn_NewRangeCondition2.Tag = Charting.StringTable2.GetText(182707)
        Me.Btn_NewRangeCondition2.Text = Charting.StringTable2.GetText(182714)
        Me.Btn_NewRangeCondition2.UseVisualStyleBackColor = True
        '
        'Btn_ImportFilter
        '
        Me.Btn_ImportFilter.Location = New System.Drawing.Point(231, 258)
        Me.Btn_ImportFilter.Name = Charting.StringTable2.GetText(182767)
        Me.Btn_ImportFilter.Size = New System.Drawing.Size(244, 35)
        Me.Btn_ImportFilter.TabIndex = 4
        Me.Btn_ImportFilter.Tag = Charting.StringTable2.GetText(182800)
        Me.Btn_ImportFilter.Text = Charting.StringTable2.GetText(182807)
        Me.Btn_ImportFilter.UseVisualStyleBackColor = True
        '
        'LabelNC8
        '
        Me.LabelNC8.AutoSize = True
        Me.LabelNC8.Location = New System.Drawing.Point(8, 317)
        Me.LabelNC8.Name = Charting.StringTable2.GetText(38484)
        Me.LabelNC8.Size = New System.Drawing.Size(160, 16)
        Me.LabelNC8.TabIndex = 173
        Me.LabelNC8.Text = Charting.StringTable2.GetText(182870)
        Me.LabelNC8.Visible = False
        '
        'LabelNC14
        '
        Me.LabelNC14.AutoSize = True
        Me.LabelNC14.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 7.6!, System.Drawing.FontStyle.Bold)
        Me.LabelNC14.Location = New System.Drawing.Point(466, 317)
        Me.LabelNC14.Name = Charting.StringTable2.GetText(19290)
        Me.LabelNC14.Size = New System.Drawing.Size(172, 16)
        Me.LabelNC14.TabIndex = 172
        Me.LabelNC14.Text = Charting.StringTable2.GetText(182925)
        Me.LabelNC14.Visible = False
        '
        'LabelNC11
        '
        Me.LabelNC11.AutoSize = True
        Me.LabelNC11.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 7.6!, System.Drawing.FontStyle.Bold)
        Me.LabelNC11.Location = New System.Drawing.Point(298, 317)
        Me.LabelNC11.Name = Charting.StringTable2.GetText(2464)
        Me.LabelNC11.Size = New System.Drawing.Size(148, 16)
        Me.LabelNC11.TabIndex = 171
        Me.LabelNC11.Text = Charting.StringTable2.GetText(182972)
        Me.LabelNC11.Visible = False
        '
        'LabelNC10
        '
        Me.LabelNC10.AutoSize = True
        Me.LabelNC10.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 7.6!, System.Drawing.FontStyle.Bold)
        Me.LabelNC10.Location = New System.Drawing.Point(168, 317)
        Me.LabelNC10.Name = Charting.StringTable2.GetText(2530)
        Me.LabelNC10.Size = New System.Drawing.Size(130, 16)
        Me.LabelNC10.TabIndex = 170
        Me.LabelNC10.Text = Charting.StringTable2.GetText(183013)
        Me.LabelNC10.Visible = False
        '
        'Heading_NoConditions
        '
        Me.Heading_NoConditions.Dock = System.Windows.Forms.DockStyle.Top
        Me.Heading_NoConditions.LabelText = Charting.StringTable2.GetText(183052)
        Me.Heading_NoConditions.Location = New System.Drawing.Point(0, 0)
        Me.Heading_NoConditions.Name = Charting.StringTable2.GetText(183093)
        Me.Heading_NoConditions.Size = New System.Drawing.Size(706, 21)
        Me.Heading_NoConditions.TabIndex = 169
        '
        'LabelNC13
        '
        Me.LabelNC13.AutoSize = True
        Me.LabelNC13.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelNC13.ForeColor = System.Drawing.Color.Red
        Me.LabelNC13.Location = New System.Drawing.Point(8, 38)
        Me.LabelNC13.Name = Charting.StringTable2.GetText(5419)
        Me.LabelNC13.Size = New System.Drawing.Size(409, 18)
        Me.LabelNC13.TabIndex = 0
        Me.LabelNC13.Text = Charting.StringTable2.GetText(183134)
        '
        'LabelNC12
        '
        Me.LabelNC12.AutoSize = True
        Me.LabelNC12.Location = New System.Drawing.Point(446, 317)
        Me.LabelNC12.Name = Charting.StringTable2.GetText(37149)
        Me.LabelNC12.Size = New System.Drawing.Size(20, 16)
        Me.LabelNC12.TabIndex = 175
        Me.LabelNC12.Text = Charting.StringTable2.GetText(183249)
        Me.LabelNC12.Visible = False
        '
        'LabelNC9
        '
        Me.LabelNC9.AutoSize = True
        Me.LabelNC9.Location = New System.Drawing.Point(7, 109)
        Me.LabelNC9.Name = Charting.StringTable2.GetText(2550)
        Me.LabelNC9.Size = New System.Drawing.Size(105, 16)
        Me.LabelNC9.TabIndex = 40
        Me.LabelNC9.Text = Charting.StringTable2.GetText(183254)
        '
        'Btn_NewAdvancedCondition
        '
        Me.Btn_NewAdvancedCondition.Location = New System.Drawing.Point(546, 209)
        Me.Btn_NewAdvancedCondition.Name = Charting.StringTable2.GetText(183291)
        Me.Btn_NewAdvancedCondition.Size = New System.Drawing.Size(178, 35)
        Me.Btn_NewAdvancedCondition.TabIndex = 13
        Me.Btn_NewAdvancedCondition.Tag = Charting.StringTable2.GetText(182495)
        Me.Btn_NewAdvancedCondition.Text = Charting.StringTable2.GetText(183340)
        Me.Btn_NewAdvancedCondition.UseVisualStyleBackColor = True
        '
        'Label_FilterHeading
        '
        Me.Label_FilterHeading.AutoSize = True
        Me.Label_FilterHeading.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label_FilterHeading.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label_FilterHeading.Location = New System.Drawing.Point(6, 10)
        Me.Label_FilterHeading.Name = Charting.StringTable2.GetText(183387)
        Me.Label_FilterHeading.Size = New System.Drawing.Size(99, 21)
        Me.Label_FilterHeading.TabIndex = 151
        Me.Label_FilterHeading.Text = Charting.StringTable2.GetText(183426)
        '
        'RB_Any
        '
        Me.RB_Any.AutoSize = True
        Me.RB_Any.Location = New System.Drawing.Point(159, 73)
        Me.RB_Any.Name = Charting.StringTable2.GetText(183449)
        Me.RB_Any.Size = New System.Drawing.Size(330, 20)
        Me.RB_Any.TabIndex = 1
        Me.RB_Any.Tag = Charting.StringTable2.GetText(183462)
        Me.RB_Any.Text = Charting.StringTable2.GetText(183469)
        Me.RB_Any.UseVisualStyleBackColor = True
        '
        'ListBox_FilterConditions
        '
        Me.ListBox_FilterConditions.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.ListBox_FilterConditions.FormattingEnabled = True
        Me.ListBox_FilterConditions.ItemHeight = 16
        Me.ListBox_FilterConditions.Location = New System.Drawing.Point(10, 128)
        Me.ListBox_FilterConditions.Margin = New System.Windows.Forms.Padding(3, 3, 3, 15)
        Me.ListBox_FilterConditions.Name = Charting.StringTable2.GetText(183580)
        Me.ListBox_FilterConditions.ScrollAlwaysVisible = True
        Me.ListBox_FilterConditions.Size = New System.Drawing.Size(530, 164)
        Me.ListBox_FilterConditions.TabIndex = 10
        Me.ListBox_FilterConditions.Tag = Charting.StringTable2.GetText(183629)
        '
        'RB_All
        '
        Me.RB_All.AutoSize = True
        Me.RB_All.Checked = True
        Me.RB_All.Location = New System.Drawing.Point(159, 47)
        Me.RB_All.Name = Charting.StringTable2.GetText(183636)
        Me.RB_All.Size = New System.Drawing.Size(252, 20)
        Me.RB_All.TabIndex = 0
        Me.RB_All.TabStop = True
        Me.RB_All.Tag = Charting.StringTable2.GetText(183462)
        Me.RB_All.Text = Charting.StringTable2.GetText(183649)
        Me.RB_All.UseVisualStyleBackColor = True
        '
        'Btn_DeleteCondition
        '
        Me.Btn_DeleteCondition.Location = New System.Drawing.Point(546, 258)
        Me.Btn_DeleteCondition.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.Btn_DeleteCondition.Name = Charting.StringTable2.GetText(183730)
        Me.Btn_DeleteCondition.Size = New System.Drawing.Size(178, 35)
        Me.Btn_DeleteCondition.TabIndex = 14
        Me.Btn_DeleteCondition.Tag = Charting.StringTable2.GetText(183769)
        Me.Btn_DeleteCondition.Text = Charting.StringTable2.GetText(183776)
        Me.Btn_DeleteCondition.UseVisualStyleBackColor = True
        '
        'LabelNC3
        '
        Me.LabelNC3.AutoSize = True
        Me.LabelNC3.Location = New System.Drawing.Point(7, 49)
        Me.LabelNC3.Name = Charting.StringTable2.GetText(1565)
        Me.LabelNC3.Size = New System.Drawing.Size(135, 16)
        Me.LabelNC3.TabIndex = 2
        Me.LabelNC3.Text = Charting.StringTable2.GetText(183791)
        '
        'Btn_NewListCondition
        '
        Me.Btn_NewListCondition.Location = New System.Drawing.Point(546, 127)
        Me.Btn_NewListCondition.Name = Charting.StringTable2.GetText(183836)
        Me.Btn_NewListCondition.Size = New System.Drawing.Size(178, 35)
        Me.Btn_NewListCondition.TabIndex = 11
        Me.Btn_NewListCondition.Tag = Charting.StringTable2.GetText(182604)
        Me.Btn_NewListCondition.Text = Charting.StringTable2.GetText(183877)
        Me.Btn_NewListCondition.UseVisualStyleBackColor = True
        '
        'Btn_NewRangeCondition
        '
        Me.Btn_NewRangeCondition.Location = New System.Drawing.Point(546, 168)
        Me.Btn_NewRangeCondition.Name = Charting.StringTable2.GetText(183916)
        Me.Btn_NewRangeCondition.Size = New System.Drawing.Size(178, 35)
        Me.Btn_NewRangeCondition.TabIndex = 12
        Me.Btn_NewRangeCondition.Tag = Charting.StringTable2.GetText(182707)
        Me.Btn_NewRangeCondition.Text = Charting.StringTable2.GetText(183959)
        Me.Btn_NewRangeCondition.UseVisualStyleBackColor = True
        '
        'PanelBlueBorder3
        '
        Me.PanelBlueBorder3.Controls.Add(Me.Panel_Help)
        Me.PanelBlueBorder3.Location = New System.Drawing.Point(0, 0)
        Me.PanelBlueBorder3.Name = Charting.StringTable2.GetText(43652)
        Me.PanelBlueBorder3.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder3.Size = New System.Drawing.Size(271, 668)
        Me.PanelBlueBorder3.TabIndex = 3
        '
        'Panel_Help
        '
        Me.Panel_Help.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.Panel_Help.Controls.Add(Me.RichTextBox_Notes)
        Me.Panel_Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Help.Location = New System.Drawing.Point(1, 1)
        Me.Panel_Help.Name = Charting.StringTable2.GetText(19905)
        Me.Panel_Help.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel_Help.Size = New System.Drawing.Size(269, 666)
        Me.Panel_Help.TabIndex = 4
        '
        'RichTextBox_Notes
        '
        Me.RichTextBox_Notes.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.RichTextBox_Notes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_Notes.DetectUrls = False
        Me.RichTextBox_Notes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_Notes.Location = New System.Drawing.Point(5, 5)
        Me.RichTextBox_Notes.Name = Charting.StringTable2.GetText(43706)
        Me.RichTextBox_Notes.ReadOnly = True
        Me.RichTextBox_Notes.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RichTextBox_Notes.Size = New System.Drawing.Size(259, 656)
        Me.RichTextBox_Notes.TabIndex = 0
        Me.RichTextBox_Notes.TabStop = False
        Me.RichTextBox_Notes.Text = ""
        '
        'PanelNC112
        '
        Me.PanelNC112.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.PanelNC112.Controls.Add(Me.PanelNC17)
        Me.PanelNC112.Controls.Add(Me.MenuStrip1)
        Me.PanelNC112.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC112.Location = New System.Drawing.Point(5, 0)
        Me.PanelNC112.Name = Charting.StringTable2.GetText(44185)
        Me.PanelNC112.Size = New System.Drawing.Size(1011, 28)
        Me.PanelNC112.TabIndex = 506
        '
        'PanelNC17
        '
        Me.PanelNC17.AutoSize = True
        Me.PanelNC17.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelNC17.Controls.Add(Me.Btn_Video)
        Me.PanelNC17.Controls.Add(Me.Btn_Help)
        Me.PanelNC17.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelNC17.Location = New System.Drawing.Point(959, 0)
        Me.PanelNC17.Name = Charting.StringTable2.GetText(45041)
        Me.PanelNC17.Padding = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.PanelNC17.Size = New System.Drawing.Size(52, 28)
        Me.PanelNC17.TabIndex = 504
        '
        'Btn_Video
        '
        Me.Btn_Video.BackColor = System.Drawing.Color.Transparent
        Me.Btn_Video.Dock = System.Windows.Forms.DockStyle.Right
        Me.Btn_Video.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Btn_Video.FlatAppearance.BorderSize = 0
        Me.Btn_Video.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Btn_Video.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Btn_Video.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Video.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 6.2!)
        Me.Btn_Video.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.Btn_Video.Image = Charting.ImageResources.Video_Small
        Me.Btn_Video.Location = New System.Drawing.Point(0, 1)
        Me.Btn_Video.Name = Charting.StringTable2.GetText(171021)
        Me.Btn_Video.Size = New System.Drawing.Size(26, 26)
        Me.Btn_Video.TabIndex = 1
        Me.Btn_Video.Tag = ""
        Me.Btn_Video.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.BackColor = System.Drawing.Color.Transparent
        Me.Btn_Help.Dock = System.Windows.Forms.DockStyle.Right
        Me.Btn_Help.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Btn_Help.FlatAppearance.BorderSize = 0
        Me.Btn_Help.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Btn_Help.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Btn_Help.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Help.Image = Charting.ImageResources.Help_Small
        Me.Btn_Help.Location = New System.Drawing.Point(26, 1)
        Me.Btn_Help.Name = Charting.StringTable2.GetText(45062)
        Me.Btn_Help.Size = New System.Drawing.Size(26, 26)
        Me.Btn_Help.TabIndex = 2
        Me.ToolTipNC1.SetToolTip(Me.Btn_Help, Charting.StringTable2.GetText(184000))
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MenuStrip1.Font = New System.Drawing.Font(Charting.StringTable2.GetText(2164), 9.0!)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_File, Me.Menu_Help})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = Charting.StringTable2.GetText(44206)
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(5, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1011, 28)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = Charting.StringTable2.GetText(44206)
        '
        'Menu_File
        '
        Me.Menu_File.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Menu_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_File_Load, Me.Menu_File_Save})
        Me.Menu_File.Name = Charting.StringTable2.GetText(44227)
        Me.Menu_File.Size = New System.Drawing.Size(43, 24)
        Me.Menu_File.Text = Charting.StringTable2.GetText(44246)
        '
        'Menu_File_Load
        '
        Me.Menu_File_Load.Image = Charting.ImageResources.File_Open
        Me.Menu_File_Load.Name = Charting.StringTable2.GetText(44346)
        Me.Menu_File_Load.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.Menu_File_Load.Size = New System.Drawing.Size(326, 22)
        Me.Menu_File_Load.Text = Charting.StringTable2.GetText(184009)
        '
        'Menu_File_Save
        '
        Me.Menu_File_Save.Image = Charting.ImageResources.File_Save
        Me.Menu_File_Save.Name = Charting.StringTable2.GetText(44456)
        Me.Menu_File_Save.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.Menu_File_Save.Size = New System.Drawing.Size(326, 22)
        Me.Menu_File_Save.Text = Charting.StringTable2.GetText(184074)
        '
        'Menu_Help
        '
        Me.Menu_Help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menu_Help_Filter, Me.Menu_Help_Video})
        Me.Menu_Help.Name = Charting.StringTable2.GetText(44815)
        Me.Menu_Help.Size = New System.Drawing.Size(49, 24)
        Me.Menu_Help.Text = Charting.StringTable2.GetText(44834)
        '
        'Menu_Help_Filter
        '
        Me.Menu_Help_Filter.Image = Charting.ImageResources.Help_Small
        Me.Menu_Help_Filter.Name = Charting.StringTable2.GetText(184119)
        Me.Menu_Help_Filter.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.Menu_Help_Filter.Size = New System.Drawing.Size(175, 22)
        Me.Menu_Help_Filter.Text = Charting.StringTable2.GetText(184152)
        '
        'Menu_Help_Video
        '
        Me.Menu_Help_Video.Image = Charting.ImageResources.Video_Small
        Me.Menu_Help_Video.Name = Charting.StringTable2.GetText(184177)
        Me.Menu_Help_Video.Size = New System.Drawing.Size(175, 22)
        Me.Menu_Help_Video.Text = Charting.StringTable2.GetText(184208)
        '
        'NavButtonsPanel
        '
        Me.NavButtonsPanel.Controls.Add(Me.Btn_Cancel)
        Me.NavButtonsPanel.Controls.Add(Me.Btn_OK)
        Me.NavButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NavButtonsPanel.Location = New System.Drawing.Point(5, 696)
        Me.NavButtonsPanel.Name = Charting.StringTable2.GetText(172253)
        Me.NavButtonsPanel.Size = New System.Drawing.Size(1011, 45)
        Me.NavButtonsPanel.TabIndex = 123
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.Location = New System.Drawing.Point(911, 5)
        Me.Btn_Cancel.Name = Charting.StringTable2.GetText(44115)
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 35)
        Me.Btn_Cancel.TabIndex = 121
        Me.Btn_Cancel.Text = Charting.StringTable2.GetText(44143)
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Btn_OK.Location = New System.Drawing.Point(806, 5)
        Me.Btn_OK.Name = Charting.StringTable2.GetText(44158)
        Me.Btn_OK.Size = New System.Drawing.Size(100, 35)
        Me.Btn_OK.TabIndex = 120
        Me.Btn_OK.Text = Charting.StringTable2.GetText(44178)
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'FilterEditFrmNew
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(1021, 741)
        Me.Controls.Add(Me.PanelFormBack1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Charting.StringTable2.GetText(184235)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = Charting.StringTable2.GetText(184268)
        Me.PanelFormBack1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.PanelBlueBorder1.ResumeLayout(False)
        Me.Panel_FilterBack.ResumeLayout(False)
        Me.Panel_FilterBack.PerformLayout()
        Me.Panel_ConditionEditor.ResumeLayout(False)
        Me.TabControlNC1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Panel_ListCondition.ResumeLayout(False)
        Me.Panel_ListCondition.PerformLayout()
        CType(Me.SpinBox_NumListCols, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.Panel_RangeCondition.ResumeLayout(False)
        Me.Panel_RangeCondition.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.Panel_AdvancedCondition.ResumeLayout(False)
        Me.Panel_AdvancedCondition.PerformLayout()
        Me.PanelCurvedNC1.ResumeLayout(False)
        Me.PanelCurvedNC3.ResumeLayout(False)
        Me.PanelCurvedNC3.PerformLayout()
        CType(Me.SpinBox_NumVarCols, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBlueBorder2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.Panel_NoConditions.ResumeLayout(False)
        Me.Panel_NoConditions.PerformLayout()
        Me.PanelBlueBorder3.ResumeLayout(False)
        Me.Panel_Help.ResumeLayout(False)
        Me.PanelNC112.ResumeLayout(False)
        Me.PanelNC112.PerformLayout()
        Me.PanelNC17.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.NavButtonsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

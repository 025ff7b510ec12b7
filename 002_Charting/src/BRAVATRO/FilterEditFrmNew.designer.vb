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
        Me.PanelBorderLeft = New RENLEVO1.PanelBlueBorder()
        Me.PanelMain = New RENLEVO1.PanelNC()
        Me.PanelTabs = New RENLEVO1.PanelNC()
        Me.TabControlOptions = New RENLEVO1.TabControlNC()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.PanelPage1 = New RENLEVO1.PanelNC()
        Me.LabelColumns1 = New RENLEVO1.LabelNC()
        Me.SpinColumns1 = New RENLEVO1.SpinBoxNC()
        Me.HeadingPage1 = New RENLEVO1.HeadingUnderline()
        Me.LabelNote1 = New RENLEVO1.LabelNC()
        Me.ButtonPage1C = New RENLEVO1.ButtonNC()
        Me.ButtonPage1A = New RENLEVO1.ButtonNC()
        Me.CheckedListValues = New System.Windows.Forms.CheckedListBox()
        Me.ButtonPage1B = New RENLEVO1.ButtonNC()
        Me.RadioPage1A = New RENLEVO1.RadioButtonNC()
        Me.RadioPage1B = New RENLEVO1.RadioButtonNC()
        Me.LabelPage1 = New RENLEVO1.LabelNC()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.PanelPage2 = New RENLEVO1.PanelNC()
        Me.LabelHint2 = New RENLEVO1.LabelNC()
        Me.RadioPage2A = New RENLEVO1.RadioButtonNC()
        Me.RadioPage2B = New RENLEVO1.RadioButtonNC()
        Me.ButtonTransform2B = New RENLEVO1.ButtonNC()
        Me.ComboValue2B = New RENLEVO1.ComboBoxNC()
        Me.ComboCondition2B = New RENLEVO1.ComboBoxNC()
        Me.LabelPage2 = New RENLEVO1.LabelNC()
        Me.ComboCondition2A = New RENLEVO1.ComboBoxNC()
        Me.ButtonTransform2A = New RENLEVO1.ButtonNC()
        Me.ComboValue2A = New RENLEVO1.ComboBoxNC()
        Me.HeadingPage2 = New RENLEVO1.HeadingUnderline()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.PanelPage3 = New RENLEVO1.PanelNC()
        Me.PanelKeypad = New RENLEVO1.PanelCurvedNC()
        Me.KeyButton11 = New RENLEVO1.ButtonNC()
        Me.KeyButton1 = New RENLEVO1.ButtonNC()
        Me.KeyButton10 = New RENLEVO1.ButtonNC()
        Me.KeyButton6 = New RENLEVO1.ButtonNC()
        Me.KeyButton9 = New RENLEVO1.ButtonNC()
        Me.KeyButton20 = New RENLEVO1.ButtonNC()
        Me.KeyButton14 = New RENLEVO1.ButtonNC()
        Me.KeyButton2 = New RENLEVO1.ButtonNC()
        Me.KeyButton5 = New RENLEVO1.ButtonNC()
        Me.KeyButton19 = New RENLEVO1.ButtonNC()
        Me.KeyButton18 = New RENLEVO1.ButtonNC()
        Me.KeyButton12 = New RENLEVO1.ButtonNC()
        Me.KeyButton13 = New RENLEVO1.ButtonNC()
        Me.KeyButton3 = New RENLEVO1.ButtonNC()
        Me.KeyButton8 = New RENLEVO1.ButtonNC()
        Me.KeyButton7 = New RENLEVO1.ButtonNC()
        Me.KeyButton17 = New RENLEVO1.ButtonNC()
        Me.KeyButton15 = New RENLEVO1.ButtonNC()
        Me.KeyButton16 = New RENLEVO1.ButtonNC()
        Me.KeyButton4 = New RENLEVO1.ButtonNC()
        Me.ButtonExpression2 = New RENLEVO1.ButtonNC()
        Me.ButtonExpression1 = New RENLEVO1.ButtonNC()
        Me.PanelFunctions = New RENLEVO1.PanelCurvedNC()
        Me.LabelColumns3 = New RENLEVO1.LabelNC()
        Me.SpinColumns3 = New RENLEVO1.SpinBoxNC()
        Me.LabelFunctions = New RENLEVO1.LabelNC()
        Me.ListFunctions = New RENLEVO1.ListBoxNC()
        Me.CheckBoxPage3 = New RENLEVO1.CheckBoxNC()
        Me.LabelCheck3 = New RENLEVO1.LabelNC()
        Me.ButtonInsert = New RENLEVO1.ButtonNC()
        Me.PanelExpressionBorder = New RENLEVO1.PanelBlueBorder()
        Me.RichTextExpression = New System.Windows.Forms.RichTextBox()
        Me.HeadingPage3 = New RENLEVO1.HeadingUnderline()
        Me.LabelPage3 = New RENLEVO1.LabelNC()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.PanelPage4 = New RENLEVO1.PanelNC()
        Me.LabelPage4 = New RENLEVO1.LabelNC()
        Me.ButtonPage4C = New RENLEVO1.ButtonNC()
        Me.ButtonPage4A = New RENLEVO1.ButtonNC()
        Me.ButtonPage4B = New RENLEVO1.ButtonNC()
        Me.ButtonPage4D = New RENLEVO1.ButtonNC()
        Me.LabelStatus1 = New RENLEVO1.LabelNC()
        Me.LabelStatus5 = New RENLEVO1.LabelNC()
        Me.LabelStatus3 = New RENLEVO1.LabelNC()
        Me.LabelStatus2 = New RENLEVO1.LabelNC()
        Me.HeadingPage4 = New RENLEVO1.HeadingUnderline()
        Me.LabelWarning = New RENLEVO1.LabelNC()
        Me.LabelStatus4 = New RENLEVO1.LabelNC()
        Me.LabelFilters = New RENLEVO1.LabelNC()
        Me.ButtonFilter3 = New RENLEVO1.ButtonNC()
        Me.LabelTitle = New RENLEVO1.LabelNC()
        Me.RadioFilterB = New RENLEVO1.RadioButtonNC()
        Me.ListFilters = New RENLEVO1.ListBoxNC()
        Me.RadioFilterA = New RENLEVO1.RadioButtonNC()
        Me.ButtonFilter4 = New RENLEVO1.ButtonNC()
        Me.LabelFilterMode = New RENLEVO1.LabelNC()
        Me.ButtonFilter1 = New RENLEVO1.ButtonNC()
        Me.ButtonFilter2 = New RENLEVO1.ButtonNC()
        Me.PanelBorderRight = New RENLEVO1.PanelBlueBorder()
        Me.PanelHelp = New RENLEVO1.PanelNC()
        Me.RichTextHelp = New System.Windows.Forms.RichTextBox()
        Me.PanelMenu = New RENLEVO1.PanelNC()
        Me.PanelMenuButtons = New RENLEVO1.PanelNC()
        Me.ButtonVideo = New RENLEVO1.ButtonOrange()
        Me.ButtonHelp = New RENLEVO1.ButtonOrange()
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip()
        Me.MenuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHelpTopics = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHelpVideo = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ToolTip1 = New RENLEVO1.ToolTipNC()
        Me.PanelFormBack1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.PanelBorderLeft.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.PanelTabs.SuspendLayout()
        Me.TabControlOptions.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.PanelPage1.SuspendLayout()
        CType(Me.SpinColumns1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.PanelPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.PanelPage3.SuspendLayout()
        Me.PanelKeypad.SuspendLayout()
        Me.PanelFunctions.SuspendLayout()
        CType(Me.SpinColumns3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelExpressionBorder.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.PanelPage4.SuspendLayout()
        Me.PanelBorderRight.SuspendLayout()
        Me.PanelHelp.SuspendLayout()
        Me.PanelMenu.SuspendLayout()
        Me.PanelMenuButtons.SuspendLayout()
        Me.MenuStripMain.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelFormBack1
        '
        Me.PanelFormBack1.Controls.Add(Me.SplitContainer1)
        Me.PanelFormBack1.Controls.Add(Me.PanelMenu)
        Me.PanelFormBack1.Controls.Add(Me.PanelBottom)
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelBorderLeft)
        Me.SplitContainer1.Panel1MinSize = 0
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelBorderRight)
        Me.SplitContainer1.Panel2MinSize = 0
        Me.SplitContainer1.Size = New System.Drawing.Size(1011, 668)
        Me.SplitContainer1.SplitterDistance = 735
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 505
        '
        'PanelBorderLeft
        '
        Me.PanelBorderLeft.Controls.Add(Me.PanelMain)
        Me.PanelBorderLeft.Location = New System.Drawing.Point(0, 0)
        Me.PanelBorderLeft.Name = Charting.StringTable2.GetText(211)
        Me.PanelBorderLeft.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBorderLeft.Size = New System.Drawing.Size(735, 668)
        Me.PanelBorderLeft.TabIndex = 2
        '
        'PanelMain
        '
        Me.PanelMain.BackColor = System.Drawing.Color.White
        Me.PanelMain.Controls.Add(Me.PanelTabs)
        Me.PanelMain.Controls.Add(Me.LabelFilters)
        Me.PanelMain.Controls.Add(Me.ButtonFilter3)
        Me.PanelMain.Controls.Add(Me.LabelTitle)
        Me.PanelMain.Controls.Add(Me.RadioFilterB)
        Me.PanelMain.Controls.Add(Me.ListFilters)
        Me.PanelMain.Controls.Add(Me.RadioFilterA)
        Me.PanelMain.Controls.Add(Me.ButtonFilter4)
        Me.PanelMain.Controls.Add(Me.LabelFilterMode)
        Me.PanelMain.Controls.Add(Me.ButtonFilter1)
        Me.PanelMain.Controls.Add(Me.ButtonFilter2)
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMain.Location = New System.Drawing.Point(1, 1)
        Me.PanelMain.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelMain.Name = Charting.StringTable2.GetText(178246)
        Me.PanelMain.Size = New System.Drawing.Size(733, 666)
        Me.PanelMain.TabIndex = 53
        '
        'PanelTabs
        '
        Me.PanelTabs.AutoSize = True
        Me.PanelTabs.Controls.Add(Me.TabControlOptions)
        Me.PanelTabs.Location = New System.Drawing.Point(10, 308)
        Me.PanelTabs.Name = Charting.StringTable2.GetText(178279)
        Me.PanelTabs.Size = New System.Drawing.Size(714, 381)
        Me.PanelTabs.TabIndex = 172
        '
        'TabControlOptions
        '
        Me.TabControlOptions.Controls.Add(Me.TabPage1)
        Me.TabControlOptions.Controls.Add(Me.TabPage2)
        Me.TabControlOptions.Controls.Add(Me.TabPage3)
        Me.TabControlOptions.Controls.Add(Me.TabPage4)
        Me.TabControlOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlOptions.Location = New System.Drawing.Point(0, 0)
        Me.TabControlOptions.Name = Charting.StringTable2.GetText(24225)
        Me.TabControlOptions.SelectedIndex = 0
        Me.TabControlOptions.Size = New System.Drawing.Size(714, 381)
        Me.TabControlOptions.TabIndex = 171
        Me.TabControlOptions.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PanelPage1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = Charting.StringTable2.GetText(36579)
        Me.TabPage1.Size = New System.Drawing.Size(706, 352)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = Charting.StringTable2.GetText(132502)
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'PanelPage1
        '
        Me.PanelPage1.Controls.Add(Me.LabelColumns1)
        Me.PanelPage1.Controls.Add(Me.SpinColumns1)
        Me.PanelPage1.Controls.Add(Me.HeadingPage1)
        Me.PanelPage1.Controls.Add(Me.LabelNote1)
        Me.PanelPage1.Controls.Add(Me.ButtonPage1C)
        Me.PanelPage1.Controls.Add(Me.ButtonPage1A)
        Me.PanelPage1.Controls.Add(Me.CheckedListValues)
        Me.PanelPage1.Controls.Add(Me.ButtonPage1B)
        Me.PanelPage1.Controls.Add(Me.RadioPage1A)
        Me.PanelPage1.Controls.Add(Me.RadioPage1B)
        Me.PanelPage1.Controls.Add(Me.LabelPage1)
        Me.PanelPage1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelPage1.Location = New System.Drawing.Point(0, 0)
        Me.PanelPage1.Name = Charting.StringTable2.GetText(178322)
        Me.PanelPage1.Size = New System.Drawing.Size(706, 352)
        Me.PanelPage1.TabIndex = 20
        '
        'LabelColumns1
        '
        Me.LabelColumns1.AutoSize = True
        Me.LabelColumns1.Location = New System.Drawing.Point(2, 312)
        Me.LabelColumns1.Name = Charting.StringTable2.GetText(2587)
        Me.LabelColumns1.Size = New System.Drawing.Size(120, 16)
        Me.LabelColumns1.TabIndex = 178
        Me.LabelColumns1.Text = Charting.StringTable2.GetText(178361)
        '
        'SpinColumns1
        '
        Me.SpinColumns1.Location = New System.Drawing.Point(128, 310)
        Me.SpinColumns1.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.SpinColumns1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.SpinColumns1.Name = Charting.StringTable2.GetText(178398)
        Me.SpinColumns1.Size = New System.Drawing.Size(46, 24)
        Me.SpinColumns1.TabIndex = 27
        Me.SpinColumns1.Tag = Charting.StringTable2.GetText(178437)
        Me.SpinColumns1.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'HeadingPage1
        '
        Me.HeadingPage1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingPage1.LabelText = Charting.StringTable2.GetText(178444)
        Me.HeadingPage1.Location = New System.Drawing.Point(0, 0)
        Me.HeadingPage1.Name = Charting.StringTable2.GetText(178473)
        Me.HeadingPage1.Size = New System.Drawing.Size(706, 21)
        Me.HeadingPage1.TabIndex = 166
        '
        'LabelNote1
        '
        Me.LabelNote1.AutoSize = True
        Me.LabelNote1.Location = New System.Drawing.Point(425, 310)
        Me.LabelNote1.Margin = New System.Windows.Forms.Padding(0)
        Me.LabelNote1.Name = Charting.StringTable2.GetText(178516)
        Me.LabelNote1.Size = New System.Drawing.Size(182, 16)
        Me.LabelNote1.TabIndex = 165
        Me.LabelNote1.Text = Charting.StringTable2.GetText(178561)
        '
        'ButtonPage1C
        '
        Me.ButtonPage1C.Location = New System.Drawing.Point(618, 154)
        Me.ButtonPage1C.Name = Charting.StringTable2.GetText(178628)
        Me.ButtonPage1C.Size = New System.Drawing.Size(87, 35)
        Me.ButtonPage1C.TabIndex = 26
        Me.ButtonPage1C.Tag = Charting.StringTable2.GetText(178663)
        Me.ButtonPage1C.Text = Charting.StringTable2.GetText(178670)
        Me.ButtonPage1C.UseVisualStyleBackColor = True
        '
        'ButtonPage1A
        '
        Me.ButtonPage1A.Location = New System.Drawing.Point(618, 50)
        Me.ButtonPage1A.Name = Charting.StringTable2.GetText(178693)
        Me.ButtonPage1A.Size = New System.Drawing.Size(87, 35)
        Me.ButtonPage1A.TabIndex = 24
        Me.ButtonPage1A.Tag = Charting.StringTable2.GetText(178728)
        Me.ButtonPage1A.Text = Charting.StringTable2.GetText(178735)
        Me.ButtonPage1A.UseVisualStyleBackColor = True
        '
        'CheckedListValues
        '
        Me.CheckedListValues.BackColor = System.Drawing.Color.White
        Me.CheckedListValues.CheckOnClick = True
        Me.CheckedListValues.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 7.6!)
        Me.CheckedListValues.FormattingEnabled = True
        Me.CheckedListValues.Location = New System.Drawing.Point(5, 51)
        Me.CheckedListValues.MultiColumn = True
        Me.CheckedListValues.Name = Charting.StringTable2.GetText(178758)
        Me.CheckedListValues.Size = New System.Drawing.Size(607, 256)
        Me.CheckedListValues.TabIndex = 23
        Me.CheckedListValues.Tag = Charting.StringTable2.GetText(178789)
        '
        'ButtonPage1B
        '
        Me.ButtonPage1B.Location = New System.Drawing.Point(618, 91)
        Me.ButtonPage1B.Name = Charting.StringTable2.GetText(178796)
        Me.ButtonPage1B.Size = New System.Drawing.Size(87, 35)
        Me.ButtonPage1B.TabIndex = 25
        Me.ButtonPage1B.Tag = Charting.StringTable2.GetText(178829)
        Me.ButtonPage1B.Text = Charting.StringTable2.GetText(178836)
        Me.ButtonPage1B.UseVisualStyleBackColor = True
        '
        'RadioPage1A
        '
        Me.RadioPage1A.AutoSize = True
        Me.RadioPage1A.Checked = True
        Me.RadioPage1A.Location = New System.Drawing.Point(204, 29)
        Me.RadioPage1A.Name = Charting.StringTable2.GetText(178857)
        Me.RadioPage1A.Size = New System.Drawing.Size(79, 20)
        Me.RadioPage1A.TabIndex = 21
        Me.RadioPage1A.TabStop = True
        Me.RadioPage1A.Tag = Charting.StringTable2.GetText(178876)
        Me.RadioPage1A.Text = Charting.StringTable2.GetText(178883)
        Me.RadioPage1A.UseVisualStyleBackColor = True
        '
        'RadioPage1B
        '
        Me.RadioPage1B.AutoSize = True
        Me.RadioPage1B.Location = New System.Drawing.Point(289, 29)
        Me.RadioPage1B.Name = Charting.StringTable2.GetText(178900)
        Me.RadioPage1B.Size = New System.Drawing.Size(107, 20)
        Me.RadioPage1B.TabIndex = 22
        Me.RadioPage1B.Tag = Charting.StringTable2.GetText(178876)
        Me.RadioPage1B.Text = Charting.StringTable2.GetText(178925)
        Me.RadioPage1B.UseVisualStyleBackColor = True
        '
        'LabelPage1
        '
        Me.LabelPage1.AutoSize = True
        Me.LabelPage1.Location = New System.Drawing.Point(2, 31)
        Me.LabelPage1.Name = Charting.StringTable2.GetText(178952)
        Me.LabelPage1.Size = New System.Drawing.Size(196, 16)
        Me.LabelPage1.TabIndex = 177
        Me.LabelPage1.Text = Charting.StringTable2.GetText(178979)
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.PanelPage2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Name = Charting.StringTable2.GetText(37777)
        Me.TabPage2.Size = New System.Drawing.Size(706, 352)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = Charting.StringTable2.GetText(179036)
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'PanelPage2
        '
        Me.PanelPage2.Controls.Add(Me.LabelHint2)
        Me.PanelPage2.Controls.Add(Me.RadioPage2A)
        Me.PanelPage2.Controls.Add(Me.RadioPage2B)
        Me.PanelPage2.Controls.Add(Me.ButtonTransform2B)
        Me.PanelPage2.Controls.Add(Me.ComboValue2B)
        Me.PanelPage2.Controls.Add(Me.ComboCondition2B)
        Me.PanelPage2.Controls.Add(Me.LabelPage2)
        Me.PanelPage2.Controls.Add(Me.ComboCondition2A)
        Me.PanelPage2.Controls.Add(Me.ButtonTransform2A)
        Me.PanelPage2.Controls.Add(Me.ComboValue2A)
        Me.PanelPage2.Controls.Add(Me.HeadingPage2)
        Me.PanelPage2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelPage2.Location = New System.Drawing.Point(0, 0)
        Me.PanelPage2.Name = Charting.StringTable2.GetText(179047)
        Me.PanelPage2.Size = New System.Drawing.Size(706, 352)
        Me.PanelPage2.TabIndex = 30
        '
        'LabelHint2
        '
        Me.LabelHint2.AutoSize = True
        Me.LabelHint2.ForeColor = System.Drawing.Color.DimGray
        Me.LabelHint2.Location = New System.Drawing.Point(466, 110)
        Me.LabelHint2.Name = Charting.StringTable2.GetText(2567)
        Me.LabelHint2.Size = New System.Drawing.Size(63, 16)
        Me.LabelHint2.TabIndex = 179
        Me.LabelHint2.Text = Charting.StringTable2.GetText(179088)
        '
        'RadioPage2A
        '
        Me.RadioPage2A.AutoSize = True
        Me.RadioPage2A.Checked = True
        Me.RadioPage2A.Location = New System.Drawing.Point(61, 81)
        Me.RadioPage2A.Name = Charting.StringTable2.GetText(179109)
        Me.RadioPage2A.Size = New System.Drawing.Size(51, 20)
        Me.RadioPage2A.TabIndex = 34
        Me.RadioPage2A.TabStop = True
        Me.RadioPage2A.Tag = Charting.StringTable2.GetText(179132)
        Me.RadioPage2A.Text = Charting.StringTable2.GetText(179139)
        Me.RadioPage2A.UseVisualStyleBackColor = True
        '
        'RadioPage2B
        '
        Me.RadioPage2B.AutoSize = True
        Me.RadioPage2B.Location = New System.Drawing.Point(118, 81)
        Me.RadioPage2B.Name = Charting.StringTable2.GetText(179146)
        Me.RadioPage2B.Size = New System.Drawing.Size(43, 20)
        Me.RadioPage2B.TabIndex = 35
        Me.RadioPage2B.Tag = Charting.StringTable2.GetText(179132)
        Me.RadioPage2B.Text = Charting.StringTable2.GetText(179167)
        Me.RadioPage2B.UseVisualStyleBackColor = True
        '
        'ButtonTransform2B
        '
        Me.ButtonTransform2B.Image = Charting.ImageResources.Data_Transformation
        Me.ButtonTransform2B.Location = New System.Drawing.Point(434, 106)
        Me.ButtonTransform2B.Name = Charting.StringTable2.GetText(179172)
        Me.ButtonTransform2B.Size = New System.Drawing.Size(26, 26)
        Me.ButtonTransform2B.TabIndex = 38
        Me.ButtonTransform2B.Tag = Charting.StringTable2.GetText(179215)
        Me.ButtonTransform2B.UseVisualStyleBackColor = True
        '
        'ComboValue2B
        '
        Me.ComboValue2B.BackColor = System.Drawing.Color.White
        Me.ComboValue2B.FormattingEnabled = True
        Me.ComboValue2B.Location = New System.Drawing.Point(228, 107)
        Me.ComboValue2B.Name = Charting.StringTable2.GetText(179222)
        Me.ComboValue2B.Size = New System.Drawing.Size(203, 24)
        Me.ComboValue2B.TabIndex = 37
        Me.ComboValue2B.Tag = Charting.StringTable2.GetText(179259)
        '
        'ComboCondition2B
        '
        Me.ComboCondition2B.BackColor = System.Drawing.Color.White
        Me.ComboCondition2B.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCondition2B.FormattingEnabled = True
        Me.ComboCondition2B.Items.AddRange(New Object() {Charting.StringTable2.GetText(179266), Charting.StringTable2.GetText(179293), Charting.StringTable2.GetText(179346), Charting.StringTable2.GetText(179371), Charting.StringTable2.GetText(179406), Charting.StringTable2.GetText(179439)})
        Me.ComboCondition2B.Location = New System.Drawing.Point(5, 107)
        Me.ComboCondition2B.Name = Charting.StringTable2.GetText(179498)
        Me.ComboCondition2B.Size = New System.Drawing.Size(217, 24)
        Me.ComboCondition2B.TabIndex = 36
        Me.ComboCondition2B.Tag = Charting.StringTable2.GetText(179539)
        '
        'LabelPage2
        '
        Me.LabelPage2.AutoSize = True
        Me.LabelPage2.Location = New System.Drawing.Point(2, 31)
        Me.LabelPage2.Name = Charting.StringTable2.GetText(179546)
        Me.LabelPage2.Size = New System.Drawing.Size(201, 16)
        Me.LabelPage2.TabIndex = 176
        Me.LabelPage2.Text = Charting.StringTable2.GetText(179575)
        '
        'ComboCondition2A
        '
        Me.ComboCondition2A.BackColor = System.Drawing.Color.White
        Me.ComboCondition2A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCondition2A.FormattingEnabled = True
        Me.ComboCondition2A.Items.AddRange(New Object() {Charting.StringTable2.GetText(179266), Charting.StringTable2.GetText(179293), Charting.StringTable2.GetText(179346), Charting.StringTable2.GetText(179371), Charting.StringTable2.GetText(179406), Charting.StringTable2.GetText(179439)})
        Me.ComboCondition2A.Location = New System.Drawing.Point(5, 51)
        Me.ComboCondition2A.Name = Charting.StringTable2.GetText(179634)
        Me.ComboCondition2A.Size = New System.Drawing.Size(217, 24)
        Me.ComboCondition2A.TabIndex = 31
        Me.ComboCondition2A.Tag = Charting.StringTable2.GetText(179539)
        '
        'ButtonTransform2A
        '
        Me.ButtonTransform2A.Image = Charting.ImageResources.Data_Transformation
        Me.ButtonTransform2A.Location = New System.Drawing.Point(434, 50)
        Me.ButtonTransform2A.Name = Charting.StringTable2.GetText(179675)
        Me.ButtonTransform2A.Size = New System.Drawing.Size(26, 26)
        Me.ButtonTransform2A.TabIndex = 33
        Me.ButtonTransform2A.Tag = Charting.StringTable2.GetText(179215)
        Me.ButtonTransform2A.UseVisualStyleBackColor = True
        '
        'ComboValue2A
        '
        Me.ComboValue2A.BackColor = System.Drawing.Color.White
        Me.ComboValue2A.FormattingEnabled = True
        Me.ComboValue2A.Location = New System.Drawing.Point(228, 51)
        Me.ComboValue2A.Name = Charting.StringTable2.GetText(179718)
        Me.ComboValue2A.Size = New System.Drawing.Size(203, 24)
        Me.ComboValue2A.TabIndex = 32
        Me.ComboValue2A.Tag = Charting.StringTable2.GetText(179259)
        '
        'HeadingPage2
        '
        Me.HeadingPage2.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingPage2.LabelText = Charting.StringTable2.GetText(179755)
        Me.HeadingPage2.Location = New System.Drawing.Point(0, 0)
        Me.HeadingPage2.Name = Charting.StringTable2.GetText(179786)
        Me.HeadingPage2.Size = New System.Drawing.Size(706, 21)
        Me.HeadingPage2.TabIndex = 167
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.PanelPage3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Name = Charting.StringTable2.GetText(108843)
        Me.TabPage3.Size = New System.Drawing.Size(706, 352)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = Charting.StringTable2.GetText(179831)
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'PanelPage3
        '
        Me.PanelPage3.Controls.Add(Me.PanelKeypad)
        Me.PanelPage3.Controls.Add(Me.ButtonExpression2)
        Me.PanelPage3.Controls.Add(Me.ButtonExpression1)
        Me.PanelPage3.Controls.Add(Me.PanelFunctions)
        Me.PanelPage3.Controls.Add(Me.ButtonInsert)
        Me.PanelPage3.Controls.Add(Me.PanelExpressionBorder)
        Me.PanelPage3.Controls.Add(Me.HeadingPage3)
        Me.PanelPage3.Controls.Add(Me.LabelPage3)
        Me.PanelPage3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelPage3.Location = New System.Drawing.Point(0, 0)
        Me.PanelPage3.Name = Charting.StringTable2.GetText(179846)
        Me.PanelPage3.Size = New System.Drawing.Size(706, 352)
        Me.PanelPage3.TabIndex = 40
        Me.PanelPage3.Visible = False
        '
        'PanelKeypad
        '
        Me.PanelKeypad.BackColor = System.Drawing.Color.Gainsboro
        Me.PanelKeypad.BorderColor = System.Drawing.Color.Gray
        Me.PanelKeypad.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelKeypad.Controls.Add(Me.KeyButton11)
        Me.PanelKeypad.Controls.Add(Me.KeyButton1)
        Me.PanelKeypad.Controls.Add(Me.KeyButton10)
        Me.PanelKeypad.Controls.Add(Me.KeyButton6)
        Me.PanelKeypad.Controls.Add(Me.KeyButton9)
        Me.PanelKeypad.Controls.Add(Me.KeyButton20)
        Me.PanelKeypad.Controls.Add(Me.KeyButton14)
        Me.PanelKeypad.Controls.Add(Me.KeyButton2)
        Me.PanelKeypad.Controls.Add(Me.KeyButton5)
        Me.PanelKeypad.Controls.Add(Me.KeyButton19)
        Me.PanelKeypad.Controls.Add(Me.KeyButton18)
        Me.PanelKeypad.Controls.Add(Me.KeyButton12)
        Me.PanelKeypad.Controls.Add(Me.KeyButton13)
        Me.PanelKeypad.Controls.Add(Me.KeyButton3)
        Me.PanelKeypad.Controls.Add(Me.KeyButton8)
        Me.PanelKeypad.Controls.Add(Me.KeyButton7)
        Me.PanelKeypad.Controls.Add(Me.KeyButton17)
        Me.PanelKeypad.Controls.Add(Me.KeyButton15)
        Me.PanelKeypad.Controls.Add(Me.KeyButton16)
        Me.PanelKeypad.Controls.Add(Me.KeyButton4)
        Me.PanelKeypad.Curvature = 3
        Me.PanelKeypad.Location = New System.Drawing.Point(508, 115)
        Me.PanelKeypad.Margin = New System.Windows.Forms.Padding(3, 3, 3, 25)
        Me.PanelKeypad.Name = Charting.StringTable2.GetText(179893)
        Me.PanelKeypad.Size = New System.Drawing.Size(193, 230)
        Me.PanelKeypad.TabIndex = 47
        '
        'KeyButton11
        '
        Me.KeyButton11.Location = New System.Drawing.Point(41, 78)
        Me.KeyButton11.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton11.Name = Charting.StringTable2.GetText(179922)
        Me.KeyButton11.Size = New System.Drawing.Size(37, 37)
        Me.KeyButton11.TabIndex = 11
        Me.KeyButton11.Tag = Charting.StringTable2.GetText(179935)
        Me.KeyButton11.Text = Charting.StringTable2.GetText(179942)
        Me.ToolTip1.SetToolTip(Me.KeyButton11, Charting.StringTable2.GetText(179945))
        Me.KeyButton11.UseVisualStyleBackColor = True
        '
        'KeyButton1
        '
        Me.KeyButton1.Location = New System.Drawing.Point(4, 4)
        Me.KeyButton1.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton1.Name = Charting.StringTable2.GetText(179996)
        Me.KeyButton1.Size = New System.Drawing.Size(37, 37)
        Me.KeyButton1.TabIndex = 1
        Me.KeyButton1.Tag = Charting.StringTable2.GetText(180009)
        Me.KeyButton1.Text = Charting.StringTable2.GetText(180016)
        Me.ToolTip1.SetToolTip(Me.KeyButton1, Charting.StringTable2.GetText(180019))
        Me.KeyButton1.UseVisualStyleBackColor = True
        '
        'KeyButton10
        '
        Me.KeyButton10.Location = New System.Drawing.Point(4, 78)
        Me.KeyButton10.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton10.Name = Charting.StringTable2.GetText(180038)
        Me.KeyButton10.Size = New System.Drawing.Size(37, 37)
        Me.KeyButton10.TabIndex = 10
        Me.KeyButton10.Tag = Charting.StringTable2.GetText(180051)
        Me.KeyButton10.Text = Charting.StringTable2.GetText(180058)
        Me.ToolTip1.SetToolTip(Me.KeyButton10, Charting.StringTable2.GetText(178883))
        Me.KeyButton10.UseVisualStyleBackColor = True
        '
        'KeyButton6
        '
        Me.KeyButton6.Location = New System.Drawing.Point(41, 41)
        Me.KeyButton6.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton6.Name = Charting.StringTable2.GetText(180061)
        Me.KeyButton6.Size = New System.Drawing.Size(37, 37)
        Me.KeyButton6.TabIndex = 6
        Me.KeyButton6.Tag = Charting.StringTable2.GetText(180076)
        Me.KeyButton6.Text = Charting.StringTable2.GetText(180083)
        Me.ToolTip1.SetToolTip(Me.KeyButton6, Charting.StringTable2.GetText(180086))
        Me.KeyButton6.UseVisualStyleBackColor = True
        '
        'KeyButton9
        '
        Me.KeyButton9.Location = New System.Drawing.Point(152, 41)
        Me.KeyButton9.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton9.Name = Charting.StringTable2.GetText(180161)
        Me.KeyButton9.Size = New System.Drawing.Size(37, 37)
        Me.KeyButton9.TabIndex = 9
        Me.KeyButton9.Tag = Charting.StringTable2.GetText(180176)
        Me.KeyButton9.Text = Charting.StringTable2.GetText(180183)
        Me.ToolTip1.SetToolTip(Me.KeyButton9, Charting.StringTable2.GetText(180186))
        Me.KeyButton9.UseVisualStyleBackColor = True
        '
        'KeyButton20
        '
        Me.KeyButton20.Location = New System.Drawing.Point(97, 189)
        Me.KeyButton20.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton20.Name = Charting.StringTable2.GetText(180217)
        Me.KeyButton20.Size = New System.Drawing.Size(92, 37)
        Me.KeyButton20.TabIndex = 20
        Me.KeyButton20.Tag = Charting.StringTable2.GetText(180232)
        Me.KeyButton20.Text = Charting.StringTable2.GetText(180239)
        Me.ToolTip1.SetToolTip(Me.KeyButton20, Charting.StringTable2.GetText(180262))
        Me.KeyButton20.UseVisualStyleBackColor = True
        '
        'KeyButton14
        '
        Me.KeyButton14.Image = Charting.ImageResources.Data_Transformation
        Me.KeyButton14.Location = New System.Drawing.Point(152, 78)
        Me.KeyButton14.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton14.Name = Charting.StringTable2.GetText(180416)
        Me.KeyButton14.Size = New System.Drawing.Size(37, 37)
        Me.KeyButton14.TabIndex = 14
        Me.KeyButton14.Tag = Charting.StringTable2.GetText(180441)
        Me.ToolTip1.SetToolTip(Me.KeyButton14, Charting.StringTable2.GetText(180448))
        Me.KeyButton14.UseVisualStyleBackColor = True
        '
        'KeyButton2
        '
        Me.KeyButton2.Location = New System.Drawing.Point(41, 4)
        Me.KeyButton2.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton2.Name = Charting.StringTable2.GetText(180499)
        Me.KeyButton2.Size = New System.Drawing.Size(37, 37)
        Me.KeyButton2.TabIndex = 2
        Me.KeyButton2.Tag = Charting.StringTable2.GetText(180512)
        Me.KeyButton2.Text = Charting.StringTable2.GetText(180519)
        Me.ToolTip1.SetToolTip(Me.KeyButton2, Charting.StringTable2.GetText(180522))
        Me.KeyButton2.UseVisualStyleBackColor = True
        '
        'KeyButton5
        '
        Me.KeyButton5.Location = New System.Drawing.Point(4, 41)
        Me.KeyButton5.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton5.Name = Charting.StringTable2.GetText(180547)
        Me.KeyButton5.Size = New System.Drawing.Size(37, 37)
        Me.KeyButton5.TabIndex = 5
        Me.KeyButton5.Tag = Charting.StringTable2.GetText(180562)
        Me.KeyButton5.Text = Charting.StringTable2.GetText(180569)
        Me.ToolTip1.SetToolTip(Me.KeyButton5, Charting.StringTable2.GetText(180572))
        Me.KeyButton5.UseVisualStyleBackColor = True
        '
        'KeyButton19
        '
        Me.KeyButton19.Location = New System.Drawing.Point(4, 189)
        Me.KeyButton19.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton19.Name = Charting.StringTable2.GetText(180641)
        Me.KeyButton19.Size = New System.Drawing.Size(93, 37)
        Me.KeyButton19.TabIndex = 19
        Me.KeyButton19.Tag = Charting.StringTable2.GetText(180658)
        Me.KeyButton19.Text = Charting.StringTable2.GetText(180665)
        Me.ToolTip1.SetToolTip(Me.KeyButton19, Charting.StringTable2.GetText(180690))
        Me.KeyButton19.UseVisualStyleBackColor = True
        '
        'KeyButton18
        '
        Me.KeyButton18.Location = New System.Drawing.Point(97, 152)
        Me.KeyButton18.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton18.Name = Charting.StringTable2.GetText(180846)
        Me.KeyButton18.Size = New System.Drawing.Size(92, 37)
        Me.KeyButton18.TabIndex = 18
        Me.KeyButton18.Tag = Charting.StringTable2.GetText(180861)
        Me.KeyButton18.Text = Charting.StringTable2.GetText(180868)
        Me.ToolTip1.SetToolTip(Me.KeyButton18, Charting.StringTable2.GetText(180881))
        Me.KeyButton18.UseVisualStyleBackColor = True
        '
        'KeyButton12
        '
        Me.KeyButton12.Location = New System.Drawing.Point(78, 78)
        Me.KeyButton12.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton12.Name = Charting.StringTable2.GetText(180976)
        Me.KeyButton12.Size = New System.Drawing.Size(37, 37)
        Me.KeyButton12.TabIndex = 12
        Me.KeyButton12.Tag = Charting.StringTable2.GetText(180997)
        Me.KeyButton12.Text = Charting.StringTable2.GetText(181004)
        Me.ToolTip1.SetToolTip(Me.KeyButton12, Charting.StringTable2.GetText(181011))
        Me.KeyButton12.UseVisualStyleBackColor = True
        '
        'KeyButton13
        '
        Me.KeyButton13.Location = New System.Drawing.Point(115, 78)
        Me.KeyButton13.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton13.Name = Charting.StringTable2.GetText(181098)
        Me.KeyButton13.Size = New System.Drawing.Size(37, 37)
        Me.KeyButton13.TabIndex = 13
        Me.KeyButton13.Tag = Charting.StringTable2.GetText(181121)
        Me.KeyButton13.Text = Charting.StringTable2.GetText(181128)
        Me.ToolTip1.SetToolTip(Me.KeyButton13, Charting.StringTable2.GetText(181135))
        Me.KeyButton13.UseVisualStyleBackColor = True
        '
        'KeyButton3
        '
        Me.KeyButton3.Location = New System.Drawing.Point(78, 4)
        Me.KeyButton3.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton3.Name = Charting.StringTable2.GetText(181218)
        Me.KeyButton3.Size = New System.Drawing.Size(74, 37)
        Me.KeyButton3.TabIndex = 3
        Me.KeyButton3.Tag = Charting.StringTable2.GetText(181235)
        Me.KeyButton3.Text = Charting.StringTable2.GetText(181242)
        Me.ToolTip1.SetToolTip(Me.KeyButton3, Charting.StringTable2.GetText(181245))
        Me.KeyButton3.UseVisualStyleBackColor = True
        '
        'KeyButton8
        '
        Me.KeyButton8.Location = New System.Drawing.Point(115, 41)
        Me.KeyButton8.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton8.Name = Charting.StringTable2.GetText(181254)
        Me.KeyButton8.Size = New System.Drawing.Size(37, 37)
        Me.KeyButton8.TabIndex = 8
        Me.KeyButton8.Tag = Charting.StringTable2.GetText(181269)
        Me.KeyButton8.Text = Charting.StringTable2.GetText(175667)
        Me.ToolTip1.SetToolTip(Me.KeyButton8, Charting.StringTable2.GetText(181276))
        Me.KeyButton8.UseVisualStyleBackColor = True
        '
        'KeyButton7
        '
        Me.KeyButton7.Location = New System.Drawing.Point(78, 41)
        Me.KeyButton7.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton7.Name = Charting.StringTable2.GetText(181289)
        Me.KeyButton7.Size = New System.Drawing.Size(37, 37)
        Me.KeyButton7.TabIndex = 7
        Me.KeyButton7.Tag = Charting.StringTable2.GetText(181306)
        Me.KeyButton7.Text = Charting.StringTable2.GetText(181313)
        Me.ToolTip1.SetToolTip(Me.KeyButton7, Charting.StringTable2.GetText(181316))
        Me.KeyButton7.UseVisualStyleBackColor = True
        '
        'KeyButton17
        '
        Me.KeyButton17.Location = New System.Drawing.Point(4, 152)
        Me.KeyButton17.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton17.Name = Charting.StringTable2.GetText(181333)
        Me.KeyButton17.Size = New System.Drawing.Size(93, 37)
        Me.KeyButton17.TabIndex = 17
        Me.KeyButton17.Tag = Charting.StringTable2.GetText(181350)
        Me.KeyButton17.Text = Charting.StringTable2.GetText(181357)
        Me.ToolTip1.SetToolTip(Me.KeyButton17, Charting.StringTable2.GetText(181372))
        Me.KeyButton17.UseVisualStyleBackColor = True
        '
        'KeyButton15
        '
        Me.KeyButton15.Location = New System.Drawing.Point(4, 115)
        Me.KeyButton15.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton15.Name = Charting.StringTable2.GetText(181469)
        Me.KeyButton15.Size = New System.Drawing.Size(93, 37)
        Me.KeyButton15.TabIndex = 15
        Me.KeyButton15.Tag = Charting.StringTable2.GetText(181486)
        Me.KeyButton15.Text = Charting.StringTable2.GetText(181493)
        Me.ToolTip1.SetToolTip(Me.KeyButton15, Charting.StringTable2.GetText(181500))
        Me.KeyButton15.UseVisualStyleBackColor = True
        '
        'KeyButton16
        '
        Me.KeyButton16.Location = New System.Drawing.Point(97, 115)
        Me.KeyButton16.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton16.Name = Charting.StringTable2.GetText(181569)
        Me.KeyButton16.Size = New System.Drawing.Size(92, 37)
        Me.KeyButton16.TabIndex = 16
        Me.KeyButton16.Tag = Charting.StringTable2.GetText(181584)
        Me.KeyButton16.Text = Charting.StringTable2.GetText(181591)
        Me.ToolTip1.SetToolTip(Me.KeyButton16, Charting.StringTable2.GetText(181596))
        Me.KeyButton16.UseVisualStyleBackColor = True
        '
        'KeyButton4
        '
        Me.KeyButton4.Location = New System.Drawing.Point(152, 4)
        Me.KeyButton4.Margin = New System.Windows.Forms.Padding(0)
        Me.KeyButton4.Name = Charting.StringTable2.GetText(181663)
        Me.KeyButton4.Size = New System.Drawing.Size(37, 37)
        Me.KeyButton4.TabIndex = 4
        Me.KeyButton4.Tag = Charting.StringTable2.GetText(181682)
        Me.KeyButton4.Text = Charting.StringTable2.GetText(171998)
        Me.ToolTip1.SetToolTip(Me.KeyButton4, Charting.StringTable2.GetText(181689))
        Me.KeyButton4.UseVisualStyleBackColor = True
        '
        'ButtonExpression2
        '
        Me.ButtonExpression2.Location = New System.Drawing.Point(631, 24)
        Me.ButtonExpression2.Margin = New System.Windows.Forms.Padding(5)
        Me.ButtonExpression2.Name = Charting.StringTable2.GetText(181700)
        Me.ButtonExpression2.Size = New System.Drawing.Size(71, 25)
        Me.ButtonExpression2.TabIndex = 44
        Me.ButtonExpression2.Tag = Charting.StringTable2.GetText(181719)
        Me.ButtonExpression2.Text = Charting.StringTable2.GetText(181726)
        Me.ButtonExpression2.UseVisualStyleBackColor = True
        '
        'ButtonExpression1
        '
        Me.ButtonExpression1.Location = New System.Drawing.Point(559, 24)
        Me.ButtonExpression1.Margin = New System.Windows.Forms.Padding(5)
        Me.ButtonExpression1.Name = Charting.StringTable2.GetText(181739)
        Me.ButtonExpression1.Size = New System.Drawing.Size(71, 25)
        Me.ButtonExpression1.TabIndex = 43
        Me.ButtonExpression1.Tag = Charting.StringTable2.GetText(181758)
        Me.ButtonExpression1.Text = Charting.StringTable2.GetText(181765)
        Me.ButtonExpression1.UseVisualStyleBackColor = True
        '
        'PanelFunctions
        '
        Me.PanelFunctions.BackColor = System.Drawing.Color.Gainsboro
        Me.PanelFunctions.BorderColor = System.Drawing.Color.Gray
        Me.PanelFunctions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelFunctions.Controls.Add(Me.LabelColumns3)
        Me.PanelFunctions.Controls.Add(Me.SpinColumns3)
        Me.PanelFunctions.Controls.Add(Me.LabelFunctions)
        Me.PanelFunctions.Controls.Add(Me.ListFunctions)
        Me.PanelFunctions.Controls.Add(Me.CheckBoxPage3)
        Me.PanelFunctions.Controls.Add(Me.LabelCheck3)
        Me.PanelFunctions.Curvature = 3
        Me.PanelFunctions.Location = New System.Drawing.Point(5, 151)
        Me.PanelFunctions.Margin = New System.Windows.Forms.Padding(3, 3, 3, 25)
        Me.PanelFunctions.Name = Charting.StringTable2.GetText(181778)
        Me.PanelFunctions.Size = New System.Drawing.Size(493, 194)
        Me.PanelFunctions.TabIndex = 45
        '
        'LabelColumns3
        '
        Me.LabelColumns3.AutoSize = True
        Me.LabelColumns3.Location = New System.Drawing.Point(5, 162)
        Me.LabelColumns3.Name = Charting.StringTable2.GetText(2607)
        Me.LabelColumns3.Size = New System.Drawing.Size(143, 16)
        Me.LabelColumns3.TabIndex = 44
        Me.LabelColumns3.Text = Charting.StringTable2.GetText(181807)
        '
        'SpinColumns3
        '
        Me.SpinColumns3.Location = New System.Drawing.Point(154, 160)
        Me.SpinColumns3.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.SpinColumns3.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.SpinColumns3.Name = Charting.StringTable2.GetText(181854)
        Me.SpinColumns3.Size = New System.Drawing.Size(46, 24)
        Me.SpinColumns3.TabIndex = 2
        Me.SpinColumns3.Tag = Charting.StringTable2.GetText(178437)
        Me.SpinColumns3.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'LabelFunctions
        '
        Me.LabelFunctions.AutoSize = True
        Me.LabelFunctions.Location = New System.Drawing.Point(5, 5)
        Me.LabelFunctions.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelFunctions.Name = Charting.StringTable2.GetText(464)
        Me.LabelFunctions.Size = New System.Drawing.Size(62, 16)
        Me.LabelFunctions.TabIndex = 8
        Me.LabelFunctions.Text = Charting.StringTable2.GetText(121240)
        '
        'ListFunctions
        '
        Me.ListFunctions.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.ListFunctions.FormattingEnabled = True
        Me.ListFunctions.ItemHeight = 16
        Me.ListFunctions.Location = New System.Drawing.Point(8, 25)
        Me.ListFunctions.Margin = New System.Windows.Forms.Padding(5)
        Me.ListFunctions.Name = Charting.StringTable2.GetText(181891)
        Me.ListFunctions.ScrollAlwaysVisible = True
        Me.ListFunctions.Size = New System.Drawing.Size(477, 132)
        Me.ListFunctions.TabIndex = 1
        Me.ListFunctions.Tag = Charting.StringTable2.GetText(181926)
        '
        'CheckBoxPage3
        '
        Me.CheckBoxPage3.AutoSize = True
        Me.CheckBoxPage3.Location = New System.Drawing.Point(437, 161)
        Me.CheckBoxPage3.Name = Charting.StringTable2.GetText(181933)
        Me.CheckBoxPage3.Size = New System.Drawing.Size(54, 20)
        Me.CheckBoxPage3.TabIndex = 3
        Me.CheckBoxPage3.Tag = Charting.StringTable2.GetText(181952)
        Me.CheckBoxPage3.Text = Charting.StringTable2.GetText(181959)
        Me.CheckBoxPage3.UseVisualStyleBackColor = True
        '
        'LabelCheck3
        '
        Me.LabelCheck3.AutoSize = True
        Me.LabelCheck3.Location = New System.Drawing.Point(310, 162)
        Me.LabelCheck3.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelCheck3.Name = Charting.StringTable2.GetText(500)
        Me.LabelCheck3.Size = New System.Drawing.Size(115, 16)
        Me.LabelCheck3.TabIndex = 43
        Me.LabelCheck3.Text = Charting.StringTable2.GetText(181968)
        '
        'ButtonInsert
        '
        Me.ButtonInsert.Image = Charting.ImageResources.Arrow_Up
        Me.ButtonInsert.Location = New System.Drawing.Point(233, 109)
        Me.ButtonInsert.Margin = New System.Windows.Forms.Padding(5)
        Me.ButtonInsert.Name = Charting.StringTable2.GetText(182001)
        Me.ButtonInsert.Size = New System.Drawing.Size(36, 36)
        Me.ButtonInsert.TabIndex = 46
        Me.ButtonInsert.Tag = Charting.StringTable2.GetText(182038)
        Me.ButtonInsert.UseVisualStyleBackColor = True
        '
        'PanelExpressionBorder
        '
        Me.PanelExpressionBorder.Controls.Add(Me.RichTextExpression)
        Me.PanelExpressionBorder.Dock = System.Windows.Forms.DockStyle.None
        Me.PanelExpressionBorder.Location = New System.Drawing.Point(5, 51)
        Me.PanelExpressionBorder.Margin = New System.Windows.Forms.Padding(5)
        Me.PanelExpressionBorder.Name = Charting.StringTable2.GetText(7021)
        Me.PanelExpressionBorder.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelExpressionBorder.Size = New System.Drawing.Size(696, 53)
        Me.PanelExpressionBorder.TabIndex = 41
        '
        'RichTextExpression
        '
        Me.RichTextExpression.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextExpression.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextExpression.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 8.0!)
        Me.RichTextExpression.HideSelection = False
        Me.RichTextExpression.Location = New System.Drawing.Point(1, 1)
        Me.RichTextExpression.Margin = New System.Windows.Forms.Padding(5)
        Me.RichTextExpression.Name = Charting.StringTable2.GetText(182045)
        Me.RichTextExpression.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RichTextExpression.Size = New System.Drawing.Size(694, 51)
        Me.RichTextExpression.TabIndex = 42
        Me.RichTextExpression.Tag = Charting.StringTable2.GetText(182090)
        Me.RichTextExpression.Text = ""
        '
        'HeadingPage3
        '
        Me.HeadingPage3.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingPage3.LabelText = Charting.StringTable2.GetText(182097)
        Me.HeadingPage3.Location = New System.Drawing.Point(0, 0)
        Me.HeadingPage3.Name = Charting.StringTable2.GetText(182134)
        Me.HeadingPage3.Size = New System.Drawing.Size(706, 21)
        Me.HeadingPage3.TabIndex = 168
        '
        'LabelPage3
        '
        Me.LabelPage3.AutoSize = True
        Me.LabelPage3.Location = New System.Drawing.Point(2, 31)
        Me.LabelPage3.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelPage3.Name = Charting.StringTable2.GetText(182185)
        Me.LabelPage3.Size = New System.Drawing.Size(291, 16)
        Me.LabelPage3.TabIndex = 8
        Me.LabelPage3.Text = Charting.StringTable2.GetText(182232)
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.PanelPage4)
        Me.TabPage4.Location = New System.Drawing.Point(4, 25)
        Me.TabPage4.Name = Charting.StringTable2.GetText(24252)
        Me.TabPage4.Size = New System.Drawing.Size(706, 352)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = Charting.StringTable2.GetText(182329)
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'PanelPage4
        '
        Me.PanelPage4.Controls.Add(Me.LabelPage4)
        Me.PanelPage4.Controls.Add(Me.ButtonPage4C)
        Me.PanelPage4.Controls.Add(Me.ButtonPage4A)
        Me.PanelPage4.Controls.Add(Me.ButtonPage4B)
        Me.PanelPage4.Controls.Add(Me.ButtonPage4D)
        Me.PanelPage4.Controls.Add(Me.LabelStatus1)
        Me.PanelPage4.Controls.Add(Me.LabelStatus5)
        Me.PanelPage4.Controls.Add(Me.LabelStatus3)
        Me.PanelPage4.Controls.Add(Me.LabelStatus2)
        Me.PanelPage4.Controls.Add(Me.HeadingPage4)
        Me.PanelPage4.Controls.Add(Me.LabelWarning)
        Me.PanelPage4.Controls.Add(Me.LabelStatus4)
        Me.PanelPage4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelPage4.Location = New System.Drawing.Point(0, 0)
        Me.PanelPage4.Name = Charting.StringTable2.GetText(182354)
        Me.PanelPage4.Size = New System.Drawing.Size(706, 352)
        Me.PanelPage4.TabIndex = 50
        '
        'LabelPage4
        '
        Me.LabelPage4.AutoSize = True
        Me.LabelPage4.Location = New System.Drawing.Point(8, 72)
        Me.LabelPage4.Name = Charting.StringTable2.GetText(23007)
        Me.LabelPage4.Size = New System.Drawing.Size(162, 16)
        Me.LabelPage4.TabIndex = 176
        Me.LabelPage4.Text = Charting.StringTable2.GetText(182391)
        '
        'ButtonPage4C
        '
        Me.ButtonPage4C.Location = New System.Drawing.Point(231, 193)
        Me.ButtonPage4C.Name = Charting.StringTable2.GetText(182444)
        Me.ButtonPage4C.Size = New System.Drawing.Size(244, 35)
        Me.ButtonPage4C.TabIndex = 3
        Me.ButtonPage4C.Tag = Charting.StringTable2.GetText(182495)
        Me.ButtonPage4C.Text = Charting.StringTable2.GetText(182502)
        Me.ButtonPage4C.UseVisualStyleBackColor = True
        '
        'ButtonPage4A
        '
        Me.ButtonPage4A.Location = New System.Drawing.Point(231, 101)
        Me.ButtonPage4A.Name = Charting.StringTable2.GetText(182561)
        Me.ButtonPage4A.Size = New System.Drawing.Size(244, 35)
        Me.ButtonPage4A.TabIndex = 1
        Me.ButtonPage4A.Tag = Charting.StringTable2.GetText(182604)
        Me.ButtonPage4A.Text = Charting.StringTable2.GetText(182611)
        Me.ButtonPage4A.UseVisualStyleBackColor = True
        '
        'ButtonPage4B
        '
        Me.ButtonPage4B.Location = New System.Drawing.Point(231, 147)
        Me.ButtonPage4B.Name = Charting.StringTable2.GetText(182662)
        Me.ButtonPage4B.Size = New System.Drawing.Size(244, 35)
        Me.ButtonPage4B.TabIndex = 2
        Me.ButtonPage4B.Tag = Charting.StringTable2.GetText(182707)
        Me.ButtonPage4B.Text = Charting.StringTable2.GetText(182714)
        Me.ButtonPage4B.UseVisualStyleBackColor = True
        '
        'ButtonPage4D
        '
        Me.ButtonPage4D.Location = New System.Drawing.Point(231, 258)
        Me.ButtonPage4D.Name = Charting.StringTable2.GetText(182767)
        Me.ButtonPage4D.Size = New System.Drawing.Size(244, 35)
        Me.ButtonPage4D.TabIndex = 4
        Me.ButtonPage4D.Tag = Charting.StringTable2.GetText(182800)
        Me.ButtonPage4D.Text = Charting.StringTable2.GetText(182807)
        Me.ButtonPage4D.UseVisualStyleBackColor = True
        '
        'LabelStatus1
        '
        Me.LabelStatus1.AutoSize = True
        Me.LabelStatus1.Location = New System.Drawing.Point(8, 317)
        Me.LabelStatus1.Name = Charting.StringTable2.GetText(38484)
        Me.LabelStatus1.Size = New System.Drawing.Size(160, 16)
        Me.LabelStatus1.TabIndex = 173
        Me.LabelStatus1.Text = Charting.StringTable2.GetText(182870)
        Me.LabelStatus1.Visible = False
        '
        'LabelStatus5
        '
        Me.LabelStatus5.AutoSize = True
        Me.LabelStatus5.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 7.6!, System.Drawing.FontStyle.Bold)
        Me.LabelStatus5.Location = New System.Drawing.Point(466, 317)
        Me.LabelStatus5.Name = Charting.StringTable2.GetText(19290)
        Me.LabelStatus5.Size = New System.Drawing.Size(172, 16)
        Me.LabelStatus5.TabIndex = 172
        Me.LabelStatus5.Text = Charting.StringTable2.GetText(182925)
        Me.LabelStatus5.Visible = False
        '
        'LabelStatus3
        '
        Me.LabelStatus3.AutoSize = True
        Me.LabelStatus3.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 7.6!, System.Drawing.FontStyle.Bold)
        Me.LabelStatus3.Location = New System.Drawing.Point(298, 317)
        Me.LabelStatus3.Name = Charting.StringTable2.GetText(2464)
        Me.LabelStatus3.Size = New System.Drawing.Size(148, 16)
        Me.LabelStatus3.TabIndex = 171
        Me.LabelStatus3.Text = Charting.StringTable2.GetText(182972)
        Me.LabelStatus3.Visible = False
        '
        'LabelStatus2
        '
        Me.LabelStatus2.AutoSize = True
        Me.LabelStatus2.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 7.6!, System.Drawing.FontStyle.Bold)
        Me.LabelStatus2.Location = New System.Drawing.Point(168, 317)
        Me.LabelStatus2.Name = Charting.StringTable2.GetText(2530)
        Me.LabelStatus2.Size = New System.Drawing.Size(130, 16)
        Me.LabelStatus2.TabIndex = 170
        Me.LabelStatus2.Text = Charting.StringTable2.GetText(183013)
        Me.LabelStatus2.Visible = False
        '
        'HeadingPage4
        '
        Me.HeadingPage4.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingPage4.LabelText = Charting.StringTable2.GetText(183052)
        Me.HeadingPage4.Location = New System.Drawing.Point(0, 0)
        Me.HeadingPage4.Name = Charting.StringTable2.GetText(183093)
        Me.HeadingPage4.Size = New System.Drawing.Size(706, 21)
        Me.HeadingPage4.TabIndex = 169
        '
        'LabelWarning
        '
        Me.LabelWarning.AutoSize = True
        Me.LabelWarning.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelWarning.ForeColor = System.Drawing.Color.Red
        Me.LabelWarning.Location = New System.Drawing.Point(8, 38)
        Me.LabelWarning.Name = Charting.StringTable2.GetText(5419)
        Me.LabelWarning.Size = New System.Drawing.Size(409, 18)
        Me.LabelWarning.TabIndex = 0
        Me.LabelWarning.Text = Charting.StringTable2.GetText(183134)
        '
        'LabelStatus4
        '
        Me.LabelStatus4.AutoSize = True
        Me.LabelStatus4.Location = New System.Drawing.Point(446, 317)
        Me.LabelStatus4.Name = Charting.StringTable2.GetText(37149)
        Me.LabelStatus4.Size = New System.Drawing.Size(20, 16)
        Me.LabelStatus4.TabIndex = 175
        Me.LabelStatus4.Text = Charting.StringTable2.GetText(183249)
        Me.LabelStatus4.Visible = False
        '
        'LabelFilters
        '
        Me.LabelFilters.AutoSize = True
        Me.LabelFilters.Location = New System.Drawing.Point(7, 109)
        Me.LabelFilters.Name = Charting.StringTable2.GetText(2550)
        Me.LabelFilters.Size = New System.Drawing.Size(105, 16)
        Me.LabelFilters.TabIndex = 40
        Me.LabelFilters.Text = Charting.StringTable2.GetText(183254)
        '
        'ButtonFilter3
        '
        Me.ButtonFilter3.Location = New System.Drawing.Point(546, 209)
        Me.ButtonFilter3.Name = Charting.StringTable2.GetText(183291)
        Me.ButtonFilter3.Size = New System.Drawing.Size(178, 35)
        Me.ButtonFilter3.TabIndex = 13
        Me.ButtonFilter3.Tag = Charting.StringTable2.GetText(182495)
        Me.ButtonFilter3.Text = Charting.StringTable2.GetText(183340)
        Me.ButtonFilter3.UseVisualStyleBackColor = True
        '
        'LabelTitle
        '
        Me.LabelTitle.AutoSize = True
        Me.LabelTitle.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelTitle.ForeColor = System.Drawing.Color.DarkBlue
        Me.LabelTitle.Location = New System.Drawing.Point(6, 10)
        Me.LabelTitle.Name = Charting.StringTable2.GetText(183387)
        Me.LabelTitle.Size = New System.Drawing.Size(99, 21)
        Me.LabelTitle.TabIndex = 151
        Me.LabelTitle.Text = Charting.StringTable2.GetText(183426)
        '
        'RadioFilterB
        '
        Me.RadioFilterB.AutoSize = True
        Me.RadioFilterB.Location = New System.Drawing.Point(159, 73)
        Me.RadioFilterB.Name = Charting.StringTable2.GetText(183449)
        Me.RadioFilterB.Size = New System.Drawing.Size(330, 20)
        Me.RadioFilterB.TabIndex = 1
        Me.RadioFilterB.Tag = Charting.StringTable2.GetText(183462)
        Me.RadioFilterB.Text = Charting.StringTable2.GetText(183469)
        Me.RadioFilterB.UseVisualStyleBackColor = True
        '
        'ListFilters
        '
        Me.ListFilters.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.ListFilters.FormattingEnabled = True
        Me.ListFilters.ItemHeight = 16
        Me.ListFilters.Location = New System.Drawing.Point(10, 128)
        Me.ListFilters.Margin = New System.Windows.Forms.Padding(3, 3, 3, 15)
        Me.ListFilters.Name = Charting.StringTable2.GetText(183580)
        Me.ListFilters.ScrollAlwaysVisible = True
        Me.ListFilters.Size = New System.Drawing.Size(530, 164)
        Me.ListFilters.TabIndex = 10
        Me.ListFilters.Tag = Charting.StringTable2.GetText(183629)
        '
        'RadioFilterA
        '
        Me.RadioFilterA.AutoSize = True
        Me.RadioFilterA.Checked = True
        Me.RadioFilterA.Location = New System.Drawing.Point(159, 47)
        Me.RadioFilterA.Name = Charting.StringTable2.GetText(183636)
        Me.RadioFilterA.Size = New System.Drawing.Size(252, 20)
        Me.RadioFilterA.TabIndex = 0
        Me.RadioFilterA.TabStop = True
        Me.RadioFilterA.Tag = Charting.StringTable2.GetText(183462)
        Me.RadioFilterA.Text = Charting.StringTable2.GetText(183649)
        Me.RadioFilterA.UseVisualStyleBackColor = True
        '
        'ButtonFilter4
        '
        Me.ButtonFilter4.Location = New System.Drawing.Point(546, 258)
        Me.ButtonFilter4.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.ButtonFilter4.Name = Charting.StringTable2.GetText(183730)
        Me.ButtonFilter4.Size = New System.Drawing.Size(178, 35)
        Me.ButtonFilter4.TabIndex = 14
        Me.ButtonFilter4.Tag = Charting.StringTable2.GetText(183769)
        Me.ButtonFilter4.Text = Charting.StringTable2.GetText(183776)
        Me.ButtonFilter4.UseVisualStyleBackColor = True
        '
        'LabelFilterMode
        '
        Me.LabelFilterMode.AutoSize = True
        Me.LabelFilterMode.Location = New System.Drawing.Point(7, 49)
        Me.LabelFilterMode.Name = Charting.StringTable2.GetText(1565)
        Me.LabelFilterMode.Size = New System.Drawing.Size(135, 16)
        Me.LabelFilterMode.TabIndex = 2
        Me.LabelFilterMode.Text = Charting.StringTable2.GetText(183791)
        '
        'ButtonFilter1
        '
        Me.ButtonFilter1.Location = New System.Drawing.Point(546, 127)
        Me.ButtonFilter1.Name = Charting.StringTable2.GetText(183836)
        Me.ButtonFilter1.Size = New System.Drawing.Size(178, 35)
        Me.ButtonFilter1.TabIndex = 11
        Me.ButtonFilter1.Tag = Charting.StringTable2.GetText(182604)
        Me.ButtonFilter1.Text = Charting.StringTable2.GetText(183877)
        Me.ButtonFilter1.UseVisualStyleBackColor = True
        '
        'ButtonFilter2
        '
        Me.ButtonFilter2.Location = New System.Drawing.Point(546, 168)
        Me.ButtonFilter2.Name = Charting.StringTable2.GetText(183916)
        Me.ButtonFilter2.Size = New System.Drawing.Size(178, 35)
        Me.ButtonFilter2.TabIndex = 12
        Me.ButtonFilter2.Tag = Charting.StringTable2.GetText(182707)
        Me.ButtonFilter2.Text = Charting.StringTable2.GetText(183959)
        Me.ButtonFilter2.UseVisualStyleBackColor = True
        '
        'PanelBorderRight
        '
        Me.PanelBorderRight.Controls.Add(Me.PanelHelp)
        Me.PanelBorderRight.Location = New System.Drawing.Point(0, 0)
        Me.PanelBorderRight.Name = Charting.StringTable2.GetText(43652)
        Me.PanelBorderRight.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBorderRight.Size = New System.Drawing.Size(271, 668)
        Me.PanelBorderRight.TabIndex = 3
        '
        'PanelHelp
        '
        Me.PanelHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.PanelHelp.Controls.Add(Me.RichTextHelp)
        Me.PanelHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelHelp.Location = New System.Drawing.Point(1, 1)
        Me.PanelHelp.Name = Charting.StringTable2.GetText(19905)
        Me.PanelHelp.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelHelp.Size = New System.Drawing.Size(269, 666)
        Me.PanelHelp.TabIndex = 4
        '
        'RichTextHelp
        '
        Me.RichTextHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.RichTextHelp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextHelp.DetectUrls = False
        Me.RichTextHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextHelp.Location = New System.Drawing.Point(5, 5)
        Me.RichTextHelp.Name = Charting.StringTable2.GetText(43706)
        Me.RichTextHelp.ReadOnly = True
        Me.RichTextHelp.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RichTextHelp.Size = New System.Drawing.Size(259, 656)
        Me.RichTextHelp.TabIndex = 0
        Me.RichTextHelp.TabStop = False
        Me.RichTextHelp.Text = ""
        '
        'PanelMenu
        '
        Me.PanelMenu.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.PanelMenu.Controls.Add(Me.PanelMenuButtons)
        Me.PanelMenu.Controls.Add(Me.MenuStripMain)
        Me.PanelMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelMenu.Location = New System.Drawing.Point(5, 0)
        Me.PanelMenu.Name = Charting.StringTable2.GetText(44185)
        Me.PanelMenu.Size = New System.Drawing.Size(1011, 28)
        Me.PanelMenu.TabIndex = 506
        '
        'PanelMenuButtons
        '
        Me.PanelMenuButtons.AutoSize = True
        Me.PanelMenuButtons.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelMenuButtons.Controls.Add(Me.ButtonVideo)
        Me.PanelMenuButtons.Controls.Add(Me.ButtonHelp)
        Me.PanelMenuButtons.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelMenuButtons.Location = New System.Drawing.Point(959, 0)
        Me.PanelMenuButtons.Name = Charting.StringTable2.GetText(45041)
        Me.PanelMenuButtons.Padding = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.PanelMenuButtons.Size = New System.Drawing.Size(52, 28)
        Me.PanelMenuButtons.TabIndex = 504
        '
        'ButtonVideo
        '
        Me.ButtonVideo.BackColor = System.Drawing.Color.Transparent
        Me.ButtonVideo.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonVideo.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ButtonVideo.FlatAppearance.BorderSize = 0
        Me.ButtonVideo.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonVideo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonVideo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonVideo.Font = New System.Drawing.Font(Charting.StringTable2.GetText(261), 6.2!)
        Me.ButtonVideo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.ButtonVideo.Image = Charting.ImageResources.Video_Small
        Me.ButtonVideo.Location = New System.Drawing.Point(0, 1)
        Me.ButtonVideo.Name = Charting.StringTable2.GetText(171021)
        Me.ButtonVideo.Size = New System.Drawing.Size(26, 26)
        Me.ButtonVideo.TabIndex = 1
        Me.ButtonVideo.Tag = ""
        Me.ButtonVideo.UseVisualStyleBackColor = True
        '
        'ButtonHelp
        '
        Me.ButtonHelp.BackColor = System.Drawing.Color.Transparent
        Me.ButtonHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonHelp.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ButtonHelp.FlatAppearance.BorderSize = 0
        Me.ButtonHelp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonHelp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonHelp.Image = Charting.ImageResources.Help_Small
        Me.ButtonHelp.Location = New System.Drawing.Point(26, 1)
        Me.ButtonHelp.Name = Charting.StringTable2.GetText(45062)
        Me.ButtonHelp.Size = New System.Drawing.Size(26, 26)
        Me.ButtonHelp.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.ButtonHelp, Charting.StringTable2.GetText(184000))
        Me.ButtonHelp.UseVisualStyleBackColor = True
        '
        'MenuStripMain
        '
        Me.MenuStripMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.MenuStripMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MenuStripMain.Font = New System.Drawing.Font(Charting.StringTable2.GetText(2164), 9.0!)
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFile, Me.MenuHelp})
        Me.MenuStripMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripMain.Name = Charting.StringTable2.GetText(44206)
        Me.MenuStripMain.Padding = New System.Windows.Forms.Padding(5, 2, 0, 2)
        Me.MenuStripMain.Size = New System.Drawing.Size(1011, 28)
        Me.MenuStripMain.TabIndex = 0
        Me.MenuStripMain.Text = Charting.StringTable2.GetText(44206)
        '
        'MenuFile
        '
        Me.MenuFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MenuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFileOpen, Me.MenuFileSave})
        Me.MenuFile.Name = Charting.StringTable2.GetText(44227)
        Me.MenuFile.Size = New System.Drawing.Size(43, 24)
        Me.MenuFile.Text = Charting.StringTable2.GetText(44246)
        '
        'MenuFileOpen
        '
        Me.MenuFileOpen.Image = Charting.ImageResources.File_Open
        Me.MenuFileOpen.Name = Charting.StringTable2.GetText(44346)
        Me.MenuFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.MenuFileOpen.Size = New System.Drawing.Size(326, 22)
        Me.MenuFileOpen.Text = Charting.StringTable2.GetText(184009)
        '
        'MenuFileSave
        '
        Me.MenuFileSave.Image = Charting.ImageResources.File_Save
        Me.MenuFileSave.Name = Charting.StringTable2.GetText(44456)
        Me.MenuFileSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.MenuFileSave.Size = New System.Drawing.Size(326, 22)
        Me.MenuFileSave.Text = Charting.StringTable2.GetText(184074)
        '
        'MenuHelp
        '
        Me.MenuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuHelpTopics, Me.MenuHelpVideo})
        Me.MenuHelp.Name = Charting.StringTable2.GetText(44815)
        Me.MenuHelp.Size = New System.Drawing.Size(49, 24)
        Me.MenuHelp.Text = Charting.StringTable2.GetText(44834)
        '
        'MenuHelpTopics
        '
        Me.MenuHelpTopics.Image = Charting.ImageResources.Help_Small
        Me.MenuHelpTopics.Name = Charting.StringTable2.GetText(184119)
        Me.MenuHelpTopics.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.MenuHelpTopics.Size = New System.Drawing.Size(175, 22)
        Me.MenuHelpTopics.Text = Charting.StringTable2.GetText(184152)
        '
        'MenuHelpVideo
        '
        Me.MenuHelpVideo.Image = Charting.ImageResources.Video_Small
        Me.MenuHelpVideo.Name = Charting.StringTable2.GetText(184177)
        Me.MenuHelpVideo.Size = New System.Drawing.Size(175, 22)
        Me.MenuHelpVideo.Text = Charting.StringTable2.GetText(184208)
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.ButtonCancel)
        Me.PanelBottom.Controls.Add(Me.ButtonOk)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(5, 696)
        Me.PanelBottom.Name = Charting.StringTable2.GetText(172253)
        Me.PanelBottom.Size = New System.Drawing.Size(1011, 45)
        Me.PanelBottom.TabIndex = 123
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(911, 5)
        Me.ButtonCancel.Name = Charting.StringTable2.GetText(44115)
        Me.ButtonCancel.Size = New System.Drawing.Size(100, 35)
        Me.ButtonCancel.TabIndex = 121
        Me.ButtonCancel.Text = Charting.StringTable2.GetText(44143)
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.Location = New System.Drawing.Point(806, 5)
        Me.ButtonOk.Name = Charting.StringTable2.GetText(44158)
        Me.ButtonOk.Size = New System.Drawing.Size(100, 35)
        Me.ButtonOk.TabIndex = 120
        Me.ButtonOk.Text = Charting.StringTable2.GetText(44178)
        Me.ButtonOk.UseVisualStyleBackColor = True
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
        Me.PanelBorderLeft.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.PanelMain.PerformLayout()
        Me.PanelTabs.ResumeLayout(False)
        Me.TabControlOptions.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.PanelPage1.ResumeLayout(False)
        Me.PanelPage1.PerformLayout()
        CType(Me.SpinColumns1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.PanelPage2.ResumeLayout(False)
        Me.PanelPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.PanelPage3.ResumeLayout(False)
        Me.PanelPage3.PerformLayout()
        Me.PanelKeypad.ResumeLayout(False)
        Me.PanelFunctions.ResumeLayout(False)
        Me.PanelFunctions.PerformLayout()
        CType(Me.SpinColumns3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelExpressionBorder.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.PanelPage4.ResumeLayout(False)
        Me.PanelPage4.PerformLayout()
        Me.PanelBorderRight.ResumeLayout(False)
        Me.PanelHelp.ResumeLayout(False)
        Me.PanelMenu.ResumeLayout(False)
        Me.PanelMenu.PerformLayout()
        Me.PanelMenuButtons.ResumeLayout(False)
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.PanelBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

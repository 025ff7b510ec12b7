Imports Charting
Imports RENLEVO1

Namespace BRAVATRO
Partial Public NotInheritable Class DataTypeFormatFrm
	Inherits System.Windows.Forms.Form

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.FormatNewLabel = New LabelNC
		Me.HeadingLine2 = New HeadingLine
		Me.LabelNC20 = New LabelNC
		Me.HeadingUnderline2 = New HeadingUnderline
		Me.LabelNC6 = New LabelNC
		Me.HeadingUnderline3 = New HeadingUnderline
		Me.LabelNC19 = New LabelNC
		Me.FormatDatePanel = New PanelNC
		Me.LabelNC21 = New LabelNC
		Me.LabelNC7 = New LabelNC
		Me.ListView_FormatDate = New System.Windows.Forms.ListView
		Me.SampleZeroLabel = New LabelNC
		Me.FormatCustomPanel = New PanelNC
		Me.FormatCustomTextBox = New TextBoxNC
		Me.LabelNC10 = New LabelNC
		Me.FormatCustomListBox = New ListBoxNC
		Me.FormatWasLabel = New LabelNC
		Me.SampleTextLabel = New LabelNC
		Me.GeneralLabel = New LabelNC
		Me.LabelNC15 = New LabelNC
		Me.LabelNC16 = New LabelNC
		Me.FormatPercentSpaceCB = New CheckBoxNC
		Me.SamplePositiveLabel = New LabelNC
		Me.FormatThousandsCB = New CheckBoxNC
		Me.SampleNegativeLabel = New LabelNC
		Me.FormatScientificCharCB = New CheckBoxNC
		Me.LabelNC13 = New LabelNC
		Me.SampleNumberLabel = New LabelNC
		Me.DataTypeRB_Text = New RadioButtonNC
		Me.FormatLabel = New LabelNC
		Me.FormatSpecialPanel = New PanelNC
		Me.LabelNC18 = New LabelNC
		Me.FormatSpecialListView = New System.Windows.Forms.ListView
		Me.FormatNegNumPanel = New PanelNC
		Me.FormatNegRB3 = New RadioButtonNC
		Me.FormatNegRB4 = New RadioButtonNC
		Me.FormatNegRB1 = New RadioButtonNC
		Me.LabelNC11 = New LabelNC
		Me.FormatNegRB2 = New RadioButtonNC
		Me.DataTypeRB_Date = New RadioButtonNC
		Me.FormatDecPlacesPanel = New PanelNC
		Me.LabelNC17 = New LabelNC
		Me.FormatDecimalPlacesBox = New SpinBoxNC
		Me.DataTypeRB_General = New RadioButtonNC
		Me.FormatCategoryListBox = New ListBoxNC
		Me.FormatCurrencySymPanel = New PanelNC
		Me.FormatCurrencySpaceCB = New CheckBoxNC
		Me.FormatCurrencyAfterRB = New RadioButtonNC
		Me.FormatCurrencyBeforeRB = New RadioButtonNC
		Me.FormatCurrencySymBox = New ComboBoxNC
		Me.LabelNC12 = New LabelNC
		Me.FormatCategoryLabel = New LabelNC
		Me.ToolTipNC1 = New ToolTipNC
		Me.Panel1 = New PanelNC
		Me.Btn_Cancel = New ButtonNC
		Me.Btn_OK = New ButtonNC
		Me.PanelBlueBorder1 = New PanelBlueBorder
		Me.PanelNC1 = New PanelNC
		Me.PanelNC2 = New PanelNC
		Me.Panel_Title = New PanelNC
		Me.Label_Title = New LabelNC
		Me.Btn_Video = New ButtonOrange
		Me.FormatDatePanel.SuspendLayout()
		Me.FormatCustomPanel.SuspendLayout()
		Me.FormatSpecialPanel.SuspendLayout()
		Me.FormatNegNumPanel.SuspendLayout()
		Me.FormatDecPlacesPanel.SuspendLayout()
		CType(Me.FormatDecimalPlacesBox, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.FormatCurrencySymPanel.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.PanelBlueBorder1.SuspendLayout()
		Me.PanelNC1.SuspendLayout()
		Me.PanelNC2.SuspendLayout()
		Me.Panel_Title.SuspendLayout()
		Me.SuspendLayout()
		'
		'FormatNewLabel
		'
		Me.FormatNewLabel.AutoSize = True
		Me.FormatNewLabel.Location = New System.Drawing.Point(173, 544)
		Me.FormatNewLabel.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatNewLabel.Name = StringTable2.GetText(168255)
		Me.FormatNewLabel.Size = New System.Drawing.Size(72, 16)
		Me.FormatNewLabel.TabIndex = 80
		Me.FormatNewLabel.Text = StringTable2.GetText(168284)
		'
		'HeadingLine2
		'
		Me.HeadingLine2.LabelText = StringTable2.GetText(168305)
		Me.HeadingLine2.Location = New System.Drawing.Point(30, 385)
		Me.HeadingLine2.Name = StringTable2.GetText(97307)
		Me.HeadingLine2.Size = New System.Drawing.Size(510, 16)
		Me.HeadingLine2.TabIndex = 78
		'
		'LabelNC20
		'
		Me.LabelNC20.AutoSize = True
		Me.LabelNC20.Location = New System.Drawing.Point(42, 544)
		Me.LabelNC20.Margin = New System.Windows.Forms.Padding(5)
		Me.LabelNC20.Name = StringTable2.GetText(21836)
		Me.LabelNC20.Size = New System.Drawing.Size(115, 16)
		Me.LabelNC20.TabIndex = 79
		Me.LabelNC20.Text = StringTable2.GetText(168342)
		'
		'HeadingUnderline2
		'
		Me.HeadingUnderline2.LabelText = StringTable2.GetText(168379)
		Me.HeadingUnderline2.Location = New System.Drawing.Point(10, 126)
		Me.HeadingUnderline2.Name = StringTable2.GetText(39238)
		Me.HeadingUnderline2.Size = New System.Drawing.Size(547, 21)
		Me.HeadingUnderline2.TabIndex = 77
		'
		'LabelNC6
		'
		Me.LabelNC6.AutoSize = True
		Me.LabelNC6.Location = New System.Drawing.Point(42, 493)
		Me.LabelNC6.Margin = New System.Windows.Forms.Padding(5)
		Me.LabelNC6.Name = StringTable2.GetText(22808)
		Me.LabelNC6.Size = New System.Drawing.Size(38, 16)
		Me.LabelNC6.TabIndex = 78
		Me.LabelNC6.Text = StringTable2.GetText(168470)
		'
		'HeadingUnderline3
		'
		Me.HeadingUnderline3.LabelText = StringTable2.GetText(168481)
		Me.HeadingUnderline3.Location = New System.Drawing.Point(10, 6)
		Me.HeadingUnderline3.Name = StringTable2.GetText(22972)
		Me.HeadingUnderline3.Size = New System.Drawing.Size(547, 21)
		Me.HeadingUnderline3.TabIndex = 76
		'
		'LabelNC19
		'
		Me.LabelNC19.AutoSize = True
		Me.LabelNC19.Location = New System.Drawing.Point(42, 472)
		Me.LabelNC19.Margin = New System.Windows.Forms.Padding(5)
		Me.LabelNC19.Name = StringTable2.GetText(2587)
		Me.LabelNC19.Size = New System.Drawing.Size(39, 16)
		Me.LabelNC19.TabIndex = 77
		Me.LabelNC19.Text = StringTable2.GetText(168514)
		'
		'FormatDatePanel
		'
		Me.FormatDatePanel.AutoSize = True
		Me.FormatDatePanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.FormatDatePanel.Controls.Add(Me.LabelNC21)
		Me.FormatDatePanel.Controls.Add(Me.LabelNC7)
		Me.FormatDatePanel.Controls.Add(Me.ListView_FormatDate)
		Me.FormatDatePanel.Location = New System.Drawing.Point(646, 577)
		Me.FormatDatePanel.Name = StringTable2.GetText(168525)
		Me.FormatDatePanel.Size = New System.Drawing.Size(369, 223)
		Me.FormatDatePanel.TabIndex = 19
		'
		'LabelNC21
		'
		Me.LabelNC21.AutoSize = True
		Me.LabelNC21.Location = New System.Drawing.Point(-3, 186)
		Me.LabelNC21.Margin = New System.Windows.Forms.Padding(5)
		Me.LabelNC21.MaximumSize = New System.Drawing.Size(370, 0)
		Me.LabelNC21.Name = StringTable2.GetText(21984)
		Me.LabelNC21.Size = New System.Drawing.Size(367, 32)
		Me.LabelNC21.TabIndex = 75
		Me.LabelNC21.Text = StringTable2.GetText(168556)
		'
		'LabelNC7
		'
		Me.LabelNC7.AutoSize = True
		Me.LabelNC7.Location = New System.Drawing.Point(-3, 0)
		Me.LabelNC7.Margin = New System.Windows.Forms.Padding(5)
		Me.LabelNC7.Name = StringTable2.GetText(2567)
		Me.LabelNC7.Size = New System.Drawing.Size(41, 16)
		Me.LabelNC7.TabIndex = 71
		Me.LabelNC7.Text = StringTable2.GetText(64490)
		'
		'ListView_FormatDate
		'
		Me.ListView_FormatDate.Font = New System.Drawing.Font(StringTable2.GetText(261), 8.0!)
		Me.ListView_FormatDate.FullRowSelect = True
		Me.ListView_FormatDate.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.ListView_FormatDate.HideSelection = False
		Me.ListView_FormatDate.Location = New System.Drawing.Point(0, 19)
		Me.ListView_FormatDate.MultiSelect = False
		Me.ListView_FormatDate.Name = StringTable2.GetText(168802)
		Me.ListView_FormatDate.Size = New System.Drawing.Size(359, 164)
		Me.ListView_FormatDate.TabIndex = 81
		Me.ListView_FormatDate.UseCompatibleStateImageBehavior = False
		Me.ListView_FormatDate.View = System.Windows.Forms.View.Details
		'
		'SampleZeroLabel
		'
		Me.SampleZeroLabel.AutoSize = True
		Me.SampleZeroLabel.Location = New System.Drawing.Point(114, 472)
		Me.SampleZeroLabel.Margin = New System.Windows.Forms.Padding(5)
		Me.SampleZeroLabel.Name = StringTable2.GetText(168841)
		Me.SampleZeroLabel.Size = New System.Drawing.Size(81, 16)
		Me.SampleZeroLabel.TabIndex = 70
		Me.SampleZeroLabel.Text = StringTable2.GetText(168872)
		'
		'FormatCustomPanel
		'
		Me.FormatCustomPanel.AutoSize = True
		Me.FormatCustomPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.FormatCustomPanel.Controls.Add(Me.FormatCustomTextBox)
		Me.FormatCustomPanel.Controls.Add(Me.LabelNC10)
		Me.FormatCustomPanel.Controls.Add(Me.FormatCustomListBox)
		Me.FormatCustomPanel.Location = New System.Drawing.Point(646, 246)
		Me.FormatCustomPanel.Name = StringTable2.GetText(168895)
		Me.FormatCustomPanel.Size = New System.Drawing.Size(364, 213)
		Me.FormatCustomPanel.TabIndex = 17
		'
		'FormatCustomTextBox
		'
		Me.FormatCustomTextBox.Location = New System.Drawing.Point(0, 19)
		Me.FormatCustomTextBox.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatCustomTextBox.Name = StringTable2.GetText(168930)
		Me.FormatCustomTextBox.Size = New System.Drawing.Size(359, 24)
		Me.FormatCustomTextBox.TabIndex = 1
		'
		'LabelNC10
		'
		Me.LabelNC10.AutoSize = True
		Me.LabelNC10.Location = New System.Drawing.Point(-3, 0)
		Me.LabelNC10.Margin = New System.Windows.Forms.Padding(5)
		Me.LabelNC10.Name = StringTable2.GetText(20393)
		Me.LabelNC10.Size = New System.Drawing.Size(41, 16)
		Me.LabelNC10.TabIndex = 73
		Me.LabelNC10.Text = StringTable2.GetText(64490)
		'
		'FormatCustomListBox
		'
		Me.FormatCustomListBox.FormattingEnabled = True
		Me.FormatCustomListBox.ItemHeight = 16
		Me.FormatCustomListBox.Location = New System.Drawing.Point(0, 44)
		Me.FormatCustomListBox.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatCustomListBox.Name = StringTable2.GetText(168969)
		Me.FormatCustomListBox.Size = New System.Drawing.Size(359, 164)
		Me.FormatCustomListBox.TabIndex = 2
		'
		'FormatWasLabel
		'
		Me.FormatWasLabel.AutoSize = True
		Me.FormatWasLabel.Location = New System.Drawing.Point(173, 524)
		Me.FormatWasLabel.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatWasLabel.Name = StringTable2.GetText(169008)
		Me.FormatWasLabel.Size = New System.Drawing.Size(78, 16)
		Me.FormatWasLabel.TabIndex = 76
		Me.FormatWasLabel.Text = StringTable2.GetText(169037)
		'
		'SampleTextLabel
		'
		Me.SampleTextLabel.AutoSize = True
		Me.SampleTextLabel.Location = New System.Drawing.Point(114, 493)
		Me.SampleTextLabel.Margin = New System.Windows.Forms.Padding(5)
		Me.SampleTextLabel.Name = StringTable2.GetText(169058)
		Me.SampleTextLabel.Size = New System.Drawing.Size(80, 16)
		Me.SampleTextLabel.TabIndex = 69
		Me.SampleTextLabel.Text = StringTable2.GetText(169089)
		'
		'GeneralLabel
		'
		Me.GeneralLabel.AutoSize = True
		Me.GeneralLabel.Location = New System.Drawing.Point(643, 521)
		Me.GeneralLabel.Margin = New System.Windows.Forms.Padding(5)
		Me.GeneralLabel.MaximumSize = New System.Drawing.Size(350, 0)
		Me.GeneralLabel.Name = StringTable2.GetText(169112)
		Me.GeneralLabel.Size = New System.Drawing.Size(341, 48)
		Me.GeneralLabel.TabIndex = 61
		Me.GeneralLabel.Text = StringTable2.GetText(169137)
		'
		'LabelNC15
		'
		Me.LabelNC15.AutoSize = True
		Me.LabelNC15.Location = New System.Drawing.Point(42, 430)
		Me.LabelNC15.Margin = New System.Windows.Forms.Padding(5)
		Me.LabelNC15.Name = StringTable2.GetText(23007)
		Me.LabelNC15.Size = New System.Drawing.Size(56, 16)
		Me.LabelNC15.TabIndex = 65
		Me.LabelNC15.Text = StringTable2.GetText(169437)
		'
		'LabelNC16
		'
		Me.LabelNC16.AutoSize = True
		Me.LabelNC16.Location = New System.Drawing.Point(42, 451)
		Me.LabelNC16.Margin = New System.Windows.Forms.Padding(5)
		Me.LabelNC16.Name = StringTable2.GetText(23026)
		Me.LabelNC16.Size = New System.Drawing.Size(62, 16)
		Me.LabelNC16.TabIndex = 66
		Me.LabelNC16.Text = StringTable2.GetText(169456)
		'
		'FormatPercentSpaceCB
		'
		Me.FormatPercentSpaceCB.AutoSize = True
		Me.FormatPercentSpaceCB.Location = New System.Drawing.Point(391, 210)
		Me.FormatPercentSpaceCB.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatPercentSpaceCB.Name = StringTable2.GetText(169475)
		Me.FormatPercentSpaceCB.Size = New System.Drawing.Size(122, 20)
		Me.FormatPercentSpaceCB.TabIndex = 13
		Me.FormatPercentSpaceCB.Text = StringTable2.GetText(169516)
		Me.FormatPercentSpaceCB.UseVisualStyleBackColor = True
		'
		'SamplePositiveLabel
		'
		Me.SamplePositiveLabel.AutoSize = True
		Me.SamplePositiveLabel.Location = New System.Drawing.Point(114, 430)
		Me.SamplePositiveLabel.Margin = New System.Windows.Forms.Padding(5)
		Me.SamplePositiveLabel.Name = StringTable2.GetText(169545)
		Me.SamplePositiveLabel.Size = New System.Drawing.Size(63, 16)
		Me.SamplePositiveLabel.TabIndex = 63
		Me.SamplePositiveLabel.Text = StringTable2.GetText(169584)
		'
		'FormatThousandsCB
		'
		Me.FormatThousandsCB.AutoSize = True
		Me.FormatThousandsCB.Location = New System.Drawing.Point(191, 210)
		Me.FormatThousandsCB.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatThousandsCB.Name = StringTable2.GetText(169601)
		Me.FormatThousandsCB.Size = New System.Drawing.Size(196, 20)
		Me.FormatThousandsCB.TabIndex = 12
		Me.FormatThousandsCB.Text = StringTable2.GetText(169636)
		Me.FormatThousandsCB.UseVisualStyleBackColor = True
		'
		'SampleNegativeLabel
		'
		Me.SampleNegativeLabel.AutoSize = True
		Me.SampleNegativeLabel.Location = New System.Drawing.Point(114, 451)
		Me.SampleNegativeLabel.Margin = New System.Windows.Forms.Padding(5)
		Me.SampleNegativeLabel.Name = StringTable2.GetText(169691)
		Me.SampleNegativeLabel.Size = New System.Drawing.Size(60, 16)
		Me.SampleNegativeLabel.TabIndex = 64
		Me.SampleNegativeLabel.Text = StringTable2.GetText(169730)
		'
		'FormatScientificCharCB
		'
		Me.FormatScientificCharCB.AutoSize = True
		Me.FormatScientificCharCB.Location = New System.Drawing.Point(520, 210)
		Me.FormatScientificCharCB.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatScientificCharCB.Name = StringTable2.GetText(169747)
		Me.FormatScientificCharCB.Size = New System.Drawing.Size(118, 20)
		Me.FormatScientificCharCB.TabIndex = 14
		Me.FormatScientificCharCB.Text = StringTable2.GetText(169792)
		Me.FormatScientificCharCB.UseVisualStyleBackColor = True
		'
		'LabelNC13
		'
		Me.LabelNC13.AutoSize = True
		Me.LabelNC13.Location = New System.Drawing.Point(42, 409)
		Me.LabelNC13.Margin = New System.Windows.Forms.Padding(5)
		Me.LabelNC13.Name = StringTable2.GetText(19320)
		Me.LabelNC13.Size = New System.Drawing.Size(45, 16)
		Me.LabelNC13.TabIndex = 68
		Me.LabelNC13.Text = StringTable2.GetText(169821)
		'
		'SampleNumberLabel
		'
		Me.SampleNumberLabel.AutoSize = True
		Me.SampleNumberLabel.Location = New System.Drawing.Point(114, 409)
		Me.SampleNumberLabel.Margin = New System.Windows.Forms.Padding(5)
		Me.SampleNumberLabel.Name = StringTable2.GetText(169834)
		Me.SampleNumberLabel.Size = New System.Drawing.Size(53, 16)
		Me.SampleNumberLabel.TabIndex = 67
		Me.SampleNumberLabel.Text = StringTable2.GetText(132565)
		'
		'DataTypeRB_Text
		'
		Me.DataTypeRB_Text.AutoSize = True
		Me.DataTypeRB_Text.Location = New System.Drawing.Point(30, 60)
		Me.DataTypeRB_Text.Margin = New System.Windows.Forms.Padding(5)
		Me.DataTypeRB_Text.Name = StringTable2.GetText(169869)
		Me.DataTypeRB_Text.Size = New System.Drawing.Size(54, 20)
		Me.DataTypeRB_Text.TabIndex = 2
		Me.DataTypeRB_Text.Text = StringTable2.GetText(45174)
		Me.DataTypeRB_Text.UseVisualStyleBackColor = True
		'
		'FormatLabel
		'
		Me.FormatLabel.AutoSize = True
		Me.FormatLabel.Location = New System.Drawing.Point(42, 524)
		Me.FormatLabel.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatLabel.Name = StringTable2.GetText(169900)
		Me.FormatLabel.Size = New System.Drawing.Size(121, 16)
		Me.FormatLabel.TabIndex = 65
		Me.FormatLabel.Text = StringTable2.GetText(169923)
		'
		'FormatSpecialPanel
		'
		Me.FormatSpecialPanel.AutoSize = True
		Me.FormatSpecialPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.FormatSpecialPanel.Controls.Add(Me.LabelNC18)
		Me.FormatSpecialPanel.Controls.Add(Me.FormatSpecialListView)
		Me.FormatSpecialPanel.Location = New System.Drawing.Point(646, 19)
		Me.FormatSpecialPanel.Name = StringTable2.GetText(169960)
		Me.FormatSpecialPanel.Size = New System.Drawing.Size(362, 218)
		Me.FormatSpecialPanel.TabIndex = 16
		'
		'LabelNC18
		'
		Me.LabelNC18.AutoSize = True
		Me.LabelNC18.Location = New System.Drawing.Point(-3, 0)
		Me.LabelNC18.Margin = New System.Windows.Forms.Padding(5)
		Me.LabelNC18.Name = StringTable2.GetText(22922)
		Me.LabelNC18.Size = New System.Drawing.Size(41, 16)
		Me.LabelNC18.TabIndex = 71
		Me.LabelNC18.Text = StringTable2.GetText(64490)
		'
		'FormatSpecialListView
		'
		Me.FormatSpecialListView.Font = New System.Drawing.Font(StringTable2.GetText(261), 8.0!)
		Me.FormatSpecialListView.FullRowSelect = True
		Me.FormatSpecialListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.FormatSpecialListView.HideSelection = False
		Me.FormatSpecialListView.Location = New System.Drawing.Point(0, 19)
		Me.FormatSpecialListView.MultiSelect = False
		Me.FormatSpecialListView.Name = StringTable2.GetText(169997)
		Me.FormatSpecialListView.Size = New System.Drawing.Size(359, 196)
		Me.FormatSpecialListView.TabIndex = 82
		Me.FormatSpecialListView.UseCompatibleStateImageBehavior = False
		Me.FormatSpecialListView.View = System.Windows.Forms.View.Details
		'
		'FormatNegNumPanel
		'
		Me.FormatNegNumPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.FormatNegNumPanel.Controls.Add(Me.FormatNegRB3)
		Me.FormatNegNumPanel.Controls.Add(Me.FormatNegRB4)
		Me.FormatNegNumPanel.Controls.Add(Me.FormatNegRB1)
		Me.FormatNegNumPanel.Controls.Add(Me.LabelNC11)
		Me.FormatNegNumPanel.Controls.Add(Me.FormatNegRB2)
		Me.FormatNegNumPanel.Location = New System.Drawing.Point(191, 241)
		Me.FormatNegNumPanel.Name = StringTable2.GetText(170040)
		Me.FormatNegNumPanel.Size = New System.Drawing.Size(350, 129)
		Me.FormatNegNumPanel.TabIndex = 18
		'
		'FormatNegRB3
		'
		Me.FormatNegRB3.AutoSize = True
		Me.FormatNegRB3.ForeColor = System.Drawing.Color.Red
		Me.FormatNegRB3.Location = New System.Drawing.Point(17, 75)
		Me.FormatNegRB3.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatNegRB3.Name = StringTable2.GetText(170075)
		Me.FormatNegRB3.Size = New System.Drawing.Size(84, 20)
		Me.FormatNegRB3.TabIndex = 61
		Me.FormatNegRB3.Text = StringTable2.GetText(170100)
		Me.FormatNegRB3.UseVisualStyleBackColor = True
		'
		'FormatNegRB4
		'
		Me.FormatNegRB4.AutoSize = True
		Me.FormatNegRB4.ForeColor = System.Drawing.Color.Red
		Me.FormatNegRB4.Location = New System.Drawing.Point(17, 100)
		Me.FormatNegRB4.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatNegRB4.Name = StringTable2.GetText(170119)
		Me.FormatNegRB4.Size = New System.Drawing.Size(89, 20)
		Me.FormatNegRB4.TabIndex = 60
		Me.FormatNegRB4.Text = StringTable2.GetText(170144)
		Me.FormatNegRB4.UseVisualStyleBackColor = True
		'
		'FormatNegRB1
		'
		Me.FormatNegRB1.AutoSize = True
		Me.FormatNegRB1.Checked = True
		Me.FormatNegRB1.Location = New System.Drawing.Point(17, 25)
		Me.FormatNegRB1.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatNegRB1.Name = StringTable2.GetText(170165)
		Me.FormatNegRB1.Size = New System.Drawing.Size(91, 20)
		Me.FormatNegRB1.TabIndex = 57
		Me.FormatNegRB1.TabStop = True
		Me.FormatNegRB1.Text = StringTable2.GetText(170190)
		Me.FormatNegRB1.UseVisualStyleBackColor = True
		'
		'LabelNC11
		'
		Me.LabelNC11.AutoSize = True
		Me.LabelNC11.Location = New System.Drawing.Point(-3, 0)
		Me.LabelNC11.Margin = New System.Windows.Forms.Padding(5)
		Me.LabelNC11.Name = StringTable2.GetText(19290)
		Me.LabelNC11.Size = New System.Drawing.Size(156, 16)
		Me.LabelNC11.TabIndex = 55
		Me.LabelNC11.Text = StringTable2.GetText(170211)
		'
		'FormatNegRB2
		'
		Me.FormatNegRB2.AutoSize = True
		Me.FormatNegRB2.Location = New System.Drawing.Point(17, 50)
		Me.FormatNegRB2.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatNegRB2.Name = StringTable2.GetText(170258)
		Me.FormatNegRB2.Size = New System.Drawing.Size(96, 20)
		Me.FormatNegRB2.TabIndex = 58
		Me.FormatNegRB2.Text = StringTable2.GetText(170283)
		Me.FormatNegRB2.UseVisualStyleBackColor = True
		'
		'DataTypeRB_Date
		'
		Me.DataTypeRB_Date.AutoSize = True
		Me.DataTypeRB_Date.Location = New System.Drawing.Point(30, 85)
		Me.DataTypeRB_Date.Margin = New System.Windows.Forms.Padding(5)
		Me.DataTypeRB_Date.Name = StringTable2.GetText(170306)
		Me.DataTypeRB_Date.Size = New System.Drawing.Size(101, 20)
		Me.DataTypeRB_Date.TabIndex = 3
		Me.DataTypeRB_Date.Text = StringTable2.GetText(170337)
		Me.DataTypeRB_Date.UseVisualStyleBackColor = True
		'
		'FormatDecPlacesPanel
		'
		Me.FormatDecPlacesPanel.Controls.Add(Me.LabelNC17)
		Me.FormatDecPlacesPanel.Controls.Add(Me.FormatDecimalPlacesBox)
		Me.FormatDecPlacesPanel.Location = New System.Drawing.Point(191, 174)
		Me.FormatDecPlacesPanel.Name = StringTable2.GetText(170362)
		Me.FormatDecPlacesPanel.Size = New System.Drawing.Size(194, 28)
		Me.FormatDecPlacesPanel.TabIndex = 11
		'
		'LabelNC17
		'
		Me.LabelNC17.AutoSize = True
		Me.LabelNC17.Location = New System.Drawing.Point(-3, 2)
		Me.LabelNC17.Margin = New System.Windows.Forms.Padding(5)
		Me.LabelNC17.Name = StringTable2.GetText(2464)
		Me.LabelNC17.Size = New System.Drawing.Size(98, 16)
		Me.LabelNC17.TabIndex = 39
		Me.LabelNC17.Text = StringTable2.GetText(170403)
		'
		'FormatDecimalPlacesBox
		'
		Me.FormatDecimalPlacesBox.Location = New System.Drawing.Point(108, 0)
		Me.FormatDecimalPlacesBox.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatDecimalPlacesBox.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
		Me.FormatDecimalPlacesBox.Name = StringTable2.GetText(170434)
		Me.FormatDecimalPlacesBox.Size = New System.Drawing.Size(58, 24)
		Me.FormatDecimalPlacesBox.TabIndex = 40
		'
		'DataTypeRB_General
		'
		Me.DataTypeRB_General.AutoSize = True
		Me.DataTypeRB_General.Location = New System.Drawing.Point(30, 35)
		Me.DataTypeRB_General.Margin = New System.Windows.Forms.Padding(5)
		Me.DataTypeRB_General.Name = StringTable2.GetText(170479)
		Me.DataTypeRB_General.Size = New System.Drawing.Size(179, 20)
		Me.DataTypeRB_General.TabIndex = 1
		Me.DataTypeRB_General.Text = StringTable2.GetText(170516)
		Me.DataTypeRB_General.UseVisualStyleBackColor = True
		'
		'FormatCategoryListBox
		'
		Me.FormatCategoryListBox.FormattingEnabled = True
		Me.FormatCategoryListBox.ItemHeight = 16
		Me.FormatCategoryListBox.Location = New System.Drawing.Point(30, 174)
		Me.FormatCategoryListBox.Margin = New System.Windows.Forms.Padding(0)
		Me.FormatCategoryListBox.Name = StringTable2.GetText(170567)
		Me.FormatCategoryListBox.Size = New System.Drawing.Size(149, 196)
		Me.FormatCategoryListBox.TabIndex = 10
		'
		'FormatCurrencySymPanel
		'
		Me.FormatCurrencySymPanel.AutoSize = True
		Me.FormatCurrencySymPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.FormatCurrencySymPanel.Controls.Add(Me.FormatCurrencySpaceCB)
		Me.FormatCurrencySymPanel.Controls.Add(Me.FormatCurrencyAfterRB)
		Me.FormatCurrencySymPanel.Controls.Add(Me.FormatCurrencyBeforeRB)
		Me.FormatCurrencySymPanel.Controls.Add(Me.FormatCurrencySymBox)
		Me.FormatCurrencySymPanel.Controls.Add(Me.LabelNC12)
		Me.FormatCurrencySymPanel.Location = New System.Drawing.Point(646, 478)
		Me.FormatCurrencySymPanel.Name = StringTable2.GetText(170610)
		Me.FormatCurrencySymPanel.Size = New System.Drawing.Size(338, 33)
		Me.FormatCurrencySymPanel.TabIndex = 15
		'
		'FormatCurrencySpaceCB
		'
		Me.FormatCurrencySpaceCB.AutoSize = True
		Me.FormatCurrencySpaceCB.Location = New System.Drawing.Point(268, 6)
		Me.FormatCurrencySpaceCB.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatCurrencySpaceCB.Name = StringTable2.GetText(170655)
		Me.FormatCurrencySpaceCB.Size = New System.Drawing.Size(65, 20)
		Me.FormatCurrencySpaceCB.TabIndex = 4
		Me.FormatCurrencySpaceCB.Text = StringTable2.GetText(170698)
		Me.FormatCurrencySpaceCB.UseVisualStyleBackColor = True
		'
		'FormatCurrencyAfterRB
		'
		Me.FormatCurrencyAfterRB.AutoSize = True
		Me.FormatCurrencyAfterRB.Location = New System.Drawing.Point(201, 5)
		Me.FormatCurrencyAfterRB.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatCurrencyAfterRB.Name = StringTable2.GetText(170709)
		Me.FormatCurrencyAfterRB.Size = New System.Drawing.Size(57, 20)
		Me.FormatCurrencyAfterRB.TabIndex = 3
		Me.FormatCurrencyAfterRB.Text = StringTable2.GetText(170752)
		Me.FormatCurrencyAfterRB.UseVisualStyleBackColor = True
		'
		'FormatCurrencyBeforeRB
		'
		Me.FormatCurrencyBeforeRB.AutoSize = True
		Me.FormatCurrencyBeforeRB.Checked = True
		Me.FormatCurrencyBeforeRB.Location = New System.Drawing.Point(130, 5)
		Me.FormatCurrencyBeforeRB.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatCurrencyBeforeRB.Name = StringTable2.GetText(170763)
		Me.FormatCurrencyBeforeRB.Size = New System.Drawing.Size(66, 20)
		Me.FormatCurrencyBeforeRB.TabIndex = 2
		Me.FormatCurrencyBeforeRB.TabStop = True
		Me.FormatCurrencyBeforeRB.Text = StringTable2.GetText(170808)
		Me.FormatCurrencyBeforeRB.UseVisualStyleBackColor = True
		'
		'FormatCurrencySymBox
		'
		Me.FormatCurrencySymBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.FormatCurrencySymBox.Location = New System.Drawing.Point(62, 4)
		Me.FormatCurrencySymBox.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatCurrencySymBox.Name = StringTable2.GetText(170821)
		Me.FormatCurrencySymBox.Size = New System.Drawing.Size(58, 24)
		Me.FormatCurrencySymBox.TabIndex = 1
		'
		'LabelNC12
		'
		Me.LabelNC12.AutoSize = True
		Me.LabelNC12.Location = New System.Drawing.Point(-3, 7)
		Me.LabelNC12.Margin = New System.Windows.Forms.Padding(5)
		Me.LabelNC12.Name = StringTable2.GetText(38484)
		Me.LabelNC12.Size = New System.Drawing.Size(55, 16)
		Me.LabelNC12.TabIndex = 56
		Me.LabelNC12.Text = StringTable2.GetText(31248)
		'
		'FormatCategoryLabel
		'
		Me.FormatCategoryLabel.AutoSize = True
		Me.FormatCategoryLabel.Location = New System.Drawing.Point(27, 155)
		Me.FormatCategoryLabel.Margin = New System.Windows.Forms.Padding(5)
		Me.FormatCategoryLabel.Name = StringTable2.GetText(170862)
		Me.FormatCategoryLabel.Size = New System.Drawing.Size(109, 16)
		Me.FormatCategoryLabel.TabIndex = 37
		Me.FormatCategoryLabel.Text = StringTable2.GetText(170901)
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.Btn_Cancel)
		Me.Panel1.Controls.Add(Me.Btn_OK)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Panel1.Location = New System.Drawing.Point(5, 865)
		Me.Panel1.Name = StringTable2.GetText(1496)
		Me.Panel1.Size = New System.Drawing.Size(1112, 45)
		Me.Panel1.TabIndex = 123
		'
		'Btn_Cancel
		'
		Me.Btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Btn_Cancel.Location = New System.Drawing.Point(1012, 5)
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
		Me.Btn_OK.Location = New System.Drawing.Point(907, 5)
		Me.Btn_OK.Margin = New System.Windows.Forms.Padding(5)
		Me.Btn_OK.Name = StringTable2.GetText(44158)
		Me.Btn_OK.Size = New System.Drawing.Size(100, 35)
		Me.Btn_OK.TabIndex = 100
		Me.Btn_OK.Text = StringTable2.GetText(44178)
		Me.Btn_OK.UseVisualStyleBackColor = True
		'
		'PanelBlueBorder1
		'
		Me.PanelBlueBorder1.Controls.Add(Me.PanelNC1)
		Me.PanelBlueBorder1.Location = New System.Drawing.Point(5, 5)
		Me.PanelBlueBorder1.Name = StringTable2.GetText(211)
		Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
		Me.PanelBlueBorder1.Size = New System.Drawing.Size(1112, 860)
		Me.PanelBlueBorder1.TabIndex = 124
		'
		'PanelNC1
		'
		Me.PanelNC1.BackColor = System.Drawing.Color.White
		Me.PanelNC1.Controls.Add(Me.PanelNC2)
		Me.PanelNC1.Controls.Add(Me.Panel_Title)
		Me.PanelNC1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PanelNC1.Location = New System.Drawing.Point(1, 1)
		Me.PanelNC1.Name = StringTable2.GetText(244)
		Me.PanelNC1.Size = New System.Drawing.Size(1110, 858)
		Me.PanelNC1.TabIndex = 0
		'
		'PanelNC2
		'
		Me.PanelNC2.Controls.Add(Me.HeadingUnderline3)
		Me.PanelNC2.Controls.Add(Me.FormatNewLabel)
		Me.PanelNC2.Controls.Add(Me.SamplePositiveLabel)
		Me.PanelNC2.Controls.Add(Me.FormatThousandsCB)
		Me.PanelNC2.Controls.Add(Me.HeadingLine2)
		Me.PanelNC2.Controls.Add(Me.FormatPercentSpaceCB)
		Me.PanelNC2.Controls.Add(Me.FormatCategoryLabel)
		Me.PanelNC2.Controls.Add(Me.SampleNegativeLabel)
		Me.PanelNC2.Controls.Add(Me.LabelNC20)
		Me.PanelNC2.Controls.Add(Me.LabelNC16)
		Me.PanelNC2.Controls.Add(Me.HeadingUnderline2)
		Me.PanelNC2.Controls.Add(Me.FormatScientificCharCB)
		Me.PanelNC2.Controls.Add(Me.FormatCurrencySymPanel)
		Me.PanelNC2.Controls.Add(Me.LabelNC13)
		Me.PanelNC2.Controls.Add(Me.LabelNC6)
		Me.PanelNC2.Controls.Add(Me.LabelNC15)
		Me.PanelNC2.Controls.Add(Me.FormatCategoryListBox)
		Me.PanelNC2.Controls.Add(Me.SampleNumberLabel)
		Me.PanelNC2.Controls.Add(Me.DataTypeRB_General)
		Me.PanelNC2.Controls.Add(Me.GeneralLabel)
		Me.PanelNC2.Controls.Add(Me.LabelNC19)
		Me.PanelNC2.Controls.Add(Me.DataTypeRB_Text)
		Me.PanelNC2.Controls.Add(Me.FormatDecPlacesPanel)
		Me.PanelNC2.Controls.Add(Me.SampleTextLabel)
		Me.PanelNC2.Controls.Add(Me.FormatDatePanel)
		Me.PanelNC2.Controls.Add(Me.FormatLabel)
		Me.PanelNC2.Controls.Add(Me.DataTypeRB_Date)
		Me.PanelNC2.Controls.Add(Me.FormatSpecialPanel)
		Me.PanelNC2.Controls.Add(Me.SampleZeroLabel)
		Me.PanelNC2.Controls.Add(Me.FormatWasLabel)
		Me.PanelNC2.Controls.Add(Me.FormatNegNumPanel)
		Me.PanelNC2.Controls.Add(Me.FormatCustomPanel)
		Me.PanelNC2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PanelNC2.Location = New System.Drawing.Point(0, 46)
		Me.PanelNC2.Name = StringTable2.GetText(1509)
		Me.PanelNC2.Size = New System.Drawing.Size(1110, 812)
		Me.PanelNC2.TabIndex = 81
		'
		'Panel_Title
		'
		Me.Panel_Title.AutoSize = True
		Me.Panel_Title.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.Panel_Title.Controls.Add(Me.Btn_Video)
		Me.Panel_Title.Controls.Add(Me.Label_Title)
		Me.Panel_Title.Dock = System.Windows.Forms.DockStyle.Top
		Me.Panel_Title.Location = New System.Drawing.Point(0, 0)
		Me.Panel_Title.Name = StringTable2.GetText(170936)
		Me.Panel_Title.Size = New System.Drawing.Size(1110, 46)
		Me.Panel_Title.TabIndex = 82
		'
		'Label_Title
		'
		Me.Label_Title.AutoSize = True
		Me.Label_Title.Font = New System.Drawing.Font(StringTable2.GetText(261), 10.0!, System.Drawing.FontStyle.Bold)
		Me.Label_Title.ForeColor = System.Drawing.Color.DarkBlue
		Me.Label_Title.Location = New System.Drawing.Point(6, 10)
		Me.Label_Title.Margin = New System.Windows.Forms.Padding(3, 0, 3, 15)
		Me.Label_Title.Name = StringTable2.GetText(170959)
		Me.Label_Title.Size = New System.Drawing.Size(180, 21)
		Me.Label_Title.TabIndex = 152
		Me.Label_Title.Text = StringTable2.GetText(170982)
		'
		'Btn_Video
		'
		Me.Btn_Video.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Btn_Video.BackColor = System.Drawing.Color.Transparent
		Me.Btn_Video.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Btn_Video.FlatAppearance.BorderSize = 0
		Me.Btn_Video.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
		Me.Btn_Video.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
		Me.Btn_Video.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.Btn_Video.Font = New System.Drawing.Font(StringTable2.GetText(261), 6.2!)
		Me.Btn_Video.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
		Me.Btn_Video.Image = ImageResources.Video_Small
		Me.Btn_Video.Location = New System.Drawing.Point(1083, 1)
		Me.Btn_Video.Name = StringTable2.GetText(171021)
		Me.Btn_Video.Size = New System.Drawing.Size(26, 26)
		Me.Btn_Video.TabIndex = 209
		Me.Btn_Video.TabStop = False
		Me.Btn_Video.Tag = ""
		Me.Btn_Video.UseVisualStyleBackColor = True
		'
		'DataTypeFormatFrm
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.BackColor = System.Drawing.Color.WhiteSmoke
		Me.ClientSize = New System.Drawing.Size(1122, 910)
		Me.Controls.Add(Me.PanelBlueBorder1)
		Me.Controls.Add(Me.Panel1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = StringTable2.GetText(171040)
		Me.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.Text = StringTable2.GetText(171075)
		Me.FormatDatePanel.ResumeLayout(False)
		Me.FormatDatePanel.PerformLayout()
		Me.FormatCustomPanel.ResumeLayout(False)
		Me.FormatCustomPanel.PerformLayout()
		Me.FormatSpecialPanel.ResumeLayout(False)
		Me.FormatSpecialPanel.PerformLayout()
		Me.FormatNegNumPanel.ResumeLayout(False)
		Me.FormatNegNumPanel.PerformLayout()
		Me.FormatDecPlacesPanel.ResumeLayout(False)
		Me.FormatDecPlacesPanel.PerformLayout()
		CType(Me.FormatDecimalPlacesBox, System.ComponentModel.ISupportInitialize).EndInit()
		Me.FormatCurrencySymPanel.ResumeLayout(False)
		Me.FormatCurrencySymPanel.PerformLayout()
		Me.Panel1.ResumeLayout(False)
		Me.PanelBlueBorder1.ResumeLayout(False)
		Me.PanelNC1.ResumeLayout(False)
		Me.PanelNC1.PerformLayout()
		Me.PanelNC2.ResumeLayout(False)
		Me.PanelNC2.PerformLayout()
		Me.Panel_Title.ResumeLayout(False)
		Me.Panel_Title.PerformLayout()
		Me.ResumeLayout(False)

	End Sub

End Class
End Namespace

Imports Charting
Imports RENLEVO1

Namespace BRAVATRO
Partial Public NotInheritable Class DataTypeFormatFrm
	Inherits System.Windows.Forms.Form

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.lblTitle = New LabelNC
		Me.lblTitleLine = New HeadingLine
		Me.lblIndent4 = New LabelNC
		Me.lblGeneral = New HeadingUnderline
		Me.lblScientific = New LabelNC
		Me.lblFixedHeading = New HeadingUnderline
		Me.lblDataType = New LabelNC
		Me.PanelNC_5 = New PanelNC
		Me.lblStringLength = New LabelNC
		Me.lblField = New LabelNC
		Me.ListView1 = New System.Windows.Forms.ListView
		Me.lblDataTypeValue = New LabelNC
		Me.GroupBox1 = New PanelNC
		Me.txtFreeFont = New TextBoxNC
		Me.lblCurrent = New LabelNC
		Me.ListBox1 = New ListBoxNC
		Me.lblWidth = New LabelNC
		Me.lblDecimals = New LabelNC
		Me.lblComma = New LabelNC
		Me.lblCurrencySymbol = New LabelNC
		Me.lblFixed = New LabelNC
		Me.chkComma = New CheckBoxNC
		Me.lblCurrencySymbolValue = New LabelNC
		Me.chkFree = New CheckBoxNC
		Me.lblFixedValue = New LabelNC
		Me.chkRounding = New CheckBoxNC
		Me.lblFieldAlignment = New LabelNC
		Me.lblStringValue = New LabelNC
		Me.rdoStandardNum = New RadioButtonNC
		Me.lblWidthCaption = New LabelNC
		Me.grpTextAlignment = New PanelNC
		Me.lblCharacter = New LabelNC
		Me.ListView2 = New System.Windows.Forms.ListView
		Me.GroupBox4 = New PanelNC
		Me.rdoCharLeft = New RadioButtonNC
		Me.rdoCharRight = New RadioButtonNC
		Me.rdoCharCenter = New RadioButtonNC
		Me.lblCharAlignment = New LabelNC
		Me.rdoCharOther = New RadioButtonNC
		Me.rdoTypeC = New RadioButtonNC
		Me.pnlTextSize = New PanelNC
		Me.lblLabelTextSize = New LabelNC
		Me.spnLabelTextSize = New SpinBoxNC
		Me.rdoSpecialField = New RadioButtonNC
		Me.ListBox2 = New ListBoxNC
		Me.GroupBox3 = New PanelNC
		Me.chkAlign = New CheckBoxNC
		Me.rdoCurrencyType = New RadioButtonNC
		Me.rdoCurrencyDB = New RadioButtonNC
		Me.cboLabelHAlignment = New ComboBoxNC
		Me.lblTextAlignment = New LabelNC
		Me.Label60 = New LabelNC
		Me.ToolTipNC1 = New ToolTipNC
		Me.Panel1 = New PanelNC
		Me.btnOK = New ButtonNC
		Me.btnCancel = New ButtonNC
		Me.PanelNC2 = New PanelBlueBorder
		Me.PanelNC1 = New PanelNC
		Me.PanelNC7 = New PanelNC
		Me.PanelNC_11 = New PanelNC
		Me.lblHeader = New LabelNC
		Me.btnCopyright = New ButtonOrange
		Me.PanelNC_5.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.grpTextAlignment.SuspendLayout()
		Me.GroupBox4.SuspendLayout()
		Me.pnlTextSize.SuspendLayout()
		CType(Me.spnLabelTextSize, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBox3.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.PanelNC2.SuspendLayout()
		Me.PanelNC1.SuspendLayout()
		Me.PanelNC7.SuspendLayout()
		Me.PanelNC_11.SuspendLayout()
		Me.SuspendLayout()
		'
		'lblTitle
		'
		Me.lblTitle.AutoSize = True
		Me.lblTitle.Location = New System.Drawing.Point(173, 544)
		Me.lblTitle.Margin = New System.Windows.Forms.Padding(5)
		Me.lblTitle.Name = StringTable2.GetText(168255)
		Me.lblTitle.Size = New System.Drawing.Size(72, 16)
		Me.lblTitle.TabIndex = 80
		Me.lblTitle.Text = StringTable2.GetText(168284)
		'
		'lblTitleLine
		'
		Me.lblTitleLine.LabelText = StringTable2.GetText(168305)
		Me.lblTitleLine.Location = New System.Drawing.Point(30, 385)
		Me.lblTitleLine.Name = StringTable2.GetText(97307)
		Me.lblTitleLine.Size = New System.Drawing.Size(510, 16)
		Me.lblTitleLine.TabIndex = 78
		'
		'lblIndent4
		'
		Me.lblIndent4.AutoSize = True
		Me.lblIndent4.Location = New System.Drawing.Point(42, 544)
		Me.lblIndent4.Margin = New System.Windows.Forms.Padding(5)
		Me.lblIndent4.Name = StringTable2.GetText(21836)
		Me.lblIndent4.Size = New System.Drawing.Size(115, 16)
		Me.lblIndent4.TabIndex = 79
		Me.lblIndent4.Text = StringTable2.GetText(168342)
		'
		'lblGeneral
		'
		Me.lblGeneral.LabelText = StringTable2.GetText(168379)
		Me.lblGeneral.Location = New System.Drawing.Point(10, 126)
		Me.lblGeneral.Name = StringTable2.GetText(39238)
		Me.lblGeneral.Size = New System.Drawing.Size(547, 21)
		Me.lblGeneral.TabIndex = 77
		'
		'lblScientific
		'
		Me.lblScientific.AutoSize = True
		Me.lblScientific.Location = New System.Drawing.Point(42, 493)
		Me.lblScientific.Margin = New System.Windows.Forms.Padding(5)
		Me.lblScientific.Name = StringTable2.GetText(22808)
		Me.lblScientific.Size = New System.Drawing.Size(38, 16)
		Me.lblScientific.TabIndex = 78
		Me.lblScientific.Text = StringTable2.GetText(168470)
		'
		'lblFixedHeading
		'
		Me.lblFixedHeading.LabelText = StringTable2.GetText(168481)
		Me.lblFixedHeading.Location = New System.Drawing.Point(10, 6)
		Me.lblFixedHeading.Name = StringTable2.GetText(22972)
		Me.lblFixedHeading.Size = New System.Drawing.Size(547, 21)
		Me.lblFixedHeading.TabIndex = 76
		'
		'lblDataType
		'
		Me.lblDataType.AutoSize = True
		Me.lblDataType.Location = New System.Drawing.Point(42, 472)
		Me.lblDataType.Margin = New System.Windows.Forms.Padding(5)
		Me.lblDataType.Name = StringTable2.GetText(2587)
		Me.lblDataType.Size = New System.Drawing.Size(39, 16)
		Me.lblDataType.TabIndex = 77
		Me.lblDataType.Text = StringTable2.GetText(168514)
		'
		'PanelNC_5
		'
		Me.PanelNC_5.AutoSize = True
		Me.PanelNC_5.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.PanelNC_5.Controls.Add(Me.lblStringLength)
		Me.PanelNC_5.Controls.Add(Me.lblField)
		Me.PanelNC_5.Controls.Add(Me.ListView1)
		Me.PanelNC_5.Location = New System.Drawing.Point(646, 577)
		Me.PanelNC_5.Name = StringTable2.GetText(168525)
		Me.PanelNC_5.Size = New System.Drawing.Size(369, 223)
		Me.PanelNC_5.TabIndex = 19
		'
		'lblStringLength
		'
		Me.lblStringLength.AutoSize = True
		Me.lblStringLength.Location = New System.Drawing.Point(-3, 186)
		Me.lblStringLength.Margin = New System.Windows.Forms.Padding(5)
		Me.lblStringLength.MaximumSize = New System.Drawing.Size(370, 0)
		Me.lblStringLength.Name = StringTable2.GetText(21984)
		Me.lblStringLength.Size = New System.Drawing.Size(367, 32)
		Me.lblStringLength.TabIndex = 75
		Me.lblStringLength.Text = StringTable2.GetText(168556)
		'
		'lblField
		'
		Me.lblField.AutoSize = True
		Me.lblField.Location = New System.Drawing.Point(-3, 0)
		Me.lblField.Margin = New System.Windows.Forms.Padding(5)
		Me.lblField.Name = StringTable2.GetText(2567)
		Me.lblField.Size = New System.Drawing.Size(41, 16)
		Me.lblField.TabIndex = 71
		Me.lblField.Text = StringTable2.GetText(64490)
		'
		'ListView1
		'
		Me.ListView1.Font = New System.Drawing.Font(StringTable2.GetText(261), 8.0!)
		Me.ListView1.FullRowSelect = True
		Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.ListView1.HideSelection = False
		Me.ListView1.Location = New System.Drawing.Point(0, 19)
		Me.ListView1.MultiSelect = False
		Me.ListView1.Name = StringTable2.GetText(168802)
		Me.ListView1.Size = New System.Drawing.Size(359, 164)
		Me.ListView1.TabIndex = 81
		Me.ListView1.UseCompatibleStateImageBehavior = False
		Me.ListView1.View = System.Windows.Forms.View.Details
		'
		'lblDataTypeValue
		'
		Me.lblDataTypeValue.AutoSize = True
		Me.lblDataTypeValue.Location = New System.Drawing.Point(114, 472)
		Me.lblDataTypeValue.Margin = New System.Windows.Forms.Padding(5)
		Me.lblDataTypeValue.Name = StringTable2.GetText(168841)
		Me.lblDataTypeValue.Size = New System.Drawing.Size(81, 16)
		Me.lblDataTypeValue.TabIndex = 70
		Me.lblDataTypeValue.Text = StringTable2.GetText(168872)
		'
		'GroupBox1
		'
		Me.GroupBox1.AutoSize = True
		Me.GroupBox1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.GroupBox1.Controls.Add(Me.txtFreeFont)
		Me.GroupBox1.Controls.Add(Me.lblCurrent)
		Me.GroupBox1.Controls.Add(Me.ListBox1)
		Me.GroupBox1.Location = New System.Drawing.Point(646, 246)
		Me.GroupBox1.Name = StringTable2.GetText(168895)
		Me.GroupBox1.Size = New System.Drawing.Size(364, 213)
		Me.GroupBox1.TabIndex = 17
		'
		'txtFreeFont
		'
		Me.txtFreeFont.Location = New System.Drawing.Point(0, 19)
		Me.txtFreeFont.Margin = New System.Windows.Forms.Padding(5)
		Me.txtFreeFont.Name = StringTable2.GetText(168930)
		Me.txtFreeFont.Size = New System.Drawing.Size(359, 24)
		Me.txtFreeFont.TabIndex = 1
		'
		'lblCurrent
		'
		Me.lblCurrent.AutoSize = True
		Me.lblCurrent.Location = New System.Drawing.Point(-3, 0)
		Me.lblCurrent.Margin = New System.Windows.Forms.Padding(5)
		Me.lblCurrent.Name = StringTable2.GetText(20393)
		Me.lblCurrent.Size = New System.Drawing.Size(41, 16)
		Me.lblCurrent.TabIndex = 73
		Me.lblCurrent.Text = StringTable2.GetText(64490)
		'
		'ListBox1
		'
		Me.ListBox1.FormattingEnabled = True
		Me.ListBox1.ItemHeight = 16
		Me.ListBox1.Location = New System.Drawing.Point(0, 44)
		Me.ListBox1.Margin = New System.Windows.Forms.Padding(5)
		Me.ListBox1.Name = StringTable2.GetText(168969)
		Me.ListBox1.Size = New System.Drawing.Size(359, 164)
		Me.ListBox1.TabIndex = 2
		'
		'lblWidth
		'
		Me.lblWidth.AutoSize = True
		Me.lblWidth.Location = New System.Drawing.Point(173, 524)
		Me.lblWidth.Margin = New System.Windows.Forms.Padding(5)
		Me.lblWidth.Name = StringTable2.GetText(169008)
		Me.lblWidth.Size = New System.Drawing.Size(78, 16)
		Me.lblWidth.TabIndex = 76
		Me.lblWidth.Text = StringTable2.GetText(169037)
		'
		'lblDecimals
		'
		Me.lblDecimals.AutoSize = True
		Me.lblDecimals.Location = New System.Drawing.Point(114, 493)
		Me.lblDecimals.Margin = New System.Windows.Forms.Padding(5)
		Me.lblDecimals.Name = StringTable2.GetText(169058)
		Me.lblDecimals.Size = New System.Drawing.Size(80, 16)
		Me.lblDecimals.TabIndex = 69
		Me.lblDecimals.Text = StringTable2.GetText(169089)
		'
		'lblComma
		'
		Me.lblComma.AutoSize = True
		Me.lblComma.Location = New System.Drawing.Point(643, 521)
		Me.lblComma.Margin = New System.Windows.Forms.Padding(5)
		Me.lblComma.MaximumSize = New System.Drawing.Size(350, 0)
		Me.lblComma.Name = StringTable2.GetText(169112)
		Me.lblComma.Size = New System.Drawing.Size(341, 48)
		Me.lblComma.TabIndex = 61
		Me.lblComma.Text = StringTable2.GetText(169137)
		'
		'lblCurrencySymbol
		'
		Me.lblCurrencySymbol.AutoSize = True
		Me.lblCurrencySymbol.Location = New System.Drawing.Point(42, 430)
		Me.lblCurrencySymbol.Margin = New System.Windows.Forms.Padding(5)
		Me.lblCurrencySymbol.Name = StringTable2.GetText(23007)
		Me.lblCurrencySymbol.Size = New System.Drawing.Size(56, 16)
		Me.lblCurrencySymbol.TabIndex = 65
		Me.lblCurrencySymbol.Text = StringTable2.GetText(169437)
		'
		'lblFixed
		'
		Me.lblFixed.AutoSize = True
		Me.lblFixed.Location = New System.Drawing.Point(42, 451)
		Me.lblFixed.Margin = New System.Windows.Forms.Padding(5)
		Me.lblFixed.Name = StringTable2.GetText(23026)
		Me.lblFixed.Size = New System.Drawing.Size(62, 16)
		Me.lblFixed.TabIndex = 66
		Me.lblFixed.Text = StringTable2.GetText(169456)
		'
		'chkComma
		'
		Me.chkComma.AutoSize = True
		Me.chkComma.Location = New System.Drawing.Point(391, 210)
		Me.chkComma.Margin = New System.Windows.Forms.Padding(5)
		Me.chkComma.Name = StringTable2.GetText(169475)
		Me.chkComma.Size = New System.Drawing.Size(122, 20)
		Me.chkComma.TabIndex = 13
		Me.chkComma.Text = StringTable2.GetText(169516)
		Me.chkComma.UseVisualStyleBackColor = True
		'
		'lblCurrencySymbolValue
		'
		Me.lblCurrencySymbolValue.AutoSize = True
		Me.lblCurrencySymbolValue.Location = New System.Drawing.Point(114, 430)
		Me.lblCurrencySymbolValue.Margin = New System.Windows.Forms.Padding(5)
		Me.lblCurrencySymbolValue.Name = StringTable2.GetText(169545)
		Me.lblCurrencySymbolValue.Size = New System.Drawing.Size(63, 16)
		Me.lblCurrencySymbolValue.TabIndex = 63
		Me.lblCurrencySymbolValue.Text = StringTable2.GetText(169584)
		'
		'chkFree
		'
		Me.chkFree.AutoSize = True
		Me.chkFree.Location = New System.Drawing.Point(191, 210)
		Me.chkFree.Margin = New System.Windows.Forms.Padding(5)
		Me.chkFree.Name = StringTable2.GetText(169601)
		Me.chkFree.Size = New System.Drawing.Size(196, 20)
		Me.chkFree.TabIndex = 12
		Me.chkFree.Text = StringTable2.GetText(169636)
		Me.chkFree.UseVisualStyleBackColor = True
		'
		'lblFixedValue
		'
		Me.lblFixedValue.AutoSize = True
		Me.lblFixedValue.Location = New System.Drawing.Point(114, 451)
		Me.lblFixedValue.Margin = New System.Windows.Forms.Padding(5)
		Me.lblFixedValue.Name = StringTable2.GetText(169691)
		Me.lblFixedValue.Size = New System.Drawing.Size(60, 16)
		Me.lblFixedValue.TabIndex = 64
		Me.lblFixedValue.Text = StringTable2.GetText(169730)
		'
		'chkRounding
		'
		Me.chkRounding.AutoSize = True
		Me.chkRounding.Location = New System.Drawing.Point(520, 210)
		Me.chkRounding.Margin = New System.Windows.Forms.Padding(5)
		Me.chkRounding.Name = StringTable2.GetText(169747)
		Me.chkRounding.Size = New System.Drawing.Size(118, 20)
		Me.chkRounding.TabIndex = 14
		Me.chkRounding.Text = StringTable2.GetText(169792)
		Me.chkRounding.UseVisualStyleBackColor = True
		'
		'lblFieldAlignment
		'
		Me.lblFieldAlignment.AutoSize = True
		Me.lblFieldAlignment.Location = New System.Drawing.Point(42, 409)
		Me.lblFieldAlignment.Margin = New System.Windows.Forms.Padding(5)
		Me.lblFieldAlignment.Name = StringTable2.GetText(19320)
		Me.lblFieldAlignment.Size = New System.Drawing.Size(45, 16)
		Me.lblFieldAlignment.TabIndex = 68
		Me.lblFieldAlignment.Text = StringTable2.GetText(169821)
		'
		'lblStringValue
		'
		Me.lblStringValue.AutoSize = True
		Me.lblStringValue.Location = New System.Drawing.Point(114, 409)
		Me.lblStringValue.Margin = New System.Windows.Forms.Padding(5)
		Me.lblStringValue.Name = StringTable2.GetText(169834)
		Me.lblStringValue.Size = New System.Drawing.Size(53, 16)
		Me.lblStringValue.TabIndex = 67
		Me.lblStringValue.Text = StringTable2.GetText(132565)
		'
		'rdoStandardNum
		'
		Me.rdoStandardNum.AutoSize = True
		Me.rdoStandardNum.Location = New System.Drawing.Point(30, 60)
		Me.rdoStandardNum.Margin = New System.Windows.Forms.Padding(5)
		Me.rdoStandardNum.Name = StringTable2.GetText(169869)
		Me.rdoStandardNum.Size = New System.Drawing.Size(54, 20)
		Me.rdoStandardNum.TabIndex = 2
		Me.rdoStandardNum.Text = StringTable2.GetText(45174)
		Me.rdoStandardNum.UseVisualStyleBackColor = True
		'
		'lblWidthCaption
		'
		Me.lblWidthCaption.AutoSize = True
		Me.lblWidthCaption.Location = New System.Drawing.Point(42, 524)
		Me.lblWidthCaption.Margin = New System.Windows.Forms.Padding(5)
		Me.lblWidthCaption.Name = StringTable2.GetText(169900)
		Me.lblWidthCaption.Size = New System.Drawing.Size(121, 16)
		Me.lblWidthCaption.TabIndex = 65
		Me.lblWidthCaption.Text = StringTable2.GetText(169923)
		'
		'grpTextAlignment
		'
		Me.grpTextAlignment.AutoSize = True
		Me.grpTextAlignment.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.grpTextAlignment.Controls.Add(Me.lblCharacter)
		Me.grpTextAlignment.Controls.Add(Me.ListView2)
		Me.grpTextAlignment.Location = New System.Drawing.Point(646, 19)
		Me.grpTextAlignment.Name = StringTable2.GetText(169960)
		Me.grpTextAlignment.Size = New System.Drawing.Size(362, 218)
		Me.grpTextAlignment.TabIndex = 16
		'
		'lblCharacter
		'
		Me.lblCharacter.AutoSize = True
		Me.lblCharacter.Location = New System.Drawing.Point(-3, 0)
		Me.lblCharacter.Margin = New System.Windows.Forms.Padding(5)
		Me.lblCharacter.Name = StringTable2.GetText(22922)
		Me.lblCharacter.Size = New System.Drawing.Size(41, 16)
		Me.lblCharacter.TabIndex = 71
		Me.lblCharacter.Text = StringTable2.GetText(64490)
		'
		'ListView2
		'
		Me.ListView2.Font = New System.Drawing.Font(StringTable2.GetText(261), 8.0!)
		Me.ListView2.FullRowSelect = True
		Me.ListView2.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.ListView2.HideSelection = False
		Me.ListView2.Location = New System.Drawing.Point(0, 19)
		Me.ListView2.MultiSelect = False
		Me.ListView2.Name = StringTable2.GetText(169997)
		Me.ListView2.Size = New System.Drawing.Size(359, 196)
		Me.ListView2.TabIndex = 82
		Me.ListView2.UseCompatibleStateImageBehavior = False
		Me.ListView2.View = System.Windows.Forms.View.Details
		'
		'GroupBox4
		'
		Me.GroupBox4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.GroupBox4.Controls.Add(Me.rdoCharLeft)
		Me.GroupBox4.Controls.Add(Me.rdoCharRight)
		Me.GroupBox4.Controls.Add(Me.rdoCharCenter)
		Me.GroupBox4.Controls.Add(Me.lblCharAlignment)
		Me.GroupBox4.Controls.Add(Me.rdoCharOther)
		Me.GroupBox4.Location = New System.Drawing.Point(191, 241)
		Me.GroupBox4.Name = StringTable2.GetText(170040)
		Me.GroupBox4.Size = New System.Drawing.Size(350, 129)
		Me.GroupBox4.TabIndex = 18
		'
		'rdoCharLeft
		'
		Me.rdoCharLeft.AutoSize = True
		Me.rdoCharLeft.ForeColor = System.Drawing.Color.Red
		Me.rdoCharLeft.Location = New System.Drawing.Point(17, 75)
		Me.rdoCharLeft.Margin = New System.Windows.Forms.Padding(5)
		Me.rdoCharLeft.Name = StringTable2.GetText(170075)
		Me.rdoCharLeft.Size = New System.Drawing.Size(84, 20)
		Me.rdoCharLeft.TabIndex = 61
		Me.rdoCharLeft.Text = StringTable2.GetText(170100)
		Me.rdoCharLeft.UseVisualStyleBackColor = True
		'
		'rdoCharRight
		'
		Me.rdoCharRight.AutoSize = True
		Me.rdoCharRight.ForeColor = System.Drawing.Color.Red
		Me.rdoCharRight.Location = New System.Drawing.Point(17, 100)
		Me.rdoCharRight.Margin = New System.Windows.Forms.Padding(5)
		Me.rdoCharRight.Name = StringTable2.GetText(170119)
		Me.rdoCharRight.Size = New System.Drawing.Size(89, 20)
		Me.rdoCharRight.TabIndex = 60
		Me.rdoCharRight.Text = StringTable2.GetText(170144)
		Me.rdoCharRight.UseVisualStyleBackColor = True
		'
		'rdoCharCenter
		'
		Me.rdoCharCenter.AutoSize = True
		Me.rdoCharCenter.Checked = True
		Me.rdoCharCenter.Location = New System.Drawing.Point(17, 25)
		Me.rdoCharCenter.Margin = New System.Windows.Forms.Padding(5)
		Me.rdoCharCenter.Name = StringTable2.GetText(170165)
		Me.rdoCharCenter.Size = New System.Drawing.Size(91, 20)
		Me.rdoCharCenter.TabIndex = 57
		Me.rdoCharCenter.TabStop = True
		Me.rdoCharCenter.Text = StringTable2.GetText(170190)
		Me.rdoCharCenter.UseVisualStyleBackColor = True
		'
		'lblCharAlignment
		'
		Me.lblCharAlignment.AutoSize = True
		Me.lblCharAlignment.Location = New System.Drawing.Point(-3, 0)
		Me.lblCharAlignment.Margin = New System.Windows.Forms.Padding(5)
		Me.lblCharAlignment.Name = StringTable2.GetText(19290)
		Me.lblCharAlignment.Size = New System.Drawing.Size(156, 16)
		Me.lblCharAlignment.TabIndex = 55
		Me.lblCharAlignment.Text = StringTable2.GetText(170211)
		'
		'rdoCharOther
		'
		Me.rdoCharOther.AutoSize = True
		Me.rdoCharOther.Location = New System.Drawing.Point(17, 50)
		Me.rdoCharOther.Margin = New System.Windows.Forms.Padding(5)
		Me.rdoCharOther.Name = StringTable2.GetText(170258)
		Me.rdoCharOther.Size = New System.Drawing.Size(96, 20)
		Me.rdoCharOther.TabIndex = 58
		Me.rdoCharOther.Text = StringTable2.GetText(170283)
		Me.rdoCharOther.UseVisualStyleBackColor = True
		'
		'rdoTypeC
		'
		Me.rdoTypeC.AutoSize = True
		Me.rdoTypeC.Location = New System.Drawing.Point(30, 85)
		Me.rdoTypeC.Margin = New System.Windows.Forms.Padding(5)
		Me.rdoTypeC.Name = StringTable2.GetText(170306)
		Me.rdoTypeC.Size = New System.Drawing.Size(101, 20)
		Me.rdoTypeC.TabIndex = 3
		Me.rdoTypeC.Text = StringTable2.GetText(170337)
		Me.rdoTypeC.UseVisualStyleBackColor = True
		'
		'pnlTextSize
		'
		Me.pnlTextSize.Controls.Add(Me.lblLabelTextSize)
		Me.pnlTextSize.Controls.Add(Me.spnLabelTextSize)
		Me.pnlTextSize.Location = New System.Drawing.Point(191, 174)
		Me.pnlTextSize.Name = StringTable2.GetText(170362)
		Me.pnlTextSize.Size = New System.Drawing.Size(194, 28)
		Me.pnlTextSize.TabIndex = 11
		'
		'lblLabelTextSize
		'
		Me.lblLabelTextSize.AutoSize = True
		Me.lblLabelTextSize.Location = New System.Drawing.Point(-3, 2)
		Me.lblLabelTextSize.Margin = New System.Windows.Forms.Padding(5)
		Me.lblLabelTextSize.Name = StringTable2.GetText(2464)
		Me.lblLabelTextSize.Size = New System.Drawing.Size(98, 16)
		Me.lblLabelTextSize.TabIndex = 39
		Me.lblLabelTextSize.Text = StringTable2.GetText(170403)
		'
		'spnLabelTextSize
		'
		Me.spnLabelTextSize.Location = New System.Drawing.Point(108, 0)
		Me.spnLabelTextSize.Margin = New System.Windows.Forms.Padding(5)
		Me.spnLabelTextSize.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
		Me.spnLabelTextSize.Name = StringTable2.GetText(170434)
		Me.spnLabelTextSize.Size = New System.Drawing.Size(58, 24)
		Me.spnLabelTextSize.TabIndex = 40
		'
		'rdoSpecialField
		'
		Me.rdoSpecialField.AutoSize = True
		Me.rdoSpecialField.Location = New System.Drawing.Point(30, 35)
		Me.rdoSpecialField.Margin = New System.Windows.Forms.Padding(5)
		Me.rdoSpecialField.Name = StringTable2.GetText(170479)
		Me.rdoSpecialField.Size = New System.Drawing.Size(179, 20)
		Me.rdoSpecialField.TabIndex = 1
		Me.rdoSpecialField.Text = StringTable2.GetText(170516)
		Me.rdoSpecialField.UseVisualStyleBackColor = True
		'
		'ListBox2
		'
		Me.ListBox2.FormattingEnabled = True
		Me.ListBox2.ItemHeight = 16
		Me.ListBox2.Location = New System.Drawing.Point(30, 174)
		Me.ListBox2.Margin = New System.Windows.Forms.Padding(0)
		Me.ListBox2.Name = StringTable2.GetText(170567)
		Me.ListBox2.Size = New System.Drawing.Size(149, 196)
		Me.ListBox2.TabIndex = 10
		'
		'GroupBox3
		'
		Me.GroupBox3.AutoSize = True
		Me.GroupBox3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.GroupBox3.Controls.Add(Me.chkAlign)
		Me.GroupBox3.Controls.Add(Me.rdoCurrencyType)
		Me.GroupBox3.Controls.Add(Me.rdoCurrencyDB)
		Me.GroupBox3.Controls.Add(Me.cboLabelHAlignment)
		Me.GroupBox3.Controls.Add(Me.lblTextAlignment)
		Me.GroupBox3.Location = New System.Drawing.Point(646, 478)
		Me.GroupBox3.Name = StringTable2.GetText(170610)
		Me.GroupBox3.Size = New System.Drawing.Size(338, 33)
		Me.GroupBox3.TabIndex = 15
		'
		'chkAlign
		'
		Me.chkAlign.AutoSize = True
		Me.chkAlign.Location = New System.Drawing.Point(268, 6)
		Me.chkAlign.Margin = New System.Windows.Forms.Padding(5)
		Me.chkAlign.Name = StringTable2.GetText(170655)
		Me.chkAlign.Size = New System.Drawing.Size(65, 20)
		Me.chkAlign.TabIndex = 4
		Me.chkAlign.Text = StringTable2.GetText(170698)
		Me.chkAlign.UseVisualStyleBackColor = True
		'
		'rdoCurrencyType
		'
		Me.rdoCurrencyType.AutoSize = True
		Me.rdoCurrencyType.Location = New System.Drawing.Point(201, 5)
		Me.rdoCurrencyType.Margin = New System.Windows.Forms.Padding(5)
		Me.rdoCurrencyType.Name = StringTable2.GetText(170709)
		Me.rdoCurrencyType.Size = New System.Drawing.Size(57, 20)
		Me.rdoCurrencyType.TabIndex = 3
		Me.rdoCurrencyType.Text = StringTable2.GetText(170752)
		Me.rdoCurrencyType.UseVisualStyleBackColor = True
		'
		'rdoCurrencyDB
		'
		Me.rdoCurrencyDB.AutoSize = True
		Me.rdoCurrencyDB.Checked = True
		Me.rdoCurrencyDB.Location = New System.Drawing.Point(130, 5)
		Me.rdoCurrencyDB.Margin = New System.Windows.Forms.Padding(5)
		Me.rdoCurrencyDB.Name = StringTable2.GetText(170763)
		Me.rdoCurrencyDB.Size = New System.Drawing.Size(66, 20)
		Me.rdoCurrencyDB.TabIndex = 2
		Me.rdoCurrencyDB.TabStop = True
		Me.rdoCurrencyDB.Text = StringTable2.GetText(170808)
		Me.rdoCurrencyDB.UseVisualStyleBackColor = True
		'
		'cboLabelHAlignment
		'
		Me.cboLabelHAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboLabelHAlignment.Location = New System.Drawing.Point(62, 4)
		Me.cboLabelHAlignment.Margin = New System.Windows.Forms.Padding(5)
		Me.cboLabelHAlignment.Name = StringTable2.GetText(170821)
		Me.cboLabelHAlignment.Size = New System.Drawing.Size(58, 24)
		Me.cboLabelHAlignment.TabIndex = 1
		'
		'lblTextAlignment
		'
		Me.lblTextAlignment.AutoSize = True
		Me.lblTextAlignment.Location = New System.Drawing.Point(-3, 7)
		Me.lblTextAlignment.Margin = New System.Windows.Forms.Padding(5)
		Me.lblTextAlignment.Name = StringTable2.GetText(38484)
		Me.lblTextAlignment.Size = New System.Drawing.Size(55, 16)
		Me.lblTextAlignment.TabIndex = 56
		Me.lblTextAlignment.Text = StringTable2.GetText(31248)
		'
		'Label60
		'
		Me.Label60.AutoSize = True
		Me.Label60.Location = New System.Drawing.Point(27, 155)
		Me.Label60.Margin = New System.Windows.Forms.Padding(5)
		Me.Label60.Name = StringTable2.GetText(170862)
		Me.Label60.Size = New System.Drawing.Size(109, 16)
		Me.Label60.TabIndex = 37
		Me.Label60.Text = StringTable2.GetText(170901)
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.btnOK)
		Me.Panel1.Controls.Add(Me.btnCancel)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Panel1.Location = New System.Drawing.Point(5, 865)
		Me.Panel1.Name = StringTable2.GetText(1496)
		Me.Panel1.Size = New System.Drawing.Size(1112, 45)
		Me.Panel1.TabIndex = 123
		'
		'btnOK
		'
		Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnOK.Location = New System.Drawing.Point(1012, 5)
		Me.btnOK.Margin = New System.Windows.Forms.Padding(5)
		Me.btnOK.Name = StringTable2.GetText(44115)
		Me.btnOK.Size = New System.Drawing.Size(100, 35)
		Me.btnOK.TabIndex = 101
		Me.btnOK.Text = StringTable2.GetText(44143)
		Me.btnOK.UseVisualStyleBackColor = True
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCancel.Location = New System.Drawing.Point(907, 5)
		Me.btnCancel.Margin = New System.Windows.Forms.Padding(5)
		Me.btnCancel.Name = StringTable2.GetText(44158)
		Me.btnCancel.Size = New System.Drawing.Size(100, 35)
		Me.btnCancel.TabIndex = 100
		Me.btnCancel.Text = StringTable2.GetText(44178)
		Me.btnCancel.UseVisualStyleBackColor = True
		'
		'PanelNC2
		'
		Me.PanelNC2.Controls.Add(Me.PanelNC1)
		Me.PanelNC2.Location = New System.Drawing.Point(5, 5)
		Me.PanelNC2.Name = StringTable2.GetText(211)
		Me.PanelNC2.Padding = New System.Windows.Forms.Padding(1)
		Me.PanelNC2.Size = New System.Drawing.Size(1112, 860)
		Me.PanelNC2.TabIndex = 124
		'
		'PanelNC1
		'
		Me.PanelNC1.BackColor = System.Drawing.Color.White
		Me.PanelNC1.Controls.Add(Me.PanelNC7)
		Me.PanelNC1.Controls.Add(Me.PanelNC_11)
		Me.PanelNC1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PanelNC1.Location = New System.Drawing.Point(1, 1)
		Me.PanelNC1.Name = StringTable2.GetText(244)
		Me.PanelNC1.Size = New System.Drawing.Size(1110, 858)
		Me.PanelNC1.TabIndex = 0
		'
		'PanelNC7
		'
		Me.PanelNC7.Controls.Add(Me.lblFixedHeading)
		Me.PanelNC7.Controls.Add(Me.lblTitle)
		Me.PanelNC7.Controls.Add(Me.lblCurrencySymbolValue)
		Me.PanelNC7.Controls.Add(Me.chkFree)
		Me.PanelNC7.Controls.Add(Me.lblTitleLine)
		Me.PanelNC7.Controls.Add(Me.chkComma)
		Me.PanelNC7.Controls.Add(Me.Label60)
		Me.PanelNC7.Controls.Add(Me.lblFixedValue)
		Me.PanelNC7.Controls.Add(Me.lblIndent4)
		Me.PanelNC7.Controls.Add(Me.lblFixed)
		Me.PanelNC7.Controls.Add(Me.lblGeneral)
		Me.PanelNC7.Controls.Add(Me.chkRounding)
		Me.PanelNC7.Controls.Add(Me.GroupBox3)
		Me.PanelNC7.Controls.Add(Me.lblFieldAlignment)
		Me.PanelNC7.Controls.Add(Me.lblScientific)
		Me.PanelNC7.Controls.Add(Me.lblCurrencySymbol)
		Me.PanelNC7.Controls.Add(Me.ListBox2)
		Me.PanelNC7.Controls.Add(Me.lblStringValue)
		Me.PanelNC7.Controls.Add(Me.rdoSpecialField)
		Me.PanelNC7.Controls.Add(Me.lblComma)
		Me.PanelNC7.Controls.Add(Me.lblDataType)
		Me.PanelNC7.Controls.Add(Me.rdoStandardNum)
		Me.PanelNC7.Controls.Add(Me.pnlTextSize)
		Me.PanelNC7.Controls.Add(Me.lblDecimals)
		Me.PanelNC7.Controls.Add(Me.PanelNC_5)
		Me.PanelNC7.Controls.Add(Me.lblWidthCaption)
		Me.PanelNC7.Controls.Add(Me.rdoTypeC)
		Me.PanelNC7.Controls.Add(Me.grpTextAlignment)
		Me.PanelNC7.Controls.Add(Me.lblDataTypeValue)
		Me.PanelNC7.Controls.Add(Me.lblWidth)
		Me.PanelNC7.Controls.Add(Me.GroupBox4)
		Me.PanelNC7.Controls.Add(Me.GroupBox1)
		Me.PanelNC7.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PanelNC7.Location = New System.Drawing.Point(0, 46)
		Me.PanelNC7.Name = StringTable2.GetText(1509)
		Me.PanelNC7.Size = New System.Drawing.Size(1110, 812)
		Me.PanelNC7.TabIndex = 81
		'
		'PanelNC_11
		'
		Me.PanelNC_11.AutoSize = True
		Me.PanelNC_11.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.PanelNC_11.Controls.Add(Me.btnCopyright)
		Me.PanelNC_11.Controls.Add(Me.lblHeader)
		Me.PanelNC_11.Dock = System.Windows.Forms.DockStyle.Top
		Me.PanelNC_11.Location = New System.Drawing.Point(0, 0)
		Me.PanelNC_11.Name = StringTable2.GetText(170936)
		Me.PanelNC_11.Size = New System.Drawing.Size(1110, 46)
		Me.PanelNC_11.TabIndex = 82
		'
		'lblHeader
		'
		Me.lblHeader.AutoSize = True
		Me.lblHeader.Font = New System.Drawing.Font(StringTable2.GetText(261), 10.0!, System.Drawing.FontStyle.Bold)
		Me.lblHeader.ForeColor = System.Drawing.Color.DarkBlue
		Me.lblHeader.Location = New System.Drawing.Point(6, 10)
		Me.lblHeader.Margin = New System.Windows.Forms.Padding(3, 0, 3, 15)
		Me.lblHeader.Name = StringTable2.GetText(170959)
		Me.lblHeader.Size = New System.Drawing.Size(180, 21)
		Me.lblHeader.TabIndex = 152
		Me.lblHeader.Text = StringTable2.GetText(170982)
		'
		'btnCopyright
		'
		Me.btnCopyright.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCopyright.BackColor = System.Drawing.Color.Transparent
		Me.btnCopyright.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.btnCopyright.FlatAppearance.BorderSize = 0
		Me.btnCopyright.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
		Me.btnCopyright.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
		Me.btnCopyright.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.btnCopyright.Font = New System.Drawing.Font(StringTable2.GetText(261), 6.2!)
		Me.btnCopyright.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
		Me.btnCopyright.Image = ImageResources.Video_Small
		Me.btnCopyright.Location = New System.Drawing.Point(1083, 1)
		Me.btnCopyright.Name = StringTable2.GetText(171021)
		Me.btnCopyright.Size = New System.Drawing.Size(26, 26)
		Me.btnCopyright.TabIndex = 209
		Me.btnCopyright.TabStop = False
		Me.btnCopyright.Tag = ""
		Me.btnCopyright.UseVisualStyleBackColor = True
		'
		'DataTypeFormatFrm
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.BackColor = System.Drawing.Color.WhiteSmoke
		Me.ClientSize = New System.Drawing.Size(1122, 910)
		Me.Controls.Add(Me.PanelNC2)
		Me.Controls.Add(Me.Panel1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = StringTable2.GetText(171040)
		Me.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.Text = StringTable2.GetText(171075)
		Me.PanelNC_5.ResumeLayout(False)
		Me.PanelNC_5.PerformLayout()
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.grpTextAlignment.ResumeLayout(False)
		Me.grpTextAlignment.PerformLayout()
		Me.GroupBox4.ResumeLayout(False)
		Me.GroupBox4.PerformLayout()
		Me.pnlTextSize.ResumeLayout(False)
		Me.pnlTextSize.PerformLayout()
		CType(Me.spnLabelTextSize, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox3.PerformLayout()
		Me.Panel1.ResumeLayout(False)
		Me.PanelNC2.ResumeLayout(False)
		Me.PanelNC1.ResumeLayout(False)
		Me.PanelNC1.PerformLayout()
		Me.PanelNC7.ResumeLayout(False)
		Me.PanelNC7.PerformLayout()
		Me.PanelNC_11.ResumeLayout(False)
		Me.PanelNC_11.PerformLayout()
		Me.ResumeLayout(False)

	End Sub

End Class
End Namespace

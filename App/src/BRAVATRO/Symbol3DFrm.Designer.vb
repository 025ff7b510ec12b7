Imports Charting

Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Symbol3DFrm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolTipNC1 = New RENLEVO1.ToolTipNC()
        Me.Btn_PresetSymbols = New RENLEVO1.DropDownButton()
        Me.Btn_Save = New RENLEVO1.ButtonNC()
        Me.PanelFormBack1 = New RENLEVO1.PanelFormBack()
        Me.PanelBlueBorder1 = New RENLEVO1.PanelBlueBorder()
        Me.PanelNC1 = New RENLEVO1.PanelNC()
        Me.Panel_Border = New RENLEVO1.PanelHeadingUnderlineTop()
        Me.Panel_BorderTransparency = New RENLEVO1.PanelNC()
        Me.Label8 = New RENLEVO1.LabelNC()
        Me.Spin_BorderColorTransparency = New RENLEVO1.SpinBoxNC()
        Me.Panel_BorderColor = New RENLEVO1.PanelNC()
        Me.Label3 = New RENLEVO1.LabelNC()
        Me.Btn_BorderColor0 = New RENLEVO1.SplitButton()
        Me.Panel_BorderWidth = New RENLEVO1.PanelNC()
        Me.Label2 = New RENLEVO1.LabelNC()
        Me.Spin_BorderWidth0 = New RENLEVO1.SpinBoxNC()
        Me.Panel_Symbol = New RENLEVO1.PanelHeadingUnderlineTop()
        Me.Panel_SymbolSize = New RENLEVO1.PanelNC()
        Me.Label6 = New RENLEVO1.LabelNC()
        Me.Spin_Size0 = New RENLEVO1.SpinBoxNC()
        Me.Panel_SymbolTransparency = New RENLEVO1.PanelNC()
        Me.Label7 = New RENLEVO1.LabelNC()
        Me.Spin_FillTransparency = New RENLEVO1.SpinBoxNC()
        Me.Panel_SymbolFill = New RENLEVO1.PanelNC()
        Me.Btn_SymFill0 = New RENLEVO1.SplitButton()
        Me.Label142 = New RENLEVO1.LabelNC()
        Me.Label_NoFillAvailable = New RENLEVO1.LabelNC()
        Me.Panel_FillChangeAll = New RENLEVO1.PanelNC()
        Me.Radio_Groups = New RENLEVO1.RadioButtonNC()
        Me.Radio_Defaults = New RENLEVO1.RadioButtonNC()
        Me.Radio_SingleCustom = New RENLEVO1.RadioButtonNC()
        Me.Panel_SymbolShape = New RENLEVO1.PanelNC()
        Me.Btn_Shape0 = New RENLEVO1.DropDownButton()
        Me.Label1 = New RENLEVO1.LabelNC()
        Me.Panel_QuickSymbols = New RENLEVO1.PanelNC()
        Me.Btn_ResetChangeAll = New RENLEVO1.ButtonNC()
        Me.LabelNC11 = New RENLEVO1.LabelNC()
        Me.Panel_SelectProperties = New RENLEVO1.PanelNC()
        Me.Check_BorderTransparency = New RENLEVO1.CheckBoxNC()
        Me.Check_SymbolShape = New RENLEVO1.CheckBoxNC()
        Me.Check_BorderColor = New RENLEVO1.CheckBoxNC()
        Me.Check_BorderWidth = New RENLEVO1.CheckBoxNC()
        Me.Check_SymbolSize = New RENLEVO1.CheckBoxNC()
        Me.Check_SymbolTransparency = New RENLEVO1.CheckBoxNC()
        Me.Check_SymbolFill = New RENLEVO1.CheckBoxNC()
        Me.LabelNC12 = New RENLEVO1.LabelNC()
        Me.PanelNC4 = New RENLEVO1.PanelNC()
        Me.PanelBlueBorder2 = New RENLEVO1.PanelBlueBorder()
        Me.PicBox_New = New RENLEVO1.PictureBoxNC()
        Me.PanelBlueBorder3 = New RENLEVO1.PanelBlueBorder()
        Me.PicBox_Current = New RENLEVO1.PictureBoxNC()
        Me.Label4 = New RENLEVO1.LabelNC()
        Me.LabelNC5 = New RENLEVO1.LabelNC()
        Me.PanelNC2 = New RENLEVO1.PanelNC()
        Me.CancelBtn = New RENLEVO1.ButtonNC()
        Me.OkBtn = New RENLEVO1.ButtonNC()
        Me.PanelFormBack1.SuspendLayout()
        Me.PanelBlueBorder1.SuspendLayout()
        Me.PanelNC1.SuspendLayout()
        Me.Panel_Border.SuspendLayout()
        Me.Panel_BorderTransparency.SuspendLayout()
        CType(Me.Spin_BorderColorTransparency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_BorderColor.SuspendLayout()
        Me.Panel_BorderWidth.SuspendLayout()
        CType(Me.Spin_BorderWidth0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Symbol.SuspendLayout()
        Me.Panel_SymbolSize.SuspendLayout()
        CType(Me.Spin_Size0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_SymbolTransparency.SuspendLayout()
        CType(Me.Spin_FillTransparency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_SymbolFill.SuspendLayout()
        Me.Panel_FillChangeAll.SuspendLayout()
        Me.Panel_SymbolShape.SuspendLayout()
        Me.Panel_QuickSymbols.SuspendLayout()
        Me.Panel_SelectProperties.SuspendLayout()
        Me.PanelNC4.SuspendLayout()
        Me.PanelBlueBorder2.SuspendLayout()
        CType(Me.PicBox_New, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBlueBorder3.SuspendLayout()
        CType(Me.PicBox_Current, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelNC2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Btn_PresetSymbols
        '
        Me.Btn_PresetSymbols.BackColor = System.Drawing.Color.Transparent
        Me.Btn_PresetSymbols.ButtonCount = 36
        Me.Btn_PresetSymbols.ButtonHeight = 30
        Me.Btn_PresetSymbols.ButtonTextColor = System.Drawing.SystemColors.ControlText
        Me.Btn_PresetSymbols.ButtonWidth = 30
        Me.Btn_PresetSymbols.ColumnCount = 9
        Me.Btn_PresetSymbols.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(0, 0, 0, 0)
        Me.Btn_PresetSymbols.FlatAppearance.BorderSize = 0
        Me.Btn_PresetSymbols.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Btn_PresetSymbols.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Btn_PresetSymbols.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_PresetSymbols.Image = ImageResources.Quick_Symbols
        Me.Btn_PresetSymbols.Location = New System.Drawing.Point(105, 7)
        Me.Btn_PresetSymbols.Name = StringTable2.GetText(483042)
        Me.Btn_PresetSymbols.popupHelper = Nothing
        Me.Btn_PresetSymbols.Size = New System.Drawing.Size(56, 36)
        Me.Btn_PresetSymbols.TabIndex = 1
        Me.Btn_PresetSymbols.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTipNC1.SetToolTip(Me.Btn_PresetSymbols, StringTable2.GetText(483077))
        Me.Btn_PresetSymbols.UseVisualStyleBackColor = True
        '
        'Btn_Save
        '
        Me.Btn_Save.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_Save.Location = New System.Drawing.Point(0, 5)
        Me.Btn_Save.Name = StringTable2.GetText(262840)
        Me.Btn_Save.Size = New System.Drawing.Size(160, 35)
        Me.Btn_Save.TabIndex = 6
        Me.Btn_Save.Text = StringTable2.GetText(483164)
        Me.ToolTipNC1.SetToolTip(Me.Btn_Save, StringTable2.GetText(483207))
        Me.Btn_Save.UseVisualStyleBackColor = True
        Me.Btn_Save.Visible = False
        '
        'PanelFormBack1
        '
        Me.PanelFormBack1.Controls.Add(Me.PanelBlueBorder1)
        Me.PanelFormBack1.Controls.Add(Me.PanelNC4)
        Me.PanelFormBack1.Controls.Add(Me.PanelNC2)
        Me.PanelFormBack1.Location = New System.Drawing.Point(0, 0)
        Me.PanelFormBack1.Name = StringTable2.GetText(182)
        Me.PanelFormBack1.Padding = New System.Windows.Forms.Padding(5, 5, 0, 0)
        Me.PanelFormBack1.Size = New System.Drawing.Size(562, 754)
        Me.PanelFormBack1.TabIndex = 0
        '
        'PanelBlueBorder1
        '
        Me.PanelBlueBorder1.Controls.Add(Me.PanelNC1)
        Me.PanelBlueBorder1.Location = New System.Drawing.Point(5, 5)
        Me.PanelBlueBorder1.Name = StringTable2.GetText(211)
        Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder1.Size = New System.Drawing.Size(484, 704)
        Me.PanelBlueBorder1.TabIndex = 0
        '
        'PanelNC1
        '
        Me.PanelNC1.BackColor = System.Drawing.Color.White
        Me.PanelNC1.Controls.Add(Me.Panel_Border)
        Me.PanelNC1.Controls.Add(Me.Panel_Symbol)
        Me.PanelNC1.Controls.Add(Me.Panel_QuickSymbols)
        Me.PanelNC1.Controls.Add(Me.Panel_SelectProperties)
        Me.PanelNC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC1.Location = New System.Drawing.Point(1, 1)
        Me.PanelNC1.Name = StringTable2.GetText(1509)
        Me.PanelNC1.Padding = New System.Windows.Forms.Padding(10)
        Me.PanelNC1.Size = New System.Drawing.Size(482, 702)
        Me.PanelNC1.TabIndex = 1119
        '
        'Panel_Border
        '
        Me.Panel_Border.AutoSize = True
        Me.Panel_Border.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_Border.Controls.Add(Me.Panel_BorderTransparency)
        Me.Panel_Border.Controls.Add(Me.Panel_BorderColor)
        Me.Panel_Border.Controls.Add(Me.Panel_BorderWidth)
        Me.Panel_Border.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Border.LabelText = StringTable2.GetText(38579)
        Me.Panel_Border.Location = New System.Drawing.Point(10, 514)
        Me.Panel_Border.Name = StringTable2.GetText(483280)
        Me.Panel_Border.Padding = New System.Windows.Forms.Padding(0, 0, 0, 40)
        Me.Panel_Border.Size = New System.Drawing.Size(462, 154)
        Me.Panel_Border.TabIndex = 3
        '
        'Panel_BorderTransparency
        '
        Me.Panel_BorderTransparency.AutoSize = True
        Me.Panel_BorderTransparency.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_BorderTransparency.Controls.Add(Me.Label8)
        Me.Panel_BorderTransparency.Controls.Add(Me.Spin_BorderColorTransparency)
        Me.Panel_BorderTransparency.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_BorderTransparency.Location = New System.Drawing.Point(1, 99)
        Me.Panel_BorderTransparency.Name = StringTable2.GetText(483305)
        Me.Panel_BorderTransparency.Size = New System.Drawing.Size(460, 34)
        Me.Panel_BorderTransparency.TabIndex = 17
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 12)
        Me.Label8.Name = StringTable2.GetText(11564)
        Me.Label8.Size = New System.Drawing.Size(91, 16)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = StringTable2.GetText(24372)
        '
        'Spin_BorderColorTransparency
        '
        Me.Spin_BorderColorTransparency.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Spin_BorderColorTransparency.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.Spin_BorderColorTransparency.Location = New System.Drawing.Point(104, 10)
        Me.Spin_BorderColorTransparency.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Spin_BorderColorTransparency.Name = StringTable2.GetText(483354)
        Me.Spin_BorderColorTransparency.Size = New System.Drawing.Size(53, 24)
        Me.Spin_BorderColorTransparency.TabIndex = 14
        Me.Spin_BorderColorTransparency.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel_BorderColor
        '
        Me.Panel_BorderColor.AutoSize = True
        Me.Panel_BorderColor.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_BorderColor.Controls.Add(Me.Label3)
        Me.Panel_BorderColor.Controls.Add(Me.Btn_BorderColor0)
        Me.Panel_BorderColor.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_BorderColor.Location = New System.Drawing.Point(1, 53)
        Me.Panel_BorderColor.Name = StringTable2.GetText(483411)
        Me.Panel_BorderColor.Size = New System.Drawing.Size(460, 46)
        Me.Panel_BorderColor.TabIndex = 16
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 20)
        Me.Label3.Name = StringTable2.GetText(41447)
        Me.Label3.Size = New System.Drawing.Size(43, 16)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = StringTable2.GetText(92573)
        '
        'Btn_BorderColor0
        '
        Me.Btn_BorderColor0.ButtonCount = 60
        Me.Btn_BorderColor0.ButtonHeight = 0
        Me.Btn_BorderColor0.ButtonTextColor = System.Drawing.Color.DarkBlue
        Me.Btn_BorderColor0.ButtonWidth = 0
        Me.Btn_BorderColor0.ColumnCount = 10
        Me.Btn_BorderColor0.CustomButtonShow = True
        Me.Btn_BorderColor0.CustomButtonText = StringTable2.GetText(9528)
        Me.Btn_BorderColor0.LabelBackgroundColor = System.Drawing.Color.FromArgb(227, 236, 251)
        Me.Btn_BorderColor0.LabelForeColor = System.Drawing.Color.DarkBlue
        Me.Btn_BorderColor0.LabelLayoutString = StringTable2.GetText(9565)
        Me.Btn_BorderColor0.LabelTextString = StringTable2.GetText(9572)
        Me.Btn_BorderColor0.Location = New System.Drawing.Point(103, 10)
        Me.Btn_BorderColor0.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Btn_BorderColor0.Name = StringTable2.GetText(483446)
        Me.Btn_BorderColor0.popupHelper = Nothing
        Me.Btn_BorderColor0.SeparatorColor = System.Drawing.Color.FromArgb(227, 236, 251)
        Me.Btn_BorderColor0.Size = New System.Drawing.Size(56, 36)
        Me.Btn_BorderColor0.TabIndex = 12
        Me.Btn_BorderColor0.UseVisualStyleBackColor = True
        '
        'Panel_BorderWidth
        '
        Me.Panel_BorderWidth.AutoSize = True
        Me.Panel_BorderWidth.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_BorderWidth.Controls.Add(Me.Label2)
        Me.Panel_BorderWidth.Controls.Add(Me.Spin_BorderWidth0)
        Me.Panel_BorderWidth.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_BorderWidth.Location = New System.Drawing.Point(1, 19)
        Me.Panel_BorderWidth.Name = StringTable2.GetText(483479)
        Me.Panel_BorderWidth.Size = New System.Drawing.Size(460, 34)
        Me.Panel_BorderWidth.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 12)
        Me.Label2.Name = StringTable2.GetText(10851)
        Me.Label2.Size = New System.Drawing.Size(46, 16)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = StringTable2.GetText(40685)
        '
        'Spin_BorderWidth0
        '
        Me.Spin_BorderWidth0.Location = New System.Drawing.Point(104, 10)
        Me.Spin_BorderWidth0.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Spin_BorderWidth0.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Spin_BorderWidth0.Name = StringTable2.GetText(483514)
        Me.Spin_BorderWidth0.Size = New System.Drawing.Size(53, 24)
        Me.Spin_BorderWidth0.TabIndex = 10
        Me.Spin_BorderWidth0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Spin_BorderWidth0.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Panel_Symbol
        '
        Me.Panel_Symbol.AutoSize = True
        Me.Panel_Symbol.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_Symbol.Controls.Add(Me.Panel_SymbolSize)
        Me.Panel_Symbol.Controls.Add(Me.Panel_SymbolTransparency)
        Me.Panel_Symbol.Controls.Add(Me.Panel_SymbolFill)
        Me.Panel_Symbol.Controls.Add(Me.Panel_SymbolShape)
        Me.Panel_Symbol.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Symbol.LabelText = StringTable2.GetText(64941)
        Me.Panel_Symbol.Location = New System.Drawing.Point(10, 225)
        Me.Panel_Symbol.Name = StringTable2.GetText(483549)
        Me.Panel_Symbol.Padding = New System.Windows.Forms.Padding(0, 0, 0, 40)
        Me.Panel_Symbol.Size = New System.Drawing.Size(462, 289)
        Me.Panel_Symbol.TabIndex = 2
        '
        'Panel_SymbolSize
        '
        Me.Panel_SymbolSize.AutoSize = True
        Me.Panel_SymbolSize.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_SymbolSize.Controls.Add(Me.Label6)
        Me.Panel_SymbolSize.Controls.Add(Me.Spin_Size0)
        Me.Panel_SymbolSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_SymbolSize.Location = New System.Drawing.Point(1, 234)
        Me.Panel_SymbolSize.Name = StringTable2.GetText(483574)
        Me.Panel_SymbolSize.Size = New System.Drawing.Size(460, 34)
        Me.Panel_SymbolSize.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 12)
        Me.Label6.Name = StringTable2.GetText(45340)
        Me.Label6.Size = New System.Drawing.Size(37, 16)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = StringTable2.GetText(64366)
        '
        'Spin_Size0
        '
        Me.Spin_Size0.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.Spin_Size0.Location = New System.Drawing.Point(104, 10)
        Me.Spin_Size0.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Spin_Size0.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.Spin_Size0.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Spin_Size0.Name = StringTable2.GetText(483607)
        Me.Spin_Size0.Size = New System.Drawing.Size(53, 24)
        Me.Spin_Size0.TabIndex = 8
        Me.Spin_Size0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Spin_Size0.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Panel_SymbolTransparency
        '
        Me.Panel_SymbolTransparency.AutoSize = True
        Me.Panel_SymbolTransparency.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_SymbolTransparency.Controls.Add(Me.Label7)
        Me.Panel_SymbolTransparency.Controls.Add(Me.Spin_FillTransparency)
        Me.Panel_SymbolTransparency.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_SymbolTransparency.Location = New System.Drawing.Point(1, 200)
        Me.Panel_SymbolTransparency.Name = StringTable2.GetText(483628)
        Me.Panel_SymbolTransparency.Size = New System.Drawing.Size(460, 34)
        Me.Panel_SymbolTransparency.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 12)
        Me.Label7.Name = StringTable2.GetText(155528)
        Me.Label7.Size = New System.Drawing.Size(91, 16)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = StringTable2.GetText(24372)
        '
        'Spin_FillTransparency
        '
        Me.Spin_FillTransparency.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Spin_FillTransparency.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.Spin_FillTransparency.Location = New System.Drawing.Point(104, 10)
        Me.Spin_FillTransparency.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Spin_FillTransparency.Name = StringTable2.GetText(89237)
        Me.Spin_FillTransparency.Size = New System.Drawing.Size(53, 24)
        Me.Spin_FillTransparency.TabIndex = 6
        Me.Spin_FillTransparency.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel_SymbolFill
        '
        Me.Panel_SymbolFill.AutoSize = True
        Me.Panel_SymbolFill.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_SymbolFill.Controls.Add(Me.Btn_SymFill0)
        Me.Panel_SymbolFill.Controls.Add(Me.Label142)
        Me.Panel_SymbolFill.Controls.Add(Me.Label_NoFillAvailable)
        Me.Panel_SymbolFill.Controls.Add(Me.Panel_FillChangeAll)
        Me.Panel_SymbolFill.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_SymbolFill.Location = New System.Drawing.Point(1, 65)
        Me.Panel_SymbolFill.Name = StringTable2.GetText(483677)
        Me.Panel_SymbolFill.Size = New System.Drawing.Size(460, 135)
        Me.Panel_SymbolFill.TabIndex = 4
        '
        'Btn_SymFill0
        '
        Me.Btn_SymFill0.ButtonCount = 60
        Me.Btn_SymFill0.ButtonHeight = 0
        Me.Btn_SymFill0.ButtonTextColor = System.Drawing.Color.DarkBlue
        Me.Btn_SymFill0.ButtonWidth = 0
        Me.Btn_SymFill0.ColumnCount = 10
        Me.Btn_SymFill0.CustomButtonShow = True
        Me.Btn_SymFill0.CustomButtonText = StringTable2.GetText(9528)
        Me.Btn_SymFill0.LabelBackgroundColor = System.Drawing.Color.FromArgb(227, 236, 251)
        Me.Btn_SymFill0.LabelForeColor = System.Drawing.Color.DarkBlue
        Me.Btn_SymFill0.LabelLayoutString = StringTable2.GetText(9565)
        Me.Btn_SymFill0.LabelTextString = StringTable2.GetText(9572)
        Me.Btn_SymFill0.Location = New System.Drawing.Point(104, 10)
        Me.Btn_SymFill0.Name = StringTable2.GetText(483710)
        Me.Btn_SymFill0.popupHelper = Nothing
        Me.Btn_SymFill0.SeparatorColor = System.Drawing.Color.FromArgb(227, 236, 251)
        Me.Btn_SymFill0.Size = New System.Drawing.Size(56, 36)
        Me.Btn_SymFill0.TabIndex = 4
        Me.Btn_SymFill0.UseVisualStyleBackColor = True
        '
        'Label142
        '
        Me.Label142.AutoSize = True
        Me.Label142.Location = New System.Drawing.Point(7, 20)
        Me.Label142.Margin = New System.Windows.Forms.Padding(5)
        Me.Label142.Name = StringTable2.GetText(45142)
        Me.Label142.Size = New System.Drawing.Size(43, 16)
        Me.Label142.TabIndex = 3
        Me.Label142.Text = StringTable2.GetText(92573)
        '
        'Label_NoFillAvailable
        '
        Me.Label_NoFillAvailable.AutoSize = True
        Me.Label_NoFillAvailable.ForeColor = System.Drawing.Color.DimGray
        Me.Label_NoFillAvailable.Location = New System.Drawing.Point(173, 20)
        Me.Label_NoFillAvailable.Margin = New System.Windows.Forms.Padding(0)
        Me.Label_NoFillAvailable.Name = StringTable2.GetText(155601)
        Me.Label_NoFillAvailable.Size = New System.Drawing.Size(107, 16)
        Me.Label_NoFillAvailable.TabIndex = 557
        Me.Label_NoFillAvailable.Text = StringTable2.GetText(359096)
        '
        'Panel_FillChangeAll
        '
        Me.Panel_FillChangeAll.AutoSize = True
        Me.Panel_FillChangeAll.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_FillChangeAll.Controls.Add(Me.Radio_Groups)
        Me.Panel_FillChangeAll.Controls.Add(Me.Radio_Defaults)
        Me.Panel_FillChangeAll.Controls.Add(Me.Radio_SingleCustom)
        Me.Panel_FillChangeAll.Location = New System.Drawing.Point(104, 60)
        Me.Panel_FillChangeAll.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel_FillChangeAll.Name = StringTable2.GetText(155675)
        Me.Panel_FillChangeAll.Size = New System.Drawing.Size(191, 75)
        Me.Panel_FillChangeAll.TabIndex = 0
        '
        'Radio_Groups
        '
        Me.Radio_Groups.AutoSize = True
        Me.Radio_Groups.Location = New System.Drawing.Point(0, 0)
        Me.Radio_Groups.Name = StringTable2.GetText(155714)
        Me.Radio_Groups.Size = New System.Drawing.Size(149, 20)
        Me.Radio_Groups.TabIndex = 1
        Me.Radio_Groups.TabStop = True
        Me.Radio_Groups.Text = StringTable2.GetText(359129)
        Me.Radio_Groups.UseVisualStyleBackColor = True
        '
        'Radio_Defaults
        '
        Me.Radio_Defaults.AutoSize = True
        Me.Radio_Defaults.Location = New System.Drawing.Point(0, 52)
        Me.Radio_Defaults.Name = StringTable2.GetText(155776)
        Me.Radio_Defaults.Size = New System.Drawing.Size(188, 20)
        Me.Radio_Defaults.TabIndex = 3
        Me.Radio_Defaults.TabStop = True
        Me.Radio_Defaults.Text = StringTable2.GetText(359168)
        Me.Radio_Defaults.UseVisualStyleBackColor = True
        '
        'Radio_SingleCustom
        '
        Me.Radio_SingleCustom.AutoSize = True
        Me.Radio_SingleCustom.Location = New System.Drawing.Point(0, 26)
        Me.Radio_SingleCustom.Name = StringTable2.GetText(155858)
        Me.Radio_SingleCustom.Size = New System.Drawing.Size(185, 20)
        Me.Radio_SingleCustom.TabIndex = 2
        Me.Radio_SingleCustom.TabStop = True
        Me.Radio_SingleCustom.Text = StringTable2.GetText(359223)
        Me.Radio_SingleCustom.UseVisualStyleBackColor = True
        '
        'Panel_SymbolShape
        '
        Me.Panel_SymbolShape.AutoSize = True
        Me.Panel_SymbolShape.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_SymbolShape.Controls.Add(Me.Btn_Shape0)
        Me.Panel_SymbolShape.Controls.Add(Me.Label1)
        Me.Panel_SymbolShape.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_SymbolShape.Location = New System.Drawing.Point(1, 19)
        Me.Panel_SymbolShape.Name = StringTable2.GetText(483735)
        Me.Panel_SymbolShape.Size = New System.Drawing.Size(460, 46)
        Me.Panel_SymbolShape.TabIndex = 3
        '
        'Btn_Shape0
        '
        Me.Btn_Shape0.ButtonCount = 60
        Me.Btn_Shape0.ButtonHeight = 0
        Me.Btn_Shape0.ButtonImageAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.Btn_Shape0.ButtonTextColor = System.Drawing.Color.DarkBlue
        Me.Btn_Shape0.ButtonWidth = 0
        Me.Btn_Shape0.ColumnCount = 10
        Me.Btn_Shape0.CustomButtonText = StringTable2.GetText(9528)
        Me.Btn_Shape0.LabelBackgroundColor = System.Drawing.Color.FromArgb(227, 236, 251)
        Me.Btn_Shape0.LabelForeColor = System.Drawing.Color.DarkBlue
        Me.Btn_Shape0.LabelLayoutString = StringTable2.GetText(9565)
        Me.Btn_Shape0.LabelTextString = StringTable2.GetText(9572)
        Me.Btn_Shape0.Location = New System.Drawing.Point(104, 10)
        Me.Btn_Shape0.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Btn_Shape0.Name = StringTable2.GetText(483770)
        Me.Btn_Shape0.popupHelper = Nothing
        Me.Btn_Shape0.SeparatorColor = System.Drawing.Color.FromArgb(227, 236, 251)
        Me.Btn_Shape0.Size = New System.Drawing.Size(56, 36)
        Me.Btn_Shape0.TabIndex = 2
        Me.Btn_Shape0.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 20)
        Me.Label1.Name = StringTable2.GetText(45106)
        Me.Label1.Size = New System.Drawing.Size(49, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = StringTable2.GetText(65155)
        '
        'Panel_QuickSymbols
        '
        Me.Panel_QuickSymbols.AutoSize = True
        Me.Panel_QuickSymbols.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_QuickSymbols.Controls.Add(Me.Btn_ResetChangeAll)
        Me.Panel_QuickSymbols.Controls.Add(Me.LabelNC11)
        Me.Panel_QuickSymbols.Controls.Add(Me.Btn_PresetSymbols)
        Me.Panel_QuickSymbols.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_QuickSymbols.Location = New System.Drawing.Point(10, 159)
        Me.Panel_QuickSymbols.Name = StringTable2.GetText(483791)
        Me.Panel_QuickSymbols.Padding = New System.Windows.Forms.Padding(0, 0, 0, 20)
        Me.Panel_QuickSymbols.Size = New System.Drawing.Size(462, 66)
        Me.Panel_QuickSymbols.TabIndex = 1
        '
        'Btn_ResetChangeAll
        '
        Me.Btn_ResetChangeAll.Location = New System.Drawing.Point(209, 7)
        Me.Btn_ResetChangeAll.Name = StringTable2.GetText(155995)
        Me.Btn_ResetChangeAll.Size = New System.Drawing.Size(232, 36)
        Me.Btn_ResetChangeAll.TabIndex = 2
        Me.Btn_ResetChangeAll.Text = StringTable2.GetText(156032)
        Me.Btn_ResetChangeAll.UseVisualStyleBackColor = True
        '
        'LabelNC11
        '
        Me.LabelNC11.AutoSize = True
        Me.LabelNC11.Location = New System.Drawing.Point(-3, 17)
        Me.LabelNC11.Name = StringTable2.GetText(19290)
        Me.LabelNC11.Size = New System.Drawing.Size(96, 16)
        Me.LabelNC11.TabIndex = 31
        Me.LabelNC11.Text = StringTable2.GetText(483828)
        '
        'Panel_SelectProperties
        '
        Me.Panel_SelectProperties.AutoSize = True
        Me.Panel_SelectProperties.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_SelectProperties.Controls.Add(Me.Check_BorderTransparency)
        Me.Panel_SelectProperties.Controls.Add(Me.Check_SymbolShape)
        Me.Panel_SelectProperties.Controls.Add(Me.Check_BorderColor)
        Me.Panel_SelectProperties.Controls.Add(Me.Check_BorderWidth)
        Me.Panel_SelectProperties.Controls.Add(Me.Check_SymbolSize)
        Me.Panel_SelectProperties.Controls.Add(Me.Check_SymbolTransparency)
        Me.Panel_SelectProperties.Controls.Add(Me.Check_SymbolFill)
        Me.Panel_SelectProperties.Controls.Add(Me.LabelNC12)
        Me.Panel_SelectProperties.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_SelectProperties.Location = New System.Drawing.Point(10, 10)
        Me.Panel_SelectProperties.Name = StringTable2.GetText(155950)
        Me.Panel_SelectProperties.Padding = New System.Windows.Forms.Padding(0, 0, 0, 20)
        Me.Panel_SelectProperties.Size = New System.Drawing.Size(462, 149)
        Me.Panel_SelectProperties.TabIndex = 0
        '
        'Check_BorderTransparency
        '
        Me.Check_BorderTransparency.AutoSize = True
        Me.Check_BorderTransparency.Location = New System.Drawing.Point(220, 80)
        Me.Check_BorderTransparency.Name = StringTable2.GetText(483857)
        Me.Check_BorderTransparency.Size = New System.Drawing.Size(150, 20)
        Me.Check_BorderTransparency.TabIndex = 6
        Me.Check_BorderTransparency.Text = StringTable2.GetText(483906)
        Me.Check_BorderTransparency.UseVisualStyleBackColor = True
        '
        'Check_SymbolShape
        '
        Me.Check_SymbolShape.AutoSize = True
        Me.Check_SymbolShape.Location = New System.Drawing.Point(10, 28)
        Me.Check_SymbolShape.Name = StringTable2.GetText(483945)
        Me.Check_SymbolShape.Size = New System.Drawing.Size(112, 20)
        Me.Check_SymbolShape.TabIndex = 0
        Me.Check_SymbolShape.Text = StringTable2.GetText(483980)
        Me.Check_SymbolShape.UseVisualStyleBackColor = True
        '
        'Check_BorderColor
        '
        Me.Check_BorderColor.AutoSize = True
        Me.Check_BorderColor.Location = New System.Drawing.Point(220, 54)
        Me.Check_BorderColor.Name = StringTable2.GetText(484005)
        Me.Check_BorderColor.Size = New System.Drawing.Size(102, 20)
        Me.Check_BorderColor.TabIndex = 5
        Me.Check_BorderColor.Text = StringTable2.GetText(484040)
        Me.Check_BorderColor.UseVisualStyleBackColor = True
        '
        'Check_BorderWidth
        '
        Me.Check_BorderWidth.AutoSize = True
        Me.Check_BorderWidth.Location = New System.Drawing.Point(220, 28)
        Me.Check_BorderWidth.Name = StringTable2.GetText(484065)
        Me.Check_BorderWidth.Size = New System.Drawing.Size(105, 20)
        Me.Check_BorderWidth.TabIndex = 4
        Me.Check_BorderWidth.Text = StringTable2.GetText(484100)
        Me.Check_BorderWidth.UseVisualStyleBackColor = True
        '
        'Check_SymbolSize
        '
        Me.Check_SymbolSize.AutoSize = True
        Me.Check_SymbolSize.Location = New System.Drawing.Point(10, 106)
        Me.Check_SymbolSize.Name = StringTable2.GetText(484125)
        Me.Check_SymbolSize.Size = New System.Drawing.Size(100, 20)
        Me.Check_SymbolSize.TabIndex = 3
        Me.Check_SymbolSize.Text = StringTable2.GetText(29138)
        Me.Check_SymbolSize.UseVisualStyleBackColor = True
        '
        'Check_SymbolTransparency
        '
        Me.Check_SymbolTransparency.AutoSize = True
        Me.Check_SymbolTransparency.Location = New System.Drawing.Point(10, 80)
        Me.Check_SymbolTransparency.Name = StringTable2.GetText(484158)
        Me.Check_SymbolTransparency.Size = New System.Drawing.Size(154, 20)
        Me.Check_SymbolTransparency.TabIndex = 2
        Me.Check_SymbolTransparency.Text = StringTable2.GetText(484207)
        Me.Check_SymbolTransparency.UseVisualStyleBackColor = True
        '
        'Check_SymbolFill
        '
        Me.Check_SymbolFill.AutoSize = True
        Me.Check_SymbolFill.Location = New System.Drawing.Point(10, 54)
        Me.Check_SymbolFill.Name = StringTable2.GetText(484246)
        Me.Check_SymbolFill.Size = New System.Drawing.Size(106, 20)
        Me.Check_SymbolFill.TabIndex = 1
        Me.Check_SymbolFill.Text = StringTable2.GetText(484279)
        Me.Check_SymbolFill.UseVisualStyleBackColor = True
        '
        'LabelNC12
        '
        Me.LabelNC12.AutoSize = True
        Me.LabelNC12.Font = New System.Drawing.Font(StringTable2.GetText(261), 7.6!, System.Drawing.FontStyle.Bold)
        Me.LabelNC12.Location = New System.Drawing.Point(-3, 4)
        Me.LabelNC12.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC12.Name = StringTable2.GetText(38484)
        Me.LabelNC12.Size = New System.Drawing.Size(443, 16)
        Me.LabelNC12.TabIndex = 31
        Me.LabelNC12.Text = StringTable2.GetText(484304)
        '
        'PanelNC4
        '
        Me.PanelNC4.Controls.Add(Me.PanelBlueBorder2)
        Me.PanelNC4.Controls.Add(Me.PanelBlueBorder3)
        Me.PanelNC4.Controls.Add(Me.Label4)
        Me.PanelNC4.Controls.Add(Me.LabelNC5)
        Me.PanelNC4.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelNC4.Location = New System.Drawing.Point(489, 5)
        Me.PanelNC4.Name = StringTable2.GetText(1452)
        Me.PanelNC4.Size = New System.Drawing.Size(73, 704)
        Me.PanelNC4.TabIndex = 0
        '
        'PanelBlueBorder2
        '
        Me.PanelBlueBorder2.Controls.Add(Me.PicBox_New)
        Me.PanelBlueBorder2.Dock = System.Windows.Forms.DockStyle.None
        Me.PanelBlueBorder2.Location = New System.Drawing.Point(17, 20)
        Me.PanelBlueBorder2.Name = StringTable2.GetText(7021)
        Me.PanelBlueBorder2.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder2.Size = New System.Drawing.Size(38, 38)
        Me.PanelBlueBorder2.TabIndex = 627
        '
        'PicBox_New
        '
        Me.PicBox_New.BackColor = System.Drawing.Color.White
        Me.PicBox_New.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicBox_New.Location = New System.Drawing.Point(1, 1)
        Me.PicBox_New.Name = StringTable2.GetText(470898)
        Me.PicBox_New.Size = New System.Drawing.Size(36, 36)
        Me.PicBox_New.TabIndex = 623
        Me.PicBox_New.TabStop = False
        '
        'PanelBlueBorder3
        '
        Me.PanelBlueBorder3.Controls.Add(Me.PicBox_Current)
        Me.PanelBlueBorder3.Dock = System.Windows.Forms.DockStyle.None
        Me.PanelBlueBorder3.Location = New System.Drawing.Point(17, 62)
        Me.PanelBlueBorder3.Name = StringTable2.GetText(43652)
        Me.PanelBlueBorder3.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder3.Size = New System.Drawing.Size(38, 38)
        Me.PanelBlueBorder3.TabIndex = 628
        '
        'PicBox_Current
        '
        Me.PicBox_Current.BackColor = System.Drawing.Color.White
        Me.PicBox_Current.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicBox_Current.Location = New System.Drawing.Point(1, 1)
        Me.PicBox_Current.Name = StringTable2.GetText(156291)
        Me.PicBox_Current.Size = New System.Drawing.Size(36, 36)
        Me.PicBox_Current.TabIndex = 624
        Me.PicBox_Current.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 0)
        Me.Label4.Name = StringTable2.GetText(45374)
        Me.Label4.Size = New System.Drawing.Size(33, 16)
        Me.Label4.TabIndex = 625
        Me.Label4.Text = StringTable2.GetText(123107)
        '
        'LabelNC5
        '
        Me.LabelNC5.AutoSize = True
        Me.LabelNC5.Location = New System.Drawing.Point(11, 104)
        Me.LabelNC5.Name = StringTable2.GetText(5419)
        Me.LabelNC5.Size = New System.Drawing.Size(51, 16)
        Me.LabelNC5.TabIndex = 626
        Me.LabelNC5.Text = StringTable2.GetText(123131)
        '
        'PanelNC2
        '
        Me.PanelNC2.Controls.Add(Me.Btn_Save)
        Me.PanelNC2.Controls.Add(Me.CancelBtn)
        Me.PanelNC2.Controls.Add(Me.OkBtn)
        Me.PanelNC2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelNC2.Location = New System.Drawing.Point(5, 709)
        Me.PanelNC2.Name = StringTable2.GetText(244)
        Me.PanelNC2.Size = New System.Drawing.Size(557, 45)
        Me.PanelNC2.TabIndex = 1
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.Location = New System.Drawing.Point(452, 5)
        Me.CancelBtn.Name = StringTable2.GetText(5452)
        Me.CancelBtn.Size = New System.Drawing.Size(100, 35)
        Me.CancelBtn.TabIndex = 5
        Me.CancelBtn.Text = StringTable2.GetText(44143)
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OkBtn
        '
        Me.OkBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkBtn.Location = New System.Drawing.Point(347, 5)
        Me.OkBtn.Name = StringTable2.GetText(5436)
        Me.OkBtn.Size = New System.Drawing.Size(100, 35)
        Me.OkBtn.TabIndex = 4
        Me.OkBtn.Text = StringTable2.GetText(44178)
        Me.OkBtn.UseVisualStyleBackColor = True
        '
        'Symbol3DFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(562, 754)
        Me.Controls.Add(Me.PanelFormBack1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = StringTable2.GetText(484442)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = StringTable2.GetText(484465)
        Me.ToolTipNC1.SetToolTip(Me, StringTable2.GetText(150564))
        Me.PanelFormBack1.ResumeLayout(False)
        Me.PanelBlueBorder1.ResumeLayout(False)
        Me.PanelNC1.ResumeLayout(False)
        Me.PanelNC1.PerformLayout()
        Me.Panel_Border.ResumeLayout(False)
        Me.Panel_Border.PerformLayout()
        Me.Panel_BorderTransparency.ResumeLayout(False)
        Me.Panel_BorderTransparency.PerformLayout()
        CType(Me.Spin_BorderColorTransparency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_BorderColor.ResumeLayout(False)
        Me.Panel_BorderColor.PerformLayout()
        Me.Panel_BorderWidth.ResumeLayout(False)
        Me.Panel_BorderWidth.PerformLayout()
        CType(Me.Spin_BorderWidth0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Symbol.ResumeLayout(False)
        Me.Panel_Symbol.PerformLayout()
        Me.Panel_SymbolSize.ResumeLayout(False)
        Me.Panel_SymbolSize.PerformLayout()
        CType(Me.Spin_Size0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_SymbolTransparency.ResumeLayout(False)
        Me.Panel_SymbolTransparency.PerformLayout()
        CType(Me.Spin_FillTransparency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_SymbolFill.ResumeLayout(False)
        Me.Panel_SymbolFill.PerformLayout()
        Me.Panel_FillChangeAll.ResumeLayout(False)
        Me.Panel_FillChangeAll.PerformLayout()
        Me.Panel_SymbolShape.ResumeLayout(False)
        Me.Panel_SymbolShape.PerformLayout()
        Me.Panel_QuickSymbols.ResumeLayout(False)
        Me.Panel_QuickSymbols.PerformLayout()
        Me.Panel_SelectProperties.ResumeLayout(False)
        Me.Panel_SelectProperties.PerformLayout()
        Me.PanelNC4.ResumeLayout(False)
        Me.PanelNC4.PerformLayout()
        Me.PanelBlueBorder2.ResumeLayout(False)
        CType(Me.PicBox_New, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBlueBorder3.ResumeLayout(False)
        CType(Me.PicBox_Current, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelNC2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents OkBtn As RENLEVO1.ButtonNC
    Friend WithEvents CancelBtn As RENLEVO1.ButtonNC
    Friend WithEvents ToolTipNC1 As RENLEVO1.ToolTipNC
    Friend WithEvents Btn_Save As RENLEVO1.ButtonNC
    Friend WithEvents PanelFormBack1 As RENLEVO1.PanelFormBack
    Friend WithEvents PanelNC2 As RENLEVO1.PanelNC
    Friend WithEvents Spin_Size0 As RENLEVO1.SpinBoxNC
    Friend WithEvents Spin_BorderWidth0 As RENLEVO1.SpinBoxNC
    Friend WithEvents Btn_BorderColor0 As RENLEVO1.SplitButton
    Friend WithEvents Btn_Shape0 As RENLEVO1.DropDownButton
    Friend WithEvents Btn_SymFill0 As RENLEVO1.SplitButton
    Friend WithEvents PanelNC4 As RENLEVO1.PanelNC
    Friend WithEvents Label4 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC5 As RENLEVO1.LabelNC
    Friend WithEvents PicBox_Current As RENLEVO1.PictureBoxNC
    Friend WithEvents PicBox_New As RENLEVO1.PictureBoxNC
    Friend WithEvents Label1 As RENLEVO1.LabelNC
    Friend WithEvents Label8 As RENLEVO1.LabelNC
    Friend WithEvents Label7 As RENLEVO1.LabelNC
    Friend WithEvents Label6 As RENLEVO1.LabelNC
    Friend WithEvents Label3 As RENLEVO1.LabelNC
    Friend WithEvents Label2 As RENLEVO1.LabelNC
    Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents Btn_PresetSymbols As RENLEVO1.DropDownButton
    Friend WithEvents PanelNC1 As RENLEVO1.PanelNC
    Friend WithEvents Spin_FillTransparency As RENLEVO1.SpinBoxNC
    Friend WithEvents Label142 As RENLEVO1.LabelNC
    Friend WithEvents Spin_BorderColorTransparency As RENLEVO1.SpinBoxNC
    Friend WithEvents Panel_Symbol As RENLEVO1.PanelHeadingUnderlineTop
    Friend WithEvents Panel_Border As RENLEVO1.PanelHeadingUnderlineTop
    Friend WithEvents PanelBlueBorder2 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelBlueBorder3 As RENLEVO1.PanelBlueBorder
    Friend WithEvents Panel_QuickSymbols As RENLEVO1.PanelNC
    Friend WithEvents LabelNC11 As RENLEVO1.LabelNC
    Friend WithEvents Panel_SelectProperties As RENLEVO1.PanelNC
    Friend WithEvents Check_BorderColor As RENLEVO1.CheckBoxNC
    Friend WithEvents Check_BorderWidth As RENLEVO1.CheckBoxNC
    Friend WithEvents Check_SymbolSize As RENLEVO1.CheckBoxNC
    Friend WithEvents Check_SymbolTransparency As RENLEVO1.CheckBoxNC
    Friend WithEvents Check_SymbolFill As RENLEVO1.CheckBoxNC
    Friend WithEvents LabelNC12 As RENLEVO1.LabelNC
    Friend WithEvents Check_SymbolShape As RENLEVO1.CheckBoxNC
    Friend WithEvents Check_BorderTransparency As RENLEVO1.CheckBoxNC
    Friend WithEvents Btn_ResetChangeAll As RENLEVO1.ButtonNC
    Friend WithEvents Label_NoFillAvailable As RENLEVO1.LabelNC
    Friend WithEvents Panel_FillChangeAll As RENLEVO1.PanelNC
    Friend WithEvents Radio_Groups As RENLEVO1.RadioButtonNC
    Friend WithEvents Radio_Defaults As RENLEVO1.RadioButtonNC
    Friend WithEvents Radio_SingleCustom As RENLEVO1.RadioButtonNC
    Friend WithEvents Panel_SymbolSize As RENLEVO1.PanelNC
    Friend WithEvents Panel_SymbolFill As RENLEVO1.PanelNC
    Friend WithEvents Panel_SymbolShape As RENLEVO1.PanelNC
    Friend WithEvents Panel_SymbolTransparency As RENLEVO1.PanelNC
    Friend WithEvents Panel_BorderTransparency As RENLEVO1.PanelNC
    Friend WithEvents Panel_BorderColor As RENLEVO1.PanelNC
    Friend WithEvents Panel_BorderWidth As RENLEVO1.PanelNC
End Class
End Namespace

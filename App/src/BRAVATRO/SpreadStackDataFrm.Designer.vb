Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpreadStackDataFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Btn_Close = New RENLEVO1.ButtonNC()
        Me.Btn_Apply = New RENLEVO1.ButtonNC()
        Me.PanelFormBack1 = New RENLEVO1.PanelFormBack()
        Me.PanelBlueBorder1 = New RENLEVO1.PanelBlueBorder()
        Me.Panel_Title = New RENLEVO1.PanelLabelTop()
        Me.Btn_Help = New RENLEVO1.ButtonOrange()
        Me.Btn_Reset = New RENLEVO1.ButtonNC()
        Me.Panel_ResultVar = New RENLEVO1.PanelNC()
        Me.CheckBox_WriteNotes = New RENLEVO1.CheckBoxNC()
        Me.ComboBox_LabelOrderType = New RENLEVO1.ComboBoxNC()
        Me.LabelNC4 = New RENLEVO1.LabelNC()
        Me.Btn_SelectResultVar = New RENLEVO1.ButtonNC()
        Me.TextBox_FirstResultVar = New RENLEVO1.TextBoxWatermarkNC()
        Me.HeadingUnderline1 = New RENLEVO1.HeadingUnderline()
        Me.SpinBox_NumReplicates = New RENLEVO1.SpinBoxNC()
        Me.LabelNC20 = New RENLEVO1.LabelNC()
        Me.CheckBox_RemoveMissingVals = New RENLEVO1.CheckBoxNC()
        Me.Label_ResultVar = New RENLEVO1.LabelNC()
        Me.CheckBox_RenameColumns = New RENLEVO1.CheckBoxNC()
        Me.Panel_StackVars = New RENLEVO1.PanelNC()
        Me.TextBox_StackColumns = New RENLEVO1.TextBoxWatermarkNC()
        Me.Btn_SelectInLabelVars = New RENLEVO1.ButtonNC()
        Me.TextBox_LabelColumns = New RENLEVO1.TextBoxWatermarkNC()
        Me.LabelNC1 = New RENLEVO1.LabelNC()
        Me.HeadingUnderline2 = New RENLEVO1.HeadingUnderline()
        Me.Btn_SelectStackVars = New RENLEVO1.ButtonNC()
        Me.LabelNC3 = New RENLEVO1.LabelNC()
        Me.CheckBox_StoreColNamesAsLabels = New RENLEVO1.CheckBoxNC()
        Me.Panel_Type = New RENLEVO1.PanelNC()
        Me.Panel_ExColByCol = New RENLEVO1.PanelNC()
        Me.LabelNC12 = New RENLEVO1.LabelNC()
        Me.LabelNC13 = New RENLEVO1.LabelNC()
        Me.LabelNC14 = New RENLEVO1.LabelNC()
        Me.LabelNC2 = New RENLEVO1.LabelNC()
        Me.Panel_ExRowByRow = New RENLEVO1.PanelNC()
        Me.LabelNC5 = New RENLEVO1.LabelNC()
        Me.LabelNC6 = New RENLEVO1.LabelNC()
        Me.LabelNC8 = New RENLEVO1.LabelNC()
        Me.LabelNC9 = New RENLEVO1.LabelNC()
        Me.RB_StackRow = New RENLEVO1.RadioButtonNC()
        Me.HeadingUnderline3 = New RENLEVO1.HeadingUnderline()
        Me.RB_StackCol = New RENLEVO1.RadioButtonNC()
        Me.Panel1 = New RENLEVO1.PanelNC()
        Me.PanelFormBack1.SuspendLayout()
        Me.PanelBlueBorder1.SuspendLayout()
        Me.Panel_Title.SuspendLayout()
        Me.Panel_ResultVar.SuspendLayout()
        CType(Me.SpinBox_NumReplicates, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_StackVars.SuspendLayout()
        Me.Panel_Type.SuspendLayout()
        Me.Panel_ExColByCol.SuspendLayout()
        Me.Panel_ExRowByRow.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Btn_Close
        '
        Me.Btn_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Close.Location = New System.Drawing.Point(366, 5)
        Me.Btn_Close.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(100, 35)
        Me.Btn_Close.TabIndex = 2
        Me.Btn_Close.Text = "Close"
        Me.Btn_Close.UseVisualStyleBackColor = True
        '
        'Btn_Apply
        '
        Me.Btn_Apply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Apply.Location = New System.Drawing.Point(261, 5)
        Me.Btn_Apply.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Apply.Name = "Btn_Apply"
        Me.Btn_Apply.Size = New System.Drawing.Size(100, 35)
        Me.Btn_Apply.TabIndex = 1
        Me.Btn_Apply.Text = "Stack"
        Me.Btn_Apply.UseVisualStyleBackColor = True
        '
        'PanelFormBack1
        '
        Me.PanelFormBack1.Controls.Add(Me.PanelBlueBorder1)
        Me.PanelFormBack1.Controls.Add(Me.Panel1)
        Me.PanelFormBack1.Location = New System.Drawing.Point(0, 0)
        Me.PanelFormBack1.Name = "PanelFormBack1"
        Me.PanelFormBack1.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
        Me.PanelFormBack1.Size = New System.Drawing.Size(476, 641)
        Me.PanelFormBack1.TabIndex = 118
        '
        'PanelBlueBorder1
        '
        Me.PanelBlueBorder1.Controls.Add(Me.Panel_Title)
        Me.PanelBlueBorder1.Location = New System.Drawing.Point(5, 5)
        Me.PanelBlueBorder1.Name = "PanelBlueBorder1"
        Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder1.Size = New System.Drawing.Size(466, 591)
        Me.PanelBlueBorder1.TabIndex = 1
        '
        'Panel_Title
        '
        Me.Panel_Title.Controls.Add(Me.Btn_Help)
        Me.Panel_Title.Controls.Add(Me.Btn_Reset)
        Me.Panel_Title.Controls.Add(Me.Panel_ResultVar)
        Me.Panel_Title.Controls.Add(Me.Panel_StackVars)
        Me.Panel_Title.Controls.Add(Me.Panel_Type)
        Me.Panel_Title.LabelText = "Stack Data"
        Me.Panel_Title.Location = New System.Drawing.Point(1, 1)
        Me.Panel_Title.Name = "Panel_Title"
        Me.Panel_Title.Padding = New System.Windows.Forms.Padding(10, 0, 10, 10)
        Me.Panel_Title.Size = New System.Drawing.Size(464, 589)
        Me.Panel_Title.TabIndex = 123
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
        Me.Btn_Help.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.2!)
        Me.Btn_Help.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.Btn_Help.Image = Global.Charting.ImageResources.Help_Small
        Me.Btn_Help.Location = New System.Drawing.Point(437, 1)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(26, 26)
        Me.Btn_Help.TabIndex = 212
        Me.Btn_Help.TabStop = False
        Me.Btn_Help.Tag = ""
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_Reset
        '
        Me.Btn_Reset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Reset.Location = New System.Drawing.Point(365, 34)
        Me.Btn_Reset.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Reset.Name = "Btn_Reset"
        Me.Btn_Reset.Size = New System.Drawing.Size(88, 26)
        Me.Btn_Reset.TabIndex = 4
        Me.Btn_Reset.Text = "Reset"
        Me.Btn_Reset.UseVisualStyleBackColor = True
        '
        'Panel_ResultVar
        '
        Me.Panel_ResultVar.AutoSize = True
        Me.Panel_ResultVar.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_ResultVar.Controls.Add(Me.CheckBox_WriteNotes)
        Me.Panel_ResultVar.Controls.Add(Me.ComboBox_LabelOrderType)
        Me.Panel_ResultVar.Controls.Add(Me.LabelNC4)
        Me.Panel_ResultVar.Controls.Add(Me.Btn_SelectResultVar)
        Me.Panel_ResultVar.Controls.Add(Me.TextBox_FirstResultVar)
        Me.Panel_ResultVar.Controls.Add(Me.HeadingUnderline1)
        Me.Panel_ResultVar.Controls.Add(Me.SpinBox_NumReplicates)
        Me.Panel_ResultVar.Controls.Add(Me.LabelNC20)
        Me.Panel_ResultVar.Controls.Add(Me.CheckBox_RemoveMissingVals)
        Me.Panel_ResultVar.Controls.Add(Me.Label_ResultVar)
        Me.Panel_ResultVar.Controls.Add(Me.CheckBox_RenameColumns)
        Me.Panel_ResultVar.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_ResultVar.Location = New System.Drawing.Point(11, 346)
        Me.Panel_ResultVar.Name = "Panel_ResultVar"
        Me.Panel_ResultVar.Size = New System.Drawing.Size(442, 229)
        Me.Panel_ResultVar.TabIndex = 3
        '
        'CheckBox_WriteNotes
        '
        Me.CheckBox_WriteNotes.AutoSize = True
        Me.CheckBox_WriteNotes.Checked = True
        Me.CheckBox_WriteNotes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_WriteNotes.Location = New System.Drawing.Point(8, 154)
        Me.CheckBox_WriteNotes.Name = "CheckBox_WriteNotes"
        Me.CheckBox_WriteNotes.Size = New System.Drawing.Size(332, 20)
        Me.CheckBox_WriteNotes.TabIndex = 5
        Me.CheckBox_WriteNotes.Text = "Write a description note"
        Me.CheckBox_WriteNotes.UseVisualStyleBackColor = True
        '
        'ComboBox_LabelOrderType
        '
        Me.ComboBox_LabelOrderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_LabelOrderType.FormattingEnabled = True
        Me.ComboBox_LabelOrderType.Items.AddRange(New Object() {"^(\d+)", "\(\d+\)$"})
        Me.ComboBox_LabelOrderType.Location = New System.Drawing.Point(93, 87)
        Me.ComboBox_LabelOrderType.Name = "ComboBox_LabelOrderType"
        Me.ComboBox_LabelOrderType.Size = New System.Drawing.Size(306, 24)
        Me.ComboBox_LabelOrderType.TabIndex = 3
        '
        'LabelNC4
        '
        Me.LabelNC4.AutoSize = True
        Me.LabelNC4.Location = New System.Drawing.Point(5, 90)
        Me.LabelNC4.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC4.Name = "LabelNC4"
        Me.LabelNC4.Size = New System.Drawing.Size(80, 16)
        Me.LabelNC4.TabIndex = 109
        Me.LabelNC4.Text = "Order Digits"
        '
        'Btn_SelectResultVar
        '
        Me.Btn_SelectResultVar.Image = Global.Charting.ImageResources.Variable_Selection_Button
        Me.Btn_SelectResultVar.Location = New System.Drawing.Point(402, 48)
        Me.Btn_SelectResultVar.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Btn_SelectResultVar.Name = "Btn_SelectResultVar"
        Me.Btn_SelectResultVar.Size = New System.Drawing.Size(26, 26)
        Me.Btn_SelectResultVar.TabIndex = 2
        Me.Btn_SelectResultVar.Tag = "Please specify at least one variable to analyze."
        Me.Btn_SelectResultVar.UseVisualStyleBackColor = True
        '
        'TextBox_FirstResultVar
        '
        Me.TextBox_FirstResultVar.Location = New System.Drawing.Point(8, 49)
        Me.TextBox_FirstResultVar.Name = "TextBox_FirstResultVar"
        Me.TextBox_FirstResultVar.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox_FirstResultVar.Size = New System.Drawing.Size(391, 24)
        Me.TextBox_FirstResultVar.TabIndex = 1
        Me.TextBox_FirstResultVar.WatermarkColor = System.Drawing.SystemColors.ControlDark
        Me.TextBox_FirstResultVar.WatermarkFont = Nothing
        Me.TextBox_FirstResultVar.WatermarkText = ""
        '
        'HeadingUnderline1
        '
        Me.HeadingUnderline1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingUnderline1.LabelText = "Variables"
        Me.HeadingUnderline1.Location = New System.Drawing.Point(0, 0)
        Me.HeadingUnderline1.Name = "HeadingUnderline1"
        Me.HeadingUnderline1.Size = New System.Drawing.Size(442, 21)
        Me.HeadingUnderline1.TabIndex = 108
        '
        'SpinBox_NumReplicates
        '
        Me.SpinBox_NumReplicates.Location = New System.Drawing.Point(93, 118)
        Me.SpinBox_NumReplicates.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.SpinBox_NumReplicates.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.SpinBox_NumReplicates.Name = "SpinBox_NumReplicates"
        Me.SpinBox_NumReplicates.Size = New System.Drawing.Size(62, 24)
        Me.SpinBox_NumReplicates.TabIndex = 4
        Me.SpinBox_NumReplicates.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'LabelNC20
        '
        Me.LabelNC20.AutoSize = True
        Me.LabelNC20.Location = New System.Drawing.Point(5, 120)
        Me.LabelNC20.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC20.Name = "LabelNC20"
        Me.LabelNC20.Size = New System.Drawing.Size(71, 16)
        Me.LabelNC20.TabIndex = 117
        Me.LabelNC20.Text = "# Replicate"
        '
        'CheckBox_RemoveMissingVals
        '
        Me.CheckBox_RemoveMissingVals.AutoSize = True
        Me.CheckBox_RemoveMissingVals.Location = New System.Drawing.Point(8, 206)
        Me.CheckBox_RemoveMissingVals.Name = "CheckBox_RemoveMissingVals"
        Me.CheckBox_RemoveMissingVals.Size = New System.Drawing.Size(163, 20)
        Me.CheckBox_RemoveMissingVals.TabIndex = 7
        Me.CheckBox_RemoveMissingVals.Text = "Remove missing values (blank and empty string cells)."
        Me.CheckBox_RemoveMissingVals.UseVisualStyleBackColor = True
        '
        'Label_ResultVar
        '
        Me.Label_ResultVar.AutoSize = True
        Me.Label_ResultVar.Location = New System.Drawing.Point(5, 29)
        Me.Label_ResultVar.Margin = New System.Windows.Forms.Padding(5)
        Me.Label_ResultVar.Name = "Label_ResultVar"
        Me.Label_ResultVar.Size = New System.Drawing.Size(340, 16)
        Me.Label_ResultVar.TabIndex = 101
        Me.Label_ResultVar.Text = "First Result Column to Contain the Stacked Variables"
        '
        'CheckBox_RenameColumns
        '
        Me.CheckBox_RenameColumns.AutoSize = True
        Me.CheckBox_RenameColumns.Checked = True
        Me.CheckBox_RenameColumns.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_RenameColumns.Location = New System.Drawing.Point(8, 180)
        Me.CheckBox_RenameColumns.Name = "CheckBox_RenameColumns"
        Me.CheckBox_RenameColumns.Size = New System.Drawing.Size(253, 20)
        Me.CheckBox_RenameColumns.TabIndex = 6
        Me.CheckBox_RenameColumns.Text = "Rename stacked columns with row labels"
        Me.CheckBox_RenameColumns.UseVisualStyleBackColor = True
        '
        'Panel_StackVars
        '
        Me.Panel_StackVars.AutoSize = True
        Me.Panel_StackVars.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_StackVars.Controls.Add(Me.TextBox_StackColumns)
        Me.Panel_StackVars.Controls.Add(Me.Btn_SelectInLabelVars)
        Me.Panel_StackVars.Controls.Add(Me.TextBox_LabelColumns)
        Me.Panel_StackVars.Controls.Add(Me.LabelNC1)
        Me.Panel_StackVars.Controls.Add(Me.HeadingUnderline2)
        Me.Panel_StackVars.Controls.Add(Me.Btn_SelectStackVars)
        Me.Panel_StackVars.Controls.Add(Me.LabelNC3)
        Me.Panel_StackVars.Controls.Add(Me.CheckBox_StoreColNamesAsLabels)
        Me.Panel_StackVars.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_StackVars.Location = New System.Drawing.Point(11, 139)
        Me.Panel_StackVars.Name = "Panel_StackVars"
        Me.Panel_StackVars.Size = New System.Drawing.Size(442, 207)
        Me.Panel_StackVars.TabIndex = 2
        '
        'TextBox_StackColumns
        '
        Me.TextBox_StackColumns.Location = New System.Drawing.Point(8, 49)
        Me.TextBox_StackColumns.Multiline = True
        Me.TextBox_StackColumns.Name = "TextBox_StackColumns"
        Me.TextBox_StackColumns.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox_StackColumns.Size = New System.Drawing.Size(391, 55)
        Me.TextBox_StackColumns.TabIndex = 123
        Me.TextBox_StackColumns.WatermarkColor = System.Drawing.SystemColors.ControlDark
        Me.TextBox_StackColumns.WatermarkFont = Nothing
        Me.TextBox_StackColumns.WatermarkText = "Separate adjacent variable names with a add space."
        '
        'Btn_SelectInLabelVars
        '
        Me.Btn_SelectInLabelVars.Image = Global.Charting.ImageResources.Variable_Selection_Button
        Me.Btn_SelectInLabelVars.Location = New System.Drawing.Point(402, 167)
        Me.Btn_SelectInLabelVars.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Btn_SelectInLabelVars.Name = "Btn_SelectInLabelVars"
        Me.Btn_SelectInLabelVars.Size = New System.Drawing.Size(26, 26)
        Me.Btn_SelectInLabelVars.TabIndex = 7
        Me.Btn_SelectInLabelVars.Tag = "Please specify at least one variable to analyze."
        Me.Btn_SelectInLabelVars.UseVisualStyleBackColor = True
        '
        'TextBox_LabelColumns
        '
        Me.TextBox_LabelColumns.Location = New System.Drawing.Point(8, 168)
        Me.TextBox_LabelColumns.Margin = New System.Windows.Forms.Padding(3, 3, 3, 15)
        Me.TextBox_LabelColumns.Multiline = True
        Me.TextBox_LabelColumns.Name = "TextBox_LabelColumns"
        Me.TextBox_LabelColumns.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox_LabelColumns.Size = New System.Drawing.Size(391, 24)
        Me.TextBox_LabelColumns.TabIndex = 6
        Me.TextBox_LabelColumns.WatermarkColor = System.Drawing.SystemColors.ControlDark
        Me.TextBox_LabelColumns.WatermarkFont = Nothing
        Me.TextBox_LabelColumns.WatermarkText = "Separate adjacent variable names with a add space."
        '
        'LabelNC1
        '
        Me.LabelNC1.AutoSize = True
        Me.LabelNC1.Location = New System.Drawing.Point(5, 148)
        Me.LabelNC1.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC1.Name = "LabelNC1"
        Me.LabelNC1.Size = New System.Drawing.Size(96, 16)
        Me.LabelNC1.TabIndex = 122
        Me.LabelNC1.Text = "Replicate Var"
        '
        'HeadingUnderline2
        '
        Me.HeadingUnderline2.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingUnderline2.LabelText = "Stack data by column ..."
        Me.HeadingUnderline2.Location = New System.Drawing.Point(0, 0)
        Me.HeadingUnderline2.Name = "HeadingUnderline2"
        Me.HeadingUnderline2.Size = New System.Drawing.Size(442, 21)
        Me.HeadingUnderline2.TabIndex = 116
        '
        'Btn_SelectStackVars
        '
        Me.Btn_SelectStackVars.Image = Global.Charting.ImageResources.Variable_Selection_Button
        Me.Btn_SelectStackVars.Location = New System.Drawing.Point(402, 48)
        Me.Btn_SelectStackVars.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Btn_SelectStackVars.Name = "Btn_SelectStackVars"
        Me.Btn_SelectStackVars.Size = New System.Drawing.Size(26, 26)
        Me.Btn_SelectStackVars.TabIndex = 2
        Me.Btn_SelectStackVars.Tag = "Please specify at least one variable to analyze."
        Me.Btn_SelectStackVars.UseVisualStyleBackColor = True
        '
        'LabelNC3
        '
        Me.LabelNC3.AutoSize = True
        Me.LabelNC3.Location = New System.Drawing.Point(5, 29)
        Me.LabelNC3.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC3.Name = "LabelNC3"
        Me.LabelNC3.Size = New System.Drawing.Size(142, 16)
        Me.LabelNC3.TabIndex = 101
        Me.LabelNC3.Text = "Stacking variable name and column name"
        '
        'CheckBox_StoreColNamesAsLabels
        '
        Me.CheckBox_StoreColNamesAsLabels.AutoSize = True
        Me.CheckBox_StoreColNamesAsLabels.Checked = True
        Me.CheckBox_StoreColNamesAsLabels.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_StoreColNamesAsLabels.Location = New System.Drawing.Point(8, 110)
        Me.CheckBox_StoreColNamesAsLabels.Name = "CheckBox_StoreColNamesAsLabels"
        Me.CheckBox_StoreColNamesAsLabels.Size = New System.Drawing.Size(274, 20)
        Me.CheckBox_StoreColNamesAsLabels.TabIndex = 8
        Me.CheckBox_StoreColNamesAsLabels.Text = "Store Column Names as Variable Labels."
        Me.CheckBox_StoreColNamesAsLabels.UseVisualStyleBackColor = True
        '
        'Panel_Type
        '
        Me.Panel_Type.AutoSize = True
        Me.Panel_Type.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_Type.Controls.Add(Me.Panel_ExColByCol)
        Me.Panel_Type.Controls.Add(Me.Panel_ExRowByRow)
        Me.Panel_Type.Controls.Add(Me.RB_StackRow)
        Me.Panel_Type.Controls.Add(Me.HeadingUnderline3)
        Me.Panel_Type.Controls.Add(Me.RB_StackCol)
        Me.Panel_Type.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Type.Location = New System.Drawing.Point(11, 44)
        Me.Panel_Type.Name = "Panel_Type"
        Me.Panel_Type.Size = New System.Drawing.Size(442, 95)
        Me.Panel_Type.TabIndex = 1
        '
        'Panel_ExColByCol
        '
        Me.Panel_ExColByCol.AutoSize = True
        Me.Panel_ExColByCol.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_ExColByCol.Controls.Add(Me.LabelNC12)
        Me.Panel_ExColByCol.Controls.Add(Me.LabelNC13)
        Me.Panel_ExColByCol.Controls.Add(Me.LabelNC14)
        Me.Panel_ExColByCol.Controls.Add(Me.LabelNC2)
        Me.Panel_ExColByCol.Location = New System.Drawing.Point(224, 20)
        Me.Panel_ExColByCol.Name = "Panel_ExColByCol"
        Me.Panel_ExColByCol.Size = New System.Drawing.Size(161, 72)
        Me.Panel_ExColByCol.TabIndex = 128
        '
        'LabelNC12
        '
        Me.LabelNC12.AutoSize = True
        Me.LabelNC12.ForeColor = System.Drawing.Color.Purple
        Me.LabelNC12.Location = New System.Drawing.Point(5, 27)
        Me.LabelNC12.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC12.Name = "LabelNC12"
        Me.LabelNC12.Size = New System.Drawing.Size(61, 16)
        Me.LabelNC12.TabIndex = 111
        Me.LabelNC12.Text = "Col1 Col2"
        '
        'LabelNC13
        '
        Me.LabelNC13.AutoSize = True
        Me.LabelNC13.ForeColor = System.Drawing.Color.Purple
        Me.LabelNC13.Location = New System.Drawing.Point(112, 27)
        Me.LabelNC13.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC13.Name = "LabelNC13"
        Me.LabelNC13.Size = New System.Drawing.Size(19, 16)
        Me.LabelNC13.TabIndex = 110
        Me.LabelNC13.Text = "and"
        '
        'LabelNC14
        '
        Me.LabelNC14.AutoSize = True
        Me.LabelNC14.ForeColor = System.Drawing.Color.Purple
        Me.LabelNC14.Location = New System.Drawing.Point(76, 19)
        Me.LabelNC14.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC14.Name = "LabelNC14"
        Me.LabelNC14.Size = New System.Drawing.Size(26, 32)
        Me.LabelNC14.TabIndex = 109
        Me.LabelNC14.Text = "Stacking values, rows or cases, and Result Column"
        '
        'LabelNC2
        '
        Me.LabelNC2.AutoSize = True
        Me.LabelNC2.ForeColor = System.Drawing.Color.Purple
        Me.LabelNC2.Location = New System.Drawing.Point(141, 3)
        Me.LabelNC2.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC2.Name = "LabelNC2"
        Me.LabelNC2.Size = New System.Drawing.Size(15, 64)
        Me.LabelNC2.TabIndex = 112
        Me.LabelNC2.Text = "and"
        '
        'Panel_ExRowByRow
        '
        Me.Panel_ExRowByRow.AutoSize = True
        Me.Panel_ExRowByRow.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_ExRowByRow.Controls.Add(Me.LabelNC5)
        Me.Panel_ExRowByRow.Controls.Add(Me.LabelNC6)
        Me.Panel_ExRowByRow.Controls.Add(Me.LabelNC8)
        Me.Panel_ExRowByRow.Controls.Add(Me.LabelNC9)
        Me.Panel_ExRowByRow.Location = New System.Drawing.Point(224, 20)
        Me.Panel_ExRowByRow.Name = "Panel_ExRowByRow"
        Me.Panel_ExRowByRow.Size = New System.Drawing.Size(161, 72)
        Me.Panel_ExRowByRow.TabIndex = 127
        '
        'LabelNC5
        '
        Me.LabelNC5.AutoSize = True
        Me.LabelNC5.ForeColor = System.Drawing.Color.Purple
        Me.LabelNC5.Location = New System.Drawing.Point(5, 27)
        Me.LabelNC5.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC5.Name = "LabelNC5"
        Me.LabelNC5.Size = New System.Drawing.Size(61, 16)
        Me.LabelNC5.TabIndex = 111
        Me.LabelNC5.Text = "Col1 Col2"
        '
        'LabelNC6
        '
        Me.LabelNC6.AutoSize = True
        Me.LabelNC6.ForeColor = System.Drawing.Color.Purple
        Me.LabelNC6.Location = New System.Drawing.Point(112, 27)
        Me.LabelNC6.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC6.Name = "LabelNC6"
        Me.LabelNC6.Size = New System.Drawing.Size(19, 16)
        Me.LabelNC6.TabIndex = 110
        Me.LabelNC6.Text = "and"
        '
        'LabelNC8
        '
        Me.LabelNC8.AutoSize = True
        Me.LabelNC8.ForeColor = System.Drawing.Color.Purple
        Me.LabelNC8.Location = New System.Drawing.Point(76, 19)
        Me.LabelNC8.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC8.Name = "LabelNC8"
        Me.LabelNC8.Size = New System.Drawing.Size(26, 32)
        Me.LabelNC8.TabIndex = 109
        Me.LabelNC8.Text = "Stacking values, rows or cases, and Result Column"
        '
        'LabelNC9
        '
        Me.LabelNC9.AutoSize = True
        Me.LabelNC9.ForeColor = System.Drawing.Color.Purple
        Me.LabelNC9.Location = New System.Drawing.Point(141, 3)
        Me.LabelNC9.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC9.Name = "LabelNC9"
        Me.LabelNC9.Size = New System.Drawing.Size(15, 64)
        Me.LabelNC9.TabIndex = 112
        Me.LabelNC9.Text = "Hi"
        '
        'RB_StackRow
        '
        Me.RB_StackRow.AutoSize = True
        Me.RB_StackRow.Location = New System.Drawing.Point(8, 57)
        Me.RB_StackRow.Margin = New System.Windows.Forms.Padding(5, 5, 5, 15)
        Me.RB_StackRow.Name = "RB_StackRow"
        Me.RB_StackRow.Size = New System.Drawing.Size(165, 20)
        Me.RB_StackRow.TabIndex = 1
        Me.RB_StackRow.Text = "Stack By Rows or Cases"
        Me.RB_StackRow.UseVisualStyleBackColor = True
        '
        'HeadingUnderline3
        '
        Me.HeadingUnderline3.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingUnderline3.LabelText = "Variables To Stack"
        Me.HeadingUnderline3.Location = New System.Drawing.Point(0, 0)
        Me.HeadingUnderline3.Name = "HeadingUnderline3"
        Me.HeadingUnderline3.Size = New System.Drawing.Size(442, 21)
        Me.HeadingUnderline3.TabIndex = 117
        '
        'RB_StackCol
        '
        Me.RB_StackCol.AutoSize = True
        Me.RB_StackCol.Checked = True
        Me.RB_StackCol.Location = New System.Drawing.Point(8, 29)
        Me.RB_StackCol.Margin = New System.Windows.Forms.Padding(5)
        Me.RB_StackCol.Name = "RB_StackCol"
        Me.RB_StackCol.Size = New System.Drawing.Size(201, 20)
        Me.RB_StackCol.TabIndex = 2
        Me.RB_StackCol.TabStop = True
        Me.RB_StackCol.Text = "Stack By Columns or Variables"
        Me.RB_StackCol.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Btn_Close)
        Me.Panel1.Controls.Add(Me.Btn_Apply)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(5, 596)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(466, 45)
        Me.Panel1.TabIndex = 2
        '
        'SpreadStackDataFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.Btn_Close
        Me.ClientSize = New System.Drawing.Size(476, 641)
        Me.Controls.Add(Me.PanelFormBack1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "SpreadStackDataFrm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Stack Data"
        Me.PanelFormBack1.ResumeLayout(False)
        Me.PanelBlueBorder1.ResumeLayout(False)
        Me.Panel_Title.ResumeLayout(False)
        Me.Panel_Title.PerformLayout()
        Me.Panel_ResultVar.ResumeLayout(False)
        Me.Panel_ResultVar.PerformLayout()
        CType(Me.SpinBox_NumReplicates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_StackVars.ResumeLayout(False)
        Me.Panel_StackVars.PerformLayout()
        Me.Panel_Type.ResumeLayout(False)
        Me.Panel_Type.PerformLayout()
        Me.Panel_ExColByCol.ResumeLayout(False)
        Me.Panel_ExColByCol.PerformLayout()
        Me.Panel_ExRowByRow.ResumeLayout(False)
        Me.Panel_ExRowByRow.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Btn_Close As RENLEVO1.ButtonNC
    Friend WithEvents Btn_Apply As RENLEVO1.ButtonNC
    Friend WithEvents PanelFormBack1 As RENLEVO1.PanelFormBack
    Friend WithEvents Panel1 As RENLEVO1.PanelNC
    Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents Panel_Title As RENLEVO1.PanelLabelTop
    Friend WithEvents Panel_StackVars As RENLEVO1.PanelNC
    Friend WithEvents LabelNC20 As RENLEVO1.LabelNC
    Friend WithEvents Btn_SelectStackVars As RENLEVO1.ButtonNC
    Friend WithEvents CheckBox_RemoveMissingVals As RENLEVO1.CheckBoxNC
    Friend WithEvents Panel_ResultVar As RENLEVO1.PanelNC
    Friend WithEvents Btn_SelectResultVar As RENLEVO1.ButtonNC
    Friend WithEvents TextBox_FirstResultVar As RENLEVO1.TextBoxWatermarkNC
    Friend WithEvents HeadingUnderline1 As RENLEVO1.HeadingUnderline
    Friend WithEvents Label_ResultVar As RENLEVO1.LabelNC
    Friend WithEvents Panel_Type As RENLEVO1.PanelNC
    Friend WithEvents RB_StackCol As RENLEVO1.RadioButtonNC
    Friend WithEvents HeadingUnderline2 As RENLEVO1.HeadingUnderline
    Friend WithEvents HeadingUnderline3 As RENLEVO1.HeadingUnderline
    Friend WithEvents RB_StackRow As RENLEVO1.RadioButtonNC
    Friend WithEvents LabelNC1 As RENLEVO1.LabelNC
    Friend WithEvents SpinBox_NumReplicates As RENLEVO1.SpinBoxNC
    Friend WithEvents CheckBox_StoreColNamesAsLabels As RENLEVO1.CheckBoxNC
    Friend WithEvents Btn_SelectInLabelVars As RENLEVO1.ButtonNC
    Friend WithEvents TextBox_LabelColumns As RENLEVO1.TextBoxWatermarkNC
    Friend WithEvents LabelNC3 As RENLEVO1.LabelNC
    Friend WithEvents ComboBox_LabelOrderType As RENLEVO1.ComboBoxNC
    Friend WithEvents LabelNC4 As RENLEVO1.LabelNC
    Friend WithEvents Btn_Reset As RENLEVO1.ButtonNC
    Friend WithEvents Panel_ExColByCol As RENLEVO1.PanelNC
    Friend WithEvents LabelNC2 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC12 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC13 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC14 As RENLEVO1.LabelNC
    Friend WithEvents Panel_ExRowByRow As RENLEVO1.PanelNC
    Friend WithEvents LabelNC5 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC6 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC8 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC9 As RENLEVO1.LabelNC
    Friend WithEvents CheckBox_RenameColumns As RENLEVO1.CheckBoxNC
    Friend WithEvents CheckBox_WriteNotes As RENLEVO1.CheckBoxNC
    Friend WithEvents Btn_Help As RENLEVO1.ButtonOrange
    Friend WithEvents TextBox_StackColumns As RENLEVO1.TextBoxWatermarkNC
End Class
End Namespace

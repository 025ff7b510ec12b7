Imports Charting

Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValueOrderFrm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Btn_Cancel = New RENLEVO1.ButtonNC()
        Me.Btn_OK = New RENLEVO1.ButtonNC()
        Me.PanelFormBack1 = New RENLEVO1.PanelFormBack()
        Me.PanelBlueBorder1 = New RENLEVO1.PanelBlueBorder()
        Me.Panel_ControlsBack = New RENLEVO1.PanelNC()
        Me.HeadingUnderline_VarName = New RENLEVO1.HeadingUnderline()
        Me.LabelNC1 = New RENLEVO1.LabelNC()
        Me.RB_Alphabet = New RENLEVO1.RadioButtonNC()
        Me.Panel_Custom = New RENLEVO1.PanelNC()
        Me.Btn_InsertValues = New RENLEVO1.ButtonNC()
        Me.LabelNC3 = New RENLEVO1.LabelNC()
        Me.Btn_Delete = New RENLEVO1.ButtonNC()
        Me.Btn_ValDown = New RENLEVO1.ButtonNC()
        Me.Btn_ValUp = New RENLEVO1.ButtonNC()
        Me.ListBox_ValueOrder = New RENLEVO1.ListBoxNC()
        Me.LabelNC2 = New RENLEVO1.LabelNC()
        Me.RB_Custom = New RENLEVO1.RadioButtonNC()
        Me.Panel_Title = New RENLEVO1.PanelNC()
        Me.Label_Title = New RENLEVO1.LabelNC()
        Me.Panel1 = New RENLEVO1.PanelNC()
        Me.Btn_Video = New RENLEVO1.ButtonOrange()
        Me.PanelFormBack1.SuspendLayout()
        Me.PanelBlueBorder1.SuspendLayout()
        Me.Panel_ControlsBack.SuspendLayout()
        Me.Panel_Custom.SuspendLayout()
        Me.Panel_Title.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.Location = New System.Drawing.Point(378, 5)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 35)
        Me.Btn_Cancel.TabIndex = 2
        Me.Btn_Cancel.Text = StringTable2.GetText(44143)
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Btn_OK.Location = New System.Drawing.Point(273, 5)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 35)
        Me.Btn_OK.TabIndex = 1
        Me.Btn_OK.Text = StringTable2.GetText(44178)
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'PanelFormBack1
        '
        Me.PanelFormBack1.Controls.Add(Me.PanelBlueBorder1)
        Me.PanelFormBack1.Controls.Add(Me.Panel1)
        Me.PanelFormBack1.Location = New System.Drawing.Point(0, 0)
        Me.PanelFormBack1.Name = "PanelFormBack1"
        Me.PanelFormBack1.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
        Me.PanelFormBack1.Size = New System.Drawing.Size(488, 610)
        Me.PanelFormBack1.TabIndex = 118
        '
        'PanelBlueBorder1
        '
        Me.PanelBlueBorder1.Controls.Add(Me.Panel_ControlsBack)
        Me.PanelBlueBorder1.Controls.Add(Me.Panel_Title)
        Me.PanelBlueBorder1.Location = New System.Drawing.Point(5, 5)
        Me.PanelBlueBorder1.Name = "PanelBlueBorder1"
        Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder1.Size = New System.Drawing.Size(478, 560)
        Me.PanelBlueBorder1.TabIndex = 1
        '
        'Panel_ControlsBack
        '
        Me.Panel_ControlsBack.BackColor = System.Drawing.Color.White
        Me.Panel_ControlsBack.Controls.Add(Me.HeadingUnderline_VarName)
        Me.Panel_ControlsBack.Controls.Add(Me.LabelNC1)
        Me.Panel_ControlsBack.Controls.Add(Me.RB_Alphabet)
        Me.Panel_ControlsBack.Controls.Add(Me.Panel_Custom)
        Me.Panel_ControlsBack.Controls.Add(Me.RB_Custom)
        Me.Panel_ControlsBack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_ControlsBack.Location = New System.Drawing.Point(1, 47)
        Me.Panel_ControlsBack.Name = "Panel_ControlsBack"
        Me.Panel_ControlsBack.Size = New System.Drawing.Size(476, 512)
        Me.Panel_ControlsBack.TabIndex = 124
        '
        'HeadingUnderline_VarName
        '
        Me.HeadingUnderline_VarName.LabelText = StringTable2.GetText(322516)
        Me.HeadingUnderline_VarName.Location = New System.Drawing.Point(10, 6)
        Me.HeadingUnderline_VarName.Name = "HeadingUnderline_VarName"
        Me.HeadingUnderline_VarName.Size = New System.Drawing.Size(455, 21)
        Me.HeadingUnderline_VarName.TabIndex = 124
        '
        'LabelNC1
        '
        Me.LabelNC1.AutoSize = True
        Me.LabelNC1.Location = New System.Drawing.Point(12, 37)
        Me.LabelNC1.Name = "LabelNC1"
        Me.LabelNC1.Size = New System.Drawing.Size(415, 16)
        Me.LabelNC1.TabIndex = 123
        Me.LabelNC1.Text = StringTable2.GetText(322561)
        '
        'RB_Alphabet
        '
        Me.RB_Alphabet.AutoSize = True
        Me.RB_Alphabet.Checked = True
        Me.RB_Alphabet.Location = New System.Drawing.Point(25, 63)
        Me.RB_Alphabet.Margin = New System.Windows.Forms.Padding(5)
        Me.RB_Alphabet.Name = "RB_Alphabet"
        Me.RB_Alphabet.Size = New System.Drawing.Size(197, 20)
        Me.RB_Alphabet.TabIndex = 1
        Me.RB_Alphabet.TabStop = True
        Me.RB_Alphabet.Text = StringTable2.GetText(322732)
        Me.RB_Alphabet.UseVisualStyleBackColor = True
        '
        'Panel_Custom
        '
        Me.Panel_Custom.AutoSize = True
        Me.Panel_Custom.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_Custom.Controls.Add(Me.Btn_InsertValues)
        Me.Panel_Custom.Controls.Add(Me.LabelNC3)
        Me.Panel_Custom.Controls.Add(Me.Btn_Delete)
        Me.Panel_Custom.Controls.Add(Me.Btn_ValDown)
        Me.Panel_Custom.Controls.Add(Me.Btn_ValUp)
        Me.Panel_Custom.Controls.Add(Me.ListBox_ValueOrder)
        Me.Panel_Custom.Controls.Add(Me.LabelNC2)
        Me.Panel_Custom.Enabled = False
        Me.Panel_Custom.Location = New System.Drawing.Point(49, 127)
        Me.Panel_Custom.Name = "Panel_Custom"
        Me.Panel_Custom.Size = New System.Drawing.Size(416, 371)
        Me.Panel_Custom.TabIndex = 122
        '
        'Btn_InsertValues
        '
        Me.Btn_InsertValues.Location = New System.Drawing.Point(-1, 317)
        Me.Btn_InsertValues.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_InsertValues.Name = "Btn_InsertValues"
        Me.Btn_InsertValues.Size = New System.Drawing.Size(383, 49)
        Me.Btn_InsertValues.TabIndex = 128
        Me.Btn_InsertValues.Text = StringTable2.GetText(322814)
        Me.Btn_InsertValues.UseVisualStyleBackColor = True
        '
        'LabelNC3
        '
        Me.LabelNC3.AutoSize = True
        Me.LabelNC3.Font = New System.Drawing.Font(StringTable2.GetText(261), 7.6!, System.Drawing.FontStyle.Bold)
        Me.LabelNC3.Location = New System.Drawing.Point(-3, 286)
        Me.LabelNC3.Name = "LabelNC3"
        Me.LabelNC3.Size = New System.Drawing.Size(36, 16)
        Me.LabelNC3.TabIndex = 127
        Me.LabelNC3.Text = StringTable2.GetText(265197)
        '
        'Btn_Delete
        '
        Me.Btn_Delete.Image = ImageResources.Variable_Delete
        Me.Btn_Delete.Location = New System.Drawing.Point(387, 258)
        Me.Btn_Delete.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Btn_Delete.Name = "Btn_Delete"
        Me.Btn_Delete.Size = New System.Drawing.Size(26, 26)
        Me.Btn_Delete.TabIndex = 126
        Me.Btn_Delete.Tag = StringTable2.GetText(289259)
        Me.Btn_Delete.UseVisualStyleBackColor = True
        '
        'Btn_ValDown
        '
        Me.Btn_ValDown.Image = ImageResources.Variable_Down
        Me.Btn_ValDown.Location = New System.Drawing.Point(387, 155)
        Me.Btn_ValDown.Name = "Btn_ValDown"
        Me.Btn_ValDown.Size = New System.Drawing.Size(26, 26)
        Me.Btn_ValDown.TabIndex = 125
        Me.Btn_ValDown.UseVisualStyleBackColor = True
        '
        'Btn_ValUp
        '
        Me.Btn_ValUp.Image = ImageResources.Variable_Up
        Me.Btn_ValUp.Location = New System.Drawing.Point(387, 126)
        Me.Btn_ValUp.Name = "Btn_ValUp"
        Me.Btn_ValUp.Size = New System.Drawing.Size(26, 26)
        Me.Btn_ValUp.TabIndex = 124
        Me.Btn_ValUp.UseVisualStyleBackColor = True
        '
        'ListBox_ValueOrder
        '
        Me.ListBox_ValueOrder.FormattingEnabled = True
        Me.ListBox_ValueOrder.ItemHeight = 16
        Me.ListBox_ValueOrder.Location = New System.Drawing.Point(0, 23)
        Me.ListBox_ValueOrder.Name = "ListBox_ValueOrder"
        Me.ListBox_ValueOrder.ScrollAlwaysVisible = True
        Me.ListBox_ValueOrder.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox_ValueOrder.Size = New System.Drawing.Size(381, 260)
        Me.ListBox_ValueOrder.TabIndex = 122
        '
        'LabelNC2
        '
        Me.LabelNC2.AutoSize = True
        Me.LabelNC2.Font = New System.Drawing.Font(StringTable2.GetText(261), 7.6!, System.Drawing.FontStyle.Bold)
        Me.LabelNC2.Location = New System.Drawing.Point(-3, 3)
        Me.LabelNC2.Name = "LabelNC2"
        Me.LabelNC2.Size = New System.Drawing.Size(36, 16)
        Me.LabelNC2.TabIndex = 121
        Me.LabelNC2.Text = StringTable2.GetText(323056)
        '
        'RB_Custom
        '
        Me.RB_Custom.AutoSize = True
        Me.RB_Custom.Location = New System.Drawing.Point(25, 93)
        Me.RB_Custom.Margin = New System.Windows.Forms.Padding(5, 5, 5, 15)
        Me.RB_Custom.Name = "RB_Custom"
        Me.RB_Custom.Size = New System.Drawing.Size(109, 20)
        Me.RB_Custom.TabIndex = 118
        Me.RB_Custom.Text = StringTable2.GetText(323086)
        Me.RB_Custom.UseVisualStyleBackColor = True
        '
        'Panel_Title
        '
        Me.Panel_Title.AutoSize = True
        Me.Panel_Title.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_Title.BackColor = System.Drawing.Color.White
        Me.Panel_Title.Controls.Add(Me.Btn_Video)
        Me.Panel_Title.Controls.Add(Me.Label_Title)
        Me.Panel_Title.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Title.Location = New System.Drawing.Point(1, 1)
        Me.Panel_Title.Name = "Panel_Title"
        Me.Panel_Title.Size = New System.Drawing.Size(476, 46)
        Me.Panel_Title.TabIndex = 125
        '
        'Label_Title
        '
        Me.Label_Title.AutoSize = True
        Me.Label_Title.Font = New System.Drawing.Font(StringTable2.GetText(261), 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label_Title.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label_Title.Location = New System.Drawing.Point(6, 10)
        Me.Label_Title.Margin = New System.Windows.Forms.Padding(3, 0, 3, 15)
        Me.Label_Title.Name = "Label_Title"
        Me.Label_Title.Size = New System.Drawing.Size(110, 21)
        Me.Label_Title.TabIndex = 152
        Me.Label_Title.Text = StringTable2.GetText(268257)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Btn_Cancel)
        Me.Panel1.Controls.Add(Me.Btn_OK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(5, 565)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(478, 45)
        Me.Panel1.TabIndex = 2
        '
        'Btn_Video
        '
        Me.Btn_Video.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Video.BackColor = System.Drawing.Color.Transparent
        Me.Btn_Video.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(0, 0, 0, 0)
        Me.Btn_Video.FlatAppearance.BorderSize = 0
        Me.Btn_Video.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Btn_Video.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Btn_Video.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Video.Font = New System.Drawing.Font(StringTable2.GetText(261), 6.2!)
        Me.Btn_Video.ForeColor = System.Drawing.Color.FromArgb(48, 82, 124)
        Me.Btn_Video.Image = ImageResources.Video_Small
        Me.Btn_Video.Location = New System.Drawing.Point(449, 1)
        Me.Btn_Video.Name = "Btn_Video"
        Me.Btn_Video.Size = New System.Drawing.Size(26, 26)
        Me.Btn_Video.TabIndex = 211
        Me.Btn_Video.TabStop = False
        Me.Btn_Video.Tag = ""
        Me.Btn_Video.UseVisualStyleBackColor = True
        '
        'ValueOrderFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.Btn_Cancel
        Me.ClientSize = New System.Drawing.Size(488, 610)
        Me.Controls.Add(Me.PanelFormBack1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ValueOrderFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = StringTable2.GetText(323138)
        Me.PanelFormBack1.ResumeLayout(False)
        Me.PanelBlueBorder1.ResumeLayout(False)
        Me.PanelBlueBorder1.PerformLayout()
        Me.Panel_ControlsBack.ResumeLayout(False)
        Me.Panel_ControlsBack.PerformLayout()
        Me.Panel_Custom.ResumeLayout(False)
        Me.Panel_Custom.PerformLayout()
        Me.Panel_Title.ResumeLayout(False)
        Me.Panel_Title.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Btn_Cancel As RENLEVO1.ButtonNC
    Friend WithEvents Btn_OK As RENLEVO1.ButtonNC
    Friend WithEvents PanelFormBack1 As RENLEVO1.PanelFormBack
    Friend WithEvents Panel1 As RENLEVO1.PanelNC
    Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents RB_Alphabet As RENLEVO1.RadioButtonNC
    Friend WithEvents RB_Custom As RENLEVO1.RadioButtonNC
    Friend WithEvents Panel_Custom As RENLEVO1.PanelNC
    Friend WithEvents LabelNC1 As RENLEVO1.LabelNC
    Friend WithEvents Btn_Delete As RENLEVO1.ButtonNC
    Friend WithEvents Btn_ValDown As RENLEVO1.ButtonNC
    Friend WithEvents Btn_ValUp As RENLEVO1.ButtonNC
    Friend WithEvents ListBox_ValueOrder As RENLEVO1.ListBoxNC
    Friend WithEvents LabelNC2 As RENLEVO1.LabelNC
    Friend WithEvents Btn_InsertValues As RENLEVO1.ButtonNC
    Friend WithEvents LabelNC3 As RENLEVO1.LabelNC
    Friend WithEvents Panel_ControlsBack As RENLEVO1.PanelNC
    Friend WithEvents Panel_Title As RENLEVO1.PanelNC
    Friend WithEvents Label_Title As RENLEVO1.LabelNC
    Friend WithEvents HeadingUnderline_VarName As RENLEVO1.HeadingUnderline
    Friend WithEvents Btn_Video As RENLEVO1.ButtonOrange
End Class
End Namespace

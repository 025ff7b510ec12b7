Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditNameDescFrm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PanelFormBack1 As RENLEVO1.PanelFormBack
    Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelNC1 As RENLEVO1.PanelNC
    Friend WithEvents NavButtonsPanel As RENLEVO1.PanelNC
    Friend WithEvents Btn_Cancel As RENLEVO1.ButtonNC
    Friend WithEvents Btn_OK As RENLEVO1.ButtonNC
    Friend WithEvents TB_Name As RENLEVO1.TextBoxNC
    Friend WithEvents TB_Description As RENLEVO1.TextBoxNC
    Friend WithEvents Label_Description As RENLEVO1.LabelNC
    Friend WithEvents Label_Name As RENLEVO1.LabelNC
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelFormBack1 = New RENLEVO1.PanelFormBack
        Me.PanelBlueBorder1 = New RENLEVO1.PanelBlueBorder
        Me.PanelNC1 = New RENLEVO1.PanelNC
        Me.Label_Description = New RENLEVO1.LabelNC
        Me.Label_Name = New RENLEVO1.LabelNC
        Me.TB_Name = New RENLEVO1.TextBoxNC
        Me.TB_Description = New RENLEVO1.TextBoxNC
        Me.NavButtonsPanel = New RENLEVO1.PanelNC
        Me.Btn_OK = New RENLEVO1.ButtonNC
        Me.Btn_Cancel = New RENLEVO1.ButtonNC
        Me.PanelFormBack1.SuspendLayout()
        Me.PanelBlueBorder1.SuspendLayout()
        Me.PanelNC1.SuspendLayout()
        Me.NavButtonsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelFormBack1
        '
        Me.PanelFormBack1.Controls.Add(Me.PanelBlueBorder1)
        Me.PanelFormBack1.Controls.Add(Me.NavButtonsPanel)
        Me.PanelFormBack1.Location = New System.Drawing.Point(0, 0)
        Me.PanelFormBack1.Name = "PanelFormBack1"
        Me.PanelFormBack1.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
        Me.PanelFormBack1.Size = New System.Drawing.Size(578, 180)
        Me.PanelFormBack1.TabIndex = 0
        '
        'PanelBlueBorder1
        '
        Me.PanelBlueBorder1.Controls.Add(Me.PanelNC1)
        Me.PanelBlueBorder1.Location = New System.Drawing.Point(5, 5)
        Me.PanelBlueBorder1.Name = "PanelBlueBorder1"
        Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder1.Size = New System.Drawing.Size(568, 130)
        Me.PanelBlueBorder1.TabIndex = 125
        '
        'PanelNC1
        '
        Me.PanelNC1.BackColor = System.Drawing.Color.White
        Me.PanelNC1.Controls.Add(Me.Label_Description)
        Me.PanelNC1.Controls.Add(Me.Label_Name)
        Me.PanelNC1.Controls.Add(Me.TB_Description)
        Me.PanelNC1.Controls.Add(Me.TB_Name)
        Me.PanelNC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC1.Location = New System.Drawing.Point(1, 1)
        Me.PanelNC1.Name = "PanelNC1"
        Me.PanelNC1.Size = New System.Drawing.Size(566, 128)
        Me.PanelNC1.TabIndex = 0
        '
        'Label_Description
        '
        Me.Label_Description.AutoSize = True
        Me.Label_Description.Location = New System.Drawing.Point(8, 53)
        Me.Label_Description.Margin = New System.Windows.Forms.Padding(5)
        Me.Label_Description.Name = "Label_Description"
        Me.Label_Description.Size = New System.Drawing.Size(76, 16)
        Me.Label_Description.TabIndex = 21
        Me.Label_Description.Text = "Description"
        '
        'Label_Name
        '
        Me.Label_Name.AutoSize = True
        Me.Label_Name.Location = New System.Drawing.Point(8, 19)
        Me.Label_Name.Margin = New System.Windows.Forms.Padding(5)
        Me.Label_Name.Name = "Label_Name"
        Me.Label_Name.Size = New System.Drawing.Size(46, 16)
        Me.Label_Name.TabIndex = 20
        Me.Label_Name.Text = "Name"
        '
        'TB_Description
        '
        Me.TB_Description.Location = New System.Drawing.Point(94, 50)
        Me.TB_Description.Margin = New System.Windows.Forms.Padding(5)
        Me.TB_Description.Multiline = True
        Me.TB_Description.Name = "TB_Description"
        Me.TB_Description.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_Description.Size = New System.Drawing.Size(458, 57)
        Me.TB_Description.TabIndex = 19
        '
        'TB_Name
        '
        Me.TB_Name.Location = New System.Drawing.Point(94, 16)
        Me.TB_Name.Margin = New System.Windows.Forms.Padding(5)
        Me.TB_Name.Name = "TB_Name"
        Me.TB_Name.Size = New System.Drawing.Size(458, 24)
        Me.TB_Name.TabIndex = 0
        '
        'NavButtonsPanel
        '
        Me.NavButtonsPanel.Controls.Add(Me.Btn_Cancel)
        Me.NavButtonsPanel.Controls.Add(Me.Btn_OK)
        Me.NavButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NavButtonsPanel.Location = New System.Drawing.Point(5, 135)
        Me.NavButtonsPanel.Name = "NavButtonsPanel"
        Me.NavButtonsPanel.Size = New System.Drawing.Size(568, 45)
        Me.NavButtonsPanel.TabIndex = 124
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.Location = New System.Drawing.Point(468, 5)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 35)
        Me.Btn_Cancel.TabIndex = 121
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_OK.Location = New System.Drawing.Point(363, 5)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 35)
        Me.Btn_OK.TabIndex = 120
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'EditNameDescFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.Btn_Cancel
        Me.ClientSize = New System.Drawing.Size(578, 180)
        Me.Controls.Add(Me.PanelFormBack1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditNameDescFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Edit Name/Description"
        Me.PanelFormBack1.ResumeLayout(False)
        Me.PanelBlueBorder1.ResumeLayout(False)
        Me.PanelNC1.ResumeLayout(False)
        Me.PanelNC1.PerformLayout()
        Me.NavButtonsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

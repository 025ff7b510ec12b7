Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InformationFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents CheckBox_NoMoreMessage As RENLEVO1.CheckBoxNC
    Friend WithEvents PanelFormBack1 As RENLEVO1.PanelFormBack
    Friend WithEvents PanelNC1 As RENLEVO1.PanelNC
    Friend WithEvents CancelBtn As RENLEVO1.ButtonNC
    Friend WithEvents OKBtn As RENLEVO1.ButtonNC
    Friend WithEvents PictureBoxNC1 As RENLEVO1.PictureBoxNC
    Friend WithEvents RichTextBox_Notes As System.Windows.Forms.RichTextBox
    Friend WithEvents PanelNC2 As RENLEVO1.PanelNC
    Friend WithEvents PanelNC3 As RENLEVO1.PanelNC
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckBox_NoMoreMessage = New RENLEVO1.CheckBoxNC()
        Me.PanelFormBack1 = New RENLEVO1.PanelFormBack()
        Me.PictureBoxNC1 = New RENLEVO1.PictureBoxNC()
        Me.RichTextBox_Notes = New System.Windows.Forms.RichTextBox()
        Me.PanelNC1 = New RENLEVO1.PanelNC()
        Me.OKBtn = New RENLEVO1.ButtonNC()
        Me.CancelBtn = New RENLEVO1.ButtonNC()
        Me.PanelNC3 = New RENLEVO1.PanelNC()
        Me.PanelNC2 = New RENLEVO1.PanelNC()
        Me.PanelFormBack1.SuspendLayout()
        CType(Me.PictureBoxNC1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelNC1.SuspendLayout()
        Me.PanelNC3.SuspendLayout()
        Me.PanelNC2.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBox_NoMoreMessage
        '
        Me.CheckBox_NoMoreMessage.AutoSize = True
        Me.CheckBox_NoMoreMessage.Location = New System.Drawing.Point(3, 13)
        Me.CheckBox_NoMoreMessage.Name = "CheckBox_NoMoreMessage"
        Me.CheckBox_NoMoreMessage.Size = New System.Drawing.Size(219, 20)
        Me.CheckBox_NoMoreMessage.TabIndex = 4
        Me.CheckBox_NoMoreMessage.Text = "Do not show this message again."
        Me.CheckBox_NoMoreMessage.UseVisualStyleBackColor = True
        '
        'PanelFormBack1
        '
        Me.PanelFormBack1.Controls.Add(Me.PanelNC2)
        Me.PanelFormBack1.Controls.Add(Me.PanelNC3)
        Me.PanelFormBack1.Controls.Add(Me.PanelNC1)
        Me.PanelFormBack1.Location = New System.Drawing.Point(0, 0)
        Me.PanelFormBack1.Name = "PanelFormBack1"
        Me.PanelFormBack1.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
        Me.PanelFormBack1.Size = New System.Drawing.Size(660, 491)
        Me.PanelFormBack1.TabIndex = 19
        '
        'PictureBoxNC1
        '
        Me.PictureBoxNC1.Location = New System.Drawing.Point(10, 10)
        Me.PictureBoxNC1.Margin = New System.Windows.Forms.Padding(10)
        Me.PictureBoxNC1.Name = "PictureBoxNC1"
        Me.PictureBoxNC1.Size = New System.Drawing.Size(40, 40)
        Me.PictureBoxNC1.TabIndex = 8
        Me.PictureBoxNC1.TabStop = False
        '
        'RichTextBox_Notes
        '
        Me.RichTextBox_Notes.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RichTextBox_Notes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_Notes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_Notes.Location = New System.Drawing.Point(0, 10)
        Me.RichTextBox_Notes.Margin = New System.Windows.Forms.Padding(3, 10, 3, 3)
        Me.RichTextBox_Notes.Name = "RichTextBox_Notes"
        Me.RichTextBox_Notes.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RichTextBox_Notes.Size = New System.Drawing.Size(586, 421)
        Me.RichTextBox_Notes.TabIndex = 9
        Me.RichTextBox_Notes.TabStop = False
        Me.RichTextBox_Notes.Text = ""
        '
        'PanelNC1
        '
        Me.PanelNC1.Controls.Add(Me.CheckBox_NoMoreMessage)
        Me.PanelNC1.Controls.Add(Me.CancelBtn)
        Me.PanelNC1.Controls.Add(Me.OKBtn)
        Me.PanelNC1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelNC1.Location = New System.Drawing.Point(5, 446)
        Me.PanelNC1.Name = "PanelNC1"
        Me.PanelNC1.Size = New System.Drawing.Size(650, 45)
        Me.PanelNC1.TabIndex = 1
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(550, 5)
        Me.CancelBtn.Margin = New System.Windows.Forms.Padding(5)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(100, 35)
        Me.CancelBtn.TabIndex = 497
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OKBtn.Location = New System.Drawing.Point(445, 5)
        Me.OKBtn.Margin = New System.Windows.Forms.Padding(5)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(100, 35)
        Me.OKBtn.TabIndex = 496
        Me.OKBtn.Text = "OK"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'PanelNC3
        '
        Me.PanelNC3.Controls.Add(Me.PictureBoxNC1)
        Me.PanelNC3.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelNC3.Location = New System.Drawing.Point(5, 5)
        Me.PanelNC3.Name = "PanelNC3"
        Me.PanelNC3.Size = New System.Drawing.Size(54, 441)
        Me.PanelNC3.TabIndex = 10
        '
        'PanelNC2
        '
        Me.PanelNC2.Controls.Add(Me.RichTextBox_Notes)
        Me.PanelNC2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC2.Location = New System.Drawing.Point(59, 5)
        Me.PanelNC2.Name = "PanelNC2"
        Me.PanelNC2.Padding = New System.Windows.Forms.Padding(0, 10, 10, 10)
        Me.PanelNC2.Size = New System.Drawing.Size(596, 441)
        Me.PanelNC2.TabIndex = 11
        '
        'InformationFrm
        '
        Me.AcceptButton = Me.OKBtn
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(660, 491)
        Me.Controls.Add(Me.PanelFormBack1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InformationFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Information"
        Me.PanelFormBack1.ResumeLayout(False)
        CType(Me.PictureBoxNC1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelNC1.ResumeLayout(False)
        Me.PanelNC1.PerformLayout()
        Me.PanelNC3.ResumeLayout(False)
        Me.PanelNC2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace

Imports Charting

Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NoteFrm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label_Note = New RENLEVO1.LabelNC()
        Me.TextBox_Note = New RENLEVO1.TextBoxNC()
        Me.Panel1 = New RENLEVO1.PanelNC()
        Me.Btn_Cancel = New RENLEVO1.ButtonNC()
        Me.Btn_OK = New RENLEVO1.ButtonNC()
        Me.PanelBlueBorder1 = New RENLEVO1.PanelBlueBorder()
        Me.PanelNC2 = New RENLEVO1.PanelNC()
        Me.PanelNC3 = New RENLEVO1.PanelNC()
        Me.Label_Info = New RENLEVO1.LabelNC()
        Me.PanelNC1 = New RENLEVO1.PanelNC()
        Me.Panel_Title = New RENLEVO1.PanelNC()
        Me.Label_Title = New RENLEVO1.LabelNC()
        Me.PanelNC4 = New RENLEVO1.PanelNC()
        Me.HeadingUnderline_VarName = New RENLEVO1.HeadingUnderline()
        Me.Panel1.SuspendLayout()
        Me.PanelBlueBorder1.SuspendLayout()
        Me.PanelNC2.SuspendLayout()
        Me.PanelNC3.SuspendLayout()
        Me.PanelNC1.SuspendLayout()
        Me.Panel_Title.SuspendLayout()
        Me.PanelNC4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label_Note
        '
        Me.Label_Note.AutoSize = True
        Me.Label_Note.Location = New System.Drawing.Point(-3, 0)
        Me.Label_Note.Margin = New System.Windows.Forms.Padding(5)
        Me.Label_Note.Name = StringTable2.GetText(284766)
        Me.Label_Note.Size = New System.Drawing.Size(39, 16)
        Me.Label_Note.TabIndex = 1
        Me.Label_Note.Text = StringTable2.GetText(17534)
        '
        'TextBox_Note
        '
        Me.TextBox_Note.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox_Note.Location = New System.Drawing.Point(10, 57)
        Me.TextBox_Note.Margin = New System.Windows.Forms.Padding(5)
        Me.TextBox_Note.Multiline = True
        Me.TextBox_Note.Name = StringTable2.GetText(284787)
        Me.TextBox_Note.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox_Note.Size = New System.Drawing.Size(558, 281)
        Me.TextBox_Note.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Btn_Cancel)
        Me.Panel1.Controls.Add(Me.Btn_OK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(5, 443)
        Me.Panel1.Name = StringTable2.GetText(1496)
        Me.Panel1.Size = New System.Drawing.Size(580, 45)
        Me.Panel1.TabIndex = 1
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.Location = New System.Drawing.Point(480, 5)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Cancel.Name = StringTable2.GetText(44115)
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 35)
        Me.Btn_Cancel.TabIndex = 101
        Me.Btn_Cancel.Text = StringTable2.GetText(44143)
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_OK.Location = New System.Drawing.Point(375, 5)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_OK.Name = StringTable2.GetText(44158)
        Me.Btn_OK.Size = New System.Drawing.Size(100, 35)
        Me.Btn_OK.TabIndex = 100
        Me.Btn_OK.Text = StringTable2.GetText(44178)
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'PanelBlueBorder1
        '
        Me.PanelBlueBorder1.Controls.Add(Me.PanelNC2)
        Me.PanelBlueBorder1.Controls.Add(Me.Panel_Title)
        Me.PanelBlueBorder1.Location = New System.Drawing.Point(5, 5)
        Me.PanelBlueBorder1.Name = StringTable2.GetText(211)
        Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder1.Size = New System.Drawing.Size(580, 438)
        Me.PanelBlueBorder1.TabIndex = 0
        '
        'PanelNC2
        '
        Me.PanelNC2.BackColor = System.Drawing.Color.White
        Me.PanelNC2.Controls.Add(Me.TextBox_Note)
        Me.PanelNC2.Controls.Add(Me.PanelNC3)
        Me.PanelNC2.Controls.Add(Me.PanelNC1)
        Me.PanelNC2.Controls.Add(Me.PanelNC4)
        Me.PanelNC2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC2.Location = New System.Drawing.Point(1, 47)
        Me.PanelNC2.Name = StringTable2.GetText(244)
        Me.PanelNC2.Padding = New System.Windows.Forms.Padding(10, 6, 10, 10)
        Me.PanelNC2.Size = New System.Drawing.Size(578, 390)
        Me.PanelNC2.TabIndex = 0
        '
        'PanelNC3
        '
        Me.PanelNC3.AutoSize = True
        Me.PanelNC3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelNC3.Controls.Add(Me.Label_Info)
        Me.PanelNC3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelNC3.Location = New System.Drawing.Point(10, 338)
        Me.PanelNC3.Name = StringTable2.GetText(19192)
        Me.PanelNC3.Size = New System.Drawing.Size(558, 42)
        Me.PanelNC3.TabIndex = 5
        '
        'Label_Info
        '
        Me.Label_Info.AutoSize = True
        Me.Label_Info.Location = New System.Drawing.Point(-3, 5)
        Me.Label_Info.Margin = New System.Windows.Forms.Padding(5)
        Me.Label_Info.MaximumSize = New System.Drawing.Size(612, 0)
        Me.Label_Info.Name = StringTable2.GetText(284812)
        Me.Label_Info.Size = New System.Drawing.Size(560, 32)
        Me.Label_Info.TabIndex = 3
        Me.Label_Info.Text = StringTable2.GetText(284833)
        '
        'PanelNC1
        '
        Me.PanelNC1.AutoSize = True
        Me.PanelNC1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelNC1.Controls.Add(Me.Label_Note)
        Me.PanelNC1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC1.Location = New System.Drawing.Point(10, 36)
        Me.PanelNC1.Name = StringTable2.GetText(1509)
        Me.PanelNC1.Size = New System.Drawing.Size(558, 21)
        Me.PanelNC1.TabIndex = 4
        '
        'Panel_Title
        '
        Me.Panel_Title.AutoSize = True
        Me.Panel_Title.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_Title.BackColor = System.Drawing.Color.White
        Me.Panel_Title.Controls.Add(Me.Label_Title)
        Me.Panel_Title.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Title.Location = New System.Drawing.Point(1, 1)
        Me.Panel_Title.Name = StringTable2.GetText(170936)
        Me.Panel_Title.Size = New System.Drawing.Size(578, 46)
        Me.Panel_Title.TabIndex = 126
        '
        'Label_Title
        '
        Me.Label_Title.AutoSize = True
        Me.Label_Title.Font = New System.Drawing.Font(StringTable2.GetText(261), 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label_Title.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label_Title.Location = New System.Drawing.Point(6, 10)
        Me.Label_Title.Margin = New System.Windows.Forms.Padding(3, 0, 3, 15)
        Me.Label_Title.Name = StringTable2.GetText(170959)
        Me.Label_Title.Size = New System.Drawing.Size(125, 21)
        Me.Label_Title.TabIndex = 152
        Me.Label_Title.Text = StringTable2.GetText(285089)
        '
        'PanelNC4
        '
        Me.PanelNC4.BackColor = System.Drawing.Color.White
        Me.PanelNC4.Controls.Add(Me.HeadingUnderline_VarName)
        Me.PanelNC4.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC4.Location = New System.Drawing.Point(10, 6)
        Me.PanelNC4.Name = StringTable2.GetText(1452)
        Me.PanelNC4.Size = New System.Drawing.Size(558, 30)
        Me.PanelNC4.TabIndex = 127
        '
        'HeadingUnderline_VarName
        '
        Me.HeadingUnderline_VarName.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingUnderline_VarName.LabelText = StringTable2.GetText(285112)
        Me.HeadingUnderline_VarName.Location = New System.Drawing.Point(0, 0)
        Me.HeadingUnderline_VarName.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.HeadingUnderline_VarName.Name = StringTable2.GetText(284446)
        Me.HeadingUnderline_VarName.Size = New System.Drawing.Size(558, 21)
        Me.HeadingUnderline_VarName.TabIndex = 153
        '
        'NoteFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.Btn_Cancel
        Me.ClientSize = New System.Drawing.Size(590, 488)
        Me.Controls.Add(Me.PanelBlueBorder1)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(608, 270)
        Me.Name = StringTable2.GetText(285143)
        Me.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = StringTable2.GetText(285158)
        Me.Panel1.ResumeLayout(False)
        Me.PanelBlueBorder1.ResumeLayout(False)
        Me.PanelBlueBorder1.PerformLayout()
        Me.PanelNC2.ResumeLayout(False)
        Me.PanelNC2.PerformLayout()
        Me.PanelNC3.ResumeLayout(False)
        Me.PanelNC3.PerformLayout()
        Me.PanelNC1.ResumeLayout(False)
        Me.PanelNC1.PerformLayout()
        Me.Panel_Title.ResumeLayout(False)
        Me.Panel_Title.PerformLayout()
        Me.PanelNC4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label_Note As RENLEVO1.LabelNC
    Friend WithEvents TextBox_Note As RENLEVO1.TextBoxNC
    Friend WithEvents Panel1 As RENLEVO1.PanelNC
    Friend WithEvents Btn_Cancel As RENLEVO1.ButtonNC
    Friend WithEvents Btn_OK As RENLEVO1.ButtonNC
    Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelNC2 As RENLEVO1.PanelNC
    Friend WithEvents Label_Info As RENLEVO1.LabelNC
    Friend WithEvents PanelNC3 As RENLEVO1.PanelNC
    Friend WithEvents PanelNC1 As RENLEVO1.PanelNC
    Friend WithEvents Panel_Title As RENLEVO1.PanelNC
    Friend WithEvents Label_Title As RENLEVO1.LabelNC
    Friend WithEvents PanelNC4 As RENLEVO1.PanelNC
    Friend WithEvents HeadingUnderline_VarName As RENLEVO1.HeadingUnderline
End Class
End Namespace

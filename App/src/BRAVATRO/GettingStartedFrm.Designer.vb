Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GettingStartedFrm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CheckBox_NoMoreMessage As RENLEVO1.CheckBoxNC
    Friend WithEvents Btn_Close As RENLEVO1.ButtonNC
    Friend WithEvents Btn_GettingStartedVideo As RENLEVO1.ButtonNC
    Friend WithEvents Btn_TrainingVideos As RENLEVO1.ButtonNC
    Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelNC2 As RENLEVO1.PanelNC
    Friend WithEvents PanelNC3 As RENLEVO1.PanelNC
    Friend WithEvents Btn_Documentation As RENLEVO1.ButtonNC
    Friend WithEvents Btn_ContactUs As System.Windows.Forms.Button
    Friend WithEvents Btn_DemoVideo As RENLEVO1.ButtonNC

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckBox_NoMoreMessage = New RENLEVO1.CheckBoxNC()
        Me.PanelBlueBorder1 = New RENLEVO1.PanelBlueBorder()
        Me.PanelNC2 = New RENLEVO1.PanelNC()
        Me.PanelNC3 = New RENLEVO1.PanelNC()
        Me.Btn_Close = New RENLEVO1.ButtonNC()
        Me.Btn_ContactUs = New System.Windows.Forms.Button()
        Me.Btn_GettingStartedVideo = New RENLEVO1.ButtonNC()
        Me.Btn_DemoVideo = New RENLEVO1.ButtonNC()
        Me.Btn_TrainingVideos = New RENLEVO1.ButtonNC()
        Me.Btn_Documentation = New RENLEVO1.ButtonNC()
        Me.PanelBlueBorder1.SuspendLayout()
        Me.PanelNC2.SuspendLayout()
        Me.PanelNC3.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBox_NoMoreMessage
        '
        Me.CheckBox_NoMoreMessage.AutoSize = True
        Me.CheckBox_NoMoreMessage.Checked = True
        Me.CheckBox_NoMoreMessage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_NoMoreMessage.Location = New System.Drawing.Point(39, 581)
        Me.CheckBox_NoMoreMessage.Name = "CheckBox_NoMoreMessage"
        Me.CheckBox_NoMoreMessage.Size = New System.Drawing.Size(18, 17)
        Me.CheckBox_NoMoreMessage.TabIndex = 4
        Me.CheckBox_NoMoreMessage.UseVisualStyleBackColor = True
        '
        'PanelBlueBorder1
        '
        Me.PanelBlueBorder1.Controls.Add(Me.PanelNC2)
        Me.PanelBlueBorder1.Location = New System.Drawing.Point(0, 0)
        Me.PanelBlueBorder1.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelBlueBorder1.Name = "PanelBlueBorder1"
        Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder1.Size = New System.Drawing.Size(862, 623)
        Me.PanelBlueBorder1.TabIndex = 2
        '
        'PanelNC2
        '
        Me.PanelNC2.BackColor = System.Drawing.Color.White
        Me.PanelNC2.Controls.Add(Me.PanelNC3)
        Me.PanelNC2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC2.Location = New System.Drawing.Point(1, 1)
        Me.PanelNC2.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelNC2.Name = "PanelNC2"
        Me.PanelNC2.Size = New System.Drawing.Size(860, 621)
        Me.PanelNC2.TabIndex = 0
        '
        'PanelNC3
        '
        Me.PanelNC3.BackgroundImage = Global.Charting.ImageResources.StartupHelp_Background_11
        Me.PanelNC3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PanelNC3.Controls.Add(Me.Btn_GettingStartedVideo)
        Me.PanelNC3.Controls.Add(Me.CheckBox_NoMoreMessage)
        Me.PanelNC3.Controls.Add(Me.Btn_ContactUs)
        Me.PanelNC3.Controls.Add(Me.Btn_Close)
        Me.PanelNC3.Controls.Add(Me.Btn_Documentation)
        Me.PanelNC3.Controls.Add(Me.Btn_DemoVideo)
        Me.PanelNC3.Controls.Add(Me.Btn_TrainingVideos)
        Me.PanelNC3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC3.Location = New System.Drawing.Point(0, 0)
        Me.PanelNC3.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelNC3.Name = "PanelNC3"
        Me.PanelNC3.Size = New System.Drawing.Size(860, 621)
        Me.PanelNC3.TabIndex = 14
        '
        'Btn_Close
        '
        Me.Btn_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Close.Location = New System.Drawing.Point(730, 572)
        Me.Btn_Close.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(100, 35)
        Me.Btn_Close.TabIndex = 496
        Me.Btn_Close.Text = "Close"
        Me.Btn_Close.UseVisualStyleBackColor = True
        '
        'Btn_ContactUs
        '
        Me.Btn_ContactUs.Image = Global.Charting.ImageResources.Contact
        Me.Btn_ContactUs.Location = New System.Drawing.Point(793, 495)
        Me.Btn_ContactUs.Name = "Btn_ContactUs"
        Me.Btn_ContactUs.Size = New System.Drawing.Size(22, 24)
        Me.Btn_ContactUs.TabIndex = 22
        Me.Btn_ContactUs.UseVisualStyleBackColor = True
        '
        'Btn_GettingStartedVideo
        '
        Me.Btn_GettingStartedVideo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Btn_GettingStartedVideo.Image = Global.Charting.ImageResources.Video_MedSmall
        Me.Btn_GettingStartedVideo.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Btn_GettingStartedVideo.Location = New System.Drawing.Point(277, 463)
        Me.Btn_GettingStartedVideo.Name = "Btn_GettingStartedVideo"
        Me.Btn_GettingStartedVideo.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.Btn_GettingStartedVideo.Size = New System.Drawing.Size(91, 64)
        Me.Btn_GettingStartedVideo.TabIndex = 497
        Me.Btn_GettingStartedVideo.Text = "Getting Started" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Video"
        Me.Btn_GettingStartedVideo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_GettingStartedVideo.UseVisualStyleBackColor = True
        '
        'Btn_DemoVideo
        '
        Me.Btn_DemoVideo.Image = Global.Charting.ImageResources.Video_Large
        Me.Btn_DemoVideo.Location = New System.Drawing.Point(58, 110)
        Me.Btn_DemoVideo.Name = "Btn_DemoVideo"
        Me.Btn_DemoVideo.Size = New System.Drawing.Size(274, 241)
        Me.Btn_DemoVideo.TabIndex = 10
        Me.Btn_DemoVideo.Text = "Demonstration Video"
        Me.Btn_DemoVideo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_DemoVideo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_DemoVideo.UseVisualStyleBackColor = True
        '
        'Btn_TrainingVideos
        '
        Me.Btn_TrainingVideos.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Btn_TrainingVideos.Image = Global.Charting.ImageResources.Video_MedSmall
        Me.Btn_TrainingVideos.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Btn_TrainingVideos.Location = New System.Drawing.Point(587, 212)
        Me.Btn_TrainingVideos.Name = "Btn_TrainingVideos"
        Me.Btn_TrainingVideos.Padding = New System.Windows.Forms.Padding(11, 0, 48, 0)
        Me.Btn_TrainingVideos.Size = New System.Drawing.Size(171, 50)
        Me.Btn_TrainingVideos.TabIndex = 11
        Me.Btn_TrainingVideos.Text = "Training Videos"
        Me.Btn_TrainingVideos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Btn_TrainingVideos.UseVisualStyleBackColor = True
        '
        'Btn_Documentation
        '
        Me.Btn_Documentation.Image = Global.Charting.ImageResources.Help_Medium
        Me.Btn_Documentation.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Btn_Documentation.Location = New System.Drawing.Point(587, 268)
        Me.Btn_Documentation.Name = "Btn_Documentation"
        Me.Btn_Documentation.Padding = New System.Windows.Forms.Padding(9, 1, 11, 0)
        Me.Btn_Documentation.Size = New System.Drawing.Size(171, 50)
        Me.Btn_Documentation.TabIndex = 21
        Me.Btn_Documentation.Text = "Documentation"
        Me.Btn_Documentation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Btn_Documentation.UseVisualStyleBackColor = True
        '
        'GettingStartedFrm
        '
        Me.AcceptButton = Me.Btn_Close
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ClientSize = New System.Drawing.Size(862, 623)
        Me.Controls.Add(Me.PanelBlueBorder1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GettingStartedFrm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Getting Started"
        Me.PanelBlueBorder1.ResumeLayout(False)
        Me.PanelNC2.ResumeLayout(False)
        Me.PanelNC3.ResumeLayout(False)
        Me.PanelNC3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

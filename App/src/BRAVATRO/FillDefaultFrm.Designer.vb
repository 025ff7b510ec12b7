Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FillDefaultFrm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Btn_Cancel = New RENLEVO1.ButtonNC()
        Me.Btn_OK = New RENLEVO1.ButtonNC()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelFormBack1 = New RENLEVO1.PanelFormBack()
        Me.PanelBlueBorder1 = New RENLEVO1.PanelBlueBorder()
        Me.PanelNC1 = New RENLEVO1.PanelNC()
        Me.Panel_FillTrans = New RENLEVO1.PanelHeadingUnderlineTop()
        Me.Panel_Transparency = New RENLEVO1.PanelNC()
        Me.LabelNC5 = New RENLEVO1.LabelNC()
        Me.Spin_Transparency = New RENLEVO1.SpinBoxNC()
        Me.Panel_Fill = New RENLEVO1.PanelNC()
        Me.LabelNC4 = New RENLEVO1.LabelNC()
        Me.Label2 = New RENLEVO1.LabelNC()
        Me.Panel_FillChangeAll = New RENLEVO1.PanelNC()
        Me.Radio_Groups = New RENLEVO1.RadioButtonNC()
        Me.Radio_Defaults = New RENLEVO1.RadioButtonNC()
        Me.Radio_SingleCustom = New RENLEVO1.RadioButtonNC()
        Me.Btn_Fill = New RENLEVO1.SplitButton()
        Me.Panel_SelectProperties = New RENLEVO1.PanelNC()
        Me.Btn_ResetChangeAll = New RENLEVO1.ButtonNC()
        Me.Check_Transparency = New RENLEVO1.CheckBoxNC()
        Me.Check_Fill = New RENLEVO1.CheckBoxNC()
        Me.Label142 = New RENLEVO1.LabelNC()
        Me.Panel_Background = New RENLEVO1.PanelNC()
        Me.Label_NoFillAvailable = New RENLEVO1.LabelNC()
        Me.LabelNC12 = New RENLEVO1.LabelNC()
        Me.PanelBlueBorder2 = New RENLEVO1.PanelBlueBorder()
        Me.NewPicBox = New RENLEVO1.PictureBoxNC()
        Me.PanelBlueBorder3 = New RENLEVO1.PanelBlueBorder()
        Me.PicBox_Current = New RENLEVO1.PictureBoxNC()
        Me.PanelFormBack2 = New RENLEVO1.PanelFormBack()
        Me.PanelFormBack1.SuspendLayout()
        Me.PanelBlueBorder1.SuspendLayout()
        Me.PanelNC1.SuspendLayout()
        Me.Panel_FillTrans.SuspendLayout()
        Me.Panel_Transparency.SuspendLayout()
        CType(Me.Spin_Transparency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Fill.SuspendLayout()
        Me.Panel_FillChangeAll.SuspendLayout()
        Me.Panel_SelectProperties.SuspendLayout()
        Me.Panel_Background.SuspendLayout()
        Me.PanelBlueBorder2.SuspendLayout()
        CType(Me.NewPicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBlueBorder3.SuspendLayout()
        CType(Me.PicBox_Current, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelFormBack2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.Location = New System.Drawing.Point(475, 5)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 35)
        Me.Btn_Cancel.TabIndex = 4
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Btn_OK.Location = New System.Drawing.Point(370, 5)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 35)
        Me.Btn_OK.TabIndex = 3
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'PanelFormBack1
        '
        Me.PanelFormBack1.Controls.Add(Me.PanelBlueBorder1)
        Me.PanelFormBack1.Controls.Add(Me.Panel_Background)
        Me.PanelFormBack1.Controls.Add(Me.PanelFormBack2)
        Me.PanelFormBack1.Location = New System.Drawing.Point(0, 0)
        Me.PanelFormBack1.Name = "PanelFormBack1"
        Me.PanelFormBack1.Padding = New System.Windows.Forms.Padding(5, 5, 0, 0)
        Me.PanelFormBack1.Size = New System.Drawing.Size(584, 391)
        Me.PanelFormBack1.TabIndex = 0
        '
        'PanelBlueBorder1
        '
        Me.PanelBlueBorder1.Controls.Add(Me.PanelNC1)
        Me.PanelBlueBorder1.Location = New System.Drawing.Point(5, 5)
        Me.PanelBlueBorder1.Name = "PanelBlueBorder1"
        Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder1.Size = New System.Drawing.Size(460, 341)
        Me.PanelBlueBorder1.TabIndex = 0
        '
        'PanelNC1
        '
        Me.PanelNC1.BackColor = System.Drawing.Color.White
        Me.PanelNC1.Controls.Add(Me.Panel_FillTrans)
        Me.PanelNC1.Controls.Add(Me.Panel_SelectProperties)
        Me.PanelNC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC1.Location = New System.Drawing.Point(1, 1)
        Me.PanelNC1.Name = "PanelNC1"
        Me.PanelNC1.Padding = New System.Windows.Forms.Padding(10)
        Me.PanelNC1.Size = New System.Drawing.Size(458, 339)
        Me.PanelNC1.TabIndex = 1
        '
        'Panel_FillTrans
        '
        Me.Panel_FillTrans.AutoSize = True
        Me.Panel_FillTrans.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_FillTrans.Controls.Add(Me.Panel_Transparency)
        Me.Panel_FillTrans.Controls.Add(Me.Panel_Fill)
        Me.Panel_FillTrans.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_FillTrans.LabelText = "header"
        Me.Panel_FillTrans.Location = New System.Drawing.Point(10, 107)
        Me.Panel_FillTrans.Name = "Panel_FillTrans"
        Me.Panel_FillTrans.Padding = New System.Windows.Forms.Padding(0, 0, 0, 40)
        Me.Panel_FillTrans.Size = New System.Drawing.Size(438, 214)
        Me.Panel_FillTrans.TabIndex = 11
        '
        'Panel_Transparency
        '
        Me.Panel_Transparency.AutoSize = True
        Me.Panel_Transparency.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_Transparency.Controls.Add(Me.LabelNC5)
        Me.Panel_Transparency.Controls.Add(Me.Spin_Transparency)
        Me.Panel_Transparency.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Transparency.Location = New System.Drawing.Point(1, 154)
        Me.Panel_Transparency.Name = "Panel_Transparency"
        Me.Panel_Transparency.Size = New System.Drawing.Size(436, 39)
        Me.Panel_Transparency.TabIndex = 2
        '
        'LabelNC5
        '
        Me.LabelNC5.AutoSize = True
        Me.LabelNC5.Location = New System.Drawing.Point(7, 12)
        Me.LabelNC5.Name = "LabelNC5"
        Me.LabelNC5.Size = New System.Drawing.Size(91, 16)
        Me.LabelNC5.TabIndex = 5
        Me.LabelNC5.Text = "Transparency:"
        '
        'Spin_Transparency
        '
        Me.Spin_Transparency.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.Spin_Transparency.Location = New System.Drawing.Point(104, 10)
        Me.Spin_Transparency.Margin = New System.Windows.Forms.Padding(5)
        Me.Spin_Transparency.Name = "Spin_Transparency"
        Me.Spin_Transparency.Size = New System.Drawing.Size(53, 24)
        Me.Spin_Transparency.TabIndex = 1
        '
        'Panel_Fill
        '
        Me.Panel_Fill.AutoSize = True
        Me.Panel_Fill.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_Fill.Controls.Add(Me.LabelNC4)
        Me.Panel_Fill.Controls.Add(Me.Label2)
        Me.Panel_Fill.Controls.Add(Me.Panel_FillChangeAll)
        Me.Panel_Fill.Controls.Add(Me.Btn_Fill)
        Me.Panel_Fill.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Fill.Location = New System.Drawing.Point(1, 19)
        Me.Panel_Fill.Name = "Panel_Fill"
        Me.Panel_Fill.Size = New System.Drawing.Size(436, 135)
        Me.Panel_Fill.TabIndex = 1
        '
        'LabelNC4
        '
        Me.LabelNC4.AutoSize = True
        Me.LabelNC4.Location = New System.Drawing.Point(7, 20)
        Me.LabelNC4.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC4.Name = "LabelNC4"
        Me.LabelNC4.Size = New System.Drawing.Size(29, 16)
        Me.LabelNC4.TabIndex = 3
        Me.LabelNC4.Text = "Fill:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.DimGray
        Me.Label2.Location = New System.Drawing.Point(173, 20)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 16)
        Me.Label2.TabIndex = 557
        Me.Label2.Text = "None Available"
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
        Me.Panel_FillChangeAll.Name = "Panel_FillChangeAll"
        Me.Panel_FillChangeAll.Size = New System.Drawing.Size(177, 75)
        Me.Panel_FillChangeAll.TabIndex = 1
        '
        'Radio_Groups
        '
        Me.Radio_Groups.AutoSize = True
        Me.Radio_Groups.Location = New System.Drawing.Point(0, 0)
        Me.Radio_Groups.Name = "Radio_Groups"
        Me.Radio_Groups.Size = New System.Drawing.Size(135, 20)
        Me.Radio_Groups.TabIndex = 554
        Me.Radio_Groups.TabStop = True
        Me.Radio_Groups.Text = "Use Saved Groups"
        Me.Radio_Groups.UseVisualStyleBackColor = True
        '
        'Radio_Defaults
        '
        Me.Radio_Defaults.AutoSize = True
        Me.Radio_Defaults.Location = New System.Drawing.Point(0, 52)
        Me.Radio_Defaults.Name = "Radio_Defaults"
        Me.Radio_Defaults.Size = New System.Drawing.Size(174, 20)
        Me.Radio_Defaults.TabIndex = 553
        Me.Radio_Defaults.TabStop = True
        Me.Radio_Defaults.Text = "Use Defaults from Setup"
        Me.Radio_Defaults.UseVisualStyleBackColor = True
        '
        'Radio_SingleCustom
        '
        Me.Radio_SingleCustom.AutoSize = True
        Me.Radio_SingleCustom.Location = New System.Drawing.Point(0, 26)
        Me.Radio_SingleCustom.Name = "Radio_SingleCustom"
        Me.Radio_SingleCustom.Size = New System.Drawing.Size(171, 20)
        Me.Radio_SingleCustom.TabIndex = 551
        Me.Radio_SingleCustom.TabStop = True
        Me.Radio_SingleCustom.Text = "Single Custom Selection"
        Me.Radio_SingleCustom.UseVisualStyleBackColor = True
        '
        'Btn_Fill
        '
        Me.Btn_Fill.ButtonCount = 36
        Me.Btn_Fill.ButtonHeight = 30
        Me.Btn_Fill.ButtonTextColor = System.Drawing.SystemColors.ControlText
        Me.Btn_Fill.ButtonWidth = 30
        Me.Btn_Fill.ColumnCount = 9
        Me.Btn_Fill.CustomButtonShow = True
        Me.Btn_Fill.CustomButtonText = "Custom..."
        Me.Btn_Fill.Location = New System.Drawing.Point(104, 10)
        Me.Btn_Fill.Margin = New System.Windows.Forms.Padding(5)
        Me.Btn_Fill.Name = "Btn_Fill"
        Me.Btn_Fill.Padding = New System.Windows.Forms.Padding(4)
        Me.Btn_Fill.popupHelper = Nothing
        Me.Btn_Fill.Size = New System.Drawing.Size(56, 36)
        Me.Btn_Fill.TabIndex = 0
        Me.Btn_Fill.UseVisualStyleBackColor = True
        '
        'Panel_SelectProperties
        '
        Me.Panel_SelectProperties.AutoSize = True
        Me.Panel_SelectProperties.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_SelectProperties.Controls.Add(Me.Btn_ResetChangeAll)
        Me.Panel_SelectProperties.Controls.Add(Me.Check_Transparency)
        Me.Panel_SelectProperties.Controls.Add(Me.Check_Fill)
        Me.Panel_SelectProperties.Controls.Add(Me.Label142)
        Me.Panel_SelectProperties.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_SelectProperties.Location = New System.Drawing.Point(10, 10)
        Me.Panel_SelectProperties.Name = "Panel_SelectProperties"
        Me.Panel_SelectProperties.Padding = New System.Windows.Forms.Padding(0, 0, 0, 20)
        Me.Panel_SelectProperties.Size = New System.Drawing.Size(438, 97)
        Me.Panel_SelectProperties.TabIndex = 0
        '
        'Btn_ResetChangeAll
        '
        Me.Btn_ResetChangeAll.Location = New System.Drawing.Point(177, 38)
        Me.Btn_ResetChangeAll.Name = "Btn_ResetChangeAll"
        Me.Btn_ResetChangeAll.Size = New System.Drawing.Size(232, 36)
        Me.Btn_ResetChangeAll.TabIndex = 2
        Me.Btn_ResetChangeAll.Text = "Change Fill Options"
        Me.Btn_ResetChangeAll.UseVisualStyleBackColor = True
        '
        'Check_Transparency
        '
        Me.Check_Transparency.AutoSize = True
        Me.Check_Transparency.Location = New System.Drawing.Point(10, 54)
        Me.Check_Transparency.Name = "Check_Transparency"
        Me.Check_Transparency.Size = New System.Drawing.Size(108, 20)
        Me.Check_Transparency.TabIndex = 1
        Me.Check_Transparency.Text = "Transparency"
        Me.Check_Transparency.UseVisualStyleBackColor = True
        '
        'Check_Fill
        '
        Me.Check_Fill.AutoSize = True
        Me.Check_Fill.Location = New System.Drawing.Point(10, 28)
        Me.Check_Fill.Name = "Check_Fill"
        Me.Check_Fill.Size = New System.Drawing.Size(46, 20)
        Me.Check_Fill.TabIndex = 0
        Me.Check_Fill.Text = "Fill"
        Me.Check_Fill.UseVisualStyleBackColor = True
        '
        'Label142
        '
        Me.Label142.AutoSize = True
        Me.Label142.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.6!, System.Drawing.FontStyle.Bold)
        Me.Label142.Location = New System.Drawing.Point(-3, 4)
        Me.Label142.Margin = New System.Windows.Forms.Padding(5)
        Me.Label142.Name = "Label142"
        Me.Label142.Size = New System.Drawing.Size(412, 16)
        Me.Label142.TabIndex = 31
        Me.Label142.Text = "Previews"
        '
        'Panel_Background
        '
        Me.Panel_Background.Controls.Add(Me.Label_NoFillAvailable)
        Me.Panel_Background.Controls.Add(Me.LabelNC12)
        Me.Panel_Background.Controls.Add(Me.PanelBlueBorder2)
        Me.Panel_Background.Controls.Add(Me.PanelBlueBorder3)
        Me.Panel_Background.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel_Background.Location = New System.Drawing.Point(465, 5)
        Me.Panel_Background.Name = "Panel_Background"
        Me.Panel_Background.Size = New System.Drawing.Size(119, 341)
        Me.Panel_Background.TabIndex = 3
        '
        'Label_NoFillAvailable
        '
        Me.Label_NoFillAvailable.Location = New System.Drawing.Point(5, 249)
        Me.Label_NoFillAvailable.Margin = New System.Windows.Forms.Padding(5)
        Me.Label_NoFillAvailable.Name = "Label_NoFillAvailable"
        Me.Label_NoFillAvailable.Size = New System.Drawing.Size(111, 19)
        Me.Label_NoFillAvailable.TabIndex = 549
        Me.Label_NoFillAvailable.Text = "Not Available"
        Me.Label_NoFillAvailable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelNC12
        '
        Me.LabelNC12.Location = New System.Drawing.Point(4, 0)
        Me.LabelNC12.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelNC12.Name = "LabelNC12"
        Me.LabelNC12.Size = New System.Drawing.Size(112, 19)
        Me.LabelNC12.TabIndex = 548
        Me.LabelNC12.Text = "No Preview"
        Me.LabelNC12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelBlueBorder2
        '
        Me.PanelBlueBorder2.Controls.Add(Me.NewPicBox)
        Me.PanelBlueBorder2.Dock = System.Windows.Forms.DockStyle.None
        Me.PanelBlueBorder2.Location = New System.Drawing.Point(5, 137)
        Me.PanelBlueBorder2.Name = "PanelBlueBorder2"
        Me.PanelBlueBorder2.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder2.Size = New System.Drawing.Size(109, 109)
        Me.PanelBlueBorder2.TabIndex = 533
        '
        'NewPicBox
        '
        Me.NewPicBox.BackColor = System.Drawing.Color.White
        Me.NewPicBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NewPicBox.Location = New System.Drawing.Point(1, 1)
        Me.NewPicBox.Name = "NewPicBox"
        Me.NewPicBox.Size = New System.Drawing.Size(107, 107)
        Me.NewPicBox.TabIndex = 0
        Me.NewPicBox.TabStop = False
        '
        'PanelBlueBorder3
        '
        Me.PanelBlueBorder3.Controls.Add(Me.PicBox_Current)
        Me.PanelBlueBorder3.Dock = System.Windows.Forms.DockStyle.None
        Me.PanelBlueBorder3.Location = New System.Drawing.Point(5, 22)
        Me.PanelBlueBorder3.Name = "PanelBlueBorder3"
        Me.PanelBlueBorder3.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder3.Size = New System.Drawing.Size(109, 109)
        Me.PanelBlueBorder3.TabIndex = 532
        '
        'PicBox_Current
        '
        Me.PicBox_Current.BackColor = System.Drawing.Color.White
        Me.PicBox_Current.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicBox_Current.Location = New System.Drawing.Point(1, 1)
        Me.PicBox_Current.Name = "PicBox_Current"
        Me.PicBox_Current.Size = New System.Drawing.Size(107, 107)
        Me.PicBox_Current.TabIndex = 0
        Me.PicBox_Current.TabStop = False
        '
        'PanelFormBack2
        '
        Me.PanelFormBack2.Controls.Add(Me.Btn_Cancel)
        Me.PanelFormBack2.Controls.Add(Me.Btn_OK)
        Me.PanelFormBack2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelFormBack2.Location = New System.Drawing.Point(5, 346)
        Me.PanelFormBack2.Name = "PanelFormBack2"
        Me.PanelFormBack2.Padding = New System.Windows.Forms.Padding(10, 10, 10, 0)
        Me.PanelFormBack2.Size = New System.Drawing.Size(579, 45)
        Me.PanelFormBack2.TabIndex = 2
        '
        'FillDefaultFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(584, 391)
        Me.Controls.Add(Me.PanelFormBack1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FillDefaultFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Set the Fill / Transparency Properties"
        Me.PanelFormBack1.ResumeLayout(False)
        Me.PanelBlueBorder1.ResumeLayout(False)
        Me.PanelNC1.ResumeLayout(False)
        Me.PanelNC1.PerformLayout()
        Me.Panel_FillTrans.ResumeLayout(False)
        Me.Panel_FillTrans.PerformLayout()
        Me.Panel_Transparency.ResumeLayout(False)
        Me.Panel_Transparency.PerformLayout()
        CType(Me.Spin_Transparency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Fill.ResumeLayout(False)
        Me.Panel_Fill.PerformLayout()
        Me.Panel_FillChangeAll.ResumeLayout(False)
        Me.Panel_FillChangeAll.PerformLayout()
        Me.Panel_SelectProperties.ResumeLayout(False)
        Me.Panel_SelectProperties.PerformLayout()
        Me.Panel_Background.ResumeLayout(False)
        Me.PanelBlueBorder2.ResumeLayout(False)
        CType(Me.NewPicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBlueBorder3.ResumeLayout(False)
        CType(Me.PicBox_Current, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelFormBack2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Btn_Cancel As RENLEVO1.ButtonNC
    Friend WithEvents Btn_OK As RENLEVO1.ButtonNC
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PanelFormBack1 As RENLEVO1.PanelFormBack
    Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelFormBack2 As RENLEVO1.PanelFormBack
    Friend WithEvents PanelNC1 As RENLEVO1.PanelNC
    Friend WithEvents Btn_Fill As RENLEVO1.SplitButton
    Friend WithEvents LabelNC5 As RENLEVO1.LabelNC
    Friend WithEvents LabelNC4 As RENLEVO1.LabelNC
    Friend WithEvents PanelBlueBorder3 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PicBox_Current As RENLEVO1.PictureBoxNC
    Friend WithEvents PanelBlueBorder2 As RENLEVO1.PanelBlueBorder
    Friend WithEvents NewPicBox As RENLEVO1.PictureBoxNC
    Friend WithEvents Spin_Transparency As RENLEVO1.SpinBoxNC
    Friend WithEvents Panel_FillTrans As RENLEVO1.PanelHeadingUnderlineTop
    Friend WithEvents Panel_Background As RENLEVO1.PanelNC
    Friend WithEvents Panel_SelectProperties As RENLEVO1.PanelNC
    Friend WithEvents Check_Transparency As RENLEVO1.CheckBoxNC
    Friend WithEvents Check_Fill As RENLEVO1.CheckBoxNC
    Friend WithEvents LabelNC12 As RENLEVO1.LabelNC
    Friend WithEvents Panel_Transparency As RENLEVO1.PanelNC
    Friend WithEvents Label142 As RENLEVO1.LabelNC
    Friend WithEvents Panel_Fill As RENLEVO1.PanelNC
    Friend WithEvents Label2 As RENLEVO1.LabelNC
    Friend WithEvents Label_NoFillAvailable As RENLEVO1.LabelNC
    Friend WithEvents Panel_FillChangeAll As RENLEVO1.PanelNC
    Friend WithEvents Radio_Groups As RENLEVO1.RadioButtonNC
    Friend WithEvents Radio_Defaults As RENLEVO1.RadioButtonNC
    Friend WithEvents Radio_SingleCustom As RENLEVO1.RadioButtonNC
    Friend WithEvents Btn_ResetChangeAll As RENLEVO1.ButtonNC
End Class
End Namespace

Imports Charting

Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FavoritesFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FavoritesListBox = New RENLEVO1.ListBoxNC()
        Me.BtnMoveUp = New RENLEVO1.ButtonNC()
        Me.BtnMoveDown = New RENLEVO1.ButtonNC()
        Me.RemoveButton = New RENLEVO1.ButtonNC()
        Me.OKButton = New RENLEVO1.ButtonNC()
        Me.CancelButton = New RENLEVO1.ButtonNC()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PanelBlueBorder2 = New RENLEVO1.PanelBlueBorder()
        Me.PanelNC7 = New RENLEVO1.PanelNC()
        Me.PanelNC9 = New RENLEVO1.PanelNC()
        Me.LabelNC2 = New RENLEVO1.LabelNC()
        Me.PanelBlueBorder3 = New RENLEVO1.PanelBlueBorder()
        Me.PanelNC5 = New RENLEVO1.PanelNC()
        Me.ProcedureListBox = New RENLEVO1.ListBoxNC()
        Me.PanelNC8 = New RENLEVO1.PanelNC()
        Me.AddtoFavsBtn = New RENLEVO1.ButtonNC()
        Me.LabelNC1 = New RENLEVO1.LabelNC()
        Me.PanelNC4 = New RENLEVO1.PanelNC()
        Me.BtnMoveBottom = New RENLEVO1.ButtonNC()
        Me.BtnMoveTop = New RENLEVO1.ButtonNC()
        Me.PanelFormBack1 = New RENLEVO1.PanelFormBack()
        Me.PanelNC2 = New RENLEVO1.PanelNC()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.PanelBlueBorder2.SuspendLayout()
        Me.PanelNC7.SuspendLayout()
        Me.PanelNC9.SuspendLayout()
        Me.PanelBlueBorder3.SuspendLayout()
        Me.PanelNC5.SuspendLayout()
        Me.PanelNC8.SuspendLayout()
        Me.PanelNC4.SuspendLayout()
        Me.PanelFormBack1.SuspendLayout()
        Me.PanelNC2.SuspendLayout()
        Me.SuspendLayout()
        '
        'FavoritesListBox
        '
        Me.FavoritesListBox.BackColor = System.Drawing.Color.White
        Me.FavoritesListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FavoritesListBox.ForeColor = System.Drawing.Color.Black
        Me.FavoritesListBox.FormattingEnabled = True
        Me.FavoritesListBox.HorizontalScrollbar = True
        Me.FavoritesListBox.IntegralHeight = False
        Me.FavoritesListBox.ItemHeight = 16
        Me.FavoritesListBox.Location = New System.Drawing.Point(10, 29)
        Me.FavoritesListBox.Margin = New System.Windows.Forms.Padding(0)
        Me.FavoritesListBox.Name = StringTable2.GetText(149472)
        Me.FavoritesListBox.Size = New System.Drawing.Size(591, 201)
        Me.FavoritesListBox.TabIndex = 0
        '
        'BtnMoveUp
        '
        Me.BtnMoveUp.ForeColor = System.Drawing.Color.Transparent
        Me.BtnMoveUp.Image = ImageResources.Arrow_up1
        Me.BtnMoveUp.Location = New System.Drawing.Point(10, 61)
        Me.BtnMoveUp.Name = StringTable2.GetText(149505)
        Me.BtnMoveUp.Size = New System.Drawing.Size(90, 35)
        Me.BtnMoveUp.TabIndex = 1
        Me.BtnMoveUp.UseVisualStyleBackColor = True
        '
        'BtnMoveDown
        '
        Me.BtnMoveDown.ForeColor = System.Drawing.Color.Transparent
        Me.BtnMoveDown.Image = ImageResources.Arrow_down
        Me.BtnMoveDown.Location = New System.Drawing.Point(10, 98)
        Me.BtnMoveDown.Name = StringTable2.GetText(149524)
        Me.BtnMoveDown.Size = New System.Drawing.Size(90, 35)
        Me.BtnMoveDown.TabIndex = 2
        Me.BtnMoveDown.UseVisualStyleBackColor = True
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(10, 196)
        Me.RemoveButton.Name = StringTable2.GetText(149547)
        Me.RemoveButton.Size = New System.Drawing.Size(90, 35)
        Me.RemoveButton.TabIndex = 4
        Me.RemoveButton.Text = StringTable2.GetText(149572)
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(512, 5)
        Me.OKButton.Name = StringTable2.GetText(123159)
        Me.OKButton.Size = New System.Drawing.Size(100, 35)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = StringTable2.GetText(44178)
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(617, 5)
        Me.CancelButton.Name = StringTable2.GetText(149587)
        Me.CancelButton.Size = New System.Drawing.Size(100, 35)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = StringTable2.GetText(44143)
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(5, 5)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.SplitContainer1.Name = StringTable2.GetText(6034)
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelBlueBorder2)
        Me.SplitContainer1.Panel1MinSize = 160
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelBlueBorder3)
        Me.SplitContainer1.Size = New System.Drawing.Size(613, 501)
        Me.SplitContainer1.SplitterDistance = 242
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 1
        '
        'PanelBlueBorder2
        '
        Me.PanelBlueBorder2.Controls.Add(Me.PanelNC7)
        Me.PanelBlueBorder2.Location = New System.Drawing.Point(0, 0)
        Me.PanelBlueBorder2.Name = StringTable2.GetText(7021)
        Me.PanelBlueBorder2.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder2.Size = New System.Drawing.Size(613, 242)
        Me.PanelBlueBorder2.TabIndex = 3
        '
        'PanelNC7
        '
        Me.PanelNC7.BackColor = System.Drawing.Color.White
        Me.PanelNC7.Controls.Add(Me.FavoritesListBox)
        Me.PanelNC7.Controls.Add(Me.PanelNC9)
        Me.PanelNC7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC7.Location = New System.Drawing.Point(1, 1)
        Me.PanelNC7.Name = StringTable2.GetText(22443)
        Me.PanelNC7.Padding = New System.Windows.Forms.Padding(10, 5, 10, 10)
        Me.PanelNC7.Size = New System.Drawing.Size(611, 240)
        Me.PanelNC7.TabIndex = 0
        '
        'PanelNC9
        '
        Me.PanelNC9.Controls.Add(Me.LabelNC2)
        Me.PanelNC9.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC9.Location = New System.Drawing.Point(10, 5)
        Me.PanelNC9.Name = StringTable2.GetText(17160)
        Me.PanelNC9.Size = New System.Drawing.Size(591, 24)
        Me.PanelNC9.TabIndex = 4
        '
        'LabelNC2
        '
        Me.LabelNC2.AutoSize = True
        Me.LabelNC2.Font = New System.Drawing.Font(StringTable2.GetText(261), 7.6!, System.Drawing.FontStyle.Bold)
        Me.LabelNC2.ForeColor = System.Drawing.Color.FromArgb(0, 21, 110)
        Me.LabelNC2.Location = New System.Drawing.Point(-3, 4)
        Me.LabelNC2.Name = StringTable2.GetText(500)
        Me.LabelNC2.Size = New System.Drawing.Size(73, 16)
        Me.LabelNC2.TabIndex = 1
        Me.LabelNC2.Text = StringTable2.GetText(149612)
        '
        'PanelBlueBorder3
        '
        Me.PanelBlueBorder3.Controls.Add(Me.PanelNC5)
        Me.PanelBlueBorder3.Location = New System.Drawing.Point(0, 0)
        Me.PanelBlueBorder3.Name = StringTable2.GetText(43652)
        Me.PanelBlueBorder3.Padding = New System.Windows.Forms.Padding(1)
        Me.PanelBlueBorder3.Size = New System.Drawing.Size(613, 254)
        Me.PanelBlueBorder3.TabIndex = 4
        '
        'PanelNC5
        '
        Me.PanelNC5.BackColor = System.Drawing.Color.White
        Me.PanelNC5.Controls.Add(Me.ProcedureListBox)
        Me.PanelNC5.Controls.Add(Me.PanelNC8)
        Me.PanelNC5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC5.Location = New System.Drawing.Point(1, 1)
        Me.PanelNC5.Name = StringTable2.GetText(2430)
        Me.PanelNC5.Padding = New System.Windows.Forms.Padding(10, 0, 10, 10)
        Me.PanelNC5.Size = New System.Drawing.Size(611, 252)
        Me.PanelNC5.TabIndex = 0
        '
        'ProcedureListBox
        '
        Me.ProcedureListBox.BackColor = System.Drawing.Color.White
        Me.ProcedureListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProcedureListBox.ForeColor = System.Drawing.Color.Black
        Me.ProcedureListBox.FormattingEnabled = True
        Me.ProcedureListBox.HorizontalScrollbar = True
        Me.ProcedureListBox.IntegralHeight = False
        Me.ProcedureListBox.ItemHeight = 16
        Me.ProcedureListBox.Location = New System.Drawing.Point(10, 36)
        Me.ProcedureListBox.Name = StringTable2.GetText(149633)
        Me.ProcedureListBox.Size = New System.Drawing.Size(591, 206)
        Me.ProcedureListBox.TabIndex = 1
        '
        'PanelNC8
        '
        Me.PanelNC8.Controls.Add(Me.AddtoFavsBtn)
        Me.PanelNC8.Controls.Add(Me.LabelNC1)
        Me.PanelNC8.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC8.Location = New System.Drawing.Point(10, 0)
        Me.PanelNC8.Name = StringTable2.GetText(19698)
        Me.PanelNC8.Size = New System.Drawing.Size(591, 36)
        Me.PanelNC8.TabIndex = 3
        '
        'AddtoFavsBtn
        '
        Me.AddtoFavsBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.AddtoFavsBtn.Image = ImageResources.Procs_Favorites_SendtoFavorites
        Me.AddtoFavsBtn.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.AddtoFavsBtn.Location = New System.Drawing.Point(268, 2)
        Me.AddtoFavsBtn.Name = StringTable2.GetText(149666)
        Me.AddtoFavsBtn.Padding = New System.Windows.Forms.Padding(3, 4, 0, 3)
        Me.AddtoFavsBtn.Size = New System.Drawing.Size(55, 32)
        Me.AddtoFavsBtn.TabIndex = 10
        Me.AddtoFavsBtn.Text = StringTable2.GetText(149691)
        Me.AddtoFavsBtn.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AddtoFavsBtn.UseVisualStyleBackColor = True
        '
        'LabelNC1
        '
        Me.LabelNC1.AutoSize = True
        Me.LabelNC1.Font = New System.Drawing.Font(StringTable2.GetText(261), 7.6!, System.Drawing.FontStyle.Bold)
        Me.LabelNC1.ForeColor = System.Drawing.Color.FromArgb(0, 21, 110)
        Me.LabelNC1.Location = New System.Drawing.Point(-3, 16)
        Me.LabelNC1.Name = StringTable2.GetText(464)
        Me.LabelNC1.Size = New System.Drawing.Size(107, 16)
        Me.LabelNC1.TabIndex = 1
        Me.LabelNC1.Text = StringTable2.GetText(149700)
        '
        'PanelNC4
        '
        Me.PanelNC4.Controls.Add(Me.BtnMoveBottom)
        Me.PanelNC4.Controls.Add(Me.BtnMoveTop)
        Me.PanelNC4.Controls.Add(Me.RemoveButton)
        Me.PanelNC4.Controls.Add(Me.BtnMoveUp)
        Me.PanelNC4.Controls.Add(Me.BtnMoveDown)
        Me.PanelNC4.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelNC4.Location = New System.Drawing.Point(618, 5)
        Me.PanelNC4.Name = StringTable2.GetText(1452)
        Me.PanelNC4.Size = New System.Drawing.Size(104, 501)
        Me.PanelNC4.TabIndex = 2
        '
        'BtnMoveBottom
        '
        Me.BtnMoveBottom.ForeColor = System.Drawing.Color.Transparent
        Me.BtnMoveBottom.Image = ImageResources.Arrow_bottom
        Me.BtnMoveBottom.Location = New System.Drawing.Point(9, 139)
        Me.BtnMoveBottom.Name = StringTable2.GetText(149731)
        Me.BtnMoveBottom.Size = New System.Drawing.Size(90, 35)
        Me.BtnMoveBottom.TabIndex = 3
        Me.BtnMoveBottom.UseVisualStyleBackColor = True
        '
        'BtnMoveTop
        '
        Me.BtnMoveTop.ForeColor = System.Drawing.Color.Transparent
        Me.BtnMoveTop.Image = ImageResources.Arrow_top
        Me.BtnMoveTop.Location = New System.Drawing.Point(10, 20)
        Me.BtnMoveTop.Name = StringTable2.GetText(149758)
        Me.BtnMoveTop.Size = New System.Drawing.Size(90, 35)
        Me.BtnMoveTop.TabIndex = 0
        Me.BtnMoveTop.UseVisualStyleBackColor = True
        '
        'PanelFormBack1
        '
        Me.PanelFormBack1.Controls.Add(Me.SplitContainer1)
        Me.PanelFormBack1.Controls.Add(Me.PanelNC4)
        Me.PanelFormBack1.Controls.Add(Me.PanelNC2)
        Me.PanelFormBack1.Location = New System.Drawing.Point(0, 0)
        Me.PanelFormBack1.Name = StringTable2.GetText(182)
        Me.PanelFormBack1.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
        Me.PanelFormBack1.Size = New System.Drawing.Size(727, 551)
        Me.PanelFormBack1.TabIndex = 15
        '
        'PanelNC2
        '
        Me.PanelNC2.Controls.Add(Me.CancelButton)
        Me.PanelNC2.Controls.Add(Me.OKButton)
        Me.PanelNC2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelNC2.Location = New System.Drawing.Point(5, 506)
        Me.PanelNC2.Name = StringTable2.GetText(244)
        Me.PanelNC2.Size = New System.Drawing.Size(717, 45)
        Me.PanelNC2.TabIndex = 12
        '
        'FavoritesFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(227, 236, 251)
        Me.ClientSize = New System.Drawing.Size(727, 551)
        Me.Controls.Add(Me.PanelFormBack1)
        Me.MinimumSize = New System.Drawing.Size(500, 522)
        Me.Name = StringTable2.GetText(149779)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = StringTable2.GetText(149804)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.PanelBlueBorder2.ResumeLayout(False)
        Me.PanelNC7.ResumeLayout(False)
        Me.PanelNC9.ResumeLayout(False)
        Me.PanelNC9.PerformLayout()
        Me.PanelBlueBorder3.ResumeLayout(False)
        Me.PanelNC5.ResumeLayout(False)
        Me.PanelNC8.ResumeLayout(False)
        Me.PanelNC8.PerformLayout()
        Me.PanelNC4.ResumeLayout(False)
        Me.PanelFormBack1.ResumeLayout(False)
        Me.PanelNC2.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelFormBack1 As RENLEVO1.PanelFormBack
    Friend WithEvents PanelNC2 As RENLEVO1.PanelNC
    Friend WithEvents PanelBlueBorder2 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelNC7 As RENLEVO1.PanelNC
    Friend WithEvents PanelBlueBorder3 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelNC5 As RENLEVO1.PanelNC
    Friend WithEvents PanelNC9 As RENLEVO1.PanelNC
    Friend WithEvents LabelNC2 As RENLEVO1.LabelNC
    Friend WithEvents PanelNC8 As RENLEVO1.PanelNC
    Friend WithEvents LabelNC1 As RENLEVO1.LabelNC
    Friend WithEvents PanelNC4 As RENLEVO1.PanelNC
    Friend WithEvents FavoritesListBox As RENLEVO1.ListBoxNC
    Friend WithEvents BtnMoveUp As RENLEVO1.ButtonNC
    Friend WithEvents BtnMoveDown As RENLEVO1.ButtonNC
    Friend WithEvents RemoveButton As RENLEVO1.ButtonNC
    Friend WithEvents OKButton As RENLEVO1.ButtonNC
    Friend WithEvents CancelButton As RENLEVO1.ButtonNC
    Friend WithEvents ProcedureListBox As RENLEVO1.ListBoxNC
    Friend WithEvents AddtoFavsBtn As RENLEVO1.ButtonNC
    Friend WithEvents BtnMoveTop As RENLEVO1.ButtonNC
    Friend WithEvents BtnMoveBottom As RENLEVO1.ButtonNC

End Class
End Namespace

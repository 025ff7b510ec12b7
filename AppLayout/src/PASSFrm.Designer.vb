<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PASSFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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

    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents FileMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FavoritesMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecentMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Means2SmMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChiSquareMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProbCalcMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OddsRatioMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SigmaMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SurviveMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WindowMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainOutputMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SecondaryOutputMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenProceduresMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutputSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OutputWindow4MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutputWindow5MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutputWindow6MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutputWindow7MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutputWindow8MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Means2SmButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ChiSquareButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ProbCalcButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OddsRatioButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SigmaButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SurviveButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents MainSplit As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupListBox As System.Windows.Forms.ListBox
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents ProcedureListBox As System.Windows.Forms.ListBox

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MainMenu = New System.Windows.Forms.MenuStrip()
        Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FavoritesMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecentMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Means2SmMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChiSquareMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProbCalcMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OddsRatioMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SigmaMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SurviveMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WindowMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainOutputMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SecondaryOutputMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenProceduresMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutputSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.OutputWindow4MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutputWindow5MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutputWindow6MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutputWindow7MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutputWindow8MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Means2SmButton = New System.Windows.Forms.ToolStripButton()
        Me.ChiSquareButton = New System.Windows.Forms.ToolStripButton()
        Me.ProbCalcButton = New System.Windows.Forms.ToolStripButton()
        Me.OddsRatioButton = New System.Windows.Forms.ToolStripButton()
        Me.SigmaButton = New System.Windows.Forms.ToolStripButton()
        Me.SurviveButton = New System.Windows.Forms.ToolStripButton()
        Me.MainSplit = New System.Windows.Forms.SplitContainer()
        Me.GroupListBox = New System.Windows.Forms.ListBox()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.ProcedureListBox = New System.Windows.Forms.ListBox()
        Me.MainMenu.SuspendLayout()
        Me.ToolBar.SuspendLayout()
        Me.MainSplit.Panel1.SuspendLayout()
        Me.MainSplit.Panel2.SuspendLayout()
        Me.MainSplit.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.FavoritesMenu, Me.RecentMenu, Me.ToolsMenu, Me.WindowMenu})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(760, 24)
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitMenuItem})
        Me.FileMenu.Name = "FileMenu"
        Me.FileMenu.Text = "&File"
        Me.ExitMenuItem.Name = "ExitMenuItem"
        Me.ExitMenuItem.Text = "E&xit"
        Me.FavoritesMenu.Name = "FavoritesMenu"
        Me.FavoritesMenu.Text = "F&avorites"
        Me.RecentMenu.Name = "RecentMenu"
        Me.RecentMenu.Text = "&Recent"
        Me.ToolsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Means2SmMenuItem, Me.ChiSquareMenuItem, Me.ProbCalcMenuItem, Me.OddsRatioMenuItem, Me.SigmaMenuItem, Me.SurviveMenuItem})
        Me.ToolsMenu.Name = "ToolsMenu"
        Me.ToolsMenu.Text = "&Tools"
        Me.Means2SmMenuItem.Name = "Means2SmMenuItem"
        Me.Means2SmMenuItem.Text = "Two Means"
        Me.ChiSquareMenuItem.Name = "ChiSquareMenuItem"
        Me.ChiSquareMenuItem.Text = "Chi-Square"
        Me.ProbCalcMenuItem.Name = "ProbCalcMenuItem"
        Me.ProbCalcMenuItem.Text = "Probability Calculator"
        Me.OddsRatioMenuItem.Name = "OddsRatioMenuItem"
        Me.OddsRatioMenuItem.Text = "Odds Ratio"
        Me.SigmaMenuItem.Name = "SigmaMenuItem"
        Me.SigmaMenuItem.Text = "Standard Deviation"
        Me.SurviveMenuItem.Name = "SurviveMenuItem"
        Me.SurviveMenuItem.Text = "Survival"
        Me.WindowMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MainOutputMenuItem, Me.SecondaryOutputMenuItem, Me.OpenProceduresMenuItem, Me.OutputSeparator, Me.OutputWindow4MenuItem, Me.OutputWindow5MenuItem, Me.OutputWindow6MenuItem, Me.OutputWindow7MenuItem, Me.OutputWindow8MenuItem})
        Me.WindowMenu.Name = "WindowMenu"
        Me.WindowMenu.Text = "&Window"
        Me.MainOutputMenuItem.Name = "MainOutputMenuItem"
        Me.MainOutputMenuItem.Text = "Output"
        Me.SecondaryOutputMenuItem.Name = "SecondaryOutputMenuItem"
        Me.SecondaryOutputMenuItem.Text = "Second Output"
        Me.OpenProceduresMenuItem.Name = "OpenProceduresMenuItem"
        Me.OpenProceduresMenuItem.Text = "Open Procedures"
        Me.OutputSeparator.Name = "OutputSeparator"
        Me.OutputSeparator.Visible = False
        Me.OutputWindow4MenuItem.Name = "OutputWindow4MenuItem"
        Me.OutputWindow4MenuItem.Visible = False
        Me.OutputWindow5MenuItem.Name = "OutputWindow5MenuItem"
        Me.OutputWindow5MenuItem.Visible = False
        Me.OutputWindow6MenuItem.Name = "OutputWindow6MenuItem"
        Me.OutputWindow6MenuItem.Visible = False
        Me.OutputWindow7MenuItem.Name = "OutputWindow7MenuItem"
        Me.OutputWindow7MenuItem.Visible = False
        Me.OutputWindow8MenuItem.Name = "OutputWindow8MenuItem"
        Me.OutputWindow8MenuItem.Visible = False
        '
        'ToolBar
        '
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Means2SmButton, Me.ChiSquareButton, Me.ProbCalcButton, Me.OddsRatioButton, Me.SigmaButton, Me.SurviveButton})
        Me.ToolBar.Location = New System.Drawing.Point(0, 24)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(760, 25)
        Me.Means2SmButton.Name = "Means2SmButton"
        Me.Means2SmButton.Text = "Two Means"
        Me.ChiSquareButton.Name = "ChiSquareButton"
        Me.ChiSquareButton.Text = "Chi-Square"
        Me.ProbCalcButton.Name = "ProbCalcButton"
        Me.ProbCalcButton.Text = "Probability"
        Me.OddsRatioButton.Name = "OddsRatioButton"
        Me.OddsRatioButton.Text = "Odds Ratio"
        Me.SigmaButton.Name = "SigmaButton"
        Me.SigmaButton.Text = "Std Dev"
        Me.SurviveButton.Name = "SurviveButton"
        Me.SurviveButton.Text = "Survival"
        '
        'MainSplit
        '
        Me.MainSplit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainSplit.Location = New System.Drawing.Point(0, 49)
        Me.MainSplit.Name = "MainSplit"
        Me.MainSplit.Size = New System.Drawing.Size(760, 451)
        Me.MainSplit.SplitterDistance = 230
        Me.MainSplit.Panel1.Controls.Add(Me.GroupListBox)
        Me.MainSplit.Panel2.Controls.Add(Me.ProcedureListBox)
        Me.MainSplit.Panel2.Controls.Add(Me.HeaderLabel)
        '
        'GroupListBox
        '
        Me.GroupListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupListBox.IntegralHeight = False
        Me.GroupListBox.Name = "GroupListBox"
        Me.GroupListBox.TabIndex = 0
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(526, 28)
        Me.HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProcedureListBox
        '
        Me.ProcedureListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProcedureListBox.IntegralHeight = False
        Me.ProcedureListBox.Name = "ProcedureListBox"
        Me.ProcedureListBox.TabIndex = 1
        '
        'PASSFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 500)
        Me.Controls.Add(Me.MainSplit)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.MainMenu)
        Me.MainMenuStrip = Me.MainMenu
        Me.Name = "PASSFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.MainSplit.Panel1.ResumeLayout(False)
        Me.MainSplit.Panel2.ResumeLayout(False)
        Me.MainSplit.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub
End Class

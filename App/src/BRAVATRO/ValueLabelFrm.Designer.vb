Namespace BRAVATRO
Partial Public NotInheritable Class ValueLabelFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents PanelNC1 As RENLEVO1.PanelNC
    Friend WithEvents PanelNC4 As RENLEVO1.PanelNC
    Friend WithEvents PanelNC8 As RENLEVO1.PanelNC
    Friend WithEvents PanelNC16 As RENLEVO1.PanelNC
    Friend WithEvents _optSymbol_0 As RENLEVO1.RadioButtonNC
    Friend WithEvents _optSymbol_1 As RENLEVO1.RadioButtonNC
    Friend WithEvents _chkVList_0 As RENLEVO1.CheckBoxNC
    Friend WithEvents cmdPasteFrom As RENLEVO1.ButtonNC

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ValueLabelFrm))
        Me.FormBackPanel = New RENLEVO1.PanelFormBack
        Me.BlueBorderPanel1 = New RENLEVO1.PanelBlueBorder
        Me.PanelNC1 = New RENLEVO1.PanelNC
        Me.ControlsBackPanel = New RENLEVO1.PanelNC
        Me.SourceTabControl = New RENLEVO1.TabControlNC
        Me.ListTab = New System.Windows.Forms.TabPage
        Me.ListPanel = New RENLEVO1.PanelNC
        Me.PanelNC8 = New RENLEVO1.PanelNC
        Me.BlueBorderPanel2 = New RENLEVO1.PanelBlueBorder
        Me.SpreadControl = New FarPoint.Win.Spread.FpSpread
        Me.EditContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.MenuUndo = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuRedo = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuCut = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.SpreadSheet = New FarPoint.Win.Spread.SheetView
        Me.PanelNC16 = New RENLEVO1.PanelNC
        Me._optSymbol_0 = New RENLEVO1.RadioButtonNC
        Me._optSymbol_1 = New RENLEVO1.RadioButtonNC
        Me._chkVList_0 = New RENLEVO1.CheckBoxNC
        Me.cmdPasteFrom = New RENLEVO1.ButtonNC
        Me.InfoLabel7 = New RENLEVO1.LabelNC
        Me.PanelNC4 = New RENLEVO1.PanelNC
        Me.InsertValuesButton = New RENLEVO1.ButtonNC
        Me.SaveAsListButton = New RENLEVO1.ButtonNC
        Me.ImportListButton2 = New RENLEVO1.ButtonNC
        Me.HeadingUnderline3 = New RENLEVO1.HeadingUnderline
        Me.NamedListTab = New System.Windows.Forms.TabPage
        Me.NamedListPanel = New RENLEVO1.PanelNC
        Me.ListButtonsPanel = New RENLEVO1.PanelNC
        Me.HeadingUnderline2 = New RENLEVO1.HeadingUnderline
        Me.ListLabel = New RENLEVO1.LabelNC
        Me.ImportListButton = New RENLEVO1.ButtonNC
        Me.ListNamesBox = New RENLEVO1.ListBoxNC
        Me.NewListButton = New RENLEVO1.ButtonNC
        Me.DeleteListButton = New RENLEVO1.ButtonNC
        Me.EditListButton = New RENLEVO1.ButtonNC
        Me.RenameListButton = New RENLEVO1.ButtonNC
        Me.DuplicateListButton = New RENLEVO1.ButtonNC
        Me.FileTab = New System.Windows.Forms.TabPage
        Me.FilePanel = New RENLEVO1.PanelNC
        Me.InfoLabel5 = New RENLEVO1.LabelNC
        Me.InfoLabel6 = New RENLEVO1.LabelNC
        Me.InfoLabel8 = New RENLEVO1.LabelNC
        Me.FileNameOnlyRadio = New RENLEVO1.RadioButtonNC
        Me.InfoLabel9 = New RENLEVO1.LabelNC
        Me.FileBrowseButton = New RENLEVO1.ButtonNC
        Me.HeadingUnderline1 = New RENLEVO1.HeadingUnderline
        Me.EditFileButton = New RENLEVO1.ButtonNC
        Me.FilePreviewTextBox = New RENLEVO1.TextBoxNC
        Me.FilePreviewLabel = New RENLEVO1.LabelNC
        Me.FilePathTextBox = New RENLEVO1.TextBoxNC
        Me.FileNamePathRadio = New RENLEVO1.RadioButtonNC
        Me.ValueLabelTypePanel = New RENLEVO1.PanelNC
        Me.InfoLabel2 = New RENLEVO1.LabelNC
        Me.InfoLabel3 = New RENLEVO1.LabelNC
        Me.InfoLabel4 = New RENLEVO1.LabelNC
        Me.FileRadio = New RENLEVO1.RadioButtonNC
        Me.NamedListRadio = New RENLEVO1.RadioButtonNC
        Me.ListRadio = New RENLEVO1.RadioButtonNC
        Me.InfoLabel1 = New RENLEVO1.LabelNC
        Me.TitlePanel = New RENLEVO1.PanelNC
        Me.TitleLabel = New RENLEVO1.LabelNC
        Me.NavButtonsPanel = New RENLEVO1.PanelNC
        Me.OkButton = New RENLEVO1.ButtonNC
        Me.CancelButton = New RENLEVO1.ButtonNC
        Me.VideoButton = New RENLEVO1.ButtonOrange
        Me.FormBackPanel.SuspendLayout()
        Me.BlueBorderPanel1.SuspendLayout()
        Me.PanelNC1.SuspendLayout()
        Me.ControlsBackPanel.SuspendLayout()
        Me.SourceTabControl.SuspendLayout()
        Me.ListTab.SuspendLayout()
        Me.ListPanel.SuspendLayout()
        Me.PanelNC8.SuspendLayout()
        Me.BlueBorderPanel2.SuspendLayout()
        CType(Me.SpreadControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.EditContextMenu.SuspendLayout()
        CType(Me.SpreadSheet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelNC16.SuspendLayout()
        Me.PanelNC4.SuspendLayout()
        Me.NamedListTab.SuspendLayout()
        Me.NamedListPanel.SuspendLayout()
        Me.ListButtonsPanel.SuspendLayout()
        Me.FileTab.SuspendLayout()
        Me.FilePanel.SuspendLayout()
        Me.ValueLabelTypePanel.SuspendLayout()
        Me.TitlePanel.SuspendLayout()
        Me.NavButtonsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FormBackPanel
        '
        Me.FormBackPanel.Controls.Add(Me.BlueBorderPanel1)
        Me.FormBackPanel.Controls.Add(Me.NavButtonsPanel)
        Me.FormBackPanel.Location = New System.Drawing.Point(0, 0)
        Me.FormBackPanel.Name = "FormBackPanel"
        Me.FormBackPanel.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
        Me.FormBackPanel.Size = New System.Drawing.Size(613, 737)
        Me.FormBackPanel.TabIndex = 125
        '
        'BlueBorderPanel1
        '
        Me.BlueBorderPanel1.Controls.Add(Me.PanelNC1)
        Me.BlueBorderPanel1.Location = New System.Drawing.Point(5, 5)
        Me.BlueBorderPanel1.Name = "BlueBorderPanel1"
        Me.BlueBorderPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.BlueBorderPanel1.Size = New System.Drawing.Size(603, 687)
        Me.BlueBorderPanel1.TabIndex = 0
        '
        'PanelNC1
        '
        Me.PanelNC1.BackColor = System.Drawing.Color.White
        Me.PanelNC1.Controls.Add(Me.ControlsBackPanel)
        Me.PanelNC1.Controls.Add(Me.TitlePanel)
        Me.PanelNC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC1.Location = New System.Drawing.Point(1, 1)
        Me.PanelNC1.Name = "PanelNC1"
        Me.PanelNC1.Size = New System.Drawing.Size(601, 685)
        Me.PanelNC1.TabIndex = 4
        '
        'ControlsBackPanel
        '
        Me.ControlsBackPanel.BackColor = System.Drawing.Color.White
        Me.ControlsBackPanel.Controls.Add(Me.SourceTabControl)
        Me.ControlsBackPanel.Controls.Add(Me.ValueLabelTypePanel)
        Me.ControlsBackPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ControlsBackPanel.Location = New System.Drawing.Point(0, 46)
        Me.ControlsBackPanel.Name = "ControlsBackPanel"
        Me.ControlsBackPanel.Padding = New System.Windows.Forms.Padding(10)
        Me.ControlsBackPanel.Size = New System.Drawing.Size(601, 639)
        Me.ControlsBackPanel.TabIndex = 3
        '
        'SourceTabControl
        '
        Me.SourceTabControl.Controls.Add(Me.ListTab)
        Me.SourceTabControl.Controls.Add(Me.NamedListTab)
        Me.SourceTabControl.Controls.Add(Me.FileTab)
        Me.SourceTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceTabControl.ItemSize = New System.Drawing.Size(100, 21)
        Me.SourceTabControl.Location = New System.Drawing.Point(10, 149)
        Me.SourceTabControl.Margin = New System.Windows.Forms.Padding(5)
        Me.SourceTabControl.Name = "SourceTabControl"
        Me.SourceTabControl.SelectedIndex = 0
        Me.SourceTabControl.Size = New System.Drawing.Size(581, 480)
        Me.SourceTabControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.SourceTabControl.TabIndex = 8
        Me.SourceTabControl.Visible = False
        '
        'ListTab
        '
        Me.ListTab.Controls.Add(Me.ListPanel)
        Me.ListTab.Location = New System.Drawing.Point(4, 25)
        Me.ListTab.Name = "ListTab"
        Me.ListTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ListTab.Size = New System.Drawing.Size(573, 451)
        Me.ListTab.TabIndex = 0
        Me.ListTab.Text = "Chart"
        Me.ListTab.UseVisualStyleBackColor = True
        '
        'ListPanel
        '
        Me.ListPanel.Controls.Add(Me.PanelNC8)
        Me.ListPanel.Controls.Add(Me.PanelNC4)
        Me.ListPanel.Controls.Add(Me.HeadingUnderline3)
        Me.ListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListPanel.Location = New System.Drawing.Point(3, 3)
        Me.ListPanel.Name = "ListPanel"
        Me.ListPanel.Size = New System.Drawing.Size(567, 445)
        Me.ListPanel.TabIndex = 2
        '
        'PanelNC8
        '
        Me.PanelNC8.Controls.Add(Me.BlueBorderPanel2)
        Me.PanelNC8.Controls.Add(Me.PanelNC16)
        Me.PanelNC8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelNC8.Location = New System.Drawing.Point(0, 21)
        Me.PanelNC8.Name = "PanelNC8"
        Me.PanelNC8.Padding = New System.Windows.Forms.Padding(10, 0, 10, 10)
        Me.PanelNC8.Size = New System.Drawing.Size(567, 381)
        Me.PanelNC8.TabIndex = 1
        '
        'BlueBorderPanel2
        '
        Me.BlueBorderPanel2.Controls.Add(Me.SpreadControl)
        Me.BlueBorderPanel2.Location = New System.Drawing.Point(10, 29)
        Me.BlueBorderPanel2.Name = "BlueBorderPanel2"
        Me.BlueBorderPanel2.Padding = New System.Windows.Forms.Padding(1)
        Me.BlueBorderPanel2.Size = New System.Drawing.Size(547, 342)
        Me.BlueBorderPanel2.TabIndex = 2
        '
        'SpreadControl
        '
        Me.SpreadControl.AccessibleDescription = ""
        Me.SpreadControl.AllowUserZoom = False
        Me.SpreadControl.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SpreadControl.ColumnSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
        Me.SpreadControl.ContextMenuStrip = Me.EditContextMenu
        Me.SpreadControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpreadControl.Location = New System.Drawing.Point(1, 1)
        Me.SpreadControl.Name = "spdChart"
        Me.SpreadControl.RowSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
        Me.SpreadControl.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.SpreadSheet})
        Me.SpreadControl.Size = New System.Drawing.Size(545, 340)
        Me.SpreadControl.TabIndex = 2
        '
        'EditContextMenu
        '
        Me.EditContextMenu.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.EditContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuUndo, Me.MenuRedo, Me.ContextMenuSeparator2, Me.MenuCut, Me.MenuCopy, Me.MenuPaste, Me.ContextMenuSeparator1, Me.MenuDelete})
        Me.EditContextMenu.Name = "EditContextMenu"
        Me.EditContextMenu.ShowImageMargin = False
        Me.EditContextMenu.Size = New System.Drawing.Size(139, 148)
        '
        'MenuUndo
        '
        Me.MenuUndo.Name = "MenuUndo"
        Me.MenuUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.MenuUndo.Size = New System.Drawing.Size(138, 22)
        Me.MenuUndo.Text = "Undo"
        '
        'MenuRedo
        '
        Me.MenuRedo.Name = "MenuRedo"
        Me.MenuRedo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.MenuRedo.Size = New System.Drawing.Size(138, 22)
        Me.MenuRedo.Text = "Redo"
        '
        'ContextMenuSeparator2
        '
        Me.ContextMenuSeparator2.Name = "ContextMenuSeparator2"
        Me.ContextMenuSeparator2.Size = New System.Drawing.Size(135, 6)
        '
        'MenuCut
        '
        Me.MenuCut.Name = "MenuCut"
        Me.MenuCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.MenuCut.Size = New System.Drawing.Size(138, 22)
        Me.MenuCut.Text = "Cut"
        '
        'MenuCopy
        '
        Me.MenuCopy.Name = "MenuCopy"
        Me.MenuCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.MenuCopy.Size = New System.Drawing.Size(138, 22)
        Me.MenuCopy.Text = "Copy"
        '
        'MenuPaste
        '
        Me.MenuPaste.Name = "MenuPaste"
        Me.MenuPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.MenuPaste.Size = New System.Drawing.Size(138, 22)
        Me.MenuPaste.Text = "Paste"
        '
        'ContextMenuSeparator1
        '
        Me.ContextMenuSeparator1.Name = "ContextMenuSeparator1"
        Me.ContextMenuSeparator1.Size = New System.Drawing.Size(135, 6)
        '
        'MenuDelete
        '
        Me.MenuDelete.Name = "MenuDelete"
        Me.MenuDelete.Size = New System.Drawing.Size(138, 22)
        Me.MenuDelete.Text = "Clear"
        '
        'SpreadSheet
        '
        Me.SpreadSheet.Reset()
        Me.SpreadSheet.SheetName = "Sheet1"
        Me.SpreadSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.SpreadSheet.ColumnCount = 2
        Me.SpreadSheet.GrayAreaBackColor = System.Drawing.Color.Gray
        Me.SpreadSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'PanelNC16
        '
        Me.PanelNC16.AutoSize = True
        Me.PanelNC16.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelNC16.Controls.Add(Me.InfoLabel7)
        Me.PanelNC16.Controls.Add(Me._optSymbol_0)
        Me.PanelNC16.Controls.Add(Me._optSymbol_1)
        Me.PanelNC16.Controls.Add(Me._chkVList_0)
        Me.PanelNC16.Controls.Add(Me.cmdPasteFrom)
        Me.PanelNC16.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelNC16.Location = New System.Drawing.Point(10, 0)
        Me.PanelNC16.Name = "PanelNC16"
        Me.PanelNC16.Size = New System.Drawing.Size(547, 29)
        Me.PanelNC16.TabIndex = 82
        '
        '_optSymbol_0
        '
        Me._optSymbol_0.AutoSize = True
        Me._optSymbol_0.Location = New System.Drawing.Point(0, 30)
        Me._optSymbol_0.Name = "_optSymbol_0"
        Me._optSymbol_0.Size = New System.Drawing.Size(120, 20)
        Me._optSymbol_0.TabIndex = 2
        '
        '_optSymbol_1
        '
        Me._optSymbol_1.AutoSize = True
        Me._optSymbol_1.Location = New System.Drawing.Point(130, 30)
        Me._optSymbol_1.Name = "_optSymbol_1"
        Me._optSymbol_1.Size = New System.Drawing.Size(120, 20)
        Me._optSymbol_1.TabIndex = 3
        '
        '_chkVList_0
        '
        Me._chkVList_0.AutoSize = True
        Me._chkVList_0.Location = New System.Drawing.Point(260, 30)
        Me._chkVList_0.Name = "_chkVList_0"
        Me._chkVList_0.Size = New System.Drawing.Size(120, 20)
        Me._chkVList_0.TabIndex = 4
        '
        'cmdPasteFrom
        '
        Me.cmdPasteFrom.Location = New System.Drawing.Point(420, 27)
        Me.cmdPasteFrom.Name = "cmdPasteFrom"
        Me.cmdPasteFrom.Size = New System.Drawing.Size(120, 26)
        Me.cmdPasteFrom.TabIndex = 5
        Me.cmdPasteFrom.UseVisualStyleBackColor = True
        '
        'InfoLabel7
        '
        Me.InfoLabel7.AutoSize = True
        Me.InfoLabel7.Location = New System.Drawing.Point(-3, 8)
        Me.InfoLabel7.Margin = New System.Windows.Forms.Padding(5)
        Me.InfoLabel7.Name = "InfoLabel7"
        Me.InfoLabel7.Size = New System.Drawing.Size(509, 16)
        Me.InfoLabel7.TabIndex = 1
        Me.InfoLabel7.Text = "The below chart is only a sample.  It was generated using a reflex normal std d" & _
            "istribution with the mean and standard deviation provided."
        '
        'PanelNC4
        '
        Me.PanelNC4.Controls.Add(Me.InsertValuesButton)
        Me.PanelNC4.Controls.Add(Me.SaveAsListButton)
        Me.PanelNC4.Controls.Add(Me.ImportListButton2)
        Me.PanelNC4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelNC4.Location = New System.Drawing.Point(0, 402)
        Me.PanelNC4.Name = "PanelNC4"
        Me.PanelNC4.Size = New System.Drawing.Size(567, 43)
        Me.PanelNC4.TabIndex = 5
        '
        'InsertValuesButton
        '
        Me.InsertValuesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.InsertValuesButton.Location = New System.Drawing.Point(9, 0)
        Me.InsertValuesButton.Name = "InsertValuesButton"
        Me.InsertValuesButton.Size = New System.Drawing.Size(213, 31)
        Me.InsertValuesButton.TabIndex = 1
        Me.InsertValuesButton.Text = "&Insert Values"
        Me.InsertValuesButton.UseVisualStyleBackColor = True
        '
        'SaveAsListButton
        '
        Me.SaveAsListButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SaveAsListButton.Location = New System.Drawing.Point(228, 0)
        Me.SaveAsListButton.Name = "SaveAsListButton"
        Me.SaveAsListButton.Size = New System.Drawing.Size(171, 31)
        Me.SaveAsListButton.TabIndex = 2
        Me.SaveAsListButton.Text = "Save as List ..."
        Me.SaveAsListButton.UseVisualStyleBackColor = True
        '
        'ImportListButton2
        '
        Me.ImportListButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImportListButton2.Location = New System.Drawing.Point(423, 0)
        Me.ImportListButton2.Margin = New System.Windows.Forms.Padding(5)
        Me.ImportListButton2.Name = "ImportListButton2"
        Me.ImportListButton2.Size = New System.Drawing.Size(135, 31)
        Me.ImportListButton2.TabIndex = 3
        Me.ImportListButton2.Text = "Import ..."
        Me.ImportListButton2.UseVisualStyleBackColor = True
        '
        'HeadingUnderline3
        '
        Me.HeadingUnderline3.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingUnderline3.LabelText = "Chart"
        Me.HeadingUnderline3.Location = New System.Drawing.Point(0, 0)
        Me.HeadingUnderline3.Name = "HeadingUnderline3"
        Me.HeadingUnderline3.Size = New System.Drawing.Size(567, 21)
        Me.HeadingUnderline3.TabIndex = 0
        '
        'NamedListTab
        '
        Me.NamedListTab.Controls.Add(Me.NamedListPanel)
        Me.NamedListTab.Location = New System.Drawing.Point(4, 25)
        Me.NamedListTab.Name = "NamedListTab"
        Me.NamedListTab.Padding = New System.Windows.Forms.Padding(3)
        Me.NamedListTab.Size = New System.Drawing.Size(573, 451)
        Me.NamedListTab.TabIndex = 1
        Me.NamedListTab.Text = "Labels"
        Me.NamedListTab.UseVisualStyleBackColor = True
        '
        'NamedListPanel
        '
        Me.NamedListPanel.Controls.Add(Me.ListButtonsPanel)
        Me.NamedListPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.NamedListPanel.Location = New System.Drawing.Point(3, 3)
        Me.NamedListPanel.Name = "NamedListPanel"
        Me.NamedListPanel.Size = New System.Drawing.Size(567, 225)
        Me.NamedListPanel.TabIndex = 2
        '
        'ListButtonsPanel
        '
        Me.ListButtonsPanel.Controls.Add(Me.HeadingUnderline2)
        Me.ListButtonsPanel.Controls.Add(Me.ListLabel)
        Me.ListButtonsPanel.Controls.Add(Me.ImportListButton)
        Me.ListButtonsPanel.Controls.Add(Me.ListNamesBox)
        Me.ListButtonsPanel.Controls.Add(Me.NewListButton)
        Me.ListButtonsPanel.Controls.Add(Me.DeleteListButton)
        Me.ListButtonsPanel.Controls.Add(Me.EditListButton)
        Me.ListButtonsPanel.Controls.Add(Me.RenameListButton)
        Me.ListButtonsPanel.Controls.Add(Me.DuplicateListButton)
        Me.ListButtonsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListButtonsPanel.Location = New System.Drawing.Point(0, 0)
        Me.ListButtonsPanel.Name = "ListButtonsPanel"
        Me.ListButtonsPanel.Size = New System.Drawing.Size(567, 225)
        Me.ListButtonsPanel.TabIndex = 82
        '
        'HeadingUnderline2
        '
        Me.HeadingUnderline2.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingUnderline2.LabelText = "Labels"
        Me.HeadingUnderline2.Location = New System.Drawing.Point(0, 0)
        Me.HeadingUnderline2.Name = "HeadingUnderline2"
        Me.HeadingUnderline2.Size = New System.Drawing.Size(567, 21)
        Me.HeadingUnderline2.TabIndex = 81
        '
        'ListLabel
        '
        Me.ListLabel.AutoSize = True
        Me.ListLabel.Location = New System.Drawing.Point(7, 29)
        Me.ListLabel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ListLabel.Name = "ListLabel"
        Me.ListLabel.Size = New System.Drawing.Size(194, 16)
        Me.ListLabel.TabIndex = 1
        Me.ListLabel.Text = "The following labels will be used."
        '
        'ImportListButton
        '
        Me.ImportListButton.Location = New System.Drawing.Point(450, 84)
        Me.ImportListButton.Margin = New System.Windows.Forms.Padding(5)
        Me.ImportListButton.Name = "ImportListButton"
        Me.ImportListButton.Size = New System.Drawing.Size(93, 30)
        Me.ImportListButton.TabIndex = 6
        Me.ImportListButton.Text = "Import ..."
        Me.ImportListButton.UseVisualStyleBackColor = True
        '
        'ListNamesBox
        '
        Me.ListNamesBox.FormattingEnabled = True
        Me.ListNamesBox.ItemHeight = 16
        Me.ListNamesBox.Location = New System.Drawing.Point(10, 49)
        Me.ListNamesBox.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ListNamesBox.Name = "ListNamesBox"
        Me.ListNamesBox.ScrollAlwaysVisible = True
        Me.ListNamesBox.Size = New System.Drawing.Size(332, 164)
        Me.ListNamesBox.TabIndex = 2
        '
        'NewListButton
        '
        Me.NewListButton.Location = New System.Drawing.Point(351, 48)
        Me.NewListButton.Margin = New System.Windows.Forms.Padding(5)
        Me.NewListButton.Name = "NewListButton"
        Me.NewListButton.Size = New System.Drawing.Size(93, 30)
        Me.NewListButton.TabIndex = 3
        Me.NewListButton.Text = "Add ..."
        Me.NewListButton.UseVisualStyleBackColor = True
        '
        'DeleteListButton
        '
        Me.DeleteListButton.Location = New System.Drawing.Point(450, 48)
        Me.DeleteListButton.Margin = New System.Windows.Forms.Padding(5)
        Me.DeleteListButton.Name = "DeleteListButton"
        Me.DeleteListButton.Size = New System.Drawing.Size(93, 30)
        Me.DeleteListButton.TabIndex = 4
        Me.DeleteListButton.Text = "Remove"
        Me.DeleteListButton.UseVisualStyleBackColor = True
        '
        'EditListButton
        '
        Me.EditListButton.Location = New System.Drawing.Point(350, 131)
        Me.EditListButton.Margin = New System.Windows.Forms.Padding(5)
        Me.EditListButton.Name = "EditListButton"
        Me.EditListButton.Size = New System.Drawing.Size(193, 30)
        Me.EditListButton.TabIndex = 7
        Me.EditListButton.Text = "Edit Label"
        Me.EditListButton.UseVisualStyleBackColor = True
        '
        'RenameListButton
        '
        Me.RenameListButton.Location = New System.Drawing.Point(350, 168)
        Me.RenameListButton.Margin = New System.Windows.Forms.Padding(5)
        Me.RenameListButton.Name = "RenameListButton"
        Me.RenameListButton.Size = New System.Drawing.Size(193, 46)
        Me.RenameListButton.TabIndex = 8
        Me.RenameListButton.Text = "Rename ..."
        Me.RenameListButton.UseVisualStyleBackColor = True
        '
        'DuplicateListButton
        '
        Me.DuplicateListButton.Location = New System.Drawing.Point(351, 84)
        Me.DuplicateListButton.Margin = New System.Windows.Forms.Padding(5)
        Me.DuplicateListButton.Name = "DuplicateListButton"
        Me.DuplicateListButton.Size = New System.Drawing.Size(93, 30)
        Me.DuplicateListButton.TabIndex = 5
        Me.DuplicateListButton.Text = "Duplicate"
        Me.DuplicateListButton.UseVisualStyleBackColor = True
        '
        'FileTab
        '
        Me.FileTab.Controls.Add(Me.FilePanel)
        Me.FileTab.Location = New System.Drawing.Point(4, 25)
        Me.FileTab.Name = "FileTab"
        Me.FileTab.Padding = New System.Windows.Forms.Padding(3)
        Me.FileTab.Size = New System.Drawing.Size(573, 451)
        Me.FileTab.TabIndex = 2
        Me.FileTab.Text = "Other"
        Me.FileTab.UseVisualStyleBackColor = True
        '
        'FilePanel
        '
        Me.FilePanel.Controls.Add(Me.InfoLabel5)
        Me.FilePanel.Controls.Add(Me.InfoLabel6)
        Me.FilePanel.Controls.Add(Me.InfoLabel8)
        Me.FilePanel.Controls.Add(Me.FileNameOnlyRadio)
        Me.FilePanel.Controls.Add(Me.InfoLabel9)
        Me.FilePanel.Controls.Add(Me.FileBrowseButton)
        Me.FilePanel.Controls.Add(Me.HeadingUnderline1)
        Me.FilePanel.Controls.Add(Me.EditFileButton)
        Me.FilePanel.Controls.Add(Me.FilePreviewTextBox)
        Me.FilePanel.Controls.Add(Me.FilePreviewLabel)
        Me.FilePanel.Controls.Add(Me.FilePathTextBox)
        Me.FilePanel.Controls.Add(Me.FileNamePathRadio)
        Me.FilePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilePanel.Location = New System.Drawing.Point(3, 3)
        Me.FilePanel.Name = "FilePanel"
        Me.FilePanel.Size = New System.Drawing.Size(567, 445)
        Me.FilePanel.TabIndex = 2
        '
        'InfoLabel5
        '
        Me.InfoLabel5.AutoSize = True
        Me.InfoLabel5.Location = New System.Drawing.Point(30, 411)
        Me.InfoLabel5.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.InfoLabel5.Name = "InfoLabel5"
        Me.InfoLabel5.Size = New System.Drawing.Size(518, 48)
        Me.InfoLabel5.TabIndex = 79
        Me.InfoLabel5.Text = "The suffix is added to the end of the output file name."
        '
        'InfoLabel6
        '
        Me.InfoLabel6.AutoSize = True
        Me.InfoLabel6.Location = New System.Drawing.Point(30, 324)
        Me.InfoLabel6.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.InfoLabel6.Name = "InfoLabel6"
        Me.InfoLabel6.Size = New System.Drawing.Size(522, 48)
        Me.InfoLabel6.TabIndex = 78
        Me.InfoLabel6.Text = resources.GetString("InfoLabel6.Text")
        '
        'InfoLabel8
        '
        Me.InfoLabel8.ForeColor = System.Drawing.Color.Purple
        Me.InfoLabel8.Location = New System.Drawing.Point(310, 156)
        Me.InfoLabel8.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.InfoLabel8.Name = "InfoLabel8"
        Me.InfoLabel8.Size = New System.Drawing.Size(250, 136)
        Me.InfoLabel8.TabIndex = 77
        Me.InfoLabel8.Text = resources.GetString("InfoLabel8.Text")
        '
        'FileNameOnlyRadio
        '
        Me.FileNameOnlyRadio.AutoSize = True
        Me.FileNameOnlyRadio.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.FileNameOnlyRadio.Checked = True
        Me.FileNameOnlyRadio.Location = New System.Drawing.Point(10, 299)
        Me.FileNameOnlyRadio.Margin = New System.Windows.Forms.Padding(5)
        Me.FileNameOnlyRadio.MaximumSize = New System.Drawing.Size(435, 0)
        Me.FileNameOnlyRadio.Name = "FileNameOnlyRadio"
        Me.FileNameOnlyRadio.Size = New System.Drawing.Size(286, 20)
        Me.FileNameOnlyRadio.TabIndex = 5
        Me.FileNameOnlyRadio.TabStop = True
        Me.FileNameOnlyRadio.Text = "Subtitle"
        Me.FileNameOnlyRadio.UseVisualStyleBackColor = True
        '
        'InfoLabel9
        '
        Me.InfoLabel9.AutoSize = True
        Me.InfoLabel9.Location = New System.Drawing.Point(7, 29)
        Me.InfoLabel9.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.InfoLabel9.Name = "InfoLabel9"
        Me.InfoLabel9.Size = New System.Drawing.Size(140, 16)
        Me.InfoLabel9.TabIndex = 1
        Me.InfoLabel9.Text = "Place labels in left column (after table 2a header).  Place table subtitle point" & _
            "ed to by left column of values at base of table 2a."
        '
        'FileBrowseButton
        '
        Me.FileBrowseButton.Location = New System.Drawing.Point(310, 117)
        Me.FileBrowseButton.Margin = New System.Windows.Forms.Padding(5)
        Me.FileBrowseButton.Name = "FileBrowseButton"
        Me.FileBrowseButton.Size = New System.Drawing.Size(220, 30)
        Me.FileBrowseButton.TabIndex = 4
        Me.FileBrowseButton.Text = "<<NAME OF FONT GOES HERE>>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<<OF SELECTED OUTPUT>>"
        Me.FileBrowseButton.UseVisualStyleBackColor = True
        '
        'HeadingUnderline1
        '
        Me.HeadingUnderline1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingUnderline1.LabelText = "Other"
        Me.HeadingUnderline1.Location = New System.Drawing.Point(0, 0)
        Me.HeadingUnderline1.Name = "HeadingUnderline1"
        Me.HeadingUnderline1.Size = New System.Drawing.Size(567, 21)
        Me.HeadingUnderline1.TabIndex = 76
        '
        'EditFileButton
        '
        Me.EditFileButton.Location = New System.Drawing.Point(485, 47)
        Me.EditFileButton.Margin = New System.Windows.Forms.Padding(5)
        Me.EditFileButton.Name = "EditFileButton"
        Me.EditFileButton.Size = New System.Drawing.Size(75, 30)
        Me.EditFileButton.TabIndex = 2
        Me.EditFileButton.Text = "Color"
        Me.EditFileButton.UseVisualStyleBackColor = True
        '
        'FilePreviewTextBox
        '
        Me.FilePreviewTextBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FilePreviewTextBox.Cursor = System.Windows.Forms.Cursors.No
        Me.FilePreviewTextBox.Location = New System.Drawing.Point(10, 118)
        Me.FilePreviewTextBox.Margin = New System.Windows.Forms.Padding(5)
        Me.FilePreviewTextBox.Multiline = True
        Me.FilePreviewTextBox.Name = "FilePreviewTextBox"
        Me.FilePreviewTextBox.ReadOnly = True
        Me.FilePreviewTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.FilePreviewTextBox.Size = New System.Drawing.Size(290, 166)
        Me.FilePreviewTextBox.TabIndex = 3
        Me.FilePreviewTextBox.TabStop = False
        '
        'FilePreviewLabel
        '
        Me.FilePreviewLabel.AutoSize = True
        Me.FilePreviewLabel.Location = New System.Drawing.Point(7, 98)
        Me.FilePreviewLabel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.FilePreviewLabel.Name = "FilePreviewLabel"
        Me.FilePreviewLabel.Size = New System.Drawing.Size(58, 16)
        Me.FilePreviewLabel.TabIndex = 7
        Me.FilePreviewLabel.Text = "Preview"
        '
        'FilePathTextBox
        '
        Me.FilePathTextBox.BackColor = System.Drawing.Color.White
        Me.FilePathTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FilePathTextBox.Location = New System.Drawing.Point(10, 48)
        Me.FilePathTextBox.Margin = New System.Windows.Forms.Padding(5)
        Me.FilePathTextBox.Multiline = True
        Me.FilePathTextBox.Name = "FilePathTextBox"
        Me.FilePathTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.FilePathTextBox.Size = New System.Drawing.Size(465, 40)
        Me.FilePathTextBox.TabIndex = 1
        '
        'FileNamePathRadio
        '
        Me.FileNamePathRadio.AutoSize = True
        Me.FileNamePathRadio.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.FileNamePathRadio.Location = New System.Drawing.Point(11, 386)
        Me.FileNamePathRadio.Margin = New System.Windows.Forms.Padding(5)
        Me.FileNamePathRadio.Name = "FileNamePathRadio"
        Me.FileNamePathRadio.Size = New System.Drawing.Size(335, 20)
        Me.FileNamePathRadio.TabIndex = 6
        Me.FileNamePathRadio.Text = "File name suffix to add to end of run-specific name"
        Me.FileNamePathRadio.UseVisualStyleBackColor = True
        '
        'ValueLabelTypePanel
        '
        Me.ValueLabelTypePanel.Controls.Add(Me.InfoLabel2)
        Me.ValueLabelTypePanel.Controls.Add(Me.InfoLabel3)
        Me.ValueLabelTypePanel.Controls.Add(Me.InfoLabel4)
        Me.ValueLabelTypePanel.Controls.Add(Me.FileRadio)
        Me.ValueLabelTypePanel.Controls.Add(Me.NamedListRadio)
        Me.ValueLabelTypePanel.Controls.Add(Me.ListRadio)
        Me.ValueLabelTypePanel.Controls.Add(Me.InfoLabel1)
        Me.ValueLabelTypePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ValueLabelTypePanel.Location = New System.Drawing.Point(10, 10)
        Me.ValueLabelTypePanel.Name = "ValueLabelTypePanel"
        Me.ValueLabelTypePanel.Size = New System.Drawing.Size(581, 139)
        Me.ValueLabelTypePanel.TabIndex = 1
        '
        'InfoLabel2
        '
        Me.InfoLabel2.AutoSize = True
        Me.InfoLabel2.Location = New System.Drawing.Point(140, 100)
        Me.InfoLabel2.Margin = New System.Windows.Forms.Padding(5)
        Me.InfoLabel2.Name = "InfoLabel2"
        Me.InfoLabel2.Size = New System.Drawing.Size(371, 16)
        Me.InfoLabel2.TabIndex = 10
        Me.InfoLabel2.Text = "Table &subtitle to appear below the report title (table 2a/2b only)."
        '
        'InfoLabel3
        '
        Me.InfoLabel3.AutoSize = True
        Me.InfoLabel3.Location = New System.Drawing.Point(140, 58)
        Me.InfoLabel3.Margin = New System.Windows.Forms.Padding(5)
        Me.InfoLabel3.Name = "InfoLabel3"
        Me.InfoLabel3.Size = New System.Drawing.Size(429, 32)
        Me.InfoLabel3.TabIndex = 9
        Me.InfoLabel3.Text = "Place labels in left column (after table 2a header).  Place table subtitle point" & _
            "ed to by left column of values at base of table 2a."
        '
        'InfoLabel4
        '
        Me.InfoLabel4.AutoSize = True
        Me.InfoLabel4.Location = New System.Drawing.Point(140, 28)
        Me.InfoLabel4.Margin = New System.Windows.Forms.Padding(5)
        Me.InfoLabel4.Name = "InfoLabel4"
        Me.InfoLabel4.Size = New System.Drawing.Size(405, 16)
        Me.InfoLabel4.TabIndex = 8
        Me.InfoLabel4.Text = "A numeric column with labels will be used to determine the plotting order."
        '
        'FileRadio
        '
        Me.FileRadio.AutoSize = True
        Me.FileRadio.Location = New System.Drawing.Point(10, 98)
        Me.FileRadio.Margin = New System.Windows.Forms.Padding(5)
        Me.FileRadio.Name = "FileRadio"
        Me.FileRadio.Size = New System.Drawing.Size(49, 20)
        Me.FileRadio.TabIndex = 7
        Me.FileRadio.Text = "Other"
        Me.FileRadio.UseVisualStyleBackColor = True
        '
        'NamedListRadio
        '
        Me.NamedListRadio.AutoSize = True
        Me.NamedListRadio.Location = New System.Drawing.Point(10, 62)
        Me.NamedListRadio.Margin = New System.Windows.Forms.Padding(5)
        Me.NamedListRadio.Name = "NamedListRadio"
        Me.NamedListRadio.Size = New System.Drawing.Size(92, 20)
        Me.NamedListRadio.TabIndex = 6
        Me.NamedListRadio.Text = "Labels"
        Me.NamedListRadio.UseVisualStyleBackColor = True
        '
        'ListRadio
        '
        Me.ListRadio.AutoSize = True
        Me.ListRadio.Location = New System.Drawing.Point(10, 26)
        Me.ListRadio.Margin = New System.Windows.Forms.Padding(5)
        Me.ListRadio.Name = "ListRadio"
        Me.ListRadio.Size = New System.Drawing.Size(48, 20)
        Me.ListRadio.TabIndex = 5
        Me.ListRadio.Text = "Chart"
        Me.ListRadio.UseVisualStyleBackColor = True
        '
        'InfoLabel1
        '
        Me.InfoLabel1.AutoSize = True
        Me.InfoLabel1.Location = New System.Drawing.Point(-3, 0)
        Me.InfoLabel1.Margin = New System.Windows.Forms.Padding(5)
        Me.InfoLabel1.Name = "InfoLabel1"
        Me.InfoLabel1.Size = New System.Drawing.Size(165, 16)
        Me.InfoLabel1.TabIndex = 4
        Me.InfoLabel1.Text = "Sort &Plotting Order Using"
        '
        'TitlePanel
        '
        Me.TitlePanel.AutoSize = True
        Me.TitlePanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TitlePanel.Controls.Add(Me.VideoButton)
        Me.TitlePanel.Controls.Add(Me.TitleLabel)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = "TitlePanel"
        Me.TitlePanel.Size = New System.Drawing.Size(601, 46)
        Me.TitlePanel.TabIndex = 83
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.TitleLabel.ForeColor = System.Drawing.Color.DarkBlue
        Me.TitleLabel.Location = New System.Drawing.Point(6, 10)
        Me.TitleLabel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 15)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(117, 21)
        Me.TitleLabel.TabIndex = 152
        Me.TitleLabel.Text = "Value Labels"
        '
        'NavButtonsPanel
        '
        Me.NavButtonsPanel.Controls.Add(Me.OkButton)
        Me.NavButtonsPanel.Controls.Add(Me.CancelButton)
        Me.NavButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NavButtonsPanel.Location = New System.Drawing.Point(5, 692)
        Me.NavButtonsPanel.Name = "NavButtonsPanel"
        Me.NavButtonsPanel.Size = New System.Drawing.Size(603, 45)
        Me.NavButtonsPanel.TabIndex = 2
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.Location = New System.Drawing.Point(503, 5)
        Me.OkButton.Margin = New System.Windows.Forms.Padding(5)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(100, 35)
        Me.OkButton.TabIndex = 2
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(398, 5)
        Me.CancelButton.Margin = New System.Windows.Forms.Padding(5)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(100, 35)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'VideoButton
        '
        Me.VideoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VideoButton.BackColor = System.Drawing.Color.Transparent
        Me.VideoButton.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.VideoButton.FlatAppearance.BorderSize = 0
        Me.VideoButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.VideoButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.VideoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.VideoButton.Font = New System.Drawing.Font("Tahoma", 6.2!)
        Me.VideoButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.VideoButton.Image = Global.Charting.ImageResources.Video_Small
        Me.VideoButton.Location = New System.Drawing.Point(574, 1)
        Me.VideoButton.Name = "VideoButton"
        Me.VideoButton.Size = New System.Drawing.Size(26, 26)
        Me.VideoButton.TabIndex = 210
        Me.VideoButton.TabStop = False
        Me.VideoButton.Tag = ""
        Me.VideoButton.UseVisualStyleBackColor = True
        '
        'ValueLabelFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(613, 737)
        Me.Controls.Add(Me.FormBackPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ValueLabelFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Value Labels"
        Me.FormBackPanel.ResumeLayout(False)
        Me.BlueBorderPanel1.ResumeLayout(False)
        Me.PanelNC1.ResumeLayout(False)
        Me.PanelNC1.PerformLayout()
        Me.ControlsBackPanel.ResumeLayout(False)
        Me.SourceTabControl.ResumeLayout(False)
        Me.ListTab.ResumeLayout(False)
        Me.ListPanel.ResumeLayout(False)
        Me.PanelNC8.ResumeLayout(False)
        Me.PanelNC8.PerformLayout()
        Me.BlueBorderPanel2.ResumeLayout(False)
        CType(Me.SpreadControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.EditContextMenu.ResumeLayout(False)
        CType(Me.SpreadSheet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelNC16.ResumeLayout(False)
        Me.PanelNC16.PerformLayout()
        Me.PanelNC4.ResumeLayout(False)
        Me.NamedListTab.ResumeLayout(False)
        Me.NamedListPanel.ResumeLayout(False)
        Me.ListButtonsPanel.ResumeLayout(False)
        Me.ListButtonsPanel.PerformLayout()
        Me.FileTab.ResumeLayout(False)
        Me.FilePanel.ResumeLayout(False)
        Me.FilePanel.PerformLayout()
        Me.ValueLabelTypePanel.ResumeLayout(False)
        Me.ValueLabelTypePanel.PerformLayout()
        Me.TitlePanel.ResumeLayout(False)
        Me.TitlePanel.PerformLayout()
        Me.NavButtonsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace

Namespace Charting
    Partial Friend NotInheritable Class ImportForm
        Inherits System.Windows.Forms.Form

        '''<summary>
        '''Required method for Designer support - do not modify
        '''the contents of this method with the code editor.
        '''</summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim FpButton2 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
            Dim FpButton3 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
            Dim FpButton1 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportForm))
            Me.btnNext = New RENLEVO1.ButtonNC()
            Me.btnCancel = New RENLEVO1.ButtonNC()
            Me.pnlFormBack = New RENLEVO1.PanelFormBack()
            Me.PanelBlueBorder2 = New RENLEVO1.PanelBlueBorder()
            Me.pnlInstructions = New RENLEVO1.PanelLabelTop()
            Me.pnlFirstLine = New RENLEVO1.PanelHeadingUnderlineTop()
            Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
            Me.pnlEncoding = New RENLEVO1.PanelNC()
            Me.LabelNC1 = New RENLEVO1.LabelNC()
            Me.lblEncodingWarning = New RENLEVO1.LabelNC()
            Me.EncodingComboBox = New RENLEVO1.ComboBoxNC()
            Me.NoteFrame = New RENLEVO1.LabelNC()
            Me.ImportSpreadPanel = New RENLEVO1.PanelBlueBorder()
            Me.PreviewSpread = New FarPoint.Win.Spread.FpSpread()
            Me.PreviewSheet = New FarPoint.Win.Spread.SheetView()
            Me.pnlSelectColumns = New RENLEVO1.PanelNC()
            Me.RowHeaderButton = New RENLEVO1.ButtonNC()
            Me.Button_DoNotImportSelection = New RENLEVO1.ButtonNC()
            Me.cbShowAllCol = New RENLEVO1.CheckBoxNC()
            Me.pnlColumnNames = New RENLEVO1.PanelHeadingUnderlineTop()
            Me.Label11 = New RENLEVO1.LabelNC()
            Me.ButtonCopyOutputToOtherApp = New RENLEVO1.ButtonNC()
            Me.PanelProgressBar = New RENLEVO1.PanelNC()
            Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
            Me.Label10 = New RENLEVO1.LabelNC()
            Me.pnlPreview = New RENLEVO1.PanelHeadingUnderlineTop()
            Me.PanelBlueBorder1 = New RENLEVO1.PanelBlueBorder()
            Me.DataFileTextBox = New System.Windows.Forms.RichTextBox()
            Me.LineNumberPanel = New RENLEVO1.PanelNC()
            Me.LineNumberPicture = New System.Windows.Forms.PictureBox()
            Me.pnlSheets = New RENLEVO1.PanelNC()
            Me.TableListLabel = New RENLEVO1.LabelNC()
            Me.lstSheets = New RENLEVO1.ListBoxNC()
            Me.btnSelectAll = New RENLEVO1.ButtonNC()
            Me.btnViewData = New RENLEVO1.ButtonNC()
            Me.SheetCountBox = New RENLEVO1.LabelNC()
            Me.pnlTextOptions = New RENLEVO1.PanelHeadingUnderlineTop()
            Me.LinesPerObsBox = New RENLEVO1.ComboBoxNC()
            Me.VarNamesRowBox = New RENLEVO1.ComboBoxNC()
            Me.Label9 = New RENLEVO1.LabelNC()
            Me.Label13 = New RENLEVO1.LabelNC()
            Me.pnlFieldWidths = New RENLEVO1.PanelNC()
            Me.FixedFormatNoteLabel = New RENLEVO1.LabelNC()
            Me.Label3 = New RENLEVO1.LabelNC()
            Me.btnRefresh = New RENLEVO1.ButtonNC()
            Me.FixedFormatTextBox = New RENLEVO1.TextBoxNC()
            Me.pnlDelimiter = New RENLEVO1.PanelHeadingUnderlineTop()
            Me.Label1 = New RENLEVO1.LabelNC()
            Me.Delim4 = New RENLEVO1.RadioButtonNC()
            Me.Delim1 = New RENLEVO1.RadioButtonNC()
            Me.Delim0 = New RENLEVO1.RadioButtonNC()
            Me.Delim3 = New RENLEVO1.RadioButtonNC()
            Me.DelimOtherText = New RENLEVO1.TextBoxNC()
            Me.Delim2 = New RENLEVO1.RadioButtonNC()
            Me.Delim5 = New RENLEVO1.RadioButtonNC()
            Me.FileTypeFrame = New RENLEVO1.PanelHeadingUnderlineTop()
            Me.Label5 = New RENLEVO1.LabelNC()
            Me.RadioButtonDisplayData = New RENLEVO1.RadioButtonNC()
            Me.RadioButton2 = New RENLEVO1.RadioButtonNC()
            Me.Label6 = New RENLEVO1.LabelNC()
            Me.Label7 = New RENLEVO1.LabelNC()
            Me.pnlOptions = New RENLEVO1.PanelNC()
            Me.btnBack = New RENLEVO1.ButtonNC()
            Me.btnFinish = New RENLEVO1.ButtonNC()
            Me.pnlDataTypes = New RENLEVO1.PanelNC()
            Me.pnlMissingCodes = New RENLEVO1.PanelNC()
            Me.pnlLabelOptions = New RENLEVO1.PanelNC()
            Me.OptionsFrame = New RENLEVO1.PanelNC()
            Me.BrowsePanel = New RENLEVO1.PanelNC()
            Me.FixedByPositionFrame = New RENLEVO1.PanelNC()
            Me.FileFormatFrame = New RENLEVO1.PanelHeadingUnderlineTop()
            Me.OptionsPicture = New System.Windows.Forms.PictureBox()
            Me.GraphsBox = New RENLEVO1.LabelNC()
            Me.pnlFormBack.SuspendLayout()
            Me.PanelBlueBorder2.SuspendLayout()
            Me.pnlInstructions.SuspendLayout()
            Me.pnlFirstLine.SuspendLayout()
            Me.TableLayoutPanel1.SuspendLayout()
            Me.pnlEncoding.SuspendLayout()
            Me.ImportSpreadPanel.SuspendLayout()
            CType(Me.PreviewSpread, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PreviewSheet, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.pnlSelectColumns.SuspendLayout()
            Me.pnlColumnNames.SuspendLayout()
            Me.PanelProgressBar.SuspendLayout()
            Me.pnlPreview.SuspendLayout()
            Me.PanelBlueBorder1.SuspendLayout()
            Me.LineNumberPanel.SuspendLayout()
            CType(Me.LineNumberPicture, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.pnlSheets.SuspendLayout()
            Me.pnlTextOptions.SuspendLayout()
            Me.pnlFieldWidths.SuspendLayout()
            Me.pnlDelimiter.SuspendLayout()
            Me.FileTypeFrame.SuspendLayout()
            Me.pnlOptions.SuspendLayout()
            Me.SuspendLayout()
            '
            'FpButton2
            '
            FpButton2.BackColor = System.Drawing.SystemColors.Control
            FpButton2.Font = New System.Drawing.Font(StringTable2.GetText(186572), 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            FpButton2.ForeColor = System.Drawing.SystemColors.ControlText
            FpButton2.Name = StringTable2.GetText(185729)
            FpButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
            FpButton2.TextRotationAngle = 0.0R
            FpButton2.WordWrap = False
            '
            'FpButton3
            '
            FpButton3.Name = StringTable2.GetText(185841)
            FpButton3.TextRotationAngle = 0.0R
            FpButton3.WordWrap = False
            '
            'FpButton1
            '
            FpButton1.BackColor = System.Drawing.SystemColors.Control
            FpButton1.Font = New System.Drawing.Font(StringTable2.GetText(186572), 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            FpButton1.ForeColor = System.Drawing.SystemColors.ControlText
            FpButton1.Name = StringTable2.GetText(185900)
            FpButton1.RightToLeft = System.Windows.Forms.RightToLeft.No
            FpButton1.TextRotationAngle = 0.0R
            FpButton1.WordWrap = False
            '
            'btnNext
            '
            Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnNext.Location = New System.Drawing.Point(470, 5)
            Me.btnNext.Margin = New System.Windows.Forms.Padding(5)
            Me.btnNext.Name = StringTable2.GetText(272595)
            Me.btnNext.Size = New System.Drawing.Size(100, 35)
            Me.btnNext.TabIndex = 20
            Me.btnNext.Text = StringTable2.GetText(272610)
            Me.btnNext.UseVisualStyleBackColor = True
            '
            'btnCancel
            '
            Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnCancel.Location = New System.Drawing.Point(260, 5)
            Me.btnCancel.Margin = New System.Windows.Forms.Padding(5)
            Me.btnCancel.Name = StringTable2.GetText(5452)
            Me.btnCancel.Size = New System.Drawing.Size(100, 35)
            Me.btnCancel.TabIndex = 18
            Me.btnCancel.Text = StringTable2.GetText(44143)
            Me.btnCancel.UseVisualStyleBackColor = True
            '
            'pnlFormBack
            '
            Me.pnlFormBack.Controls.Add(Me.PanelBlueBorder2)
            Me.pnlFormBack.Controls.Add(Me.pnlOptions)
            Me.pnlFormBack.Location = New System.Drawing.Point(0, 0)
            Me.pnlFormBack.Name = StringTable2.GetText(182)
            Me.pnlFormBack.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
            Me.pnlFormBack.Size = New System.Drawing.Size(685, 1564)
            Me.pnlFormBack.TabIndex = 109
            '
            'PanelBlueBorder2
            '
            Me.PanelBlueBorder2.Controls.Add(Me.pnlInstructions)
            Me.PanelBlueBorder2.Location = New System.Drawing.Point(5, 5)
            Me.PanelBlueBorder2.Name = StringTable2.GetText(211)
            Me.PanelBlueBorder2.Padding = New System.Windows.Forms.Padding(1)
            Me.PanelBlueBorder2.Size = New System.Drawing.Size(675, 1514)
            Me.PanelBlueBorder2.TabIndex = 1
            '
            'pnlInstructions
            '
            Me.pnlInstructions.Controls.Add(Me.pnlFirstLine)
            Me.pnlInstructions.Controls.Add(Me.PanelProgressBar)
            Me.pnlInstructions.Controls.Add(Me.pnlPreview)
            Me.pnlInstructions.Controls.Add(Me.pnlSheets)
            Me.pnlInstructions.Controls.Add(Me.pnlTextOptions)
            Me.pnlInstructions.Controls.Add(Me.pnlFieldWidths)
            Me.pnlInstructions.Controls.Add(Me.pnlDelimiter)
            Me.pnlInstructions.Controls.Add(Me.FileTypeFrame)
            Me.pnlInstructions.LabelText = StringTable2.GetText(172407)
            Me.pnlInstructions.Location = New System.Drawing.Point(1, 1)
            Me.pnlInstructions.Name = StringTable2.GetText(172422)
            Me.pnlInstructions.Padding = New System.Windows.Forms.Padding(10, 0, 10, 10)
            Me.pnlInstructions.Size = New System.Drawing.Size(673, 1512)
            Me.pnlInstructions.TabIndex = 0
            '
            'pnlFirstLine
            '
            Me.pnlFirstLine.BackColor = System.Drawing.Color.Transparent
            Me.pnlFirstLine.Controls.Add(Me.TableLayoutPanel1)
            Me.pnlFirstLine.Dock = System.Windows.Forms.DockStyle.Fill
            Me.pnlFirstLine.LabelText = StringTable2.GetText(272625)
            Me.pnlFirstLine.Location = New System.Drawing.Point(11, 1011)
            Me.pnlFirstLine.Name = StringTable2.GetText(272700)
            Me.pnlFirstLine.Padding = New System.Windows.Forms.Padding(7, 5, 7, 0)
            Me.pnlFirstLine.Size = New System.Drawing.Size(651, 490)
            Me.pnlFirstLine.TabIndex = 7
            '
            'TableLayoutPanel1
            '
            Me.TableLayoutPanel1.ColumnCount = 1
            Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            Me.TableLayoutPanel1.Controls.Add(Me.pnlEncoding, 0, 2)
            Me.TableLayoutPanel1.Controls.Add(Me.NoteFrame, 0, 4)
            Me.TableLayoutPanel1.Controls.Add(Me.ImportSpreadPanel, 0, 1)
            Me.TableLayoutPanel1.Controls.Add(Me.pnlSelectColumns, 0, 3)
            Me.TableLayoutPanel1.Controls.Add(Me.pnlColumnNames, 0, 0)
            Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.TableLayoutPanel1.Location = New System.Drawing.Point(8, 24)
            Me.TableLayoutPanel1.Name = StringTable2.GetText(146965)
            Me.TableLayoutPanel1.RowCount = 5
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
            Me.TableLayoutPanel1.Size = New System.Drawing.Size(635, 465)
            Me.TableLayoutPanel1.TabIndex = 6
            '
            'pnlEncoding
            '
            Me.pnlEncoding.AutoSize = True
            Me.pnlEncoding.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
            Me.pnlEncoding.Controls.Add(Me.LabelNC1)
            Me.pnlEncoding.Controls.Add(Me.lblEncodingWarning)
            Me.pnlEncoding.Controls.Add(Me.EncodingComboBox)
            Me.pnlEncoding.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.pnlEncoding.Location = New System.Drawing.Point(3, 281)
            Me.pnlEncoding.Name = StringTable2.GetText(272729)
            Me.pnlEncoding.Size = New System.Drawing.Size(629, 28)
            Me.pnlEncoding.TabIndex = 22
            '
            'LabelNC1
            '
            Me.LabelNC1.AutoSize = True
            Me.LabelNC1.Location = New System.Drawing.Point(-2, 7)
            Me.LabelNC1.Name = StringTable2.GetText(500)
            Me.LabelNC1.Size = New System.Drawing.Size(132, 16)
            Me.LabelNC1.TabIndex = 110
            Me.LabelNC1.Text = StringTable2.GetText(272752)
            '
            'lblEncodingWarning
            '
            Me.lblEncodingWarning.AutoSize = True
            Me.lblEncodingWarning.ForeColor = System.Drawing.Color.Red
            Me.lblEncodingWarning.Location = New System.Drawing.Point(435, 7)
            Me.lblEncodingWarning.Name = StringTable2.GetText(272795)
            Me.lblEncodingWarning.Size = New System.Drawing.Size(152, 16)
            Me.lblEncodingWarning.TabIndex = 109
            Me.lblEncodingWarning.Text = StringTable2.GetText(272836)
            Me.lblEncodingWarning.Visible = False
            '
            'EncodingComboBox
            '
            Me.EncodingComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.EncodingComboBox.FormattingEnabled = True
            Me.EncodingComboBox.Location = New System.Drawing.Point(136, 4)
            Me.EncodingComboBox.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
            Me.EncodingComboBox.MaxDropDownItems = 16
            Me.EncodingComboBox.Name = StringTable2.GetText(272885)
            Me.EncodingComboBox.Size = New System.Drawing.Size(279, 24)
            Me.EncodingComboBox.TabIndex = 2
            '
            'NoteFrame
            '
            Me.NoteFrame.AutoSize = True
            Me.NoteFrame.Dock = System.Windows.Forms.DockStyle.Top
            Me.NoteFrame.Location = New System.Drawing.Point(0, 350)
            Me.NoteFrame.Margin = New System.Windows.Forms.Padding(0)
            Me.NoteFrame.Name = StringTable2.GetText(272914)
            Me.NoteFrame.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
            Me.NoteFrame.Size = New System.Drawing.Size(635, 115)
            Me.NoteFrame.TabIndex = 14
            Me.NoteFrame.Text = resources.GetString(StringTable2.GetText(272959))
            '
            'ImportSpreadPanel
            '
            Me.ImportSpreadPanel.Controls.Add(Me.PreviewSpread)
            Me.ImportSpreadPanel.Location = New System.Drawing.Point(4, 29)
            Me.ImportSpreadPanel.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
            Me.ImportSpreadPanel.Name = StringTable2.GetText(43652)
            Me.ImportSpreadPanel.Padding = New System.Windows.Forms.Padding(1)
            Me.ImportSpreadPanel.Size = New System.Drawing.Size(631, 249)
            Me.ImportSpreadPanel.TabIndex = 3
            '
            'PreviewSpread
            '
            Me.PreviewSpread.AccessibleDescription = StringTable2.GetText(273014)
            Me.PreviewSpread.AllowUndo = False
            Me.PreviewSpread.AllowUserZoom = False
            Me.PreviewSpread.AutoClipboard = False
            Me.PreviewSpread.BorderCollapse = CType(0, FarPoint.Win.Spread.BorderCollapse)
            Me.PreviewSpread.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.PreviewSpread.CellNoteIndicatorVisible = False
            Me.PreviewSpread.ClipboardOptions = CType(0, FarPoint.Win.Spread.ClipboardOptions)
            Me.PreviewSpread.ColumnSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.AsNeeded
            Me.PreviewSpread.Dock = System.Windows.Forms.DockStyle.Fill
            Me.PreviewSpread.EnableCrossSheetReference = False
            Me.PreviewSpread.Location = New System.Drawing.Point(1, 1)
            Me.PreviewSpread.Name = StringTable2.GetText(273089)
            Me.PreviewSpread.RowSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.AsNeeded
            Me.PreviewSpread.ScrollBarTrackPolicy = FarPoint.Win.Spread.ScrollBarTrackPolicy.Both
            Me.PreviewSpread.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Columns
            Me.PreviewSpread.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.PreviewSheet})
            Me.PreviewSpread.Size = New System.Drawing.Size(629, 247)
            Me.PreviewSpread.SuspendAnimations = True
            Me.PreviewSpread.TabIndex = MaxPreviewRows
            '
            'PreviewSheet
            '
            Me.PreviewSheet.Reset()
            Me.PreviewSheet.SheetName = StringTable2.GetText(120684)
            Me.PreviewSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
            Me.PreviewSheet.ColumnCount = 100
            Me.PreviewSheet.RowCount = 100
            Me.PreviewSheet.AutoCalculation = False
            Me.PreviewSheet.AutoUpdateNotes = False
            Me.PreviewSheet.ColumnFooter.Columns.Default.Resizable = True
            Me.PreviewSheet.ColumnHeader.Columns.Default.Resizable = True
            Me.PreviewSheet.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
            Me.PreviewSheet.ColumnHeader.DefaultStyle.Parent = StringTable2.GetText(185513)
            Me.PreviewSheet.ColumnHeader.DefaultStyle.Renderer = FpButton1
            Me.PreviewSheet.Columns.Default.Resizable = True
            Me.PreviewSheet.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
            Me.PreviewSheet.DefaultStyle.Parent = StringTable2.GetText(185698)
            Me.PreviewSheet.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            Me.PreviewSheet.RowHeader.Cells.Get(0, 0).Value = StringTable2.GetText(273110)
            Me.PreviewSheet.RowHeader.Cells.Get(1, 0).Value = StringTable2.GetText(260864)
            Me.PreviewSheet.RowHeader.Cells.Get(2, 0).Value = StringTable2.GetText(28068)
            Me.PreviewSheet.RowHeader.Cells.Get(3, 0).Value = StringTable2.GetText(20294)
            Me.PreviewSheet.RowHeader.Cells.Get(4, 0).Value = StringTable2.GetText(20300)
            Me.PreviewSheet.RowHeader.Columns.Default.Resizable = False
            Me.PreviewSheet.RowHeader.Columns.Get(0).Width = 103.0!
            Me.PreviewSheet.RowHeader.Rows.Default.Resizable = False
            Me.PreviewSheet.Rows.Default.Resizable = False
            Me.PreviewSheet.Rows.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
            Me.PreviewSheet.Rows.Get(0).Label = StringTable2.GetText(273110)
            Me.PreviewSheet.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
            Me.PreviewSheet.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Column
            Me.PreviewSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
            '
            'pnlSelectColumns
            '
            Me.pnlSelectColumns.AutoSize = True
            Me.pnlSelectColumns.BackColor = System.Drawing.Color.Transparent
            Me.pnlSelectColumns.Controls.Add(Me.RowHeaderButton)
            Me.pnlSelectColumns.Controls.Add(Me.Button_DoNotImportSelection)
            Me.pnlSelectColumns.Controls.Add(Me.cbShowAllCol)
            Me.pnlSelectColumns.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.pnlSelectColumns.Location = New System.Drawing.Point(3, 315)
            Me.pnlSelectColumns.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
            Me.pnlSelectColumns.Name = StringTable2.GetText(273125)
            Me.pnlSelectColumns.Size = New System.Drawing.Size(632, 32)
            Me.pnlSelectColumns.TabIndex = 3
            '
            'RowHeaderButton
            '
            Me.RowHeaderButton.Location = New System.Drawing.Point(0, 0)
            Me.RowHeaderButton.Name = StringTable2.GetText(273152)
            Me.RowHeaderButton.Size = New System.Drawing.Size(215, 29)
            Me.RowHeaderButton.TabIndex = 1
            Me.RowHeaderButton.Text = StringTable2.GetText(273197)
            Me.RowHeaderButton.UseVisualStyleBackColor = True
            '
            'Button_DoNotImportSelection
            '
            Me.Button_DoNotImportSelection.Location = New System.Drawing.Point(218, 0)
            Me.Button_DoNotImportSelection.Name = StringTable2.GetText(273244)
            Me.Button_DoNotImportSelection.Size = New System.Drawing.Size(215, 29)
            Me.Button_DoNotImportSelection.TabIndex = 2
            Me.Button_DoNotImportSelection.Text = StringTable2.GetText(273299)
            Me.Button_DoNotImportSelection.UseVisualStyleBackColor = True
            '
            'cbShowAllCol
            '
            Me.cbShowAllCol.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cbShowAllCol.AutoSize = True
            Me.cbShowAllCol.Location = New System.Drawing.Point(451, 0)
            Me.cbShowAllCol.Name = StringTable2.GetText(273360)
            Me.cbShowAllCol.Size = New System.Drawing.Size(187, 20)
            Me.cbShowAllCol.TabIndex = 3
            Me.cbShowAllCol.Text = StringTable2.GetText(273413)
            Me.cbShowAllCol.UseVisualStyleBackColor = True
            '
            'pnlColumnNames
            '
            Me.pnlColumnNames.AutoSize = True
            Me.pnlColumnNames.Controls.Add(Me.Label11)
            Me.pnlColumnNames.Controls.Add(Me.ButtonCopyOutputToOtherApp)
            Me.pnlColumnNames.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlColumnNames.Location = New System.Drawing.Point(3, 0)
            Me.pnlColumnNames.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
            Me.pnlColumnNames.Name = StringTable2.GetText(273464)
            Me.pnlColumnNames.Size = New System.Drawing.Size(632, 29)
            Me.pnlColumnNames.TabIndex = 1
            '
            'Label11
            '
            Me.Label11.AutoSize = True
            Me.Label11.Location = New System.Drawing.Point(0, 9)
            Me.Label11.Margin = New System.Windows.Forms.Padding(0)
            Me.Label11.Name = StringTable2.GetText(273513)
            Me.Label11.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
            Me.Label11.Size = New System.Drawing.Size(402, 19)
            Me.Label11.TabIndex = 4
            Me.Label11.Text = StringTable2.GetText(273562)
            '
            'ButtonCopyOutputToOtherApp
            '
            Me.ButtonCopyOutputToOtherApp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ButtonCopyOutputToOtherApp.Location = New System.Drawing.Point(504, 0)
            Me.ButtonCopyOutputToOtherApp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
            Me.ButtonCopyOutputToOtherApp.Name = StringTable2.GetText(273696)
            Me.ButtonCopyOutputToOtherApp.Size = New System.Drawing.Size(128, 29)
            Me.ButtonCopyOutputToOtherApp.TabIndex = 12
            Me.ButtonCopyOutputToOtherApp.Text = StringTable2.GetText(273737)
            Me.ButtonCopyOutputToOtherApp.UseVisualStyleBackColor = True
            '
            'PanelProgressBar
            '
            Me.PanelProgressBar.Controls.Add(Me.ProgressBar1)
            Me.PanelProgressBar.Controls.Add(Me.Label10)
            Me.PanelProgressBar.Dock = System.Windows.Forms.DockStyle.Top
            Me.PanelProgressBar.Location = New System.Drawing.Point(11, 913)
            Me.PanelProgressBar.Name = StringTable2.GetText(273774)
            Me.PanelProgressBar.Size = New System.Drawing.Size(651, 98)
            Me.PanelProgressBar.TabIndex = 8
            '
            'ProgressBar1
            '
            Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ProgressBar1.Location = New System.Drawing.Point(13, 48)
            Me.ProgressBar1.MarqueeAnimationSpeed = MaxPreviewRows
            Me.ProgressBar1.Name = StringTable2.GetText(273797)
            Me.ProgressBar1.Size = New System.Drawing.Size(624, 30)
            Me.ProgressBar1.Step = 20
            Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
            Me.ProgressBar1.TabIndex = 2
            '
            'Label10
            '
            Me.Label10.AutoSize = True
            Me.Label10.Location = New System.Drawing.Point(10, 18)
            Me.Label10.Name = StringTable2.GetText(273822)
            Me.Label10.Size = New System.Drawing.Size(84, 16)
            Me.Label10.TabIndex = 0
            Me.Label10.Text = StringTable2.GetText(273863)
            '
            'pnlPreview
            '
            Me.pnlPreview.BackColor = System.Drawing.Color.White
            Me.pnlPreview.Controls.Add(Me.PanelBlueBorder1)
            Me.pnlPreview.Controls.Add(Me.LineNumberPanel)
            Me.pnlPreview.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlPreview.LabelText = StringTable2.GetText(273892)
            Me.pnlPreview.Location = New System.Drawing.Point(11, 713)
            Me.pnlPreview.Name = StringTable2.GetText(273967)
            Me.pnlPreview.Padding = New System.Windows.Forms.Padding(0, 4, 10, 10)
            Me.pnlPreview.Size = New System.Drawing.Size(651, 200)
            Me.pnlPreview.TabIndex = 6
            '
            'PanelBlueBorder1
            '
            Me.PanelBlueBorder1.Controls.Add(Me.DataFileTextBox)
            Me.PanelBlueBorder1.Location = New System.Drawing.Point(30, 23)
            Me.PanelBlueBorder1.Name = StringTable2.GetText(7021)
            Me.PanelBlueBorder1.Padding = New System.Windows.Forms.Padding(1)
            Me.PanelBlueBorder1.Size = New System.Drawing.Size(610, 166)
            Me.PanelBlueBorder1.TabIndex = 103
            '
            'DataFileTextBox
            '
            Me.DataFileTextBox.BackColor = System.Drawing.Color.White
            Me.DataFileTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.DataFileTextBox.Cursor = System.Windows.Forms.Cursors.Default
            Me.DataFileTextBox.DetectUrls = False
            Me.DataFileTextBox.Dock = System.Windows.Forms.DockStyle.Fill
            Me.DataFileTextBox.Font = New System.Drawing.Font(StringTable2.GetText(273990), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.DataFileTextBox.Location = New System.Drawing.Point(1, 1)
            Me.DataFileTextBox.Name = StringTable2.GetText(274013)
            Me.DataFileTextBox.ReadOnly = True
            Me.DataFileTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth
            Me.DataFileTextBox.Size = New System.Drawing.Size(608, 164)
            Me.DataFileTextBox.TabIndex = 101
            Me.DataFileTextBox.Text = ""
            Me.DataFileTextBox.WordWrap = False
            '
            'LineNumberPanel
            '
            Me.LineNumberPanel.Controls.Add(Me.LineNumberPicture)
            Me.LineNumberPanel.Dock = System.Windows.Forms.DockStyle.Left
            Me.LineNumberPanel.Location = New System.Drawing.Point(1, 23)
            Me.LineNumberPanel.Name = StringTable2.GetText(244)
            Me.LineNumberPanel.Padding = New System.Windows.Forms.Padding(0, 1, 0, 21)
            Me.LineNumberPanel.Size = New System.Drawing.Size(29, 166)
            Me.LineNumberPanel.TabIndex = 105
            '
            'LineNumberPicture
            '
            Me.LineNumberPicture.BackColor = System.Drawing.Color.Transparent
            Me.LineNumberPicture.Dock = System.Windows.Forms.DockStyle.Fill
            Me.LineNumberPicture.Location = New System.Drawing.Point(0, 1)
            Me.LineNumberPicture.Name = StringTable2.GetText(274038)
            Me.LineNumberPicture.Size = New System.Drawing.Size(29, 144)
            Me.LineNumberPicture.TabIndex = 102
            Me.LineNumberPicture.TabStop = False
            '
            'pnlSheets
            '
            Me.pnlSheets.AutoSize = True
            Me.pnlSheets.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
            Me.pnlSheets.Controls.Add(Me.TableListLabel)
            Me.pnlSheets.Controls.Add(Me.lstSheets)
            Me.pnlSheets.Controls.Add(Me.btnSelectAll)
            Me.pnlSheets.Controls.Add(Me.btnViewData)
            Me.pnlSheets.Controls.Add(Me.SheetCountBox)
            Me.pnlSheets.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlSheets.Location = New System.Drawing.Point(11, 514)
            Me.pnlSheets.Name = StringTable2.GetText(274063)
            Me.pnlSheets.Size = New System.Drawing.Size(651, 199)
            Me.pnlSheets.TabIndex = 5
            '
            'TableListLabel
            '
            Me.TableListLabel.AutoSize = True
            Me.TableListLabel.Location = New System.Drawing.Point(-3, 11)
            Me.TableListLabel.Margin = New System.Windows.Forms.Padding(5)
            Me.TableListLabel.Name = StringTable2.GetText(45452)
            Me.TableListLabel.Size = New System.Drawing.Size(152, 16)
            Me.TableListLabel.TabIndex = 0
            Me.TableListLabel.Text = StringTable2.GetText(274080)
            '
            'lstSheets
            '
            Me.lstSheets.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lstSheets.FormattingEnabled = True
            Me.lstSheets.HorizontalScrollbar = True
            Me.lstSheets.ItemHeight = 16
            Me.lstSheets.Location = New System.Drawing.Point(0, 31)
            Me.lstSheets.Margin = New System.Windows.Forms.Padding(5, 5, 5, 15)
            Me.lstSheets.MultiColumn = True
            Me.lstSheets.Name = StringTable2.GetText(274133)
            Me.lstSheets.Size = New System.Drawing.Size(643, 116)
            Me.lstSheets.TabIndex = 1
            '
            'btnSelectAll
            '
            Me.btnSelectAll.Location = New System.Drawing.Point(0, 153)
            Me.btnSelectAll.Margin = New System.Windows.Forms.Padding(5)
            Me.btnSelectAll.Name = StringTable2.GetText(274152)
            Me.btnSelectAll.Size = New System.Drawing.Size(162, 29)
            Me.btnSelectAll.TabIndex = 106
            Me.btnSelectAll.Text = StringTable2.GetText(274183)
            Me.btnSelectAll.UseVisualStyleBackColor = True
            '
            'btnViewData
            '
            Me.btnViewData.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnViewData.Location = New System.Drawing.Point(540, 1)
            Me.btnViewData.Margin = New System.Windows.Forms.Padding(5)
            Me.btnViewData.Name = StringTable2.GetText(274222)
            Me.btnViewData.Size = New System.Drawing.Size(104, 30)
            Me.btnViewData.TabIndex = 2
            Me.btnViewData.Text = StringTable2.GetText(274247)
            Me.btnViewData.UseVisualStyleBackColor = True
            '
            'SheetCountBox
            '
            Me.SheetCountBox.AutoSize = True
            Me.SheetCountBox.Location = New System.Drawing.Point(169, 152)
            Me.SheetCountBox.Margin = New System.Windows.Forms.Padding(5, 5, 5, 15)
            Me.SheetCountBox.MaximumSize = New System.Drawing.Size(450, 0)
            Me.SheetCountBox.Name = StringTable2.GetText(14192)
            Me.SheetCountBox.Size = New System.Drawing.Size(450, 32)
            Me.SheetCountBox.TabIndex = 105
            Me.SheetCountBox.Text = StringTable2.GetText(274270)
            '
            'pnlTextOptions
            '
            Me.pnlTextOptions.BackColor = System.Drawing.Color.Transparent
            Me.pnlTextOptions.Controls.Add(Me.LinesPerObsBox)
            Me.pnlTextOptions.Controls.Add(Me.VarNamesRowBox)
            Me.pnlTextOptions.Controls.Add(Me.Label9)
            Me.pnlTextOptions.Controls.Add(Me.Label13)
            Me.pnlTextOptions.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlTextOptions.LabelText = StringTable2.GetText(172932)
            Me.pnlTextOptions.Location = New System.Drawing.Point(11, 406)
            Me.pnlTextOptions.Name = StringTable2.GetText(274482)
            Me.pnlTextOptions.Size = New System.Drawing.Size(651, 108)
            Me.pnlTextOptions.TabIndex = 4
            '
            'LinesPerObsBox
            '
            Me.LinesPerObsBox.FormattingEnabled = True
            Me.LinesPerObsBox.Items.AddRange(New Object() {StringTable2.GetText(28068), StringTable2.GetText(20294), StringTable2.GetText(20300), StringTable2.GetText(28071), StringTable2.GetText(20303), StringTable2.GetText(28074), StringTable2.GetText(28077), StringTable2.GetText(20306), StringTable2.GetText(91437), StringTable2.GetText(20309), StringTable2.GetText(91445), StringTable2.GetText(5600)})
            Me.LinesPerObsBox.Location = New System.Drawing.Point(241, 29)
            Me.LinesPerObsBox.Margin = New System.Windows.Forms.Padding(5)
            Me.LinesPerObsBox.Name = StringTable2.GetText(274509)
            Me.LinesPerObsBox.Size = New System.Drawing.Size(128, 24)
            Me.LinesPerObsBox.TabIndex = 3
            Me.LinesPerObsBox.Text = StringTable2.GetText(28068)
            '
            'VarNamesRowBox
            '
            Me.VarNamesRowBox.FormattingEnabled = True
            Me.VarNamesRowBox.Items.AddRange(New Object() {StringTable2.GetText(152145), StringTable2.GetText(28068), StringTable2.GetText(20294), StringTable2.GetText(20300), StringTable2.GetText(28071), StringTable2.GetText(20303), StringTable2.GetText(28074), StringTable2.GetText(28077), StringTable2.GetText(20306), StringTable2.GetText(91437), StringTable2.GetText(20309), StringTable2.GetText(91445), StringTable2.GetText(5600)})
            Me.VarNamesRowBox.Location = New System.Drawing.Point(241, 63)
            Me.VarNamesRowBox.Margin = New System.Windows.Forms.Padding(5)
            Me.VarNamesRowBox.Name = StringTable2.GetText(274538)
            Me.VarNamesRowBox.Size = New System.Drawing.Size(128, 24)
            Me.VarNamesRowBox.TabIndex = 5
            Me.VarNamesRowBox.Text = StringTable2.GetText(152145)
            '
            'Label9
            '
            Me.Label9.AutoSize = True
            Me.Label9.Location = New System.Drawing.Point(5, 32)
            Me.Label9.Margin = New System.Windows.Forms.Padding(5)
            Me.Label9.Name = StringTable2.GetText(45106)
            Me.Label9.Size = New System.Drawing.Size(173, 16)
            Me.Label9.TabIndex = 2
            Me.Label9.Text = StringTable2.GetText(274567)
            '
            'Label13
            '
            Me.Label13.AutoSize = True
            Me.Label13.Location = New System.Drawing.Point(5, 66)
            Me.Label13.Margin = New System.Windows.Forms.Padding(5)
            Me.Label13.Name = StringTable2.GetText(45142)
            Me.Label13.Size = New System.Drawing.Size(207, 16)
            Me.Label13.TabIndex = 4
            Me.Label13.Text = StringTable2.GetText(274624)
            '
            'pnlFieldWidths
            '
            Me.pnlFieldWidths.AutoSize = True
            Me.pnlFieldWidths.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
            Me.pnlFieldWidths.BackColor = System.Drawing.Color.Transparent
            Me.pnlFieldWidths.Controls.Add(Me.FixedFormatNoteLabel)
            Me.pnlFieldWidths.Controls.Add(Me.Label3)
            Me.pnlFieldWidths.Controls.Add(Me.btnRefresh)
            Me.pnlFieldWidths.Controls.Add(Me.FixedFormatTextBox)
            Me.pnlFieldWidths.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlFieldWidths.Location = New System.Drawing.Point(11, 262)
            Me.pnlFieldWidths.Name = StringTable2.GetText(173568)
            Me.pnlFieldWidths.Size = New System.Drawing.Size(651, 144)
            Me.pnlFieldWidths.TabIndex = 3
            '
            'FixedFormatNoteLabel
            '
            Me.FixedFormatNoteLabel.AutoSize = True
            Me.FixedFormatNoteLabel.Location = New System.Drawing.Point(169, 110)
            Me.FixedFormatNoteLabel.Margin = New System.Windows.Forms.Padding(5, 5, 5, 15)
            Me.FixedFormatNoteLabel.MaximumSize = New System.Drawing.Size(470, 0)
            Me.FixedFormatNoteLabel.MinimumSize = New System.Drawing.Size(470, 0)
            Me.FixedFormatNoteLabel.Name = StringTable2.GetText(173758)
            Me.FixedFormatNoteLabel.Size = New System.Drawing.Size(470, 16)
            Me.FixedFormatNoteLabel.TabIndex = 104
            Me.FixedFormatNoteLabel.Text = StringTable2.GetText(173793)
            '
            'Label3
            '
            Me.Label3.AutoSize = True
            Me.Label3.Location = New System.Drawing.Point(-3, 0)
            Me.Label3.Margin = New System.Windows.Forms.Padding(5)
            Me.Label3.Name = StringTable2.GetText(41447)
            Me.Label3.Size = New System.Drawing.Size(273, 16)
            Me.Label3.TabIndex = 0
            Me.Label3.Text = StringTable2.GetText(274689)
            '
            'btnRefresh
            '
            Me.btnRefresh.Location = New System.Drawing.Point(-1, 110)
            Me.btnRefresh.Margin = New System.Windows.Forms.Padding(5)
            Me.btnRefresh.Name = StringTable2.GetText(274790)
            Me.btnRefresh.Size = New System.Drawing.Size(162, 29)
            Me.btnRefresh.TabIndex = 2
            Me.btnRefresh.Text = StringTable2.GetText(274183)
            Me.btnRefresh.UseVisualStyleBackColor = True
            '
            'FixedFormatTextBox
            '
            Me.FixedFormatTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.FixedFormatTextBox.Location = New System.Drawing.Point(0, 20)
            Me.FixedFormatTextBox.Margin = New System.Windows.Forms.Padding(5)
            Me.FixedFormatTextBox.Multiline = True
            Me.FixedFormatTextBox.Name = StringTable2.GetText(274819)
            Me.FixedFormatTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            Me.FixedFormatTextBox.Size = New System.Drawing.Size(650, 80)
            Me.FixedFormatTextBox.TabIndex = 1
            Me.FixedFormatTextBox.Text = StringTable2.GetText(274838)
            '
            'pnlDelimiter
            '
            Me.pnlDelimiter.BackColor = System.Drawing.Color.Transparent
            Me.pnlDelimiter.Controls.Add(Me.Label1)
            Me.pnlDelimiter.Controls.Add(Me.Delim4)
            Me.pnlDelimiter.Controls.Add(Me.Delim1)
            Me.pnlDelimiter.Controls.Add(Me.Delim0)
            Me.pnlDelimiter.Controls.Add(Me.Delim3)
            Me.pnlDelimiter.Controls.Add(Me.DelimOtherText)
            Me.pnlDelimiter.Controls.Add(Me.Delim2)
            Me.pnlDelimiter.Controls.Add(Me.Delim5)
            Me.pnlDelimiter.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlDelimiter.Location = New System.Drawing.Point(11, 141)
            Me.pnlDelimiter.Name = StringTable2.GetText(173852)
            Me.pnlDelimiter.Size = New System.Drawing.Size(651, 121)
            Me.pnlDelimiter.TabIndex = 2
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.Location = New System.Drawing.Point(-3, 0)
            Me.Label1.Margin = New System.Windows.Forms.Padding(5)
            Me.Label1.Name = StringTable2.GetText(45374)
            Me.Label1.Size = New System.Drawing.Size(350, 16)
            Me.Label1.TabIndex = 101
            Me.Label1.Text = StringTable2.GetText(274853)
            '
            'Delim4
            '
            Me.Delim4.AutoSize = True
            Me.Delim4.Location = New System.Drawing.Point(124, 26)
            Me.Delim4.Margin = New System.Windows.Forms.Padding(5)
            Me.Delim4.Name = StringTable2.GetText(274978)
            Me.Delim4.Size = New System.Drawing.Size(102, 20)
            Me.Delim4.TabIndex = 3
            Me.Delim4.Text = StringTable2.GetText(275001)
            Me.Delim4.UseVisualStyleBackColor = True
            '
            'Delim1
            '
            Me.Delim1.AutoSize = True
            Me.Delim1.Location = New System.Drawing.Point(20, 53)
            Me.Delim1.Margin = New System.Windows.Forms.Padding(5)
            Me.Delim1.Name = StringTable2.GetText(174196)
            Me.Delim1.Size = New System.Drawing.Size(51, 20)
            Me.Delim1.TabIndex = 1
            Me.Delim1.Text = StringTable2.GetText(174209)
            Me.Delim1.UseVisualStyleBackColor = True
            '
            'Delim0
            '
            Me.Delim0.AutoSize = True
            Me.Delim0.Checked = True
            Me.Delim0.Location = New System.Drawing.Point(20, 26)
            Me.Delim0.Margin = New System.Windows.Forms.Padding(5)
            Me.Delim0.Name = StringTable2.GetText(174029)
            Me.Delim0.Size = New System.Drawing.Size(73, 20)
            Me.Delim0.TabIndex = 0
            Me.Delim0.TabStop = True
            Me.Delim0.Text = StringTable2.GetText(174046)
            Me.Delim0.UseVisualStyleBackColor = True
            '
            'Delim3
            '
            Me.Delim3.AutoSize = True
            Me.Delim3.Location = New System.Drawing.Point(20, 80)
            Me.Delim3.Margin = New System.Windows.Forms.Padding(5)
            Me.Delim3.Name = StringTable2.GetText(174105)
            Me.Delim3.Size = New System.Drawing.Size(64, 20)
            Me.Delim3.TabIndex = 2
            Me.Delim3.Text = StringTable2.GetText(174122)
            Me.Delim3.UseVisualStyleBackColor = True
            '
            'DelimOtherText
            '
            Me.DelimOtherText.Location = New System.Drawing.Point(199, 79)
            Me.DelimOtherText.Margin = New System.Windows.Forms.Padding(5)
            Me.DelimOtherText.Name = StringTable2.GetText(275026)
            Me.DelimOtherText.Size = New System.Drawing.Size(49, 24)
            Me.DelimOtherText.TabIndex = 6
            '
            'Delim2
            '
            Me.Delim2.AutoSize = True
            Me.Delim2.Location = New System.Drawing.Point(124, 80)
            Me.Delim2.Margin = New System.Windows.Forms.Padding(5)
            Me.Delim2.Name = StringTable2.GetText(174164)
            Me.Delim2.Size = New System.Drawing.Size(66, 20)
            Me.Delim2.TabIndex = 5
            Me.Delim2.Text = StringTable2.GetText(275061)
            Me.Delim2.UseVisualStyleBackColor = True
            '
            'Delim5
            '
            Me.Delim5.AutoSize = True
            Me.Delim5.Location = New System.Drawing.Point(124, 53)
            Me.Delim5.Margin = New System.Windows.Forms.Padding(5)
            Me.Delim5.Name = StringTable2.GetText(174059)
            Me.Delim5.Size = New System.Drawing.Size(88, 20)
            Me.Delim5.TabIndex = 4
            Me.Delim5.Text = StringTable2.GetText(174084)
            Me.Delim5.UseVisualStyleBackColor = True
            '
            'FileTypeFrame
            '
            Me.FileTypeFrame.BackColor = System.Drawing.Color.Transparent
            Me.FileTypeFrame.Controls.Add(Me.Label5)
            Me.FileTypeFrame.Controls.Add(Me.RadioButtonDisplayData)
            Me.FileTypeFrame.Controls.Add(Me.RadioButton2)
            Me.FileTypeFrame.Controls.Add(Me.Label6)
            Me.FileTypeFrame.Controls.Add(Me.Label7)
            Me.FileTypeFrame.Dock = System.Windows.Forms.DockStyle.Top
            Me.FileTypeFrame.Location = New System.Drawing.Point(11, 44)
            Me.FileTypeFrame.Name = StringTable2.GetText(275076)
            Me.FileTypeFrame.Size = New System.Drawing.Size(651, 97)
            Me.FileTypeFrame.TabIndex = 1
            '
            'Label5
            '
            Me.Label5.AutoSize = True
            Me.Label5.Location = New System.Drawing.Point(-3, 0)
            Me.Label5.Margin = New System.Windows.Forms.Padding(5)
            Me.Label5.Name = StringTable2.GetText(45340)
            Me.Label5.Size = New System.Drawing.Size(287, 16)
            Me.Label5.TabIndex = 2
            Me.Label5.Text = StringTable2.GetText(275099)
            '
            'RadioButtonDisplayData
            '
            Me.RadioButtonDisplayData.AutoSize = True
            Me.RadioButtonDisplayData.Checked = True
            Me.RadioButtonDisplayData.Location = New System.Drawing.Point(20, 26)
            Me.RadioButtonDisplayData.Margin = New System.Windows.Forms.Padding(5)
            Me.RadioButtonDisplayData.Name = StringTable2.GetText(275202)
            Me.RadioButtonDisplayData.Size = New System.Drawing.Size(82, 20)
            Me.RadioButtonDisplayData.TabIndex = 0
            Me.RadioButtonDisplayData.TabStop = True
            Me.RadioButtonDisplayData.Text = StringTable2.GetText(275227)
            Me.RadioButtonDisplayData.UseVisualStyleBackColor = True
            '
            'RadioButton2
            '
            Me.RadioButton2.AutoSize = True
            Me.RadioButton2.Location = New System.Drawing.Point(20, 53)
            Me.RadioButton2.Margin = New System.Windows.Forms.Padding(5)
            Me.RadioButton2.Name = StringTable2.GetText(275248)
            Me.RadioButton2.Size = New System.Drawing.Size(96, 20)
            Me.RadioButton2.TabIndex = 1
            Me.RadioButton2.Text = StringTable2.GetText(275275)
            Me.RadioButton2.UseVisualStyleBackColor = True
            '
            'Label6
            '
            Me.Label6.AutoSize = True
            Me.Label6.Location = New System.Drawing.Point(133, 55)
            Me.Label6.Margin = New System.Windows.Forms.Padding(5)
            Me.Label6.Name = StringTable2.GetText(10851)
            Me.Label6.Size = New System.Drawing.Size(381, 16)
            Me.Label6.TabIndex = 5
            Me.Label6.Text = StringTable2.GetText(275300)
            '
            'Label7
            '
            Me.Label7.AutoSize = True
            Me.Label7.Location = New System.Drawing.Point(133, 28)
            Me.Label7.Margin = New System.Windows.Forms.Padding(5)
            Me.Label7.Name = StringTable2.GetText(11564)
            Me.Label7.Size = New System.Drawing.Size(378, 16)
            Me.Label7.TabIndex = 6
            Me.Label7.Text = StringTable2.GetText(275430)
            '
            'pnlOptions
            '
            Me.pnlOptions.Controls.Add(Me.btnCancel)
            Me.pnlOptions.Controls.Add(Me.btnBack)
            Me.pnlOptions.Controls.Add(Me.btnNext)
            Me.pnlOptions.Controls.Add(Me.btnFinish)
            Me.pnlOptions.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.pnlOptions.Location = New System.Drawing.Point(5, 1519)
            Me.pnlOptions.Name = StringTable2.GetText(43882)
            Me.pnlOptions.Size = New System.Drawing.Size(675, 45)
            Me.pnlOptions.TabIndex = 2
            '
            'btnBack
            '
            Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnBack.Location = New System.Drawing.Point(365, 5)
            Me.btnBack.Margin = New System.Windows.Forms.Padding(5)
            Me.btnBack.Name = StringTable2.GetText(275553)
            Me.btnBack.Size = New System.Drawing.Size(100, 35)
            Me.btnBack.TabIndex = 19
            Me.btnBack.Text = StringTable2.GetText(275568)
            Me.btnBack.UseVisualStyleBackColor = True
            '
            'btnFinish
            '
            Me.btnFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnFinish.Location = New System.Drawing.Point(575, 5)
            Me.btnFinish.Margin = New System.Windows.Forms.Padding(5)
            Me.btnFinish.Name = StringTable2.GetText(275583)
            Me.btnFinish.Size = New System.Drawing.Size(100, 35)
            Me.btnFinish.TabIndex = 21
            Me.btnFinish.Text = StringTable2.GetText(275602)
            Me.btnFinish.UseVisualStyleBackColor = True
            '
            'pnlDataTypes, pnlMissingCodes, pnlLabelOptions, OptionsFrame, BrowsePanel, FixedByPositionFrame, FileFormatFrame, OptionsPicture
            '
            Me.OptionsFrame.Controls.Add(Me.OptionsPicture)
            Me.OptionsPicture.Dock = System.Windows.Forms.DockStyle.Left
            Me.OptionsPicture.Name = "OptionsPicture"
            Me.OptionsPicture.TabStop = False
            For Each Frame As System.Windows.Forms.Control In New System.Windows.Forms.Control() {Me.pnlDataTypes, Me.pnlMissingCodes, Me.pnlLabelOptions, Me.OptionsFrame, Me.BrowsePanel, Me.FixedByPositionFrame, Me.FileFormatFrame}
                Frame.Dock = System.Windows.Forms.DockStyle.Top
                Frame.Height = 60
                Frame.Visible = False
                Me.pnlInstructions.Controls.Add(Frame)
            Next
            Me.pnlDataTypes.Name = "pnlDataTypes"
            Me.pnlMissingCodes.Name = "pnlMissingCodes"
            Me.pnlLabelOptions.Name = "pnlLabelOptions"
            Me.OptionsFrame.Name = "OptionsFrame"
            Me.BrowsePanel.Name = "BrowsePanel"
            Me.FixedByPositionFrame.Name = "FixedByPositionFrame"
            Me.FileFormatFrame.Name = "FileFormatFrame"
            '
            'GraphsBox
            '
            Me.GraphsBox.AutoSize = True
            Me.GraphsBox.Location = New System.Drawing.Point(270, 1)
            Me.GraphsBox.Name = "GraphsBox"
            Me.GraphsBox.Visible = False
            Me.pnlSheets.Controls.Add(Me.GraphsBox)
            '
            'ImportForm
            '
            Me.AcceptButton = Me.btnNext
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            Me.BackColor = System.Drawing.Color.WhiteSmoke
            Me.CancelButton = Me.btnCancel
            Me.ClientSize = New System.Drawing.Size(685, 1564)
            Me.Controls.Add(Me.pnlFormBack)
            Me.MinimizeBox = False
            Me.Name = StringTable2.GetText(275617)
            Me.ShowIcon = False
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = StringTable2.GetText(275634)
            Me.pnlFormBack.ResumeLayout(False)
            Me.PanelBlueBorder2.ResumeLayout(False)
            Me.pnlInstructions.ResumeLayout(False)
            Me.pnlInstructions.PerformLayout()
            Me.pnlFirstLine.ResumeLayout(False)
            Me.pnlFirstLine.PerformLayout()
            Me.TableLayoutPanel1.ResumeLayout(False)
            Me.TableLayoutPanel1.PerformLayout()
            Me.pnlEncoding.ResumeLayout(False)
            Me.pnlEncoding.PerformLayout()
            Me.ImportSpreadPanel.ResumeLayout(False)
            CType(Me.PreviewSpread, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PreviewSheet, System.ComponentModel.ISupportInitialize).EndInit()
            Me.pnlSelectColumns.ResumeLayout(False)
            Me.pnlSelectColumns.PerformLayout()
            Me.pnlColumnNames.ResumeLayout(False)
            Me.pnlColumnNames.PerformLayout()
            Me.PanelProgressBar.ResumeLayout(False)
            Me.PanelProgressBar.PerformLayout()
            Me.pnlPreview.ResumeLayout(False)
            Me.pnlPreview.PerformLayout()
            Me.PanelBlueBorder1.ResumeLayout(False)
            Me.LineNumberPanel.ResumeLayout(False)
            CType(Me.LineNumberPicture, System.ComponentModel.ISupportInitialize).EndInit()
            Me.pnlSheets.ResumeLayout(False)
            Me.pnlSheets.PerformLayout()
            Me.pnlTextOptions.ResumeLayout(False)
            Me.pnlTextOptions.PerformLayout()
            Me.pnlFieldWidths.ResumeLayout(False)
            Me.pnlFieldWidths.PerformLayout()
            Me.pnlDelimiter.ResumeLayout(False)
            Me.pnlDelimiter.PerformLayout()
            Me.FileTypeFrame.ResumeLayout(False)
            Me.FileTypeFrame.PerformLayout()
            Me.pnlOptions.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace

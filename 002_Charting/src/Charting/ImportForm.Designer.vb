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
            Me.ButtonSelectNone = New RENLEVO1.ButtonNC()
            Me.ButtonSelectAll = New RENLEVO1.ButtonNC()
            Me.PanelFormBack = New RENLEVO1.PanelFormBack()
            Me.PanelBlueBorder2 = New RENLEVO1.PanelBlueBorder()
            Me.PanelLabelTop2 = New RENLEVO1.PanelLabelTop()
            Me.PanelHeadingUnderlineTop1 = New RENLEVO1.PanelHeadingUnderlineTop()
            Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
            Me.PanelVariance = New RENLEVO1.PanelNC()
            Me.Label4 = New RENLEVO1.LabelNC()
            Me.Label2 = New RENLEVO1.LabelNC()
            Me.ComboBoxVariance = New RENLEVO1.ComboBoxNC()
            Me.Label14 = New RENLEVO1.LabelNC()
            Me.PanelBlueBorder3 = New RENLEVO1.PanelBlueBorder()
            Me.PreviewSpread = New FarPoint.Win.Spread.FpSpread()
            Me.PreviewSpread_Sheet1 = New FarPoint.Win.Spread.SheetView()
            Me.Panel1 = New RENLEVO1.PanelNC()
            Me.ButtonViewOptions = New RENLEVO1.ButtonNC()
            Me.ButtonSortAscending = New RENLEVO1.ButtonNC()
            Me.CheckBoxShowRedOnly = New RENLEVO1.CheckBoxNC()
            Me.PanelNC1 = New RENLEVO1.PanelNC()
            Me.Label11 = New RENLEVO1.LabelNC()
            Me.ButtonCopyOutputToOtherApp = New RENLEVO1.ButtonNC()
            Me.PanelProgressBar = New RENLEVO1.PanelNC()
            Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
            Me.Label10 = New RENLEVO1.LabelNC()
            Me.PanelHeadingUnderlineTop4 = New RENLEVO1.PanelHeadingUnderlineTop()
            Me.PanelBlueBorder6 = New RENLEVO1.PanelBlueBorder()
            Me.RichTextBoxInterpretation = New System.Windows.Forms.RichTextBox()
            Me.PanelInterpretationPicture = New RENLEVO1.PanelNC()
            Me.PictureBox1 = New System.Windows.Forms.PictureBox()
            Me.PanelMethod = New RENLEVO1.PanelNC()
            Me.Label8 = New RENLEVO1.LabelNC()
            Me.ListBoxMethods = New RENLEVO1.ListBoxNC()
            Me.ButtonExportResults = New RENLEVO1.ButtonNC()
            Me.ButtonHelp = New RENLEVO1.ButtonNC()
            Me.LabelValidationMessage4 = New RENLEVO1.LabelNC()
            Me.PanelHeadingUnderlineTop6 = New RENLEVO1.PanelHeadingUnderlineTop()
            Me.ComboBoxNumberOfComparisonTests2 = New RENLEVO1.ComboBoxNC()
            Me.ComboBoxNumberOfComparisonTests1 = New RENLEVO1.ComboBoxNC()
            Me.Label9 = New RENLEVO1.LabelNC()
            Me.Label13 = New RENLEVO1.LabelNC()
            Me.PanelNC2 = New RENLEVO1.PanelNC()
            Me.LabelValidationMessage3 = New RENLEVO1.LabelNC()
            Me.Label3 = New RENLEVO1.LabelNC()
            Me.ButtonRun = New RENLEVO1.ButtonNC()
            Me.TextBoxNC1 = New RENLEVO1.TextBoxNC()
            Me.PanelNC3 = New RENLEVO1.PanelNC()
            Me.Label1 = New RENLEVO1.LabelNC()
            Me.RadioButton4 = New RENLEVO1.RadioButtonNC()
            Me.RadioButtonDisplayRanks = New RENLEVO1.RadioButtonNC()
            Me.RadioButton1 = New RENLEVO1.RadioButtonNC()
            Me.RadioButton3 = New RENLEVO1.RadioButtonNC()
            Me.TextBoxGroup2Name = New RENLEVO1.TextBoxNC()
            Me.RadioButton6 = New RENLEVO1.RadioButtonNC()
            Me.RadioButton5 = New RENLEVO1.RadioButtonNC()
            Me.PanelNC4 = New RENLEVO1.PanelNC()
            Me.Label5 = New RENLEVO1.LabelNC()
            Me.RadioButtonDisplayData = New RENLEVO1.RadioButtonNC()
            Me.RadioButton2 = New RENLEVO1.RadioButtonNC()
            Me.Label6 = New RENLEVO1.LabelNC()
            Me.Label7 = New RENLEVO1.LabelNC()
            Me.PanelNC5 = New RENLEVO1.PanelNC()
            Me.ButtonClose = New RENLEVO1.ButtonNC()
            Me.ButtonReset = New RENLEVO1.ButtonNC()
            Me.PanelFormBack.SuspendLayout()
            Me.PanelBlueBorder2.SuspendLayout()
            Me.PanelLabelTop2.SuspendLayout()
            Me.PanelHeadingUnderlineTop1.SuspendLayout()
            Me.TableLayoutPanel1.SuspendLayout()
            Me.PanelVariance.SuspendLayout()
            Me.PanelBlueBorder3.SuspendLayout()
            CType(Me.PreviewSpread, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PreviewSpread_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.Panel1.SuspendLayout()
            Me.PanelNC1.SuspendLayout()
            Me.PanelProgressBar.SuspendLayout()
            Me.PanelHeadingUnderlineTop4.SuspendLayout()
            Me.PanelBlueBorder6.SuspendLayout()
            Me.PanelInterpretationPicture.SuspendLayout()
            CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.PanelMethod.SuspendLayout()
            Me.PanelHeadingUnderlineTop6.SuspendLayout()
            Me.PanelNC2.SuspendLayout()
            Me.PanelNC3.SuspendLayout()
            Me.PanelNC4.SuspendLayout()
            Me.PanelNC5.SuspendLayout()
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
            'ButtonSelectNone
            '
            Me.ButtonSelectNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ButtonSelectNone.Location = New System.Drawing.Point(470, 5)
            Me.ButtonSelectNone.Margin = New System.Windows.Forms.Padding(5)
            Me.ButtonSelectNone.Name = StringTable2.GetText(272595)
            Me.ButtonSelectNone.Size = New System.Drawing.Size(100, 35)
            Me.ButtonSelectNone.TabIndex = 20
            Me.ButtonSelectNone.Text = StringTable2.GetText(272610)
            Me.ButtonSelectNone.UseVisualStyleBackColor = True
            '
            'ButtonSelectAll
            '
            Me.ButtonSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ButtonSelectAll.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.ButtonSelectAll.Location = New System.Drawing.Point(260, 5)
            Me.ButtonSelectAll.Margin = New System.Windows.Forms.Padding(5)
            Me.ButtonSelectAll.Name = StringTable2.GetText(5452)
            Me.ButtonSelectAll.Size = New System.Drawing.Size(100, 35)
            Me.ButtonSelectAll.TabIndex = 18
            Me.ButtonSelectAll.Text = StringTable2.GetText(44143)
            Me.ButtonSelectAll.UseVisualStyleBackColor = True
            '
            'PanelFormBack
            '
            Me.PanelFormBack.Controls.Add(Me.PanelBlueBorder2)
            Me.PanelFormBack.Controls.Add(Me.PanelNC5)
            Me.PanelFormBack.Location = New System.Drawing.Point(0, 0)
            Me.PanelFormBack.Name = StringTable2.GetText(182)
            Me.PanelFormBack.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
            Me.PanelFormBack.Size = New System.Drawing.Size(685, 1564)
            Me.PanelFormBack.TabIndex = 109
            '
            'PanelBlueBorder2
            '
            Me.PanelBlueBorder2.Controls.Add(Me.PanelLabelTop2)
            Me.PanelBlueBorder2.Location = New System.Drawing.Point(5, 5)
            Me.PanelBlueBorder2.Name = StringTable2.GetText(211)
            Me.PanelBlueBorder2.Padding = New System.Windows.Forms.Padding(1)
            Me.PanelBlueBorder2.Size = New System.Drawing.Size(675, 1514)
            Me.PanelBlueBorder2.TabIndex = 1
            '
            'PanelLabelTop2
            '
            Me.PanelLabelTop2.Controls.Add(Me.PanelHeadingUnderlineTop1)
            Me.PanelLabelTop2.Controls.Add(Me.PanelProgressBar)
            Me.PanelLabelTop2.Controls.Add(Me.PanelHeadingUnderlineTop4)
            Me.PanelLabelTop2.Controls.Add(Me.PanelMethod)
            Me.PanelLabelTop2.Controls.Add(Me.PanelHeadingUnderlineTop6)
            Me.PanelLabelTop2.Controls.Add(Me.PanelNC2)
            Me.PanelLabelTop2.Controls.Add(Me.PanelNC3)
            Me.PanelLabelTop2.Controls.Add(Me.PanelNC4)
            Me.PanelLabelTop2.LabelText = StringTable2.GetText(172407)
            Me.PanelLabelTop2.Location = New System.Drawing.Point(1, 1)
            Me.PanelLabelTop2.Name = StringTable2.GetText(172422)
            Me.PanelLabelTop2.Padding = New System.Windows.Forms.Padding(10, 0, 10, 10)
            Me.PanelLabelTop2.Size = New System.Drawing.Size(673, 1512)
            Me.PanelLabelTop2.TabIndex = 0
            '
            'PanelHeadingUnderlineTop1
            '
            Me.PanelHeadingUnderlineTop1.BackColor = System.Drawing.Color.Transparent
            Me.PanelHeadingUnderlineTop1.Controls.Add(Me.TableLayoutPanel1)
            Me.PanelHeadingUnderlineTop1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.PanelHeadingUnderlineTop1.LabelText = StringTable2.GetText(272625)
            Me.PanelHeadingUnderlineTop1.Location = New System.Drawing.Point(11, 1011)
            Me.PanelHeadingUnderlineTop1.Name = StringTable2.GetText(272700)
            Me.PanelHeadingUnderlineTop1.Padding = New System.Windows.Forms.Padding(7, 5, 7, 0)
            Me.PanelHeadingUnderlineTop1.Size = New System.Drawing.Size(651, 490)
            Me.PanelHeadingUnderlineTop1.TabIndex = 7
            '
            'TableLayoutPanel1
            '
            Me.TableLayoutPanel1.ColumnCount = 1
            Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            Me.TableLayoutPanel1.Controls.Add(Me.PanelVariance, 0, 2)
            Me.TableLayoutPanel1.Controls.Add(Me.Label14, 0, 4)
            Me.TableLayoutPanel1.Controls.Add(Me.PanelBlueBorder3, 0, 1)
            Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 3)
            Me.TableLayoutPanel1.Controls.Add(Me.PanelNC1, 0, 0)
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
            'PanelVariance
            '
            Me.PanelVariance.AutoSize = True
            Me.PanelVariance.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
            Me.PanelVariance.Controls.Add(Me.Label4)
            Me.PanelVariance.Controls.Add(Me.Label2)
            Me.PanelVariance.Controls.Add(Me.ComboBoxVariance)
            Me.PanelVariance.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.PanelVariance.Location = New System.Drawing.Point(3, 281)
            Me.PanelVariance.Name = StringTable2.GetText(272729)
            Me.PanelVariance.Size = New System.Drawing.Size(629, 28)
            Me.PanelVariance.TabIndex = 22
            '
            'Label4
            '
            Me.Label4.AutoSize = True
            Me.Label4.Location = New System.Drawing.Point(-2, 7)
            Me.Label4.Name = StringTable2.GetText(500)
            Me.Label4.Size = New System.Drawing.Size(132, 16)
            Me.Label4.TabIndex = 110
            Me.Label4.Text = StringTable2.GetText(272752)
            '
            'Label2
            '
            Me.Label2.AutoSize = True
            Me.Label2.ForeColor = System.Drawing.Color.Red
            Me.Label2.Location = New System.Drawing.Point(435, 7)
            Me.Label2.Name = StringTable2.GetText(272795)
            Me.Label2.Size = New System.Drawing.Size(152, 16)
            Me.Label2.TabIndex = 109
            Me.Label2.Text = StringTable2.GetText(272836)
            Me.Label2.Visible = False
            '
            'ComboBoxVariance
            '
            Me.ComboBoxVariance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ComboBoxVariance.FormattingEnabled = True
            Me.ComboBoxVariance.Location = New System.Drawing.Point(136, 4)
            Me.ComboBoxVariance.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
            Me.ComboBoxVariance.MaxDropDownItems = 16
            Me.ComboBoxVariance.Name = StringTable2.GetText(272885)
            Me.ComboBoxVariance.Size = New System.Drawing.Size(279, 24)
            Me.ComboBoxVariance.TabIndex = 2
            '
            'Label14
            '
            Me.Label14.AutoSize = True
            Me.Label14.Dock = System.Windows.Forms.DockStyle.Top
            Me.Label14.Location = New System.Drawing.Point(0, 350)
            Me.Label14.Margin = New System.Windows.Forms.Padding(0)
            Me.Label14.Name = StringTable2.GetText(272914)
            Me.Label14.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
            Me.Label14.Size = New System.Drawing.Size(635, 115)
            Me.Label14.TabIndex = 14
            Me.Label14.Text = resources.GetString(StringTable2.GetText(272959))
            '
            'PanelBlueBorder3
            '
            Me.PanelBlueBorder3.Controls.Add(Me.PreviewSpread)
            Me.PanelBlueBorder3.Location = New System.Drawing.Point(4, 29)
            Me.PanelBlueBorder3.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
            Me.PanelBlueBorder3.Name = StringTable2.GetText(43652)
            Me.PanelBlueBorder3.Padding = New System.Windows.Forms.Padding(1)
            Me.PanelBlueBorder3.Size = New System.Drawing.Size(631, 249)
            Me.PanelBlueBorder3.TabIndex = 3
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
            Me.PreviewSpread.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.PreviewSpread_Sheet1})
            Me.PreviewSpread.Size = New System.Drawing.Size(629, 247)
            Me.PreviewSpread.SuspendAnimations = True
            Me.PreviewSpread.TabIndex = MaxPreviewRows
            '
            'PreviewSpread_Sheet1
            '
            Me.PreviewSpread_Sheet1.Reset()
            Me.PreviewSpread_Sheet1.SheetName = StringTable2.GetText(120684)
            Me.PreviewSpread_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
            Me.PreviewSpread_Sheet1.ColumnCount = 100
            Me.PreviewSpread_Sheet1.RowCount = 100
            Me.PreviewSpread_Sheet1.AutoCalculation = False
            Me.PreviewSpread_Sheet1.AutoUpdateNotes = False
            Me.PreviewSpread_Sheet1.ColumnFooter.Columns.Default.Resizable = True
            Me.PreviewSpread_Sheet1.ColumnHeader.Columns.Default.Resizable = True
            Me.PreviewSpread_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
            Me.PreviewSpread_Sheet1.ColumnHeader.DefaultStyle.Parent = StringTable2.GetText(185513)
            Me.PreviewSpread_Sheet1.ColumnHeader.DefaultStyle.Renderer = FpButton1
            Me.PreviewSpread_Sheet1.Columns.Default.Resizable = True
            Me.PreviewSpread_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
            Me.PreviewSpread_Sheet1.DefaultStyle.Parent = StringTable2.GetText(185698)
            Me.PreviewSpread_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            Me.PreviewSpread_Sheet1.RowHeader.Cells.Get(0, 0).Value = StringTable2.GetText(273110)
            Me.PreviewSpread_Sheet1.RowHeader.Cells.Get(1, 0).Value = StringTable2.GetText(260864)
            Me.PreviewSpread_Sheet1.RowHeader.Cells.Get(2, 0).Value = StringTable2.GetText(28068)
            Me.PreviewSpread_Sheet1.RowHeader.Cells.Get(3, 0).Value = StringTable2.GetText(20294)
            Me.PreviewSpread_Sheet1.RowHeader.Cells.Get(4, 0).Value = StringTable2.GetText(20300)
            Me.PreviewSpread_Sheet1.RowHeader.Columns.Default.Resizable = False
            Me.PreviewSpread_Sheet1.RowHeader.Columns.Get(0).Width = 103.0!
            Me.PreviewSpread_Sheet1.RowHeader.Rows.Default.Resizable = False
            Me.PreviewSpread_Sheet1.Rows.Default.Resizable = False
            Me.PreviewSpread_Sheet1.Rows.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
            Me.PreviewSpread_Sheet1.Rows.Get(0).Label = StringTable2.GetText(273110)
            Me.PreviewSpread_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
            Me.PreviewSpread_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Column
            Me.PreviewSpread_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
            '
            'Panel1
            '
            Me.Panel1.AutoSize = True
            Me.Panel1.BackColor = System.Drawing.Color.Transparent
            Me.Panel1.Controls.Add(Me.ButtonViewOptions)
            Me.Panel1.Controls.Add(Me.ButtonSortAscending)
            Me.Panel1.Controls.Add(Me.CheckBoxShowRedOnly)
            Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.Panel1.Location = New System.Drawing.Point(3, 315)
            Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
            Me.Panel1.Name = StringTable2.GetText(273125)
            Me.Panel1.Size = New System.Drawing.Size(632, 32)
            Me.Panel1.TabIndex = 3
            '
            'ButtonViewOptions
            '
            Me.ButtonViewOptions.Location = New System.Drawing.Point(0, 0)
            Me.ButtonViewOptions.Name = StringTable2.GetText(273152)
            Me.ButtonViewOptions.Size = New System.Drawing.Size(215, 29)
            Me.ButtonViewOptions.TabIndex = 1
            Me.ButtonViewOptions.Text = StringTable2.GetText(273197)
            Me.ButtonViewOptions.UseVisualStyleBackColor = True
            '
            'ButtonSortAscending
            '
            Me.ButtonSortAscending.Location = New System.Drawing.Point(218, 0)
            Me.ButtonSortAscending.Name = StringTable2.GetText(273244)
            Me.ButtonSortAscending.Size = New System.Drawing.Size(215, 29)
            Me.ButtonSortAscending.TabIndex = 2
            Me.ButtonSortAscending.Text = StringTable2.GetText(273299)
            Me.ButtonSortAscending.UseVisualStyleBackColor = True
            '
            'CheckBoxShowRedOnly
            '
            Me.CheckBoxShowRedOnly.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CheckBoxShowRedOnly.AutoSize = True
            Me.CheckBoxShowRedOnly.Location = New System.Drawing.Point(451, 0)
            Me.CheckBoxShowRedOnly.Name = StringTable2.GetText(273360)
            Me.CheckBoxShowRedOnly.Size = New System.Drawing.Size(187, 20)
            Me.CheckBoxShowRedOnly.TabIndex = 3
            Me.CheckBoxShowRedOnly.Text = StringTable2.GetText(273413)
            Me.CheckBoxShowRedOnly.UseVisualStyleBackColor = True
            '
            'PanelNC1
            '
            Me.PanelNC1.AutoSize = True
            Me.PanelNC1.Controls.Add(Me.Label11)
            Me.PanelNC1.Controls.Add(Me.ButtonCopyOutputToOtherApp)
            Me.PanelNC1.Dock = System.Windows.Forms.DockStyle.Top
            Me.PanelNC1.Location = New System.Drawing.Point(3, 0)
            Me.PanelNC1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
            Me.PanelNC1.Name = StringTable2.GetText(273464)
            Me.PanelNC1.Size = New System.Drawing.Size(632, 29)
            Me.PanelNC1.TabIndex = 1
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
            'PanelHeadingUnderlineTop4
            '
            Me.PanelHeadingUnderlineTop4.BackColor = System.Drawing.Color.White
            Me.PanelHeadingUnderlineTop4.Controls.Add(Me.PanelBlueBorder6)
            Me.PanelHeadingUnderlineTop4.Controls.Add(Me.PanelInterpretationPicture)
            Me.PanelHeadingUnderlineTop4.Dock = System.Windows.Forms.DockStyle.Top
            Me.PanelHeadingUnderlineTop4.LabelText = StringTable2.GetText(273892)
            Me.PanelHeadingUnderlineTop4.Location = New System.Drawing.Point(11, 713)
            Me.PanelHeadingUnderlineTop4.Name = StringTable2.GetText(273967)
            Me.PanelHeadingUnderlineTop4.Padding = New System.Windows.Forms.Padding(0, 4, 10, 10)
            Me.PanelHeadingUnderlineTop4.Size = New System.Drawing.Size(651, 200)
            Me.PanelHeadingUnderlineTop4.TabIndex = 6
            '
            'PanelBlueBorder6
            '
            Me.PanelBlueBorder6.Controls.Add(Me.RichTextBoxInterpretation)
            Me.PanelBlueBorder6.Location = New System.Drawing.Point(30, 23)
            Me.PanelBlueBorder6.Name = StringTable2.GetText(7021)
            Me.PanelBlueBorder6.Padding = New System.Windows.Forms.Padding(1)
            Me.PanelBlueBorder6.Size = New System.Drawing.Size(610, 166)
            Me.PanelBlueBorder6.TabIndex = 103
            '
            'RichTextBoxInterpretation
            '
            Me.RichTextBoxInterpretation.BackColor = System.Drawing.Color.White
            Me.RichTextBoxInterpretation.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.RichTextBoxInterpretation.Cursor = System.Windows.Forms.Cursors.Default
            Me.RichTextBoxInterpretation.DetectUrls = False
            Me.RichTextBoxInterpretation.Dock = System.Windows.Forms.DockStyle.Fill
            Me.RichTextBoxInterpretation.Font = New System.Drawing.Font(StringTable2.GetText(273990), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.RichTextBoxInterpretation.Location = New System.Drawing.Point(1, 1)
            Me.RichTextBoxInterpretation.Name = StringTable2.GetText(274013)
            Me.RichTextBoxInterpretation.ReadOnly = True
            Me.RichTextBoxInterpretation.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth
            Me.RichTextBoxInterpretation.Size = New System.Drawing.Size(608, 164)
            Me.RichTextBoxInterpretation.TabIndex = 101
            Me.RichTextBoxInterpretation.Text = ""
            Me.RichTextBoxInterpretation.WordWrap = False
            '
            'PanelInterpretationPicture
            '
            Me.PanelInterpretationPicture.Controls.Add(Me.PictureBox1)
            Me.PanelInterpretationPicture.Dock = System.Windows.Forms.DockStyle.Left
            Me.PanelInterpretationPicture.Location = New System.Drawing.Point(1, 23)
            Me.PanelInterpretationPicture.Name = StringTable2.GetText(244)
            Me.PanelInterpretationPicture.Padding = New System.Windows.Forms.Padding(0, 1, 0, 21)
            Me.PanelInterpretationPicture.Size = New System.Drawing.Size(29, 166)
            Me.PanelInterpretationPicture.TabIndex = 105
            '
            'PictureBox1
            '
            Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
            Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.PictureBox1.Location = New System.Drawing.Point(0, 1)
            Me.PictureBox1.Name = StringTable2.GetText(274038)
            Me.PictureBox1.Size = New System.Drawing.Size(29, 144)
            Me.PictureBox1.TabIndex = 102
            Me.PictureBox1.TabStop = False
            '
            'PanelMethod
            '
            Me.PanelMethod.AutoSize = True
            Me.PanelMethod.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
            Me.PanelMethod.Controls.Add(Me.Label8)
            Me.PanelMethod.Controls.Add(Me.ListBoxMethods)
            Me.PanelMethod.Controls.Add(Me.ButtonExportResults)
            Me.PanelMethod.Controls.Add(Me.ButtonHelp)
            Me.PanelMethod.Controls.Add(Me.LabelValidationMessage4)
            Me.PanelMethod.Dock = System.Windows.Forms.DockStyle.Top
            Me.PanelMethod.Location = New System.Drawing.Point(11, 514)
            Me.PanelMethod.Name = StringTable2.GetText(274063)
            Me.PanelMethod.Size = New System.Drawing.Size(651, 199)
            Me.PanelMethod.TabIndex = 5
            '
            'Label8
            '
            Me.Label8.AutoSize = True
            Me.Label8.Location = New System.Drawing.Point(-3, 11)
            Me.Label8.Margin = New System.Windows.Forms.Padding(5)
            Me.Label8.Name = StringTable2.GetText(45452)
            Me.Label8.Size = New System.Drawing.Size(152, 16)
            Me.Label8.TabIndex = 0
            Me.Label8.Text = StringTable2.GetText(274080)
            '
            'ListBoxMethods
            '
            Me.ListBoxMethods.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ListBoxMethods.FormattingEnabled = True
            Me.ListBoxMethods.HorizontalScrollbar = True
            Me.ListBoxMethods.ItemHeight = 16
            Me.ListBoxMethods.Location = New System.Drawing.Point(0, 31)
            Me.ListBoxMethods.Margin = New System.Windows.Forms.Padding(5, 5, 5, 15)
            Me.ListBoxMethods.MultiColumn = True
            Me.ListBoxMethods.Name = StringTable2.GetText(274133)
            Me.ListBoxMethods.Size = New System.Drawing.Size(643, 116)
            Me.ListBoxMethods.TabIndex = 1
            '
            'ButtonExportResults
            '
            Me.ButtonExportResults.Location = New System.Drawing.Point(0, 153)
            Me.ButtonExportResults.Margin = New System.Windows.Forms.Padding(5)
            Me.ButtonExportResults.Name = StringTable2.GetText(274152)
            Me.ButtonExportResults.Size = New System.Drawing.Size(162, 29)
            Me.ButtonExportResults.TabIndex = 106
            Me.ButtonExportResults.Text = StringTable2.GetText(274183)
            Me.ButtonExportResults.UseVisualStyleBackColor = True
            '
            'ButtonHelp
            '
            Me.ButtonHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ButtonHelp.Location = New System.Drawing.Point(540, 1)
            Me.ButtonHelp.Margin = New System.Windows.Forms.Padding(5)
            Me.ButtonHelp.Name = StringTable2.GetText(274222)
            Me.ButtonHelp.Size = New System.Drawing.Size(104, 30)
            Me.ButtonHelp.TabIndex = 2
            Me.ButtonHelp.Text = StringTable2.GetText(274247)
            Me.ButtonHelp.UseVisualStyleBackColor = True
            '
            'LabelValidationMessage4
            '
            Me.LabelValidationMessage4.AutoSize = True
            Me.LabelValidationMessage4.Location = New System.Drawing.Point(169, 152)
            Me.LabelValidationMessage4.Margin = New System.Windows.Forms.Padding(5, 5, 5, 15)
            Me.LabelValidationMessage4.MaximumSize = New System.Drawing.Size(450, 0)
            Me.LabelValidationMessage4.Name = StringTable2.GetText(14192)
            Me.LabelValidationMessage4.Size = New System.Drawing.Size(450, 32)
            Me.LabelValidationMessage4.TabIndex = 105
            Me.LabelValidationMessage4.Text = StringTable2.GetText(274270)
            '
            'PanelHeadingUnderlineTop6
            '
            Me.PanelHeadingUnderlineTop6.BackColor = System.Drawing.Color.Transparent
            Me.PanelHeadingUnderlineTop6.Controls.Add(Me.ComboBoxNumberOfComparisonTests2)
            Me.PanelHeadingUnderlineTop6.Controls.Add(Me.ComboBoxNumberOfComparisonTests1)
            Me.PanelHeadingUnderlineTop6.Controls.Add(Me.Label9)
            Me.PanelHeadingUnderlineTop6.Controls.Add(Me.Label13)
            Me.PanelHeadingUnderlineTop6.Dock = System.Windows.Forms.DockStyle.Top
            Me.PanelHeadingUnderlineTop6.LabelText = StringTable2.GetText(172932)
            Me.PanelHeadingUnderlineTop6.Location = New System.Drawing.Point(11, 406)
            Me.PanelHeadingUnderlineTop6.Name = StringTable2.GetText(274482)
            Me.PanelHeadingUnderlineTop6.Size = New System.Drawing.Size(651, 108)
            Me.PanelHeadingUnderlineTop6.TabIndex = 4
            '
            'ComboBoxNumberOfComparisonTests2
            '
            Me.ComboBoxNumberOfComparisonTests2.FormattingEnabled = True
            Me.ComboBoxNumberOfComparisonTests2.Items.AddRange(New Object() {StringTable2.GetText(28068), StringTable2.GetText(20294), StringTable2.GetText(20300), StringTable2.GetText(28071), StringTable2.GetText(20303), StringTable2.GetText(28074), StringTable2.GetText(28077), StringTable2.GetText(20306), StringTable2.GetText(91437), StringTable2.GetText(20309), StringTable2.GetText(91445), StringTable2.GetText(5600)})
            Me.ComboBoxNumberOfComparisonTests2.Location = New System.Drawing.Point(241, 29)
            Me.ComboBoxNumberOfComparisonTests2.Margin = New System.Windows.Forms.Padding(5)
            Me.ComboBoxNumberOfComparisonTests2.Name = StringTable2.GetText(274509)
            Me.ComboBoxNumberOfComparisonTests2.Size = New System.Drawing.Size(128, 24)
            Me.ComboBoxNumberOfComparisonTests2.TabIndex = 3
            Me.ComboBoxNumberOfComparisonTests2.Text = StringTable2.GetText(28068)
            '
            'ComboBoxNumberOfComparisonTests1
            '
            Me.ComboBoxNumberOfComparisonTests1.FormattingEnabled = True
            Me.ComboBoxNumberOfComparisonTests1.Items.AddRange(New Object() {StringTable2.GetText(152145), StringTable2.GetText(28068), StringTable2.GetText(20294), StringTable2.GetText(20300), StringTable2.GetText(28071), StringTable2.GetText(20303), StringTable2.GetText(28074), StringTable2.GetText(28077), StringTable2.GetText(20306), StringTable2.GetText(91437), StringTable2.GetText(20309), StringTable2.GetText(91445), StringTable2.GetText(5600)})
            Me.ComboBoxNumberOfComparisonTests1.Location = New System.Drawing.Point(241, 63)
            Me.ComboBoxNumberOfComparisonTests1.Margin = New System.Windows.Forms.Padding(5)
            Me.ComboBoxNumberOfComparisonTests1.Name = StringTable2.GetText(274538)
            Me.ComboBoxNumberOfComparisonTests1.Size = New System.Drawing.Size(128, 24)
            Me.ComboBoxNumberOfComparisonTests1.TabIndex = 5
            Me.ComboBoxNumberOfComparisonTests1.Text = StringTable2.GetText(152145)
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
            'PanelNC2
            '
            Me.PanelNC2.AutoSize = True
            Me.PanelNC2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
            Me.PanelNC2.BackColor = System.Drawing.Color.Transparent
            Me.PanelNC2.Controls.Add(Me.LabelValidationMessage3)
            Me.PanelNC2.Controls.Add(Me.Label3)
            Me.PanelNC2.Controls.Add(Me.ButtonRun)
            Me.PanelNC2.Controls.Add(Me.TextBoxNC1)
            Me.PanelNC2.Dock = System.Windows.Forms.DockStyle.Top
            Me.PanelNC2.Location = New System.Drawing.Point(11, 262)
            Me.PanelNC2.Name = StringTable2.GetText(173568)
            Me.PanelNC2.Size = New System.Drawing.Size(651, 144)
            Me.PanelNC2.TabIndex = 3
            '
            'LabelValidationMessage3
            '
            Me.LabelValidationMessage3.AutoSize = True
            Me.LabelValidationMessage3.Location = New System.Drawing.Point(169, 110)
            Me.LabelValidationMessage3.Margin = New System.Windows.Forms.Padding(5, 5, 5, 15)
            Me.LabelValidationMessage3.MaximumSize = New System.Drawing.Size(470, 0)
            Me.LabelValidationMessage3.MinimumSize = New System.Drawing.Size(470, 0)
            Me.LabelValidationMessage3.Name = StringTable2.GetText(173758)
            Me.LabelValidationMessage3.Size = New System.Drawing.Size(470, 16)
            Me.LabelValidationMessage3.TabIndex = 104
            Me.LabelValidationMessage3.Text = StringTable2.GetText(173793)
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
            'ButtonRun
            '
            Me.ButtonRun.Location = New System.Drawing.Point(-1, 110)
            Me.ButtonRun.Margin = New System.Windows.Forms.Padding(5)
            Me.ButtonRun.Name = StringTable2.GetText(274790)
            Me.ButtonRun.Size = New System.Drawing.Size(162, 29)
            Me.ButtonRun.TabIndex = 2
            Me.ButtonRun.Text = StringTable2.GetText(274183)
            Me.ButtonRun.UseVisualStyleBackColor = True
            '
            'TextBoxNC1
            '
            Me.TextBoxNC1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TextBoxNC1.Location = New System.Drawing.Point(0, 20)
            Me.TextBoxNC1.Margin = New System.Windows.Forms.Padding(5)
            Me.TextBoxNC1.Multiline = True
            Me.TextBoxNC1.Name = StringTable2.GetText(274819)
            Me.TextBoxNC1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            Me.TextBoxNC1.Size = New System.Drawing.Size(650, 80)
            Me.TextBoxNC1.TabIndex = 1
            Me.TextBoxNC1.Text = StringTable2.GetText(274838)
            '
            'PanelNC3
            '
            Me.PanelNC3.BackColor = System.Drawing.Color.Transparent
            Me.PanelNC3.Controls.Add(Me.Label1)
            Me.PanelNC3.Controls.Add(Me.RadioButton4)
            Me.PanelNC3.Controls.Add(Me.RadioButtonDisplayRanks)
            Me.PanelNC3.Controls.Add(Me.RadioButton1)
            Me.PanelNC3.Controls.Add(Me.RadioButton3)
            Me.PanelNC3.Controls.Add(Me.TextBoxGroup2Name)
            Me.PanelNC3.Controls.Add(Me.RadioButton6)
            Me.PanelNC3.Controls.Add(Me.RadioButton5)
            Me.PanelNC3.Dock = System.Windows.Forms.DockStyle.Top
            Me.PanelNC3.Location = New System.Drawing.Point(11, 141)
            Me.PanelNC3.Name = StringTable2.GetText(173852)
            Me.PanelNC3.Size = New System.Drawing.Size(651, 121)
            Me.PanelNC3.TabIndex = 2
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
            'RadioButton4
            '
            Me.RadioButton4.AutoSize = True
            Me.RadioButton4.Location = New System.Drawing.Point(124, 26)
            Me.RadioButton4.Margin = New System.Windows.Forms.Padding(5)
            Me.RadioButton4.Name = StringTable2.GetText(274978)
            Me.RadioButton4.Size = New System.Drawing.Size(102, 20)
            Me.RadioButton4.TabIndex = 3
            Me.RadioButton4.Text = StringTable2.GetText(275001)
            Me.RadioButton4.UseVisualStyleBackColor = True
            '
            'RadioButtonDisplayRanks
            '
            Me.RadioButtonDisplayRanks.AutoSize = True
            Me.RadioButtonDisplayRanks.Location = New System.Drawing.Point(20, 53)
            Me.RadioButtonDisplayRanks.Margin = New System.Windows.Forms.Padding(5)
            Me.RadioButtonDisplayRanks.Name = StringTable2.GetText(174196)
            Me.RadioButtonDisplayRanks.Size = New System.Drawing.Size(51, 20)
            Me.RadioButtonDisplayRanks.TabIndex = 1
            Me.RadioButtonDisplayRanks.Text = StringTable2.GetText(174209)
            Me.RadioButtonDisplayRanks.UseVisualStyleBackColor = True
            '
            'RadioButton1
            '
            Me.RadioButton1.AutoSize = True
            Me.RadioButton1.Checked = True
            Me.RadioButton1.Location = New System.Drawing.Point(20, 26)
            Me.RadioButton1.Margin = New System.Windows.Forms.Padding(5)
            Me.RadioButton1.Name = StringTable2.GetText(174029)
            Me.RadioButton1.Size = New System.Drawing.Size(73, 20)
            Me.RadioButton1.TabIndex = 0
            Me.RadioButton1.TabStop = True
            Me.RadioButton1.Text = StringTable2.GetText(174046)
            Me.RadioButton1.UseVisualStyleBackColor = True
            '
            'RadioButton3
            '
            Me.RadioButton3.AutoSize = True
            Me.RadioButton3.Location = New System.Drawing.Point(20, 80)
            Me.RadioButton3.Margin = New System.Windows.Forms.Padding(5)
            Me.RadioButton3.Name = StringTable2.GetText(174105)
            Me.RadioButton3.Size = New System.Drawing.Size(64, 20)
            Me.RadioButton3.TabIndex = 2
            Me.RadioButton3.Text = StringTable2.GetText(174122)
            Me.RadioButton3.UseVisualStyleBackColor = True
            '
            'TextBoxGroup2Name
            '
            Me.TextBoxGroup2Name.Location = New System.Drawing.Point(199, 79)
            Me.TextBoxGroup2Name.Margin = New System.Windows.Forms.Padding(5)
            Me.TextBoxGroup2Name.Name = StringTable2.GetText(275026)
            Me.TextBoxGroup2Name.Size = New System.Drawing.Size(49, 24)
            Me.TextBoxGroup2Name.TabIndex = 6
            '
            'RadioButton6
            '
            Me.RadioButton6.AutoSize = True
            Me.RadioButton6.Location = New System.Drawing.Point(124, 80)
            Me.RadioButton6.Margin = New System.Windows.Forms.Padding(5)
            Me.RadioButton6.Name = StringTable2.GetText(174164)
            Me.RadioButton6.Size = New System.Drawing.Size(66, 20)
            Me.RadioButton6.TabIndex = 5
            Me.RadioButton6.Text = StringTable2.GetText(275061)
            Me.RadioButton6.UseVisualStyleBackColor = True
            '
            'RadioButton5
            '
            Me.RadioButton5.AutoSize = True
            Me.RadioButton5.Location = New System.Drawing.Point(124, 53)
            Me.RadioButton5.Margin = New System.Windows.Forms.Padding(5)
            Me.RadioButton5.Name = StringTable2.GetText(174059)
            Me.RadioButton5.Size = New System.Drawing.Size(88, 20)
            Me.RadioButton5.TabIndex = 4
            Me.RadioButton5.Text = StringTable2.GetText(174084)
            Me.RadioButton5.UseVisualStyleBackColor = True
            '
            'PanelNC4
            '
            Me.PanelNC4.BackColor = System.Drawing.Color.Transparent
            Me.PanelNC4.Controls.Add(Me.Label5)
            Me.PanelNC4.Controls.Add(Me.RadioButtonDisplayData)
            Me.PanelNC4.Controls.Add(Me.RadioButton2)
            Me.PanelNC4.Controls.Add(Me.Label6)
            Me.PanelNC4.Controls.Add(Me.Label7)
            Me.PanelNC4.Dock = System.Windows.Forms.DockStyle.Top
            Me.PanelNC4.Location = New System.Drawing.Point(11, 44)
            Me.PanelNC4.Name = StringTable2.GetText(275076)
            Me.PanelNC4.Size = New System.Drawing.Size(651, 97)
            Me.PanelNC4.TabIndex = 1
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
            'PanelNC5
            '
            Me.PanelNC5.Controls.Add(Me.ButtonSelectAll)
            Me.PanelNC5.Controls.Add(Me.ButtonClose)
            Me.PanelNC5.Controls.Add(Me.ButtonSelectNone)
            Me.PanelNC5.Controls.Add(Me.ButtonReset)
            Me.PanelNC5.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.PanelNC5.Location = New System.Drawing.Point(5, 1519)
            Me.PanelNC5.Name = StringTable2.GetText(43882)
            Me.PanelNC5.Size = New System.Drawing.Size(675, 45)
            Me.PanelNC5.TabIndex = 2
            '
            'ButtonClose
            '
            Me.ButtonClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ButtonClose.Location = New System.Drawing.Point(365, 5)
            Me.ButtonClose.Margin = New System.Windows.Forms.Padding(5)
            Me.ButtonClose.Name = StringTable2.GetText(275553)
            Me.ButtonClose.Size = New System.Drawing.Size(100, 35)
            Me.ButtonClose.TabIndex = 19
            Me.ButtonClose.Text = StringTable2.GetText(275568)
            Me.ButtonClose.UseVisualStyleBackColor = True
            '
            'ButtonReset
            '
            Me.ButtonReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ButtonReset.Location = New System.Drawing.Point(575, 5)
            Me.ButtonReset.Margin = New System.Windows.Forms.Padding(5)
            Me.ButtonReset.Name = StringTable2.GetText(275583)
            Me.ButtonReset.Size = New System.Drawing.Size(100, 35)
            Me.ButtonReset.TabIndex = 21
            Me.ButtonReset.Text = StringTable2.GetText(275602)
            Me.ButtonReset.UseVisualStyleBackColor = True
            '
            'ImportForm
            '
            Me.AcceptButton = Me.ButtonSelectNone
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            Me.BackColor = System.Drawing.Color.WhiteSmoke
            Me.CancelButton = Me.ButtonSelectAll
            Me.ClientSize = New System.Drawing.Size(685, 1564)
            Me.Controls.Add(Me.PanelFormBack)
            Me.MinimizeBox = False
            Me.Name = StringTable2.GetText(275617)
            Me.ShowIcon = False
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = StringTable2.GetText(275634)
            Me.PanelFormBack.ResumeLayout(False)
            Me.PanelBlueBorder2.ResumeLayout(False)
            Me.PanelLabelTop2.ResumeLayout(False)
            Me.PanelLabelTop2.PerformLayout()
            Me.PanelHeadingUnderlineTop1.ResumeLayout(False)
            Me.PanelHeadingUnderlineTop1.PerformLayout()
            Me.TableLayoutPanel1.ResumeLayout(False)
            Me.TableLayoutPanel1.PerformLayout()
            Me.PanelVariance.ResumeLayout(False)
            Me.PanelVariance.PerformLayout()
            Me.PanelBlueBorder3.ResumeLayout(False)
            CType(Me.PreviewSpread, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PreviewSpread_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.Panel1.ResumeLayout(False)
            Me.Panel1.PerformLayout()
            Me.PanelNC1.ResumeLayout(False)
            Me.PanelNC1.PerformLayout()
            Me.PanelProgressBar.ResumeLayout(False)
            Me.PanelProgressBar.PerformLayout()
            Me.PanelHeadingUnderlineTop4.ResumeLayout(False)
            Me.PanelHeadingUnderlineTop4.PerformLayout()
            Me.PanelBlueBorder6.ResumeLayout(False)
            Me.PanelInterpretationPicture.ResumeLayout(False)
            CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.PanelMethod.ResumeLayout(False)
            Me.PanelMethod.PerformLayout()
            Me.PanelHeadingUnderlineTop6.ResumeLayout(False)
            Me.PanelHeadingUnderlineTop6.PerformLayout()
            Me.PanelNC2.ResumeLayout(False)
            Me.PanelNC2.PerformLayout()
            Me.PanelNC3.ResumeLayout(False)
            Me.PanelNC3.PerformLayout()
            Me.PanelNC4.ResumeLayout(False)
            Me.PanelNC4.PerformLayout()
            Me.PanelNC5.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace

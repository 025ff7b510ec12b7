' Sets up the variable-selection dialog in one constructor pass. It reads the selection mode and
' options from its arguments, scales images for high-DPI displays, and restores the saved window
' bounds and splitter position. It then fills parallel 1-based name and label arrays, either from
' the current variable list or from the file named by varFile. Flags and arrays are all set before
' the text offset is measured and BuildSheet runs, and BuildSheet is skipped when a file yields no
' variables.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class VarSelFrm
    Inherits Form

    Dim IsUpdating As Boolean = True
    Dim _searchText As String = ""
    ''' <summary>
    ''' Receives the helpSection argument, which is only read, even though it is passed ByRef.
    ''' </summary>
    Friend EnteredValue As String = ""
    ''' <summary>
    ''' True when varFile is non-empty. It decides where the variable lists come from, and it hides
    ''' the label panel and two menu strips.
    ''' </summary>
    Dim _hasFilter As Boolean = False
    Friend IsDirty As Boolean = False

    Friend Sub New(ByRef helpSection As String, ByVal multiSelect As Boolean, ByVal showLabels As Boolean, ByVal title As String, ByVal varFile As String, _
        ByVal ownerForm As Object, Optional ByVal hideMenu As Boolean = False, _
        Optional ByVal fieldType As ImportSettings.VariableField = ImportSettings.VariableField.ColumnHeader2)

        'Designer
        InitializeComponent()

        ' showLabels goes into _allowMulti, which is forced to True further down when
        ' ExportHelpers reports no labels.
        UseItemListBox = multiSelect 'set multiple select status
        _allowMulti = showLabels

        _hasFilter = varFile <> ""

        _hideSecondaryMenu = hideMenu

        CurrentFilterMode = fieldType

        ' hideMenu forces IncludeAll and _isClosing to True and hides the cutpoints link;
        ' otherwise both come from the ReportSettings defaults.
        If _hideSecondaryMenu Then
            IncludeAll = True
            _isClosing = True
            cutpointsLinkLBL.Visible = False
        Else
            IncludeAll = ReportSettings.DefaultIncludeAll
            _isClosing = ReportSettings.DefaultIsClosing
        End If

        Dim varIndex As Integer
        Dim k As Integer

        ' Each image is resized at factor 1 only after DpiScaler has scaled the form.
        If ReportSettings.PlatformFlags.IsHighDpi Then
            DpiScaler.ScaleForm(Me, False)
            SettingsToolStripMenuItem.Image = DpiScaler.ResizeImage(SettingsToolStripMenuItem.Image, 1, True)
            SettingsToolStripMenuItem1.Image = DpiScaler.ResizeImage(SettingsToolStripMenuItem1.Image, 1, True)
            SettingsToolStripMenuItem3.Image = DpiScaler.ResizeImage(SettingsToolStripMenuItem3.Image, 1, True)
            MenuSelView.Image = DpiScaler.ResizeImage(MenuSelView.Image, 1, True)
            MenuSel5.Image = DpiScaler.ResizeImage(MenuSel5.Image, 1, True)
            MenuSel6.Image = DpiScaler.ResizeImage(MenuSel6.Image, 1, True)
            DataVar_ZoomIn_ButtonNC.Image = DpiScaler.ResizeImage(DataVar_ZoomIn_ButtonNC.Image, 1, True)
            DataVar_ZoomMax_ButtonNC.Image = DpiScaler.ResizeImage(DataVar_ZoomMax_ButtonNC.Image, 1, True)
            ZoomIn_DataVarNumber_ButtonNC.Image = DpiScaler.ResizeImage(ZoomIn_DataVarNumber_ButtonNC.Image, 1, True)
            ZoomMax_DataVarNumber_ButtonNC.Image = DpiScaler.ResizeImage(ZoomMax_DataVarNumber_ButtonNC.Image, 1, True)

            cmdSelSelect.Image = DpiScaler.ResizeImage(cmdSelSelect.Image, 1, True)
            cmdSelRemove.Image = DpiScaler.ResizeImage(cmdSelRemove.Image, 1, True)

            VariableNameToolStripMenuItem.Image = DpiScaler.ResizeImage(VariableNameToolStripMenuItem.Image, 1, True)
            VariableLabelToolStripMenuItem.Image = DpiScaler.ResizeImage(VariableLabelToolStripMenuItem.Image, 1, True)
            SortToolStripMenuItem1.Image = DpiScaler.ResizeImage(SortToolStripMenuItem1.Image, 1, True)
            SortByToolStripMenuItem.Image = DpiScaler.ResizeImage(SortByToolStripMenuItem.Image, 1, True)
            SortUpToolStripMenuItem2.Image = DpiScaler.ResizeImage(SortUpToolStripMenuItem2.Image, 1, True)

            SortDownToolStripMenuItem3.Image = DpiScaler.ResizeImage(SortDownToolStripMenuItem3.Image, 1, True)

            cmdSelAdd.Image = DpiScaler.ResizeImage(cmdSelAdd.Image, 1, True)
            cmdSelRemoveAll.Image = DpiScaler.ResizeImage(cmdSelRemoveAll.Image, 1, True)
            cmdSelDown.Image = DpiScaler.ResizeImage(cmdSelDown.Image, 1, True)
            cmdSelDelete.Image = DpiScaler.ResizeImage(cmdSelDelete.Image, 1, True)
            cmdSelUp.Image = DpiScaler.ResizeImage(cmdSelUp.Image, 1, True)
            cmdSelTop.Image = DpiScaler.ResizeImage(cmdSelTop.Image, 1, True)

            MenuStrip6Item.Image = DpiScaler.ResizeImage(MenuStrip6Item.Image, 1, True)

        End If
        ' This resize sits outside the high-DPI check, so it runs on every display, shrinking the
        ' icon to 0.8.
        selectionIcon.Image = DpiScaler.ResizeImage(selectionIcon.Image, 0.8, True)

        'Images for checkboxes
        _checkedEmptyImage = DpiScaler.ResizeImage(ImageResources.Checkbox_True_Empty, 1, True)
        _markerImage = DpiScaler.ResizeImage(ImageResources.Checkbox_False_Data, 1, True)
        _checkedHighlightImage = DpiScaler.ResizeImage(ImageResources.Checkbox_True_Data_Highlight, 1, True)
        _moveBottomImage = DpiScaler.ResizeImage(ImageResources.Checkbox_False_Empty, 1, True)

        ' A manual start position lets RestoreFormBounds and PositionForm place the window instead
        ' of the system default.
        Me.StartPosition = FormStartPosition.Manual

        ' Single and multi select use different saved-bounds keys, so each mode remembers its own
        ' size.
        If UseItemListBox Then
            DpiScaler.RestoreFormBounds(Me, 890, 732, 609, 646, StringTable2.GetText(327878))
        Else
            DpiScaler.RestoreFormBounds(Me, 890, 732, 609, 646, StringTable2.GetText(327954))
        End If

        AppHelpers.PositionForm(3, ownerForm, Me)

        ' The minimum size is 646 in both directions, with width scaled by ScaleByDpi and height
        ' by ScaleHeight.
        Me.MinimumSize = New System.Drawing.Size(DpiScaler.ScaleByDpi(646), DpiScaler.ScaleHeight(646))

        ' The splitter is restored only without a variable file. Its fallback is the panel height
        ' minus the scaled HighlightTone, and ParseIntegerPart turns the stored setting into an
        ' integer.
        If Not _hasFilter Then
            splVarSelTopMid.Panel1MinSize = DpiScaler.ScaleHeight(320)
            splVarSelTopMid.Panel2MinSize = DpiScaler.ScaleHeight(146)
            If UseItemListBox Then
                splVarSelTopMid.SplitterDistance = MathHelper.ParseIntegerPart(DpiScaler.GetSetting(DpiScaler.ConfigScope.FormLayout, Me.Name, StringTable2.GetText(327827), splVarSelTopMid.Height - DpiScaler.ScaleHeight(HighlightTone), 500))
            Else
                splVarSelTopMid.SplitterDistance = MathHelper.ParseIntegerPart(DpiScaler.GetSetting(DpiScaler.ConfigScope.FormLayout, Me.Name, StringTable2.GetText(327907), splVarSelTopMid.Height - DpiScaler.ScaleHeight(HighlightTone), 500))
            End If
            ' Label-panel visibility is restored from settings, defaulting to True.
            ShowLabelPanel(CBool(DpiScaler.GetSetting(DpiScaler.ConfigScope.FormLayout, Me.Name, StringTable2.GetText(327804), True, 500)))
        Else
            ShowLabelPanel(False)
            MenuStrip5.Visible = False
            MenuStrip6.Visible = False
        End If

        'Set form text
        If Not title = "" Then
            ' A caller-supplied title is cleaned first; otherwise the text depends on multiSelect.
            Me.Text = LineParser.CleanTitle(title)
        ElseIf multiSelect Then
            Me.Text = StringTable2.GetText(328475)
        Else
            Me.Text = StringTable2.GetText(328508)
        End If

        'Set multiple versus single select options
        If UseItemListBox = True Then
            ' MultiExtended allows Shift and Ctrl range selections; _currentPage takes the
            ' multi-select count setting.
            VarsListBox.SelectionMode = SelectionMode.MultiExtended
            panUpDashboard.Visible = True
            _currentPage = ReportSettings.MultiSelectCount
        Else
            VarsListBox.SelectionMode = SelectionMode.One
            panUpDashboard.Visible = False
            _currentPage = ReportSettings.SingleSelectCount
            ' Single select also hides the bottom panel.
            panVarSelBottom.Visible = False
            panUpDashboard.Visible = False
        End If

        'Fix height in listbox boxes
        VarsListBox.ItemHeight = DpiScaler.ScaleHeight(20)
        ' Both list boxes share one row height, scaled from 20.
        SelectedVarsListBox.ItemHeight = VarsListBox.ItemHeight

        'check for valid count
        If _currentPage < 1 Or _currentPage > 15 Then
            ' A count outside 1 to 15 is reset, to 3 in multi select and 5 in single select. For
            ' example, a stored 0 becomes 3 in multi select.
            If UseItemListBox Then
                _currentPage = 3
            Else
                _currentPage = 5
            End If
        End If

        EnteredValue = helpSection

        If Not _hasFilter Then
            ' The arrays are indexed from 1, so ReDim to _variableCount leaves index 0 unused.
            _variableCount = ReportSettings.SortColumnIndex

            'Set variable lists
            ExportHelpers.AppendVariableLines(ColumnNames, ColumnLabels, False, ImportSettings.VariableField.Column2)

            ReDim ItemValues(_variableCount)
            ReDim SelectedVarNames(_variableCount)
            ReDim UniqueNames(_variableCount)
            ReDim SelectedVarLabels(_variableCount)

            ReDim _itemLabels(_variableCount)
            For varIndex = 1 To _variableCount
                _itemLabels(varIndex) = GetVariableText(varIndex)

                ' The same string is stripped from names and labels. Upper-cased copies go into
                ' UniqueNames and SelectedVarLabels, so each entry also has a case-folded form.
                ItemValues(varIndex) = Replace(ColumnNames(varIndex), StringTable2.GetText(181313), "")
                SelectedVarNames(varIndex) = Replace(ColumnLabels(varIndex), StringTable2.GetText(181313), "")

                UniqueNames(varIndex) = UCase(ItemValues(varIndex))
                SelectedVarLabels(varIndex) = UCase(SelectedVarNames(varIndex))
            Next
        Else
            Dim varOrder() As String = Nothing
            ' LoadVariableFile returns the count and fills varOrder and _itemLabels. A count of 0
            ' exits before BuildSheet, and the later flags keep their defaults.
            _variableCount = LoadVariableFile(varFile, varOrder, _itemLabels)
            If _variableCount = 0 Then Exit Sub

            ' Both array pairs are filled with the same varOrder, so they stay index-aligned
            ' before their upper-case copies are made.
            FillVariableLists(ColumnNames, ColumnLabels, varOrder)
            FillVariableLists(ItemValues, SelectedVarNames, varOrder)

            ReDim UniqueNames(_variableCount)
            ReDim SelectedVarLabels(_variableCount)
            For k = 1 To _variableCount
                UniqueNames(k) = UCase(ItemValues(k))
                SelectedVarLabels(k) = UCase(SelectedVarNames(k))
            Next
        End If

        ' Labels enable single mode and the default KeepSelection; with no labels, _allowMulti is
        ' forced True. The next block then sets KeepSelection to False whenever _allowMulti is
        ' True. For example, with no labels the result is _allowSingle False, _allowMulti True and
        ' KeepSelection False.
        If ExportHelpers.LabelCount() > 0 Then
            _allowSingle = True
            KeepSelection = ReportSettings.DefaultKeepSelection
        Else
            _allowSingle = False
            _allowMulti = True
        End If
        If _allowMulti Then
            KeepSelection = False
            ShowHidden = ReportSettings.DefaultShowHidden
        Else
            ShowHidden = False
        End If

        ' Multi select hides the selection icon and uses the default preview setting. Single
        ' select turns preview off and picks the instruction text by CurrentFilterMode.
        If UseItemListBox Then
            selectionIcon.Visible = False
            IsPreviewEnabled = ReportSettings.DefaultPreviewEnabled
        Else
            IsPreviewEnabled = False
            Select Case CurrentFilterMode
                Case ImportSettings.VariableField.Header2
                    instructionLabel.Text = StringTable2.GetText(328539)
                Case ImportSettings.VariableField.Hidden
                    instructionLabel.Text = StringTable2.GetText(328616)
                Case ImportSettings.VariableField.Filter2
                    instructionLabel.Text = StringTable2.GetText(328669)
                Case Else
                    instructionLabel.Text = StringTable2.GetText(328728)
            End Select
        End If

        ' The measured text ends with the variable count, so with 250 variables the string ends in
        ' "250" and the offset widens with more digits. Using disposes the Graphics object.
        Using G As System.Drawing.Graphics = CreateGraphics()
            _firstTextOffset = G.MeasureString(StringTable2.GetText(50052) & _variableCount, VarsListBox.Font).Width
        End Using

        ' BuildSheet runs last because it depends on the arrays, count and flags set above.
        BuildSheet()

    End Sub

End Class
End Namespace

' Sets up a dialog for viewing and editing value label lists, with three constructors that each
' set up the shared controls for a different use and record which one ran in _formMode (0, 1 or
' 2). The parameterless constructor works on the active variable. It reads that variable's record
' and parses its value label spec into one of three sources: value/label pairs held in the spec
' itself, a workbook label list found by name, or a file path. It then selects the matching radio
' button, list entry or file path. The other two constructors place the form next to a calling
' form; one puts a single given list on the spreadsheet, the other lists every workbook label list
' and shows the first. The list box positions are matched to the workbook's one-based LabelLists
' through _arrayBase.
Imports Charting

Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class ValueLabelFrm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The controls are declared WithEvents so that handlers elsewhere in the class can attach to
    ''' them with Handles clauses.
    ''' </summary>
    Friend WithEvents FormBackPanel As RENLEVO1.PanelFormBack
    Friend WithEvents NavButtonsPanel As RENLEVO1.PanelNC
    Friend WithEvents CancelButton As RENLEVO1.ButtonNC
    Friend WithEvents OkButton As RENLEVO1.ButtonNC
    Friend WithEvents BlueBorderPanel1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents BlueBorderPanel2 As RENLEVO1.PanelBlueBorder
    Friend WithEvents SpreadControl As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SpreadSheet As FarPoint.Win.Spread.SheetView
    Friend WithEvents EditContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertValuesButton As RENLEVO1.ButtonNC
    Friend WithEvents ControlsBackPanel As RENLEVO1.PanelNC
    Friend WithEvents ListLabel As RENLEVO1.LabelNC
    Friend WithEvents ValueLabelTypePanel As RENLEVO1.PanelNC
    Friend WithEvents NamedListRadio As RENLEVO1.RadioButtonNC
    Friend WithEvents ListRadio As RENLEVO1.RadioButtonNC
    Friend WithEvents InfoLabel2 As RENLEVO1.LabelNC
    Friend WithEvents ListPanel As RENLEVO1.PanelNC
    Friend WithEvents FileRadio As RENLEVO1.RadioButtonNC
    Friend WithEvents SourceTabControl As RENLEVO1.TabControlNC
    Friend WithEvents NamedListTab As System.Windows.Forms.TabPage
    Friend WithEvents ListTab As System.Windows.Forms.TabPage
    Friend WithEvents FileTab As System.Windows.Forms.TabPage
    Friend WithEvents NamedListPanel As RENLEVO1.PanelNC
    Friend WithEvents FilePanel As RENLEVO1.PanelNC
    Friend WithEvents RenameListButton As RENLEVO1.ButtonNC
    Friend WithEvents EditListButton As RENLEVO1.ButtonNC
    Friend WithEvents NewListButton As RENLEVO1.ButtonNC
    Friend WithEvents DeleteListButton As RENLEVO1.ButtonNC
    Friend WithEvents ImportListButton As RENLEVO1.ButtonNC
    Friend WithEvents DuplicateListButton As RENLEVO1.ButtonNC
    Friend WithEvents ListNamesBox As RENLEVO1.ListBoxNC
    Friend WithEvents FilePreviewLabel As RENLEVO1.LabelNC
    Friend WithEvents FilePathTextBox As RENLEVO1.TextBoxNC
    Friend WithEvents FilePreviewTextBox As RENLEVO1.TextBoxNC
    Friend WithEvents FileBrowseButton As RENLEVO1.ButtonNC
    Friend WithEvents HeadingUnderline1 As RENLEVO1.HeadingUnderline
    Friend WithEvents EditFileButton As RENLEVO1.ButtonNC
    Friend WithEvents SaveAsListButton As RENLEVO1.ButtonNC
    Friend WithEvents InfoLabel5 As RENLEVO1.LabelNC
    Friend WithEvents InfoLabel4 As RENLEVO1.LabelNC
    Friend WithEvents HeadingUnderline3 As RENLEVO1.HeadingUnderline
    Friend WithEvents FilePanel2 As RENLEVO1.PanelNC
    Friend WithEvents FilePanel3 As RENLEVO1.PanelNC
    Friend WithEvents FileNamePathRadio As RENLEVO1.RadioButtonNC
    Friend WithEvents FileNameOnlyRadio As RENLEVO1.RadioButtonNC
    Friend WithEvents FilePanel1 As RENLEVO1.PanelNC
    Friend WithEvents HeadingUnderline2 As RENLEVO1.HeadingUnderline
    Friend WithEvents FilePanel4 As RENLEVO1.PanelNC
    Friend WithEvents TitlePanel As RENLEVO1.PanelNC
    Friend WithEvents TitleLabel As RENLEVO1.LabelNC
    Friend WithEvents InfoLabel6 As RENLEVO1.LabelNC
    Friend WithEvents InfoLabel3 As RENLEVO1.LabelNC
    Friend WithEvents InfoLabel1 As RENLEVO1.LabelNC
    Friend WithEvents InfoLabel7 As RENLEVO1.LabelNC
    Friend WithEvents InfoLabel9 As RENLEVO1.LabelNC
    Friend WithEvents InfoLabel8 As RENLEVO1.LabelNC
    Friend WithEvents ImportListButton2 As RENLEVO1.ButtonNC
    Friend WithEvents ListButtonsPanel As RENLEVO1.PanelNC
    Friend WithEvents VideoButton As RENLEVO1.ButtonOrange

    ' --------------------------------------------------------------------
    ' ----- Private variable definitions

    Dim _isInitialized As Boolean

    ''' <summary>
    ''' In the parameterless constructor this holds the active variable's index. In the single-list
    ''' constructor it holds List_Type instead.
    ''' </summary>
    Dim _currentIndex As Integer

    ''' <summary>
    ''' Filled with every field of the active variable's record (VariableField.All); only the
    ''' parameterless constructor reads it.
    ''' </summary>
    Friend _varInfo As ImportSettings.VarInfoType

    ''' <summary>
    ''' The label source kind returned by ParseLabelSpec; it chooses which Select Case branch fills
    ''' the controls.
    ''' </summary>
    Dim _inputKind As ImportSettings.LabelSource
    ''' <summary>
    ''' The offset between a workbook list number and its list box position. It stays 0 when the
    ''' list box starts with an extra leading item, so list J sits at position J. It is set to 1
    ''' when there is no leading item, so list J sits at J - 1.
    ''' </summary>
    Dim _arrayBase As Byte
    ''' <summary>
    ''' The list currently shown on the spreadsheet; NumValueLabels counts the entries in its
    ''' parallel Values and Labels arrays.
    ''' </summary>
    Dim _valueLabelList As ImportSettings.ValueLabelListType

    ''' <summary>
    ''' The full file path for the file source, with a directory added when the spec held only a
    ''' file name.
    ''' </summary>
    Dim _currentLabelName As String
    ''' <summary>
    ''' Records which constructor built the form: 0 for the active variable, 1 for editing a single
    ''' list, 2 for the list manager.
    ''' </summary>
    Dim _formMode As Byte

    ' --------------------------------------------------------------------------
    ' ----- Sets up the value label form and displays it.

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' With Manual start position, WinForms keeps the Location that PositionForm sets instead
        ' of placing the form by its default rule.
        StartPosition = FormStartPosition.Manual
        AppHelpers.PositionForm(3, Charting.AppContext.ChartFormFactory.GetMainForm(), Me)

        ' The active index must be read before ReadVarInfoField, which uses it to pick the record
        ' to load.
        _currentIndex = ExportHelpers.GetActiveIndex()

        ' Get the variable information record.
        ExportHelpers.ReadVarInfoField(ImportSettings.VariableField.All, _currentIndex, _varInfo)

        ' Set the variable title.
        Dim NewLabel As RENLEVO1.LabelNC = TitleLabel
        ' The variable name is cut to 20 characters by Ellipsis and shown in bold between string
        ' table fragments and the variable index.
        NewLabel.Text = StringTable2.GetText(322193) & _currentIndex & StringTable2.GetText(49368) & FormatHelpers.BoldText(AppHelpers.Ellipsis(_varInfo.Name, 20), False) & _
            StringTable2.GetText(322258)
        ' The info label is built the same way as the title, but with different surrounding text.
        Dim NewLabel2 As RENLEVO1.LabelNC = InfoLabel7
        NewLabel2.Text = StringTable2.GetText(322275) & _currentIndex & StringTable2.GetText(49368) & FormatHelpers.BoldText(AppHelpers.Ellipsis(_varInfo.Name, 20), False) & _
        StringTable2.GetText(322368)

        Dim NewHeading As RENLEVO1.HeadingUnderline = HeadingUnderline1
        ' The heading shows the name held at position 4 of the report layout's Name array, in
        ' bold.
        NewHeading.LabelText = StringTable2.GetText(321736) & _
            FormatHelpers.BoldText(ReportSettings.ReportLayout.Name(4), False)

        MoveTabPageControls()
        _formMode = 0

        Dim I As Integer
        Dim J As Integer
        Dim LabelSpec As String
        Dim FileDir As String
        Dim FileName As String

        ' No earlier line in this constructor sets _arrayBase, so it is still 0 here and the extra
        ' leading item is always added. Workbook list J then lands at list box position J.
        If _arrayBase = 0 Then
            ListNamesBox.Items.Add(StringTable2.GetText(301294))
        End If

        With Charting.AppContext.ChartFormFactory.GetMainForm()
            For I = 1 To .WorkbookState.LabelCount
                ListNamesBox.Items.Add(.WorkbookState.LabelLists(I).Name)
            Next I

            ' When lists exist, this selects position 0, which is the leading item added above.
            If .WorkbookState.LabelCount > 0 Then _
                ListNamesBox.SelectedIndex = 0
        End With

        ' The returned kind decides the branch below, and LabelSpec holds the spec text that each
        ' branch reads.
        _inputKind = ParseLabelSpec(_varInfo.ValueLabel, LabelSpec)

        Select Case _inputKind
            Case ImportSettings.LabelSource.NamedList
                ' The pairs in the spec fill the Values and Labels arrays, and the count returned
                ' becomes NumValueLabels.
                _valueLabelList.NumValueLabels = LabelHelpers.ParseLabelPairs(LabelSpec, _valueLabelList.Values, _valueLabelList.Labels)
                PutListOnSheet(_valueLabelList)
                ListRadio.Checked = True

            Case ImportSettings.LabelSource.ListColumn
                With Charting.AppContext.ChartFormFactory.GetMainForm()
                    For J = 1 To .WorkbookState.LabelCount
                        ' Names are matched without regard to case by upper-casing both sides. The
                        ' first match wins, and if nothing matches the selection stays where it
                        ' was.
                        If UCase(LabelSpec) = UCase(.WorkbookState.LabelLists(J).Name) Then
                            ' For example, with three lists and a match at J = 2, position 2 is
                            ' selected, because the leading item is at 0 and _arrayBase is 0.
                            ListNamesBox.SelectedIndex = J - _arrayBase
                            PutListOnSheet(.WorkbookState.LabelLists(J))
                            Exit For
                        End If
                    Next J
                End With
                ' The selection may have just changed, so the button states are refreshed before
                ' the radio button is set.
                UpdateButtonsEnabled()
                NamedListRadio.Checked = True

            Case ImportSettings.LabelSource.FileSource
                If LabelSpec <> "" Then
                    FileHelpers.SplitPath(LabelSpec, FileDir, FileName)
                    ' A spec that carries its own directory is kept as given, and the full-path
                    ' option is selected.
                    If FileDir <> "" Then
                        _currentLabelName = LabelSpec
                        FileNamePathRadio.Checked = True
                    Else
                        ' A bare file name gets the report layout directory, or the default
                        ' directory when that is empty, joined to the name by a string table
                        ' separator.
                        If ReportSettings.ReportLayout.Directory <> "" Then
                            _currentLabelName = ReportSettings.ReportLayout.Directory & StringTable2.GetText(148695) & FileName
                        Else
                            _currentLabelName = ReportSettings.DefaultDirectory & StringTable2.GetText(148695) & FileName
                        End If
                        FileNameOnlyRadio.Checked = True
                    End If
                    FilePathTextBox.Text = _currentLabelName
                Else
                    ' An empty file spec clears the stored path but still selects the file source.
                    _currentLabelName = ""
                End If
                FileRadio.Checked = True
        End Select

    End Sub
    ' --------------------------------------------------------------------------


    ' --------------------------------------------------------------------------
    ' ----- Opens the form to edit a single value label list.
    Friend Sub New(ByVal List_Type As Integer, _
                       ByVal NewVarData As ImportSettings.ValueLabelListType, _
                       ByVal CallingForm As Form)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' This constructor does not fill the list names box and leaves _arrayBase at 0.
        _formMode = 1
        ' _currentIndex carries the list type here rather than a variable index.
        _currentIndex = List_Type


        StartPosition = FormStartPosition.Manual
        AppHelpers.PositionForm(3, CallingForm, Me)


        Me.Text = StringTable2.GetText(322373)

        Dim NewHeading As RENLEVO1.HeadingUnderline = HeadingUnderline3
        NewHeading.LabelText = StringTable2.GetText(322432) & _
            FormatHelpers.BoldText(NewVarData.Name, False)

        MoveTabPageControls()

        SetScreenInputState(3)
        ' The list passed in is stored first so that the spreadsheet and any later edits work on
        ' this form's own field.
        _valueLabelList = NewVarData
        PutListOnSheet(_valueLabelList)

    End Sub
    ' --------------------------------------------------------------------------

    ' --------------------------------------------------------------------------
    ' ----- Opens the form to create new value label lists.
    Friend Sub New(ByVal CallingForm As Form)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        StartPosition = FormStartPosition.Manual
        AppHelpers.PositionForm(3, CallingForm, Me)

        Text = StringTable2.GetText(322467)

        MoveTabPageControls()

        SetScreenInputState(4)
        _arrayBase = 1
        _formMode = 2

        Dim I As Integer

        With Charting.AppContext.ChartFormFactory.GetMainForm()
            For I = 1 To .WorkbookState.LabelCount
                ListNamesBox.Items.Add(.WorkbookState.LabelLists(I).Name)
            Next I

            If .WorkbookState.LabelCount > 0 Then
                ' Position 0 maps to workbook list 1, which is why LabelLists(1) is the list shown
                ' on the next line.
                ListNamesBox.SelectedIndex = 0
                PutListOnSheet(.WorkbookState.LabelLists(1))
            End If
        End With

        ' The button states are refreshed whether or not any list exists, so an empty workbook
        ' still gets its buttons set.
        UpdateButtonsEnabled()

    End Sub
    ' ---------------------End New Value Label List---------------------------

End Class
End Namespace

' Runs the main panel form's lifecycle: loading, keyboard navigation, placing each tab's rows,
' resizing and closing. HandleFormLoad works with EventsEnabled False, opens tab 1 through
' TabButton_MouseDown, then restores the side panel, options panel and splitter settings that
' PanelFrm_FormClosing saves under the same keys. ArrangeTabLayout walks every active, solved tab,
' orders that tab's records by sort key and places their controls row by row. IsInitialized is set
' only in PanelFrm_Shown, so resizes before the form is shown do nothing.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports RENLEVO1
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handlers that fire while tabs are selected and splitters are set can check EventsEnabled,
    ''' which stays False until the saved settings are restored. IsDirtyFlag is held False for the
    ''' whole load and becomes True only after layout resumes.
    ''' </summary>
    Private Sub HandleFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.SuspendLayout()
        EventsEnabled = False
        IsDirtyFlag = False
        ActiveTabIndex = 0
        InitializeMenus()
        StateHolder.SSInvalidBackColor = Color.White
        StateHolder.SSValidBackColor = Color.Yellow
        ' The caption joins the procedure's name, a fixed text and the active entry's extra
        ' caption, then trims it; the next line swaps one fixed text for another inside it.
        Me.Text = Trim(ReportSettings.Entries(ProcIdNum).ProcName & StringTable2.GetText(50052) & ReportSettings.ActiveEntry.AdditionalCaption)
        Me.Text = Replace(Me.Text, StringTable2.GetText(399626), StringTable2.GetText(399635))
        MacroRecorder.RecordProcedure(-ProcIdNum)

        ' A left click on the first tab button is simulated, so the tab is selected and
        ' DefaultButton is set as if the user had clicked it.
        TabButton_MouseDown(TabButton1(1), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))

        ' If EventsEnabled is still False after the click, the tab splitter goes to 654 scaled for
        ' DPI, and that value is stored in both ModeCountA and ModeCountB.
        If EventsEnabled = False Then
            ModeCountB = DpiScaler.ScaleByDpi(654)
            ModeCountA = ModeCountB
            Me.SplitContainerTabs.SplitterDistance = ModeCountB
        End If

        ' The default is True when nothing is saved; FormClosing writes this key from ModeFlagB.
        SetSidePanelVisible(CBool(DpiScaler.ReadSetting(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(264632), CStr(True), 500)))
        RestoreSidePanel()
        Me.SplitContainerNC1.Panel1MinSize = DpiScaler.ScaleHeight(92)
        Me.SplitContainerNC1.Panel2MinSize = DpiScaler.ScaleHeight(310)

        ' The saved distance is read as text and only its integer part is used; with nothing
        ' saved, MaxTabCount scaled by height is the default.
        Me.SplitContainerNC1.SplitterDistance = CInt(MathHelper.ParseIntegerPart(DpiScaler.ReadSetting(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(399642), CStr(DpiScaler.ScaleHeight(MaxTabCount)), 500)))

        ' The options panel starts collapsed by default; FormClosing writes this key from
        ' ModeFlagD.
        SetPanelCollapsed(CBool(DpiScaler.ReadSetting(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(399675), CStr(True), 500)))
        DpiScaler.SetFormSize(Me, 1130, 886, 830, 530, "")

        EventsEnabled = True

        FavoritesModule.ResetPanelState()

        Me.ResumeLayout()
        IsDirtyFlag = True
        ' Procedures 201, 202 and 203 also load their cell values, after layout has resumed (this
        ' program's own, Mode 0; AppLayout's pages of those numbers are other procedures).
        If ReportSettings.Mode <> 0 Then Exit Sub
        Select Case ProcIdNum
            Case 201, 202, 203
                LoadCellValues()
                ' The cursor is reset only after the cell values have loaded.
                Cursor.Current = System.Windows.Forms.Cursors.Default
        End Select
    End Sub

    ''' <summary>
    ''' Keys this form handles return True and never reach the base class; every other key goes to
    ''' MyBase.ProcessCmdKey. Keys.LButton (1) Or Keys.Back (8) equals Keys.Tab (9), so the second
    ''' test catches Shift+Tab.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Dim processed As Boolean = False

        'Select calculation tabs using the up and down arrow keys
        If keyData = Keys.Up Or keyData = Keys.Down Then
            If DefaultButton.Focused Then
                Select Case keyData
                    Case Keys.Up
                        ' Tabs are numbered 1 to NumTabs, so Up on tab 1 and Down on the last tab
                        ' do nothing, yet the key is still consumed.
                        If ActiveTabIndex > 1 Then TabButton_MouseDown(TabButton1(ActiveTabIndex - 1), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                    Case Keys.Down
                        If ActiveTabIndex < NumTabs Then TabButton_MouseDown(TabButton1(ActiveTabIndex + 1), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                End Select
                LayoutFlag = True
                ' Focus goes back to DefaultButton, which now belongs to the newly selected tab,
                ' so repeated arrow presses keep moving between tabs.
                DefaultButton.Focus()
                processed = True
            End If

        ElseIf keyData = Keys.Tab Or keyData = (Keys.LButton Or _
        Keys.Back Or Keys.Shift) Then
            LayoutFlag = True
            If RichTextBox_Notes.Focused Then
                ' With ModeFlagD True, the notes box is left to the base class's key handling.
                If ModeFlagD = False Then
                    If keyData = Keys.Tab Then
                        ' Tab jumps from the notes straight to TabButton_Tab, while Shift+Tab
                        ' moves back to the previous control in tab order.
                        TabButton_Tab.Focus()
                    Else
                        SelectNextControl(RichTextBox_Notes, False, True, True, True)
                    End If
                    processed = True
                End If

            ElseIf _sheetIndex > 0 Then
                ' A positive _sheetIndex picks the active spreadsheet; Tab and Shift+Tab leave it
                ' forward or backward instead of being handled inside the grid.
                If Spreadsheet(_sheetIndex).Focused Then
                    If keyData = Keys.Tab Then
                        SelectNextControl(Spreadsheet(_sheetIndex), True, True, True, True)
                    Else
                        SelectNextControl(Spreadsheet(_sheetIndex), False, True, True, True)
                    End If
                    processed = True
                End If
            End If
        End If

        If processed = False Then processed = MyBase.ProcessCmdKey(msg, keyData)
        Return processed
    End Function
    ''' <summary>
    ''' Controls anchored top-right are hidden when they come within 10 scaled pixels of the help
    ''' button. For example, at 100% scaling with help Right 300 and a control at Left 305, 305 - 10
    ''' = 295, and because 300 &gt; 295 the control is hidden. All other controls are always shown.
    ''' </summary>
    Private Sub UpdateControlVisibility()
        Dim c As Control
        For Each c In Panel_ButtonList_Layout.Controls
            If c.Anchor = (AnchorStyles.Top Or AnchorStyles.Right) Then
                If TabButton_Help.Right > c.Left - DpiScaler.ScaleByDpi(10) Then
                    c.Visible = False
                Else
                    c.Visible = True
                End If
            Else
                c.Visible = True
            End If
        Next
        Dim pnl As Panel = Panel_ButtonList_Layout
        DpiScaler.ScalePanel(pnl)
        Call showtoolbox_LC_AsPartOfTab(CType(pnl, PanelNC))
        Panel_ButtonList_Layout.Refresh()
    End Sub
    ''' <summary>
    ''' Runs only in Mode 0. User fields are loaded first so that the records imported under the tab
    ''' text are added to them; the import is noted in the notes box, and then default fields are
    ''' applied.
    ''' </summary>
    Private Sub InitializeRecords()
        If ReportSettings.Mode = 0 Then
            ReportSettings.NumOfSolutionButtons = 0
            Dim tabstring As String = StringTable2.GetText(399696)
            ButtonFactory.GetUserFields(Records, NumFields)
            Call ButtonFactory.ImportRecords(tabstring, NumFields, ProcIdNum, Records)
            RichTextHelper.AppendNote(RichTextBox_Notes, StringTable2.GetText(399711) & tabstring & StringTable2.GetText(399730))
            TempID = ""
            ButtonFactory.GetDefaultFields(Records, NumFields, Me)
        End If
    End Sub
    ''' <summary>
    ''' Does nothing unless ProcessState.HasLiteral is set. Tabs past the upper bound of
    ''' ProcessState.Counters end the loop.
    ''' </summary>
    Friend Sub ArrangeTabLayout()
        If ProcessState.HasLiteral Then
            Dim AddButtons() As Integer
            Dim rowLayout As ButtonFactory.LayoutState
            Dim aarow, nextRow As Integer
            Dim currentType As Enums._ButtonType
            For Tabnum As Integer = 1 To NumTabs
                If Tabnum > UBound(ProcessState.Counters) Then Exit For
                If ProcessState.Counters(Tabnum).Active AndAlso ProcessState.Counters(Tabnum).TabSolved Then

                    With ProcessState.Counters(Tabnum)
                        rowLayout.Push(.Adjustment, .DefaultSpacing, .Offset)

                        Dim sortKeys(NumFields), ValueArray2(NumFields) As Double
                        Dim NumSolveForButtons As Integer = 0

                        ' Records store a zero-based TabNum, so the test is TabNum + 1 = Tabnum.
                        ' If a tab has several SolveForList_100 records, the last one sets
                        ' IntegerDigits.
                        For fld As Integer = 1 To NumFields
                            With Records(fld)
                                If .TabNum + 1 = Tabnum Then
                                    If .ButtonType = Enums._ButtonType.SolveForList_100 Then
                                        rowLayout.IntegerDigits = rowLayout.ComputeSize(Enums._ButtonType.SolveForList_100, 0, 0, .Level, True)
                                    End If
                                End If
                            End With
                        Next

                        ' Every record starts with the key 100000 + fld; for example, field 7 gets
                        ' 100007. Only records on this tab whose SortValue exceeds IntegerDigits
                        ' take their SortValue as key and are counted. For those, the second value
                        ' is VariableNum plus Increment when Increment is nonzero.
                        For fld As Integer = 1 To NumFields
                            With Records(fld)
                                sortKeys(fld) = 100000 + fld
                                ValueArray2(fld) = 100000 + fld
                                If .TabNum + 1 = Tabnum Then
                                    If .SortValue > rowLayout.IntegerDigits Then
                                        NumSolveForButtons += 1
                                        sortKeys(fld) = .SortValue
                                        If .Increment = 0 Then
                                            ValueArray2(fld) = .VariableNum
                                        Else
                                            ValueArray2(fld) = .VariableNum + .Increment
                                        End If
                                    End If
                                End If
                            End With
                        Next
                        Call RankUtilities.SortByGroupedKeys(NumFields, sortKeys, ValueArray2, AddButtons)

                        ' Only the first NumSolveForButtons sorted indexes are kept, and these are
                        ' read as the counted records.
                        ReDim Preserve AddButtons(NumSolveForButtons)

                        For j As Integer = 1 To NumSolveForButtons
                            With Records(AddButtons(j))
                                If .fieldRow <> -1 Then
                                    currentType = CType(.ButtonType, Enums._ButtonType)
                                    Select Case currentType
                                        Case Enums._ButtonType.HeadingPanel_36
                                            ' A heading whose Notes contain a fixed text is laid
                                            ' out as a subheading. Only currentType changes;
                                            ' .ButtonType is still used for positioning below.
                                            If InStr(.Notes, StringTable2.GetText(399781)) <> 0 Then currentType = Enums._ButtonType.SubHeadingPanel_26

                                    End Select
                                    If currentType = Enums._ButtonType.VertSpacer_28 Then
                                        rowLayout.Highlight = True
                                        aarow = rowLayout.ComputeSize(currentType, 0, CInt(.SpacerRow), 0, False)
                                    Else
                                        aarow = rowLayout.ComputeSize(currentType, 0, 0, .Level, True)
                                    End If

                                    If .ButtonType <> Enums._ButtonType.SolveForList_100 Then
                                        ' AutoScrollPosition.Y is zero or negative, so adding it
                                        ' places the row relative to the panel's scrolled content.
                                        ' SolveForList_100 rows are sized but never positioned.
                                        aarow += LayoutPanel1(Tabnum).AutoScrollPosition.Y
                                        PositionRowControls(CType(.ButtonType, Enums._ButtonType), AddButtons(j), aarow, .Notes)
                                    End If
                                    If j < NumSolveForButtons Then
                                        ' With no later row shown, nextRow 0 reads key 0, so
                                        ' Highlight is set.
                                        nextRow = 0
                                        For aaa As Integer = j + 1 To NumSolveForButtons
                                            If Records(AddButtons(aaa)).fieldRow <> -1 Then
                                                nextRow = AddButtons(aaa)
                                                Exit For
                                            End If
                                        Next
                                        ' Keys closer than 5 count as one group. With keys 200 and
                                        ' 203, Highlight turns False unless the next row is
                                        ' Compact or VertSpacer, which leave it unchanged. With
                                        ' keys 200 and 210, Highlight is set True.
                                        If sortKeys(AddButtons(j)) < sortKeys(nextRow) + 5 And sortKeys(AddButtons(j)) > sortKeys(nextRow) - 5 Then
                                            Select Case rowLayout.MapElementKind(CType(Records(nextRow).ButtonType, Enums._ButtonType))

                                                Case ButtonFactory.ButtonMode.Compact, ButtonFactory.ButtonMode.VertSpacer
                                                    'do nothing
                                                Case Else
                                                    rowLayout.Highlight = False
                                            End Select
                                        Else
                                            rowLayout.Highlight = True
                                        End If
                                    End If
                                End If
                            End With
                        Next
                    End With
                End If
                ' Cleared for every tab visited, solved or not, so a tab is arranged again only
                ' after TabSolved is set anew.
                ProcessState.Counters(Tabnum).TabSolved = False


            Next
        End If
    End Sub

    ' The form's events.

    Private Sub PanelFrm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The active tab's button (DefaultButton, set by TabButton_MouseDown) takes the focus back.
        If EventsEnabled Then DefaultButton.Focus()
    End Sub

    ''' <summary>
    ''' Setting IsInitialized before the first visibility pass lets PanelFrm_Resize act from now on.
    ''' </summary>
    Private Sub PanelFrm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' UpdateDisplay does nothing until IsInitialized is set.
        IsInitialized = True
        UpdateControlVisibility()
    End Sub

    Private Sub PanelFrm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not IsInitialized Then Exit Sub
        ' Hidden controls are checked again on every later resize, except while the form is
        ' minimized.
        If Not (MyBase.WindowState = FormWindowState.Minimized) Then UpdateControlVisibility()
    End Sub

    Private Sub PanelFrm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saves what HandleFormLoad reads back: the form size, the side panel, the options panel and
        ' the splitter position.
        DpiScaler.UnloadForm(Me)
        ' Boolean.ToString writes "True" or "False", which CBool in HandleFormLoad reads back.
        DpiScaler.SaveSetting(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(264632), ModeFlagB.ToString, True)
        DpiScaler.SaveSetting(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(399675), ModeFlagD.ToString, True)
        DpiScaler.SaveSetting(DpiScaler.ConfigScope.CurrentUser, Me.Name, StringTable2.GetText(399642), CStr(Me.SplitContainerNC1.SplitterDistance), True)
    End Sub

End Class
End Namespace

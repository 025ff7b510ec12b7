' Builds a form's tabbed input page at run time from a list of field records. When
' ReportSettings.Mode is 0, Panel_Init loads the records and tab captions for the current process
' id; otherwise it uses the counts and captions already set. It creates one layout panel, one tab
' button and one set of spacer panels per tab, copying their look from the template controls
' TopTabButtonPanel1 and TopTabButton1. It then gives the records a reading order, hands each one
' to PanelInitialize, scales the form for DPI and only then fixes checkbox positions.
' InitializeLabel builds one field label, and the handlers give tab buttons hover and focus
' feedback.
Option Strict Off
Option Explicit On

Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The steps must stay in this order: control arrays are sized before PanelInitialize fills
    ''' them, and the checkbox placement needs controls that have already been DPI-scaled.
    ''' </summary>
    Public Sub Panel_Init()
        'initialize panel GUI controls
        Dim X, J, Y, Z As Integer
        Dim NewTabCaption() As String
        Dim FirstTabNumControl As Integer
        Dim ControlTop() As Double
        Dim ControlLeft() As Double
        Dim ControlNumOrderIndex() As Integer
        Dim XTemp() As Integer

        If ReportSettings.Mode = 0 Then
            ButtonFactory.ParseRecord(ProcIdNum, NumFields, Records, ITabCaption, ProcessState)
            If NumFields > 0 Then
                'Use spaces, not commas, to delimit tab caption
                NumTabs = LineParser.GetColumnCount(ITabCaption, " "c, NewTabCaption)
                ' NumTabs + 1 means no tab gets the extra 9-pixel gap or the divider line unless
                ' the marker caption is found below.
                FirstTabNumControl = NumTabs + 1
                For X = 1 To NumTabs
                    ' The caption "( $ )" is a marker, not a tab: later captions shift left over
                    ' it, NumTabs drops by one and the tab before it becomes FirstTabNumControl.
                    ' For example, captions "A B ( $ ) C" give 4 columns; the marker at X = 3
                    ' leaves A, B, C, NumTabs = 3 and FirstTabNumControl = 2.
                    If NewTabCaption(X) = "( $ )" Then
                        FirstTabNumControl = X - 1
                        NumTabs = NumTabs - 1
                        For Z = X To NumTabs
                            NewTabCaption(Z) = NewTabCaption(Z + 1)
                        Next Z
                        Exit For
                    End If
                Next X

                System.Windows.Forms.Application.DoEvents()
                Panel_Analysis_NumBox.Text = "Proc ID num: " & ProcIdNum
                HelpPopup_Textbox1.Text = "Proc ID name: " & ReportSettings.Entries(ProcIdNum).ProcName
            End If
        Else
            ' The column count is discarded here; the array is cut or padded to the caller's
            ' NumTabs, and any padded slot stays Nothing.
            LineParser.GetColumnCount(ITabCaption, " "c, NewTabCaption)
            ReDim Preserve NewTabCaption(NumTabs)
        End If

        ' Arrays are 1-based and slot 0 stays unused. When Mode is not 0, NumTabs, NumFields and
        ' the tab captions (ITabCaption) are the ones the caller set.
        ReDim LayoutPanel1(NumTabs)
        ReDim TabButtonPanel1(NumTabs)
        ReDim TabButton1(NumTabs)
        ReDim TabSpacerSilver1(NumTabs)
        ReDim TabSpacerSilverInside1(NumTabs)
        ReDim TabSpacerWhite1(NumTabs)
        'Set up tab buttons for (possibly) multiple layout panels
        For X = 1 To NumTabs
            LayoutPanel1(X) = New RENLEVO1.PanelNC
            With LayoutPanel1(X)
                .BackColor = System.Drawing.Color.Transparent
                .AutoScroll = True
                .Dock = DockStyle.Fill
                LayoutHostPanel.Controls.Add(LayoutPanel1(X))
                AddHandler LayoutPanel1(X).Click, AddressOf LayoutPanel_Click

                'set up TabButtonPanel panel
            End With
            TabButtonPanel1(X) = New RENLEVO1.PanelCurvedNC
            With TabButtonPanel1(X)
                .Visible = True
                .BackColor = TopTabButtonPanel1.BackColor
                .BackColor2 = TopTabButtonPanel1.BackColor2
                ' Tab rows stack downward, each its height plus 2 pixels below the last, and tabs
                ' past FirstTabNumControl drop a further 9. With Top 10 and Height 20, tab 3 lands
                ' at 10 + 22 * 2 = 54, or 63 if it follows the marker.
                .Top = TopTabButtonPanel1.Top + (TopTabButtonPanel1.Height + 2) * (X - 1) + (IIf(X > FirstTabNumControl, 9, 0))
                .Left = TopTabButtonPanel1.Left
                .Height = TopTabButtonPanel1.Height
                .Width = TopTabButtonPanel1.Width
                .Curvature = TopTabButtonPanel1.Curvature
                .CurveMode = TopTabButtonPanel1.CurveMode
                .BorderColor = TopTabButtonPanel1.BorderColor
                .BorderStyle = BorderStyle.None
            End With
            'Set up Tab Buttons
            TabButton1(X) = New RENLEVO1.ButtonNC
            With TabButton1(X)
                .Text = NewTabCaption(X)
                .TabIndex = X
                .TabStop = False
                .Dock = TopTabButton1.Dock
                .Font = TopTabButton1.Font
                .TextAlign = TopTabButton1.TextAlign
                .AutoSize = TopTabButton1.AutoSize
                .BackColor = TopTabButton1.BackColor
                .FlatStyle = TopTabButton1.FlatStyle
                .FlatAppearance.BorderSize = TopTabButton1.FlatAppearance.BorderSize
                .FlatAppearance.BorderColor = TopTabButton1.FlatAppearance.BorderColor
                .FlatAppearance.MouseDownBackColor = TopTabButton1.FlatAppearance.MouseDownBackColor
                .FlatAppearance.MouseOverBackColor = TopTabButton1.FlatAppearance.MouseOverBackColor
                TabButtonPanel1(X).Controls.Add(TabButton1(X))
                AddHandler TabButton1(X).MouseDown, AddressOf TabButton_MouseDown
                AddHandler TabButton1(X).MouseEnter, AddressOf TabButton_MouseEnter
                AddHandler TabButton1(X).MouseLeave, AddressOf TabButton_MouseLeave
                AddHandler TabButton1(X).LostFocus, AddressOf TabButton_LostFocus
                AddHandler TabButton1(X).GotFocus, AddressOf TabButton_GotFocus
            End With
            'set up Tab Spacer-bottom border panel
            TabButtonHostPanel.Controls.Add(TabButtonPanel1(X))
            ' ActivePanel becomes a one-pixel silver divider 5 pixels below the last tab before
            ' the marker, separating the two groups of tabs.
            If X = FirstTabNumControl Then
                With ActivePanel
                    .Height = 1
                    .BackColor = System.Drawing.Color.Silver
                    .Top = TabButtonPanel1(X).Bottom + 5
                    .Width = CategoryTitlePanel.Width - 15
                    .Left = TabButton1(X).Left + 5
                End With
                TabButtonHostPanel.Controls.Add(ActivePanel)
            End If
            'set up TabSpacer lines
            TabSpacerSilverInside1(X) = New RENLEVO1.PanelNC
            With TabSpacerSilverInside1(X)
                .Visible = True
                .BackColor = TabSpacerSilverInside.BackColor
                .Dock = DockStyle.Fill
                TabSpacerSilverInside.Controls.Add(TabSpacerSilver1(X))
            End With
            ' Each silver spacer starts hidden; its Top follows its tab row, offset by the top
            ' spacer and the back panel's top padding.
            TabSpacerSilver1(X) = New RENLEVO1.PanelNC
            With TabSpacerSilver1(X)
                .Visible = False
                .BackColor = System.Drawing.Color.Silver
                .Padding = New Padding(0, 1, 0, 1)
                .Height = TabButtonPanel1(X).Height
                .Width = DpiScaler.ScaleByDpi(25)
                .Top = TabButtonPanel1(X).Top + TabTopSpacer.Height + TabButtonBackPanel.Padding.Top
                .Left = DpiScaler.ScaleByDpi(-2)
                .Controls.Add(TabSpacerSilverInside1(X))
                TabSpacerSilverInside.Controls.Add(TabSpacerSilver1(X))
            End With
            ' The white spacer starts hidden and sits on CategoryTab.Panel1 in front of its
            ' siblings, one scaled pixel wide and two scaled pixels shorter than the tab row.
            TabSpacerWhite1(X) = New RENLEVO1.PanelNC
            With TabSpacerWhite1(X)
                .Visible = False
                .BackColor = System.Drawing.Color.White
                .Height = TabButtonPanel1(X).Height - DpiScaler.ScaleHeight(2)
                .Width = DpiScaler.ScaleByDpi(1)
                .Top = TabButtonPanel1(X).Top + TabTopSpacer.Height + DpiScaler.ScaleHeight(1)
                .Left = DpiScaler.ScaleByDpi(0)
                CategoryTab.Panel1.Controls.Add(TabSpacerWhite1(X))
                .BringToFront()
            End With
            'End of Tab Spacer lines
        Next X
        'resize the TabButtonPanel to fit all of the buttons
        TabButtonBackPanel.Height = TabButtonPanel1(NumTabs).Bottom + 2 * TabButtonBackPanel.Padding.Bottom
        'make the title heading fit all the Tab buttons and their panels
        HeadingPanelTitle.Height = TabButtonBackPanel.Height - 2
        ' The back panel height set above reads the last tab's panel, so at least one tab must
        ' exist when this runs.
        HeadingPanelTitle.Top = TabButtonBackPanel.Top + TabTopSpacer.Height + 1
        HeadingPanelTitle.SendToBack()

        ' Per-field control arrays are indexed by record number, so slot X always belongs to
        ' Records(X); slots for records that build no such control stay Nothing.
        ReDim Textbox1(NumFields)
        ReDim Checkbox1(NumFields)
        ReDim Combobox1(NumFields)
        ReDim HeadingPanel1(NumFields)
        ReDim HeadingPanel2(NumFields)
        ReDim Listbox1(NumFields)
        ReDim CheckedListbox1(NumFields)
        ReDim Picturebox1(NumFields)
        ReDim Label1(NumFields)
        ReDim Button1(NumFields)
        ReDim Button2(NumFields)
        ReDim Button3(NumFields)
        ReDim Button4(NumFields)
        ReDim RadioButton1(NumFields)
        ReDim PanelBlue1(NumFields)
        ReDim SpreadsheetPanel(NumFields)
        ReDim Spreadsheet(NumFields)
        ReDim DateTime1(NumFields)
        J = 0
        ReDim XTemp(NumFields)
        ReDim ControlTop(NumFields)
        ReDim ControlLeft(NumFields)
        For X = 1 To NumFields
            With Records(X)
                ' Records whose Command1 is -1, 6, 36 or 51 are left out of the ordering; J counts
                ' the rest and XTemp maps each compact position back to its record number.
                If Not (.Command1 = -1) _
                And Not (.Command1 = 6) _
                And Not (.Command1 = 36) _
                And Not (.Command1 = 51) _
                    Then
                    J = J + 1
                    XTemp(J) = X
                    ' The vertical key is RefY plus HandShift, so a shifted control is ordered
                    ' where it is drawn.
                    ControlTop(J) = .RefY + .HandShift
                    ControlLeft(J) = .RefX
                End If
            End With
        Next X
        ' The three arrays are trimmed to the J kept records, so their upper bound matches the
        ' count passed to the sort.
        ReDim Preserve XTemp(J)
        ReDim Preserve ControlTop(J)
        ReDim Preserve ControlLeft(J)
        'give attached controls the horizontal position of the control they belong to
        For X = 1 To J
            ' For a record whose kind maps to Button3, the record named in its AttachedTo takes
            ' its left key. If record 7 (RefX 300) is attached to record 4 (RefX 120), record 4
            ' sorts with left 300. If the target was left out above, nothing changes.
            If ProcessState.MapElementKind(CType(Records(XTemp(X)).Command1, Enums._ButtonType)) = ButtonFactory.ButtonMode.Button3 Then
                For Y = 1 To J
                    If XTemp(Y) = Records(XTemp(X)).AttachedTo Then
                        ControlLeft(Y) = ControlLeft(X)
                        Exit For
                    End If
                Next Y
            End If
        Next X
        ' ControlNumOrderIndex comes back holding compact positions ranked from the left and top
        ' keys, so the loop below gives each ranked record its 1-based ReorderNum.
        RankUtilities.SortByGroupedKeys(J, ControlLeft, ControlTop, ControlNumOrderIndex)
        For X = 1 To J
            Records(XTemp(ControlNumOrderIndex(X))).ReorderNum = X
        Next X
        For X = 1 To NumFields
            With Records(X)
                ' Every record except -1 is built here, including codes 6, 36 and 51, which got no
                ' ReorderNum.
                If Not (.Command1 = -1) Then
                    PanelInitialize(.Ylocation + 1, .Command1, X, .Command2, .RefX, .RefY - 8,
                                    .HandShift, .LocationPercent, .ExploreProcPointer)
                End If
            End With
        Next X
        For X = 1 To NumFields
            ' Only some records own a blue panel, hence the Nothing check; it goes to the back so
            ' the controls drawn over it stay visible.
            If Not PanelBlue1(X) Is Nothing Then
                PanelBlue1(X).SendToBack()
            End If
            'bring checkboxes, (not including preceding blue panels) to the front
            If Records(X).Command1 = 29 Then
                ' A checkbox record (Command1 29) is brought forward after its own blue panel has
                ' been sent back.
                Checkbox1(X).BringToFront()
            End If
        Next X
        InitializeButtons()
        InitializeHelpButtons()
        ' Scaling runs after every control exists; the checkbox placement below therefore works in
        ' scaled pixels and scales its offsets with DpiScaler.
        DpiScaler.ScaleForm(Me, False)

        For X = 1 To NumFields
            If Records(X).Command1 = 29 Then
                For Y = 1 To NumFields
                    If Records(Y).AttachedTo = X Then
                        ' A checkbox is placed inside the first button attached to it, 3 scaled
                        ' pixels from that button's right edge and 3 below its top; a checkbox
                        ' with no attached record keeps its position.
                        Checkbox1(X).Left = Button1(Y).Right - Checkbox1(X).Width - DpiScaler.ScaleByDpi(3)
                        Checkbox1(X).Top = Button1(Y).Top + DpiScaler.ScaleHeight(3)
                        Exit For
                    End If
                Next Y
            End If
        Next X

        ' Record values are loaded only after the layout and scaling are done.
        InitializeRecords()
        RichTextHelper.HideResultsBox(Me)
        ToolTipHelper.ShowHelpPopup(HelpBox, Me)
        FrameNavigator.MyLowerBorder()
    End Sub

    ''' <summary>
    ''' Creates label K on layout panel P. Left is set after PositionRowControls, so LeftPos
    ''' overrides any left that call assigns. The shown text is the OptionLabel parsed from the
    ''' record, not LabelText, which goes only to PositionRowControls.
    ''' </summary>
    Private Sub InitializeLabel(ByVal P As Integer, ByVal K As Integer, ByVal LabelText As String, ByVal XLoc As Integer,
                                ByVal LeftPos As Integer, ByVal Reserved1 As Integer, ByVal Reserved2 As Integer)
        'P is the layout panel index
        'K is the file index
        'LabelText is the label text of this line
        'XLoc is the column location of this line
        'LeftPos is the left position of the label
        Dim LineType As Charting.PlotData.LabelInfo
        Dim FontStyleType As FontStyle
        ' Zero is FontStyle.Regular, so the label is regular unless the parsed bold flag is -1,
        ' which is True in VB.
        FontStyleType = 0
        Label1(K) = New RENLEVO1.LabelNC
        With Label1(K)
            .Font = Label_Initialize.Font
            PositionRowControls(Enums._ButtonType.Label_6, K, XLoc, LabelText)
            .Left = LeftPos
            .Height = 17
            FrameNavigator.ParseVersionSuffix(Records(K), LineType)
            ' A Font code of 0 keeps the template colour; any other code is turned into a colour.
            If Records(K).Font <> 0 Then .ForeColor = ButtonFactory.ColorForCode(Records(K).Font)
            .Text = LineType.OptionLabel
            If LineType.BoldFlag = -1 Then
                FontStyleType = FontStyleType Or FontStyle.Bold
            End If
            ' The font is rebuilt from the template font with only the computed style, giving bold
            ' or regular.
            .Font = New Font(.Font, FontStyleType)
            .AutoSize = True
            .Visible = True
            ' A record whose Locked value is 1 shows a disabled, greyed label.
            If Records(K).Locked = 1 Then
                Label1(K).Enabled = False
            End If
            LayoutPanel1(P).Controls.Add(Label1(K))
        End With
    End Sub

    ' The handlers Panel_Init joins to the layout panels and the tab buttons.

    Private Sub LayoutPanel_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' A click on the empty page takes the focus, so an edited input is validated.
        CType(sender, Control).Focus()
    End Sub

    Private Sub TabButton_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        ' IndexOf returns -1 for an unknown sender and can never return 0 here because slot 0 is
        ' unused, so button <= 0 means the sender is not a tab button; the active tab keeps its
        ' own colours.
        Dim button As Integer = Array.IndexOf(TabButton1, sender)
        If button <= 0 OrElse button = ActiveTabIndex Then Exit Sub
        TabButtonPanel1(button).BackColor = Color.Gainsboro
        TabButtonPanel1(button).BackColor2 = Color.Gainsboro
    End Sub

    Private Sub TabButton_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        Dim button As Integer = Array.IndexOf(TabButton1, sender)
        If button <= 0 OrElse button = ActiveTabIndex Then Exit Sub
        ' Leaving always restores Transparent, not the template panel's colours.
        TabButtonPanel1(button).BackColor = Color.Transparent
        TabButtonPanel1(button).BackColor2 = Color.Transparent
    End Sub

    Private Sub TabButton_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        Dim btn As Control = CType(sender, Control)
        ' Underline marks the focused tab button and is added on top of its current style.
        btn.Font = New Drawing.Font(btn.Font, btn.Font.Style Or FontStyle.Underline)
    End Sub

    Private Sub TabButton_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        Dim btn As Control = CType(sender, Control)
        ' Only the underline bit is cleared, so bold or other styles stay as they were.
        btn.Font = New Drawing.Font(btn.Font, btn.Font.Style And Not FontStyle.Underline)
    End Sub

End Class
End Namespace

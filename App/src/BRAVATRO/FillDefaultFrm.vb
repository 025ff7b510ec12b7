' Edits a fill and its transparency, either for one object or as change-all settings kept in
' _fillChangeAll. Load wires the handlers once, lays out the panels for the mode, loads the
' current fill into the drop-down button and the spin box, and draws a preview. Each handler
' updates _fillFormat or _fillChangeAll and then calls RefreshPreview. In single mode the preview
' is drawn from _fillFormat; in change-all mode it is built in TempFillFormat from the checked
' options and TempFill. OK or Cancel sets _isCancelled, leaves the result in the Friend fields,
' and closes the form.
Imports Charting
Imports Charting.ChartStructures
Imports Charting.LineRenderer

Namespace BRAVATRO
Public NotInheritable Class FillDefaultFrm

    ''' <summary>
    ''' Set only at the end of Load. Handlers are therefore added on the first Load only, and
    ''' redraws from events raised while controls are being filled are skipped.
    ''' </summary>
    Dim Loaded As Boolean = False

    Friend _fillFormat As FillFormatStructure
    Friend _fillGroups As FillGroupsStructure
    Friend _fillStructure As FillStructure

    Friend _isCancelled As Boolean
    Friend _formType As Integer
    Friend _hasGroups As Boolean
    ''' <summary>
    ''' Chooses between editing one object's fill and editing the change-all settings; _hasGroups,
    ''' _selectedGroupName and _groupKind only shape the layout and labels.
    ''' </summary>
    Friend _isChangeAll As Boolean
    Friend _selectedGroupName As String
    Friend _groupKind As Integer
    Friend _fillChangeAll As FillChangeAllStructure
    ''' <summary>
    ''' When true, the fill button offers a colour palette and edits only Fill.SolidColor instead of
    ''' full fill styles.
    ''' </summary>
    Friend _useSolidColor As Boolean

    Private Index As Integer
    ''' <summary>
    ''' Change-all preview state: TempFill is a cloned snapshot of the edited fill, and
    ''' TempFillFormat is rebuilt from it on each refresh.
    ''' </summary>
    Private TempFillFormat As FillFormatStructure
    Private TempFill As FillStructure

    Private Sub FillDefaultFrm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.BackColor = ReportSettings.ThemeColors.Bck
        If Not Loaded Then
            AddHandler Btn_Fill.GetWindowReady, AddressOf Get_Window_Ready
            AddHandler Btn_Fill.ButtonClicked, AddressOf Button_Clicked
            AddHandler Btn_Fill.CustomButtonClicked, AddressOf Custom_Button_Clicked
            AddHandler Btn_OK.Click, AddressOf Button_Click
            AddHandler Btn_Cancel.Click, AddressOf Button_Click
            AddHandler Spin_Transparency.ValueChanged, AddressOf Number_CValueChanged
            AddHandler Check_Fill.CheckedChanged, AddressOf ObjectChanged
            AddHandler Check_Transparency.CheckedChanged, AddressOf ObjectChanged
            AddHandler Radio_Groups.CheckedChanged, AddressOf Radio_Changed
            AddHandler Radio_SingleCustom.CheckedChanged, AddressOf Radio_Changed
            AddHandler Radio_Defaults.CheckedChanged, AddressOf Radio_Changed
            Call ToolTipHelper.SetTooltipsForm(ToolTip1, Me)
        End If
        ' Order matters. Layout sets the check boxes and initializes _fillChangeAll first, then
        ' AddDrawFillsToMenu checks a radio using that state, and only then is the preview drawn.
        AddObjectsToWindows()
        AddDrawFillsToMenu()

        Dim BoxIndex As Integer = 1
        Dim Col As Color = Drawing.Color.Blue
        Dim Corner As Integer = 0
        Dim PicBox As PictureBox
        PicBox = PicBox_Current
        If _isChangeAll Then
            RefreshPreview()
            PicBox = PicBox_Current
        Else
            ' Uses the same box index, colour and corner that RefreshPreview uses in single mode,
            ' so the first image matches later redraws.
            Call ChartHelpers.RenderGradientBar(BoxIndex, Col, Corner, PicBox, _fillFormat.Fill, _fillFormat.Transparency)
        End If

        PicBox_Current = PicBox
        ' NewPicBox gets the image of PicBox_Current as drawn at load.
        NewPicBox.Image = PicBox_Current.Image
        Loaded = True

    End Sub

    Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Hiding and pumping messages first makes the form disappear before the push or clone work
        ' runs.
        Me.Hide()
        Application.DoEvents()
        Dim Name As String = CType(sender, Button).Name
        If Name = Btn_OK.Name Then
            _isCancelled = False
            ' change one object
            If Not _isChangeAll Then
                Call ColorConversion.PushFill(_fillFormat.Fill)
            Else
                ' Stores a clone, so later edits to _fillFormat do not reach the saved change-all
                ' format.
                _fillChangeAll.FillFmt = CType(_fillFormat.Clone, FillFormatStructure)
            End If
        ElseIf Name = Btn_Cancel.Name Then
            _isCancelled = True
        End If

        ' If the sender is neither button, _isCancelled keeps its prior value.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the colour or fill editor on the live fill, then re-snapshots TempFill so the
    ''' change-all preview shows the edit.
    ''' </summary>
    Private Sub Custom_Button_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        If _useSolidColor Then
            Call ChartHelpers.EditColor(Btn_Fill, _fillFormat.Fill.SolidColor, Index)
        Else
            Call ChartHelpers.EditFill(Btn_Fill, _fillFormat.Fill, Index)
        End If

        TempFill = CType(_fillFormat.Fill.Clone, FillStructure)
        RefreshPreview()
    End Sub

    Private Sub Button_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        If Loaded Then
            ' Unlike the load call, which passes 0, a pick passes SelectedIndex + 1, so the first
            ' item (SelectedIndex 0) arrives as 1.
            If CType(sender, Button).Name = Btn_Fill.Name Then
                If _useSolidColor Then
                    Call ChartHelpers.RenderColorSwatchFromColor(Btn_Fill.SelectedIndex + 1, Btn_Fill, _fillFormat.Fill.SolidColor)
                Else
                    Call ChartHelpers.ApplyFillStyle(1, Btn_Fill.SelectedIndex + 1, Btn_Fill, _fillFormat.Fill)
                End If
                ' The change-all preview draws from TempFill, not _fillFormat, so it is kept
                ' in step with each pick.
                TempFill = CType(_fillFormat.Fill.Clone, FillStructure)
            End If
        End If
        ' Runs even before Loaded, unlike the spin and check-box handlers.
        RefreshPreview()
    End Sub

    ''' <summary>
    ''' Fills the fill button's drop-down before it opens: the colour palette for a solid colour, else
    ''' the fill choices whose items Button_Clicked reads through ApplyFillStyle.
    ''' </summary>
    Private Sub Get_Window_Ready(ByVal sender As Object, ByVal e As EventArgs)
        If _useSolidColor Then
            ChartHelpers.PopulateButtonPalette(Btn_Fill)
        Else
            ChartHelpers.LoadLargeButtons(Btn_Fill)
        End If
    End Sub

    ''' <summary>The transparency spin box sets the fill's transparency; once loaded the preview is redrawn.</summary>
    Private Sub Number_CValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' CInt rounds a fractional value to the nearest integer, with halves going to even.
        _fillFormat.Transparency = CInt(Spin_Transparency.Value)
        If Loaded Then RefreshPreview()
    End Sub

    ''' <summary>
    ''' Each check box shows its own panel and records its active flag in _fillChangeAll, which is
    ''' what the change-all result carries.
    ''' </summary>
    Private Sub ObjectChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim Name As String = CType(sender, CheckBox).Name
        If Name = Check_Fill.Name Then
            Panel_Fill.Visible = Check_Fill.Checked
            _fillChangeAll.FillActive = Check_Fill.Checked
        ElseIf Name = Check_Transparency.Name Then
            Panel_Transparency.Visible = Check_Transparency.Checked
            _fillChangeAll.TransparencyActive = Check_Transparency.Checked
        End If

        ' buttons only show if transparency or a fill is shown
        Dim ShowIt As Boolean = Check_Fill.Checked Or Check_Transparency.Checked
        ' For example, with Fill unchecked and Transparency checked, the shared buttons still
        ' show.
        Panel_FillTrans.Visible = ShowIt
        Btn_ResetChangeAll.Visible = ShowIt
        If Loaded Then RefreshPreview()
    End Sub

    Private Sub Radio_Changed(ByVal sender As Object, ByVal e As EventArgs)
        Dim tool_Radio As RadioButton = CType(sender, RadioButton)
        ' Unchecking a radio also raises CheckedChanged. Returning here means each switch is
        ' handled once, by the newly checked radio.
        If Not tool_Radio.Checked Then Return

        Dim Name As String = CType(sender, RadioButton).Name
        If Name = Radio_Groups.Name Then
            Btn_Fill.Enabled = False
            _fillChangeAll.FillChangeType = Enums._ObjectFillChangeAllType.Groups
        ElseIf Name = Radio_SingleCustom.Name Then
            ' Only the single-custom choice lets the user pick a fill; groups and defaults leave
            ' the fill button disabled.
            Btn_Fill.Enabled = True
            _fillChangeAll.FillChangeType = Enums._ObjectFillChangeAllType.SingleCustom
        ElseIf Name = Radio_Defaults.Name Then
            Btn_Fill.Enabled = False
            _fillChangeAll.FillChangeType = Enums._ObjectFillChangeAllType.Defaults
        End If

        RefreshPreview()
    End Sub

    Friend Sub RefreshPreview()
        Dim Col As Color
        Dim W As Integer
        Dim PicBox As PictureBox
        If Not _isChangeAll Then
            Dim BoxIndex As Integer = 1
            Col = Drawing.Color.Blue
            W = 0
            PicBox = PicBox_Current
            Call ChartHelpers.RenderGradientBar(BoxIndex, Col, W, PicBox, _fillFormat.Fill, _fillFormat.Transparency)
            PicBox_Current = PicBox
            ' The label refresh receives Loaded, so the call made during load can be told apart
            ' from later ones.
            Call AxisRangeCalculator.MakeDefaultLabel(Loaded, CType(_formType, Enums._FormType), _fillFormat)
        Else
            ' Reset on every refresh, so options that are switched off fall back to the dim gray
            ' base.
            TempFillFormat.Initialize(Drawing.Color.DimGray, 0)

            If Check_Fill.Checked Then
                ' A custom fill is previewed only when Fill is checked and SingleCustom is chosen;
                ' groups and defaults keep the gray.
                If Radio_SingleCustom.Checked Then TempFillFormat.Fill = TempFill
            End If

            ' For example, with Fill checked, Defaults chosen and Transparency checked at 40, the
            ' preview shows the gray base at transparency 40.
            If Check_Transparency.Checked Then TempFillFormat.Transparency = CInt(Spin_Transparency.Value)

            Dim BoxIndex As Integer = 1
            Col = Drawing.Color.Blue
            W = 0
            PicBox = PicBox_Current
            Call ChartHelpers.RenderGradientBar(BoxIndex, Col, W, PicBox, TempFillFormat.Fill, TempFillFormat.Transparency)

            PicBox_Current = PicBox
        End If
    End Sub

    Private Sub AddObjectsToWindows()
        If _isChangeAll Then
            Panel_FillChangeAll.Visible = True
            Label_NoFillAvailable.Visible = False
            PanelBlueBorder2.Visible = False
            Panel_SelectProperties.Visible = True
            Panel_FillTrans.Visible = False
            Panel_Fill.Visible = False
            Panel_Transparency.Visible = False
            Btn_ResetChangeAll.Visible = False
            ' The change-all settings are initialized only once, so choices survive reopening the
            ' form.
            If Not _fillChangeAll.Initialized Then
                _fillChangeAll.Initialize(_hasGroups)
            End If
            ' Assigning the saved flags raises ObjectChanged only when a value differs, and that
            ' event reveals the matching panel.
            Check_Fill.Checked = _fillChangeAll.FillActive
            Check_Transparency.Checked = _fillChangeAll.TransparencyActive
            Panel_FillChangeAll.Top = LabelNC4.Top - 2
            If _hasGroups Then
                Radio_Groups.Text = "Use Saved Groups: " & _selectedGroupName
                ' Places the fill button 5 scaled units to the right of the single-custom radio
                ' and 6 scaled units above its top.
                Btn_Fill.Location = New Point(Panel_FillChangeAll.Left + Radio_SingleCustom.Right + DpiScaler.ScaleByDpi(5), Panel_FillChangeAll.Top + Radio_SingleCustom.Top - DpiScaler.ScaleHeight(6))
            Else
                Radio_Groups.Visible = False
                ' Without groups the remaining radios move up one slot. Defaults must read
                ' SingleCustom's old top before SingleCustom moves, and the button is placed after
                ' the shift so it follows.
                Radio_Defaults.Top = Radio_SingleCustom.Top
                Radio_SingleCustom.Top = Radio_Groups.Top
                Btn_Fill.Location = New Point(Panel_FillChangeAll.Left + Radio_SingleCustom.Right + DpiScaler.ScaleByDpi(5), Panel_FillChangeAll.Top + Radio_SingleCustom.Top - DpiScaler.ScaleHeight(6))
            End If
            Btn_Fill.BringToFront()
            Label2.Visible = False
        Else
            ' For a fixed group kind the fill cannot be chosen here, so the button is replaced by
            ' a label naming the group.
            If _groupKind = ReportSettings.FixedGroupKind Then
                Btn_Fill.Visible = False
                Label2.Text = "Set by group " & _selectedGroupName & "."
                Label2.Left = Btn_Fill.Left - DpiScaler.ScaleByDpi(3)
            Else
                Label2.Visible = False
            End If
            Panel_FillChangeAll.Visible = False
            Label_NoFillAvailable.Visible = True
            PanelBlueBorder2.Visible = True
            Panel_SelectProperties.Visible = False
            Btn_ResetChangeAll.Visible = False
        End If
    End Sub

    Private Sub AddDrawFillsToMenu()
        Call ChartHelpers.ApplyFillStyle(1, 0, Btn_Fill, _fillFormat.Fill)
        ' Setting the value raises Number_CValueChanged before Loaded is set, so it writes the
        ' same transparency back without redrawing.
        Spin_Transparency.Value = _fillFormat.Transparency

        If _isChangeAll Then
            ' TempFill must be set before a radio is checked below, because checking a radio
            ' raises Radio_Changed, which renders the preview from TempFill.
            TempFill = CType(_fillFormat.Fill.Clone, FillStructure)

            Select Case _fillChangeAll.FillChangeType
                Case Enums._ObjectFillChangeAllType.Groups
                    If _hasGroups Then
                        ' Groups is restored only when groups exist; otherwise it falls back to
                        ' Defaults and records that change.
                        Radio_Groups.Checked = True
                    Else
                        Radio_Defaults.Checked = True
                        _fillChangeAll.FillChangeType = Enums._ObjectFillChangeAllType.Defaults
                    End If
                Case Enums._ObjectFillChangeAllType.SingleCustom
                    Radio_SingleCustom.Checked = True
                Case Enums._ObjectFillChangeAllType.Defaults
                    Radio_Defaults.Checked = True
            End Select
        End If
    End Sub

    Private Sub AddTransparencyToControls()
        ' Overwrites only the checked parts of _fillFormat with TempFillFormat initialized with
        ' Black and 0, then sets the change type to Groups when groups exist, else Defaults.
        TempFillFormat.Initialize(Drawing.Color.Black, 0)
        If Check_Fill.Checked Then _fillFormat.Fill = CType(TempFillFormat.Fill.Clone, FillStructure)
        If Check_Transparency.Checked Then _fillFormat.Transparency = TempFillFormat.Transparency

        _fillChangeAll.FillChangeType = If(_hasGroups, Enums._ObjectFillChangeAllType.Groups, Enums._ObjectFillChangeAllType.Defaults)
    End Sub

End Class
End Namespace

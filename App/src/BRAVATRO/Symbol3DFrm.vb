' Edits one chart symbol's shape, fill, size and border, or, when _previewMode is set, chooses
' which of those properties a change-all applies and with what values. Load wires the controls
' once, lays out the form for its mode, copies _symbolSettings into the controls and draws the
' current symbol. The handlers then write into _symbolSettings or the _changeAllSettings flags and
' call RefreshSymbolPreview, which redraws the new-symbol picture and, outside preview mode, the
' ghost graph. isLoaded holds back preview redraws while setup code is still setting control
' values. OK and Cancel only set _loadingFlag and close, leaving the results in the Friend fields.
Imports Charting
Imports Charting.ChartStructures

Namespace BRAVATRO
Public NotInheritable Class Symbol3DFrm

    ''' <summary>
    ''' False until the first Load finishes. It keeps handlers from being added twice if Load runs
    ''' again, and lets handlers skip ghost-graph redraws while Set_GhostColor and Set_SymbolButtons
    ''' are still filling the controls.
    ''' </summary>
    Private isLoaded As Boolean = False

    'Renlevo Parameters
    Friend _symbolSettings As SymbolStructure
    Friend _fillGroups As FillGroupsStructure
    Friend _savedColorArgb As Integer
    ''' <summary>
    ''' Records which colour the last custom edit changed (1 for fill, 2 for border), so
    ''' GhostReset(2) puts _savedColorArgb back into the right property.
    ''' </summary>
    Private maxFillGroup As Integer
    Friend _shapeBackup As ShapeStructure
    ''' <summary>
    ''' Neutral sample used only to draw the shape button's image. It has the edited shape but a
    ''' standard radius, 100% size, black fill and no border, so the button shows the outline alone.
    ''' </summary>
    Private maxSymbolStat As SymbolStructure
    Friend _loadingFlag As Boolean
    Friend _formType As Integer
    Friend _groupsAvailable As Boolean
    Friend _previewMode As Boolean
    Friend _groupName As String
    Friend _symbolIndex As Integer
    ''' <summary>
    ''' Per-property flags and the fill change type that a change-all applies. Filled by the check
    ''' boxes and radio buttons in preview mode.
    ''' </summary>
    Friend _changeAllSettings As LineRenderer.SymbolChangeAllStructure

    Private maxSymbolClass As Integer
    ''' <summary>
    ''' fillType, maxShapeOver and borderColorType hold the last chosen fill, shape and border
    ''' colour. The preview-mode drawing uses them instead of reading _symbolSettings.
    ''' </summary>
    Private fillType As FillStructure
    Private maxShapeOver As ShapeStructure
    Private borderColorType As Color
    ''' <summary>
    ''' Composite symbol rebuilt on every preview-mode redraw. Set_ResetSymbolAll also uses it as
    ''' the source of default values.
    ''' </summary>
    Private maxSymbolStat2 As SymbolStructure

    '***********************
    ' INITIALIZE
    '***********************
    Private Sub Symbol3DFrm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim ind As Integer
        Dim tmp As SymbolStructure
        Me.BackColor = ReportSettings.ThemeColors.FormBackColor

        ' Handlers are attached by code and only on the first load, so a second Load does not make
        ' each click fire twice.
        If Not isLoaded Then
            AddHandler OkBtn.Click, AddressOf OkBtn_Click
            AddHandler Btn_Save.Click, AddressOf Btn_Save_Click
            AddHandler CancelBtn.Click, AddressOf CancelBtn_Click
            AddHandler Btn_ResetChangeAll.Click, AddressOf Buttons_Click

            AddHandler Btn_SymFill0.GetWindowReady, AddressOf Buttons_GetWindowReady
            AddHandler Btn_Shape0.GetWindowReady, AddressOf Buttons_GetWindowReady
            AddHandler Btn_BorderColor0.GetWindowReady, AddressOf Buttons_GetWindowReady
            AddHandler Btn_PresetSymbols.GetWindowReady, AddressOf Buttons_GetWindowReady

            AddHandler Btn_SymFill0.ButtonClicked, AddressOf Buttons_Click
            AddHandler Btn_Shape0.ButtonClicked, AddressOf Buttons_Click
            AddHandler Btn_BorderColor0.ButtonClicked, AddressOf Buttons_Click
            AddHandler Btn_PresetSymbols.ButtonClicked, AddressOf Buttons_Click

            AddHandler Btn_SymFill0.CustomButtonClicked, AddressOf Buttons_CustomClick
            AddHandler Btn_Shape0.CustomButtonClicked, AddressOf Buttons_CustomClick
            AddHandler Btn_BorderColor0.CustomButtonClicked, AddressOf Buttons_CustomClick
            AddHandler Btn_PresetSymbols.CustomButtonClicked, AddressOf Buttons_CustomClick

            AddHandler Spin_Size0.ValueChanged, AddressOf Spin_Size0_ValueChanged
            AddHandler Spin_BorderWidth0.ValueChanged, AddressOf Spin_BorderWidth0_ValueChanged
            AddHandler Spin_BorderColorTransparency.ValueChanged, AddressOf Spin_BorderColorTransparency_ValueChanged
            AddHandler Spin_FillTransparency.ValueChanged, AddressOf Spin_FillTransparency_ValueChanged

            AddHandler Check_SymbolShape.CheckedChanged, AddressOf Check_Changed
            AddHandler Check_SymbolTransparency.CheckedChanged, AddressOf Check_Changed
            AddHandler Check_SymbolSize.CheckedChanged, AddressOf Check_Changed
            AddHandler Check_SymbolFill.CheckedChanged, AddressOf Check_Changed
            AddHandler Check_BorderWidth.CheckedChanged, AddressOf Check_Changed
            AddHandler Check_BorderColor.CheckedChanged, AddressOf Check_Changed
            AddHandler Check_BorderTransparency.CheckedChanged, AddressOf Check_Changed

            AddHandler Radio_Groups.CheckedChanged, AddressOf Radio_Changed
            AddHandler Radio_SingleCustom.CheckedChanged, AddressOf Radio_Changed
            AddHandler Radio_Defaults.CheckedChanged, AddressOf Radio_Changed

            ToolTipHelper.SetTooltipsForm(ToolTipNC1, Me)
        End If

        ' Layout must come before Set_SymbolButtons. That method checks radio buttons whose
        ' positions and visibility Set_GhostColor has just settled.
        Call Set_GhostColor()

        Call Set_SymbolButtons()

        'Current symbol
        ind = 0
        ' The left picture shows the symbol as it stood on entry, resolved for _symbolIndex by
        ' GetDisplaySymbol. RefreshSymbolPreview then fills the right picture from the same
        ' settings.
        tmp = LineRenderer.GetDisplaySymbol(_symbolIndex, _symbolSettings)
        AxisRangeCalculator.DrawSymbolImage(ind, tmp, PicBox_Current.Image)

        ' Option 0 redraws only the picture. The ghost graph is not updated during load.
        Call RefreshSymbolPreview(0)

        isLoaded = True
    End Sub

    '***********************************
    ' EVENT HANDLERS
    '***********************************
    Private Sub Buttons_GetWindowReady(ByVal sender As Object, ByVal e As EventArgs)
        ' Each drop-down button fills its list only when its window is about to open. The sender's
        ' name picks which palette or symbol list to build.
        Select Case CStr(CType(sender, Button).Name)
            Case Btn_SymFill0.Name
                ChartHelpers.PopulateButtonPalette(Btn_SymFill0)

            Case Btn_Shape0.Name
                ChartHelpers.ConfigureSymbolDropDownButton(Btn_Shape0)

            Case Btn_BorderColor0.Name
                ChartHelpers.PopulateButtonPalette(Btn_BorderColor0)

            Case Btn_PresetSymbols.Name
                ChartHelpers.ConfigureWideDropDownButton(Btn_PresetSymbols)
        End Select

    End Sub
    Private Sub Buttons_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim ind As Integer
        Dim str As String

        ' Ignores clicks raised while the form is still being set up.
        If Not isLoaded Then Exit Sub

        str = CType(sender, Button).Name
        Select Case str
            Case Btn_Shape0.Name
                'Update Shape selected index 
                _symbolSettings.Shape.Value = Tolerances.SymbolTable2.KeyCodes(Btn_Shape0.SelectedIndex + 1)
                maxSymbolStat.Shape.Value = Tolerances.SymbolTable2.KeyCodes(Btn_Shape0.SelectedIndex + 1)
                AxisRangeCalculator.DrawSymbolImage(1, maxSymbolStat, Btn_Shape0.Image)

                ' The whole shape structure is copied back from the sample, not just its value.
                ' This keeps _symbolSettings.Shape and the button image in step.
                _symbolSettings.Shape = CType(maxSymbolStat.Shape.Clone, ShapeStructure)
                ' Border controls are re-evaluated for the new shape. The result still depends on
                ' the border width spin, as Set_BorderControlsEnabled shows.
                Call Set_BorderControlsEnabled(maxSymbolStat)
                maxShapeOver = CType(_symbolSettings.Shape.Clone, ShapeStructure)

            Case Btn_SymFill0.Name
                ind = Btn_SymFill0.SelectedIndex + 1
                ' The chosen palette entry and the fill colour are handed to the helper. fillType
                ' is then cloned from the fill, so the preview-mode drawing sees whatever that
                ' call left in it.
                ChartHelpers.RenderColorSwatchFromColor(ind, Btn_SymFill0, _symbolSettings.Fill.SolidColor)
                fillType = CType(_symbolSettings.Fill.Clone, FillStructure)

            Case Btn_BorderColor0.Name
                ind = Btn_BorderColor0.SelectedIndex + 1
                ChartHelpers.RenderColorSwatchFromColor(ind, Btn_BorderColor0, _symbolSettings.BorderColor)
                borderColorType = _symbolSettings.BorderColor

            Case Btn_PresetSymbols.Name
                ' A preset overwrites several properties at once, so every control is refreshed
                ' from _symbolSettings afterwards.
                Call LineRenderer.ApplyPresetSymbol(Btn_PresetSymbols.SelectedIndex + 1, _symbolSettings)
                Call Set_SymbolButtons()

            Case Btn_ResetChangeAll.Name
                ' Reset writes defaults into _symbolSettings for the checked properties only.
                ' Set_SymbolButtons then pushes them back into the spins, buttons and fill radio.
                Call Set_ResetSymbolAll()
                Call Set_SymbolButtons()
        End Select

        'Reset the GhostSymbol
        Call RefreshSymbolPreview(1)
    End Sub
    ''' <summary>
    ''' Handles the custom entry of each drop-down by opening the full shape or colour editor on the
    ''' matching property. Unlike Buttons_Click, it does not wait for isLoaded.
    ''' </summary>
    Private Sub Buttons_CustomClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim str As String
        '***************************************

        str = CType(sender, Button).Name
        Select Case str
            Case Btn_Shape0.Name
                ChartHelpers.EditShape(Btn_Shape0, _symbolSettings.Shape, StringTable2.GetText(484504), maxSymbolClass)

                'Update the DropDownButton Image
                maxSymbolStat.Shape = CType(_symbolSettings.Shape.Clone, ShapeStructure)
                AxisRangeCalculator.DrawSymbolImage(1, maxSymbolStat, Btn_Shape0.Image)
                Call Set_BorderControlsEnabled(_symbolSettings)
                maxShapeOver = CType(_symbolSettings.Shape.Clone, ShapeStructure)

            Case Btn_SymFill0.Name
                ' Remembered so GhostReset(2) knows that the fill colour, not the border colour,
                ' is the one to restore.
                maxFillGroup = 1
                ChartHelpers.EditColor(Btn_SymFill0, _symbolSettings.Fill.SolidColor, maxSymbolClass)
                fillType = CType(_symbolSettings.Fill.Clone, FillStructure)

            Case Btn_BorderColor0.Name
                maxFillGroup = 2
                ChartHelpers.EditColor(Btn_BorderColor0, _symbolSettings.BorderColor, maxSymbolClass)
                borderColorType = _symbolSettings.BorderColor
        End Select

        ' Option 1 redraws the ghost graph as well, so the chart follows the editor.
        Call RefreshSymbolPreview(1)
    End Sub
    Private Sub Check_Changed(ByVal sender As Object, ByVal e As EventArgs)
        Dim str As String
        Dim shapeCheck, sizeCheck As Boolean

        ' Each box shows or hides its property panel and stores its state in _changeAllSettings.
        ' The group panels below are then worked out from all boxes together.
        str = CType(sender, CheckBox).Name
        Select Case str
            Case Check_SymbolShape.Name
                Panel_SymbolShape.Visible = Check_SymbolShape.Checked
                _changeAllSettings.SymbolShapeActive = Check_SymbolShape.Checked
            Case Check_SymbolTransparency.Name
                Panel_SymbolTransparency.Visible = Check_SymbolTransparency.Checked
                _changeAllSettings.SymbolTransparencyActive = Check_SymbolTransparency.Checked
            Case Check_SymbolSize.Name
                Panel_SymbolSize.Visible = Check_SymbolSize.Checked
                _changeAllSettings.SymbolSizeActive = Check_SymbolSize.Checked
            Case Check_SymbolFill.Name
                Panel_SymbolFill.Visible = Check_SymbolFill.Checked
                _changeAllSettings.SymbolFillActive = Check_SymbolFill.Checked
            Case Check_BorderWidth.Name
                Panel_BorderWidth.Visible = Check_BorderWidth.Checked
                _changeAllSettings.BorderWidthActive = Check_BorderWidth.Checked
            Case Check_BorderColor.Name
                Panel_BorderColor.Visible = Check_BorderColor.Checked
                _changeAllSettings.BorderColorActive = Check_BorderColor.Checked
            Case Check_BorderTransparency.Name
                Panel_BorderTransparency.Visible = Check_BorderTransparency.Checked
                _changeAllSettings.BorderTransparencyActive = Check_BorderTransparency.Checked
        End Select

        ' shapeCheck covers the four symbol properties and sizeCheck the three border ones. For
        ' example, with only Check_BorderColor ticked, Panel_Border, Panel_QuickSymbols and the
        ' reset button show, while Panel_Symbol hides.
        shapeCheck = Check_SymbolShape.Checked Or Check_SymbolFill.Checked Or Check_SymbolTransparency.Checked Or Check_SymbolSize.Checked
        sizeCheck = Check_BorderWidth.Checked Or Check_BorderColor.Checked Or Check_BorderTransparency.Checked

        Panel_Symbol.Visible = shapeCheck
        Panel_Border.Visible = sizeCheck
        Panel_QuickSymbols.Visible = shapeCheck Or sizeCheck
        Btn_ResetChangeAll.Visible = shapeCheck Or sizeCheck

        ' During load, Set_GhostColor sets these boxes. The redraw waits until setup is complete.
        If isLoaded Then
            Call RefreshSymbolPreview(0)
        End If

    End Sub
    Private Sub Radio_Changed(ByVal sender As Object, ByVal e As EventArgs)
        Dim str As String
        ' Unchecking the previous radio also raises CheckedChanged. Only the newly checked one is
        ' handled, so the fill type is written once.
        If Not CType(sender, RadioButton).Checked Then Exit Sub

        str = CType(sender, RadioButton).Name
        Select Case str
            Case Radio_Groups.Name
                ' A single fill colour is picked only in SingleCustom. With groups or defaults,
                ' each object keeps a colour the button cannot show.
                Btn_SymFill0.Enabled = False
                _changeAllSettings.FillChangeType = Enums._ObjectFillChangeAllType.Groups
            Case Radio_SingleCustom.Name
                Btn_SymFill0.Enabled = True
                _changeAllSettings.FillChangeType = Enums._ObjectFillChangeAllType.SingleCustom
            Case Radio_Defaults.Name
                Btn_SymFill0.Enabled = False
                _changeAllSettings.FillChangeType = Enums._ObjectFillChangeAllType.Defaults
        End Select

        Call RefreshSymbolPreview(0)
    End Sub

    '********************************
    ' VARIABLE INITIALIZATION        *
    '********************************
    Public Sub GhostReset(ByVal id As Integer)

        Select Case id
            Case 0
            Case 1
                _symbolSettings.Shape = CType(_shapeBackup.Clone, ShapeStructure)
            Case 2
                Select Case maxFillGroup
                    Case 1
                        _symbolSettings.Fill.SolidColor = Color.FromArgb(_savedColorArgb)
                    Case 2
                        _symbolSettings.BorderColor = Color.FromArgb(_savedColorArgb)
                End Select
        End Select
        Call RefreshSymbolPreview(1)

    End Sub
    ''' <summary>
    ''' opt 0 redraws only PicBox_New. opt 1 also pushes _symbolSettings to the ghost graph, which
    ''' happens only outside preview mode.
    ''' </summary>
    Friend Sub RefreshSymbolPreview(ByVal opt As Integer)
        Dim tmp As SymbolStructure

        If Not _previewMode Then
            '************************
            ' GhostGraph
            '************************
            Dim ind As Integer
            ind = 0
            tmp = LineRenderer.GetDisplaySymbol(_symbolIndex, _symbolSettings)
            AxisRangeCalculator.DrawSymbolImage(ind, tmp, PicBox_New.Image)
            If opt = 1 Then
                ' isLoaded is passed on so the ghost graph can tell a load-time call from an edit.
                AxisRangeCalculator.UpdateGhostGraph(isLoaded, CType(_formType, Enums._FormType), _symbolSettings)
            End If

        Else
            ' In preview mode, the picture starts from an invisible dim grey symbol. Only the
            ' ticked properties are laid over it, so the picture shows just what the change-all
            ' will alter.
            LineRenderer.InitializeSymbol(maxSymbolStat2, Enums._SymbolShapes.Invisible, Color.DimGray)
            If Check_SymbolShape.Checked Then maxSymbolStat2.Shape = maxShapeOver
            If Check_SymbolFill.Checked Then
                ' Fill appears only for SingleCustom, since Groups and Defaults have no one colour
                ' to draw.
                If Radio_SingleCustom.Checked Then
                    maxSymbolStat2.Fill = fillType
                End If
            End If
            If Check_SymbolTransparency.Checked Then maxSymbolStat2.FillTransparency = CInt(Spin_FillTransparency.Value)
            If Check_SymbolSize.Checked Then maxSymbolStat2.PcntSize = CSng(Spin_Size0.Value)
            If Check_BorderWidth.Checked Then maxSymbolStat2.BorderWidth = CSng(Spin_BorderWidth0.Value)
            If Check_BorderColor.Checked Then maxSymbolStat2.BorderColor = borderColorType
            If Check_BorderTransparency.Checked Then maxSymbolStat2.BorderColorTransparency = CInt(Spin_BorderColorTransparency.Value)
            Call AxisRangeCalculator.DrawSymbolImage(0, maxSymbolStat2, PicBox_New.Image)
        End If

    End Sub

    ''' <summary>
    ''' Enabling depends on the border width. At 0, only the width spin and Label2 stay on, so a
    ''' width can be entered again. Any other width also enables the border colour button, its
    ''' transparency spin and their labels. Both shape branches set the same states.
    ''' </summary>
    Private Sub Set_BorderControlsEnabled(ByVal tmp As SymbolStructure)
        Select Case Spin_BorderWidth0.Value
            Case 0
                Select Case tmp.Shape.Value
                    Case -3
                        Label3.Enabled = False
                        Label2.Enabled = True
                        Label8.Enabled = False
                        Btn_BorderColor0.Enabled = False
                        Spin_BorderWidth0.Enabled = True
                        Spin_BorderColorTransparency.Enabled = False
                    Case Else
                        Label3.Enabled = False
                        Label2.Enabled = True
                        Label8.Enabled = False
                        Btn_BorderColor0.Enabled = False
                        Spin_BorderWidth0.Enabled = True
                        Spin_BorderColorTransparency.Enabled = False
                End Select
            Case Else
                Select Case tmp.Shape.Value
                    Case -3
                        Label3.Enabled = True
                        Label2.Enabled = True
                        Label8.Enabled = True
                        Btn_BorderColor0.Enabled = True
                        Spin_BorderWidth0.Enabled = True
                        Spin_BorderColorTransparency.Enabled = True
                    Case Else
                        Label3.Enabled = True
                        Label2.Enabled = True
                        Label8.Enabled = True
                        Btn_BorderColor0.Enabled = True
                        Spin_BorderWidth0.Enabled = True
                        Spin_BorderColorTransparency.Enabled = True
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Lays out the form for its mode. Preview mode shows the property check boxes and the fill
    ''' change radios. Otherwise the plain editor's panels are shown, and the fill button is hidden
    ''' for the group colour symbol.
    ''' </summary>
    Private Sub Set_GhostColor()
        If _previewMode Then
            Panel_FillChangeAll.Visible = True
            LabelNC5.Visible = False
            PanelBlueBorder3.Visible = False
            Panel_SelectProperties.Visible = True
            Panel_QuickSymbols.Visible = False

            ' Every property panel is hidden first. Setting the check boxes below raises
            ' Check_Changed only when a box actually changes, which re-shows the panels of ticked
            ' properties and the reset button.
            Panel_Symbol.Visible = False
            Panel_SymbolShape.Visible = False
            Panel_SymbolFill.Visible = False
            Panel_SymbolTransparency.Visible = False
            Panel_SymbolSize.Visible = False

            Panel_Border.Visible = False
            Panel_BorderWidth.Visible = False
            Panel_BorderColor.Visible = False
            Panel_BorderTransparency.Visible = False

            Btn_ResetChangeAll.Visible = False
            Btn_Save.Visible = False

            'Intialize on load
            If Not _changeAllSettings.Initialized Then _changeAllSettings.Initialize(_groupsAvailable)
            Check_SymbolShape.Checked = _changeAllSettings.SymbolShapeActive
            Check_SymbolFill.Checked = _changeAllSettings.SymbolFillActive
            Check_SymbolTransparency.Checked = _changeAllSettings.SymbolTransparencyActive
            Check_SymbolSize.Checked = _changeAllSettings.SymbolSizeActive
            Check_BorderWidth.Checked = _changeAllSettings.BorderWidthActive
            Check_BorderColor.Checked = _changeAllSettings.BorderColorActive
            Check_BorderTransparency.Checked = _changeAllSettings.BorderTransparencyActive

            ' The radio panel takes the slot just above Label142, 2 pixels higher.
            Panel_FillChangeAll.Top = Label142.Top - 2
            If _groupsAvailable Then
                Radio_Groups.Text = StringTable2.GetText(156451) & _groupName

                'Reset the dropdown location
                Btn_SymFill0.Location = New Point(Panel_FillChangeAll.Left + Radio_SingleCustom.Right + DpiScaler.ScaleByDpi(5), Panel_FillChangeAll.Top + Radio_SingleCustom.Top - DpiScaler.ScaleHeight(6))
            Else
                Radio_Groups.Visible = False
                ' With no groups, SingleCustom moves into the hidden Groups slot and Defaults into
                ' SingleCustom's old one. The Top comparison stops a second Load from moving them
                ' again.
                If Radio_SingleCustom.Top <> Radio_Groups.Top Then
                    Radio_Defaults.Top = Radio_SingleCustom.Top
                    Radio_SingleCustom.Top = Radio_Groups.Top
                End If

                'Reset the dropdown location
                Btn_SymFill0.Location = New Point(Panel_FillChangeAll.Left + Radio_SingleCustom.Right + DpiScaler.ScaleByDpi(5), Panel_FillChangeAll.Top + Radio_SingleCustom.Top - DpiScaler.ScaleHeight(6))
            End If
            ' Brought to front so the button, which sits on the form, is not covered by the radio
            ' panel.
            Btn_SymFill0.BringToFront()
            Label_NoFillAvailable.Visible = False
        Else
            ' The symbol at the group colour index takes its fill from the group. The fill button
            ' gives way to a label naming _groupName, placed 3 scaled pixels left of where the
            ' button was.
            If _symbolIndex = ReportSettings.GroupColorIndex Then
                Btn_SymFill0.Visible = False
                Label_NoFillAvailable.Text = StringTable2.GetText(156486) & _groupName & StringTable2.GetText(36886)
                Label_NoFillAvailable.Left = Btn_SymFill0.Left - DpiScaler.ScaleByDpi(3)
            Else
                Label_NoFillAvailable.Visible = False
            End If
            Panel_FillChangeAll.Visible = False
            LabelNC5.Visible = True
            PanelBlueBorder3.Visible = True
            Panel_SelectProperties.Visible = False
            Btn_ResetChangeAll.Visible = False
        End If
    End Sub

    '*****************************************
    'VARIABLE INITIALIZATION
    '******************************************
    Private Sub Set_SymbolButtons()
        ' Copies the settings into the controls. Setting the spins raises their ValueChanged
        ' handlers, which write the same values back and, before isLoaded is set, skip the ghost
        ' graph.
        maxSymbolStat = CType(_symbolSettings.Clone, SymbolStructure)
        maxSymbolStat.Radius = ReportSettings.StandardRadius
        maxSymbolStat.PcntSize = 100!
        ' Initialized is cleared first so Initialize really resets the fill to black, rather than
        ' keeping the cloned fill.
        maxSymbolStat.Fill.Initialized = False
        maxSymbolStat.Fill.Initialize(Color.Black)

        maxSymbolStat.BorderWidth = 0
        Spin_Size0.Value = CDec(_symbolSettings.PcntSize)
        Spin_BorderWidth0.Value = CDec(_symbolSettings.BorderWidth)
        Spin_BorderColorTransparency.Value = CDec(_symbolSettings.BorderColorTransparency)
        Spin_FillTransparency.Value = CDec(_symbolSettings.FillTransparency)

        AxisRangeCalculator.DrawSymbolImage(1, maxSymbolStat, Btn_Shape0.Image)
        ' Index 0 draws each swatch from the current colour rather than from a palette entry.
        ChartHelpers.RenderColorSwatchFromColor(0, Btn_SymFill0, _symbolSettings.Fill.SolidColor)
        ChartHelpers.RenderColorSwatchFromColor(0, Btn_BorderColor0, _symbolSettings.BorderColor)

        'Border controls update
        Call Set_BorderControlsEnabled(_symbolSettings)

        If _previewMode Then
            ' Preview mode seeds its drawing copies from the settings, then selects the radio that
            ' matches the stored fill change type.
            fillType = CType(_symbolSettings.Fill.Clone, FillStructure)
            maxShapeOver = CType(_symbolSettings.Shape.Clone, ShapeStructure)
            borderColorType = _symbolSettings.BorderColor
            Select Case _changeAllSettings.FillChangeType
                Case Enums._ObjectFillChangeAllType.Groups
                    'Select The Fill Type - Groups
                    If _groupsAvailable Then
                        Radio_Groups.Checked = True
                    Else
                        Radio_Defaults.Checked = True
                        _changeAllSettings.FillChangeType = Enums._ObjectFillChangeAllType.Defaults
                    End If
                Case Enums._ObjectFillChangeAllType.SingleCustom
                    Radio_SingleCustom.Checked = True
                Case Enums._ObjectFillChangeAllType.Defaults
                    Radio_Defaults.Checked = True
            End Select
        End If
    End Sub

    ''' <summary>OK keeps the edit: the caller commits _symbolSettings when _loadingFlag is False.</summary>
    Private Sub OkBtn_Click(ByVal sender As Object, ByVal e As EventArgs)
        _loadingFlag = False
        Me.Close()
    End Sub

    ''' <summary>Save puts the edited symbol first in the list of symbol choices, which is written out.</summary>
    Private Sub Btn_Save_Click(ByVal sender As Object, ByVal e As EventArgs)
        ColorConversion.PushSymbol(_symbolSettings)
    End Sub

    ''' <summary>Cancel discards the edit: the caller puts its own groups back when _loadingFlag is True.</summary>
    Private Sub CancelBtn_Click(ByVal sender As Object, ByVal e As EventArgs)
        _loadingFlag = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' The spin boxes write their value into the edited symbol; once loaded, the preview and the
    ''' ghost graph are redrawn. The border width also enables or disables the border colour controls.
    ''' </summary>
    Private Sub Spin_Size0_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        _symbolSettings.PcntSize = CSng(Spin_Size0.Value)
        If isLoaded Then Call RefreshSymbolPreview(1)
    End Sub

    ''' <summary>
    ''' Border colour controls follow the width even during load, so they start in the right state.
    ''' </summary>
    Private Sub Spin_BorderWidth0_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        _symbolSettings.BorderWidth = CSng(Spin_BorderWidth0.Value)
        Call Set_BorderControlsEnabled(_symbolSettings)
        If isLoaded Then Call RefreshSymbolPreview(1)
    End Sub

    Private Sub Spin_BorderColorTransparency_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' CInt rounds the spin's Decimal value to the nearest integer, with halves going to the
        ' even neighbour (2.5 becomes 2).
        _symbolSettings.BorderColorTransparency = CInt(Spin_BorderColorTransparency.Value)
        If isLoaded Then Call RefreshSymbolPreview(1)
    End Sub

    Private Sub Spin_FillTransparency_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        _symbolSettings.FillTransparency = CInt(Spin_FillTransparency.Value)
        If isLoaded Then Call RefreshSymbolPreview(1)
    End Sub

    '*****************************
    ' RESET (ALL) SYMBOLS/MAX    *
    '*****************************
    Private Sub Set_ResetSymbolAll()

        ' The red colour only seeds the default; the ticked properties are the only ones copied
        ' out of it.
        Call LineRenderer.InitializeSymbol(maxSymbolStat2, Enums._SymbolShapes.Invisible, Color.Red)
        If Check_SymbolShape.Checked Then
            _symbolSettings.FontSize = maxSymbolStat2.FontSize
            _symbolSettings.Shape = CType(maxSymbolStat2.Shape.Clone, ShapeStructure)
        End If
        If Check_SymbolFill.Checked Then
            _symbolSettings.Fill = CType(maxSymbolStat2.Fill.Clone, FillStructure)
        End If
        If Check_SymbolTransparency.Checked Then
            _symbolSettings.FillTransparency = maxSymbolStat2.FillTransparency
        End If
        If Check_SymbolSize.Checked Then
            _symbolSettings.Radius = maxSymbolStat2.Radius
            _symbolSettings.PcntSize = maxSymbolStat2.PcntSize
        End If
        If Check_BorderWidth.Checked Then
            _symbolSettings.BorderWidth = maxSymbolStat2.BorderWidth
        End If
        If Check_BorderColor.Checked Then
            _symbolSettings.BorderColor = maxSymbolStat2.BorderColor
        End If
        If Check_BorderTransparency.Checked Then
            _symbolSettings.BorderColorTransparency = maxSymbolStat2.BorderColorTransparency
        End If
        ' The fill change type is reset too, to Groups when groups exist and otherwise to
        ' Defaults, matching the fallback in Set_SymbolButtons.
        If _groupsAvailable Then
            _changeAllSettings.FillChangeType = Enums._ObjectFillChangeAllType.Groups
        Else
            _changeAllSettings.FillChangeType = Enums._ObjectFillChangeAllType.Defaults
        End If

    End Sub

End Class
End Namespace

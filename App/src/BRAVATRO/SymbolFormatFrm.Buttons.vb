' Manages the form's grid of symbol split buttons and the edits made through them.
' CreateSplitButtons fills _formatButtons with one designer button per symbol index.
' InitializeButtons then attaches the click, custom-click and drop-down handlers and redraws every
' button image. Each edit handler changes the shared SymbolGroups object and then calls DoDraw to
' refresh the sample. UseSingleBase chooses, throughout, between two variants of the edit routine,
' the drop-down layout and the template list. CreateSplitButtons must run before InitializeButtons
' or UpdateButtonImages, since both index _formatButtons up to ReportSettings.LastSymbolIndex.
#Region "IMPORTS"

Imports RENLEVO1

Imports System.Math
Imports System.Drawing.Drawing2D
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Imports Charting
Imports Charting.ChartStructures

#End Region

Namespace BRAVATRO
Partial Public NotInheritable Class SymbolFormatFrm
    Inherits Form

#Region "VARIABLES"



    ''' <summary>
    ''' Set by InitializeButtons so that later calls attach no second set of handlers; without it,
    ''' one click would run its handler once per call made.
    ''' </summary>
    Private _buttonHandlersWired As Boolean

#End Region

#Region "SPLITBUTTON CODE"

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This Sub is to catch the selected Group of symbols from the    '
    'SPLITBUTTON.  The SPLITBUTTON has code to handle this according '
    ' to its own rules.  Here we do the graph work.                   '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub OnCustomButtonClicked(ByVal s As Object, ByVal e As System.EventArgs)
        Dim MySplit As SplitButton
        Dim MessagePath As String
        Dim Msg1 As String
        Dim Msg2 As String

        ' Every split button shares this handler, so the sender is the only way to tell which
        ' button was clicked.
        MySplit = CType(s, SplitButton)
        Msg1 = ""
        Msg2 = ""
        With MySplit
            ' Parses the clicked button's Name. The group index lands in SymbolGroups.Grp, which
            ' the title below is built from and which travels to the editor inside SymbolGroups.
            LineParser.SplitControlName(.Name, Msg1, SymbolGroups.Grp)
        End With
        ' The title has three cases: index 0, the last index, and any other index, where the
        ' number is placed between two text pieces. For example, Grp 5 gives FormTitle, the middle
        ' text, "5", then the closing text. Both branches build the same title and differ only in
        ' which LineRenderer routine edits the group.
        If UseSingleBase = True Then
            If SymbolGroups.Grp = 0 Then
                Msg2 = FormTitle & StringTable2.GetText(164545)
            ElseIf SymbolGroups.Grp = ReportSettings.LastSymbolIndex Then
                Msg2 = FormTitle & StringTable2.GetText(164558)
            Else
                Msg2 = FormTitle & StringTable2.GetText(164575) & SymbolGroups.Grp & StringTable2.GetText(36886)
            End If
            MessagePath = Msg2
            LineRenderer.EditSymbolWithFill(MessagePath, MySplit, SymbolGroups, ButtonTextSuffix, _fillGroups, False, _displayMode)
        Else
            If SymbolGroups.Grp = 0 Then
                Msg2 = FormTitle & StringTable2.GetText(164545)
            ElseIf SymbolGroups.Grp = ReportSettings.LastSymbolIndex Then
                Msg2 = FormTitle & StringTable2.GetText(164558)
            Else
                Msg2 = FormTitle & StringTable2.GetText(164575) & SymbolGroups.Grp & StringTable2.GetText(36886)
            End If
            MessagePath = Msg2
            LineRenderer.EditSingleSymbolGroup(MessagePath, MySplit, SymbolGroups, ButtonTextSuffix, _fillGroups, False, _displayMode)
        End If
        ' Redraws only after the editor has returned, so the sample shows whatever the edit left
        ' in SymbolGroups.
        DoDraw()
    End Sub

    ''' <summary>
    ''' Paints each button's image from the current symbol at that index, drawing into the Image the
    ''' button already holds.
    ''' </summary>
    Private Sub UpdateButtonImages()
        Dim i As Integer
        Dim ThisSym As SymbolStructure

        For i = 0 To ReportSettings.LastSymbolIndex
            If UseSingleBase = True Then
                ThisSym = LineRenderer.GetCurrentSymbol(i, SymbolGroups)
                AxisRangeCalculator.DrawSymbolImage(3, ThisSym, _formatButtons(i).Image)
            Else
                ThisSym = LineRenderer.GetCurrentSymbol(i, SymbolGroups)
                AxisRangeCalculator.DrawSymbolImage(3, ThisSym, _formatButtons(i).Image)
            End If
            ' Application.DoEvents on every 12th index lets the form repaint and take input during
            ' the long loop. With LastSymbolIndex 101, indexes 0, 12, ..., 96 give nine pauses.
            ' Queued events, clicks included, can run before the loop ends.
            If i Mod 12 = 0 Then Application.DoEvents()
        Next i
        ' One sample redraw after all button images are done.
        DoDraw()
    End Sub

    Private Sub CreateSplitButtons()

        ' ReDim with an upper bound gives LastSymbolIndex + 1 slots. Entries 0 to 101 are assigned
        ' below, so a LastSymbolIndex under 101 throws on the first assignment past the bound.
        ' Above 101, the loops in InitializeButtons and UpdateButtonImages would reach slots still
        ' holding Nothing.
        ReDim _formatButtons(ReportSettings.LastSymbolIndex)
        ' The array position is the symbol index: UpdateButtonImages draws GetCurrentSymbol(i,
        ' ...) onto _formatButtons(i), so the order here fixes which symbol each button shows.
        _formatButtons(0) = SymbolButtonDiamond
        _formatButtons(1) = SymbolButtonTriangleUp
        _formatButtons(2) = SymbolButtonTriangleDown
        _formatButtons(3) = SymbolButtonTriangleLeft
        _formatButtons(4) = SymbolButtonTriangleRight
        _formatButtons(5) = SymbolButtonTriangleLL
        _formatButtons(6) = SymbolButtonTriangleLR
        _formatButtons(7) = SymbolButtonTriangleUL
        _formatButtons(8) = SymbolButtonTriangleUR
        _formatButtons(9) = SymbolButtonTriangleDU
        _formatButtons(10) = SymbolButtonTriangleDD
        _formatButtons(11) = SymbolButtonTriangleDL
        _formatButtons(12) = SymbolButtonTriangleDR
        _formatButtons(13) = SymbolButtonHexagonUToR
        _formatButtons(14) = SymbolButtonHexagonRToD
        _formatButtons(15) = SymbolButtonHexagonDToL
        _formatButtons(16) = SymbolButtonHexagonLToU
        _formatButtons(17) = SymbolButtonPentagonUToR
        _formatButtons(18) = SymbolButtonPentagonRToD
        _formatButtons(19) = SymbolButtonPentagonDToL
        _formatButtons(20) = SymbolButtonPentagonLToU
        _formatButtons(21) = SymbolButtonZigTopRight
        _formatButtons(22) = SymbolButtonZigRightBottom
        _formatButtons(23) = SymbolButtonZigBottomLeft
        _formatButtons(24) = SymbolButtonZigLeftTop
        _formatButtons(25) = SymbolButtonQuadrantUR
        _formatButtons(26) = SymbolButtonQuadrantLR
        _formatButtons(27) = SymbolButtonQuadrantLL
        _formatButtons(28) = SymbolButtonQuadrantUL
        _formatButtons(29) = SymbolButtonQuadrantOverlapR
        _formatButtons(30) = SymbolButtonQuadrantOverlapD
        _formatButtons(31) = SymbolButtonQuadrantOverlapL
        _formatButtons(32) = SymbolButtonQuadrantOverlapU
        _formatButtons(33) = SymbolButtonQuadrantAxisU
        _formatButtons(34) = SymbolButtonQuadrantAxisR
        _formatButtons(35) = SymbolButtonQuadrantAxisD
        _formatButtons(36) = SymbolButtonQuadrantAxisL
        _formatButtons(37) = SymbolButtonHalfURased
        _formatButtons(38) = SymbolButtonHalfRRased
        _formatButtons(39) = SymbolButtonHalfDRased
        _formatButtons(40) = SymbolButtonHalfLRased
        _formatButtons(41) = SymbolButtonHalfUrasedAlt
        _formatButtons(42) = SymbolButtonHalfRrasedAlt
        _formatButtons(43) = SymbolButtonHalfDrasedAlt
        _formatButtons(44) = SymbolButtonHalfLrasedAlt
        _formatButtons(45) = SymbolButtonVertWire
        _formatButtons(46) = SymbolButtonHorzWire
        _formatButtons(47) = SymbolButtonVertRimmedArrowUpRound
        _formatButtons(48) = SymbolButtonVertRimmedArrowDownRound
        _formatButtons(49) = SymbolButtonVertRoundRased
        _formatButtons(50) = SymbolButtonVertRrased
        _formatButtons(51) = SymbolButtonVertRectRased
        _formatButtons(52) = SymbolButtonVertRsharped
        _formatButtons(53) = SymbolButtonVertRtriangled
        _formatButtons(54) = SymbolButtonVertRarrowedDown
        _formatButtons(55) = SymbolButtonVertRarrowedUp
        _formatButtons(56) = SymbolButtonVertMinArrowUp
        _formatButtons(57) = SymbolButtonVertMinArrowDown
        _formatButtons(58) = SymbolButtonHorzR1rased
        _formatButtons(59) = SymbolButtonHorzR2rased
        _formatButtons(60) = SymbolButtonHorzR3rased
        _formatButtons(61) = SymbolButtonHorzR1rsharped
        _formatButtons(62) = SymbolButtonHorzR2rsharped
        _formatButtons(63) = SymbolButtonHorzR3rsharped
        _formatButtons(64) = SymbolButtonHorzRarrowedLeft
        _formatButtons(65) = SymbolButtonHorzRarrowedRight
        _formatButtons(66) = SymbolButtonHorzMarrowedLeft
        _formatButtons(67) = SymbolButtonHorzMarrowedRight
        _formatButtons(68) = SymbolButtonXCross
        _formatButtons(69) = SymbolButtonXCrossRound
        _formatButtons(70) = SymbolButtonXCrossRounded
        _formatButtons(71) = SymbolButtonXCrossMinRound
        _formatButtons(72) = SymbolButtonDiamondRound
        _formatButtons(73) = SymbolButtonDiamondRounded
        _formatButtons(74) = SymbolButtonRectVert
        _formatButtons(75) = SymbolButtonRectHorz
        _formatButtons(76) = SymbolButtonRectVertRounded
        _formatButtons(77) = SymbolButtonSquareVert
        _formatButtons(78) = SymbolButtonSquirc
        _formatButtons(79) = SymbolButtonPlus
        _formatButtons(80) = SymbolButtonPlusRound
        _formatButtons(81) = SymbolButtonPlusRounded
        _formatButtons(82) = SymbolButtonPlusMinRound
        _formatButtons(83) = SymbolButtonCirc
        _formatButtons(84) = SymbolButtonCircDot
        _formatButtons(85) = SymbolButtonCircX
        _formatButtons(86) = SymbolButtonCircXCross
        _formatButtons(87) = SymbolButtonCircPlus
        _formatButtons(88) = SymbolButtonCircPlusBar
        _formatButtons(89) = SymbolButtonCurveU
        _formatButtons(90) = SymbolButtonCurveHarpoonU
        _formatButtons(91) = SymbolButtonCurveR
        _formatButtons(92) = SymbolButtonCurveHarpoonR
        _formatButtons(93) = SymbolButtonCurveD
        _formatButtons(94) = SymbolButtonCurveHarpoonD
        _formatButtons(95) = SymbolButtonCurveL
        _formatButtons(96) = SymbolButtonCurveHarpoonL
        _formatButtons(97) = SymbolButtonBarL
        _formatButtons(98) = SymbolButtonBarU
        _formatButtons(99) = SymbolButtonBarR
        _formatButtons(100) = SymbolButtonBarD
        _formatButtons(101) = SymbolButtonPolygon3
    End Sub

    Private Sub InitializeButtons(ByVal s As Object, ByVal e As System.EventArgs)

        ' Disabled on every call, not only the first.
        SpinBoxNCSymbolCount.Enabled = False
        If _buttonHandlersWired = False Then

            Dim i As Integer

            For i = 0 To ReportSettings.LastSymbolIndex
                ' All buttons share the same three handlers, and each handler finds its button
                ' through the sender. ButtonClicked goes to HandleSplitButtonClick,
                ' CustomButtonClicked to OnCustomButtonClicked, and GetWindowReady to AdjustGroup.
                AddHandler _formatButtons(i).ButtonClicked, AddressOf HandleSplitButtonClick
                AddHandler _formatButtons(i).CustomButtonClicked, AddressOf OnCustomButtonClicked
                AddHandler _formatButtons(i).GetWindowReady, AddressOf AdjustGroup
            Next i
        End If

        ' Set after the loop, outside the If, so it stays True once the first call has wired
        ' everything.
        _buttonHandlersWired = True
        ' Images are redrawn on every call, even when wiring is skipped, and UpdateButtonImages
        ' ends with a sample redraw.
        UpdateButtonImages()
    End Sub

    ''' <summary>
    ''' Gets a split button's drop-down ready before it opens: single-base mode offers the 120 fill
    ''' presets (ButtonTable, applied by LineRenderer.InitializeSymbolProperties), the other mode the
    ''' 110 symbol presets (LayoutConstants, applied by LineRenderer.ApplyPresetSymbol).
    ''' </summary>
    Private Sub AdjustGroup(ByVal s As Object, ByVal e As System.EventArgs)
        Dim button As SplitButton = CType(s, SplitButton)
        ' The mode is read each time a drop-down gets ready, so a change to UseSingleBase shows on
        ' the next opening without rewiring anything.
        If UseSingleBase Then
            ChartHelpers.ConfigureWideSplitButton(button)
        Else
            ChartHelpers.ConfigureSplitButton(button)
        End If
    End Sub

    ''' <summary>Shows a radius percentage in its spin box (0 to 500), the value kept inside that range.</summary>
    ''' <summary>
    ''' Draws the form's sample: the current group's symbol goes to the ghost graph of the chart the
    ''' dialog formats, once the dialog has been set up.
    ''' </summary>
    Private Sub DoDraw()
        ' Uses the GetCurrentSymbol overload that takes only SymbolGroups, unlike
        ' UpdateButtonImages, which passes an index; _handlersWired is passed on as given.
        AxisRangeCalculator.UpdateGhostGraph(_handlersWired, _formType, LineRenderer.GetCurrentSymbol(SymbolGroups))
    End Sub

    ''' <summary>
    ''' Puts any integer into a 0 to 500 spin box. For example, 650 becomes 500, -20 becomes 0, and
    ''' 120 stays 120.
    ''' </summary>
    Private Sub SetupNCSpinner(ByVal spinner As SpinBoxNC, ByVal value As Integer)
        spinner.Minimum = 0
        spinner.Maximum = 500
        ' Minimum and Maximum are set first, so the clamped value already lies within the range
        ' the control accepts.
        spinner.Value = Math.Min(Math.Max(value, 0), 500)
    End Sub

    Private Sub OnRadiusValueChanged(ByVal s As Object, _
                                     ByVal e As System.EventArgs)
        ' Until _handlersWired is set, value changes write nothing to SymbolGroups and draw
        ' nothing, so filling the spin boxes beforehand leaves the group untouched.
        If _handlersWired = False Then Exit Sub
        ' The sender is matched by Name against the two radius controls. Any other name updates
        ' nothing but still reaches DoDraw.
        Dim vname As String = CType(s, SpinBoxNC).Name

        'Set Max Radius for this group object
        If vname = XRadiusMaxNC.Name Then
            ' CInt rounds the Decimal value to the nearest whole number, with halves going to the
            ' even one: 12.5 becomes 12 and 13.5 becomes 14.
            SymbolGroups.RadiusPctMax = CInt(DirectCast(XRadiusMaxNC, NumericUpDown).Value)
            'Set Min Radius for this group object
        ElseIf vname = XRadiusMinNC.Name Then
            SymbolGroups.RadiusPctMin = CInt(DirectCast(XRadiusMinNC, NumericUpDown).Value)
        End If
        DoDraw()
    End Sub

    ''' <summary>
    ''' Copies the form's working groups out to one of two template lists, chosen by mode, and saves
    ''' that list.
    ''' </summary>
    Private Sub CopySymbolGroups(ByVal s As Object, ByVal e As System.EventArgs)
        Dim i As Integer

        If UseSingleBase = True Then
            ' The copy runs to the target list's Count2, not to the button count, so
            ' SymbolGroups.Group needs at least that many entries. Each entry is cloned rather
            ' than referenced.
            For i = 0 To Tolerances.GroupTemplates.Count2
                ' The loop bound is inclusive, so 0 To Count2 copies Count2 + 1 entries; a Count2
                ' of 9 copies ten.
                Tolerances.GroupTemplates.Symbols2(i) = CType(SymbolGroups.Group(i).Clone(), SymbolStructure)
            Next i
            ' Saved once, after the whole list is filled, not once per entry.
            Tolerances.GroupTemplates.SaveSymbols()
        Else
            ' The same inclusive bound holds for AltGroupTemplates.Count2, and SymbolGroups.Group
            ' must have that many entries for this list too.
            For i = 0 To Tolerances.AltGroupTemplates.Count2
                Tolerances.AltGroupTemplates.Symbols2(i) = CType(SymbolGroups.Group(i).Clone(), SymbolStructure)
            Next i
            Tolerances.AltGroupTemplates.SaveAltSymbols()
        End If
    End Sub

#End Region

End Class
End Namespace

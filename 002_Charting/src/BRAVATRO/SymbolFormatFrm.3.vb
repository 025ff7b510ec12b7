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

    Private _handlersWired2 As Boolean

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

        MySplit = CType(s, SplitButton)
        Msg1 = ""
        Msg2 = ""
        With MySplit
            ' The title below is chosen from SymbolGroups.Grp as it stands after this call.
            LineParser.SplitControlName(.Name, Msg1, SymbolGroups.Grp)
        End With
        ' Both branches build the same title: the first text for group 0, the second for the last
        ' group, and otherwise the third text with the group number. For example, group 7 gives
        ' FormTitle, the third text, "7", then the closing text. Only the editor that is called
        ' differs.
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
        ' Redraws so the chart shows the edit just made.
        DoDraw()
    End Sub

    ''' <summary>
    ''' Reloads the preview on every button, using fill images in single-base mode and symbol images
    ''' otherwise, then redraws the chart.
    ''' </summary>
    Private Sub UpdateButtonImages()
        Dim i As Integer
        Dim ThisSym As SymbolStructure

        For i = 0 To ReportSettings.LastSymbolIndex
            If UseSingleBase = True Then
                ThisSym = LineRenderer.GetThisSymbol(i, SymbolGroups)
                AxisRangeCalculator.DrawSymbolImage(3, ThisSym, _formatButtons(i).Image)
            Else
                ThisSym = LineRenderer.GetThisSymbol(i, SymbolGroups)
                AxisRangeCalculator.DrawSymbolImage(3, ThisSym, _formatButtons(i).Image)
            End If
            ' Pumps messages every 12 buttons (at 0, 12, 24 ...) so the window stays responsive
            ' while previews reload. Other events, including button clicks, can run before the
            ' loop ends.
            If i Mod 12 = 0 Then Application.DoEvents()
        Next i
        DoDraw()
    End Sub

    ''' <summary>
    ''' Maps each symbol index to its designer button. The loops and the group numbers rely on this
    ''' index order.
    ''' </summary>
    Private Sub CreateSplitButtons()

        ' ReDim gives LastSymbolIndex + 1 slots, and the lines below fill slots 0 to 101, so
        ' LastSymbolIndex must equal 101. A smaller value fails on assignment, and a larger one
        ' leaves empty slots that the loops over the buttons then dereference.
        ReDim _formatButtons(ReportSettings.LastSymbolIndex)
        _formatButtons(0) = Btn_Sym0
        _formatButtons(1) = Btn_Sym1
        _formatButtons(2) = Btn_Sym2
        _formatButtons(3) = Btn_Sym3
        _formatButtons(4) = Btn_Sym4
        _formatButtons(5) = Btn_Sym5
        _formatButtons(6) = Btn_Sym6
        _formatButtons(7) = Btn_Sym7
        _formatButtons(8) = Btn_Sym8
        _formatButtons(9) = Btn_Sym9
        _formatButtons(10) = Btn_Sym10
        _formatButtons(11) = Btn_Sym11
        _formatButtons(12) = Btn_Sym12
        _formatButtons(13) = Btn_Sym13
        _formatButtons(14) = Btn_Sym14
        _formatButtons(15) = Btn_Sym15
        _formatButtons(16) = Btn_Sym16
        _formatButtons(17) = Btn_Sym17
        _formatButtons(18) = Btn_Sym18
        _formatButtons(19) = Btn_Sym19
        _formatButtons(20) = Btn_Sym20
        _formatButtons(21) = Btn_Sym21
        _formatButtons(22) = Btn_Sym22
        _formatButtons(23) = Btn_Sym23
        _formatButtons(24) = Btn_Sym24
        _formatButtons(25) = Btn_Sym25
        _formatButtons(26) = Btn_Sym26
        _formatButtons(27) = Btn_Sym27
        _formatButtons(28) = Btn_Sym28
        _formatButtons(29) = Btn_Sym29
        _formatButtons(30) = Btn_Sym30
        _formatButtons(31) = Btn_Sym31
        _formatButtons(32) = Btn_Sym32
        _formatButtons(33) = Btn_Sym33
        _formatButtons(34) = Btn_Sym34
        _formatButtons(35) = Btn_Sym35
        _formatButtons(36) = Btn_Sym36
        _formatButtons(37) = Btn_Sym37
        _formatButtons(38) = Btn_Sym38
        _formatButtons(39) = Btn_Sym39
        _formatButtons(40) = Btn_Sym40
        _formatButtons(41) = Btn_Sym41
        _formatButtons(42) = Btn_Sym42
        _formatButtons(43) = Btn_Sym43
        _formatButtons(44) = Btn_Sym44
        _formatButtons(45) = Btn_Sym45
        _formatButtons(46) = Btn_Sym46
        _formatButtons(47) = Btn_Sym47
        _formatButtons(48) = Btn_Sym48
        _formatButtons(49) = Btn_Sym49
        _formatButtons(50) = Btn_Sym50
        _formatButtons(51) = Btn_Sym51
        _formatButtons(52) = Btn_Sym52
        _formatButtons(53) = Btn_Sym53
        _formatButtons(54) = Btn_Sym54
        _formatButtons(55) = Btn_Sym55
        _formatButtons(56) = Btn_Sym56
        _formatButtons(57) = Btn_Sym57
        _formatButtons(58) = Btn_Sym58
        _formatButtons(59) = Btn_Sym59
        _formatButtons(60) = Btn_Sym60
        _formatButtons(61) = Btn_Sym61
        _formatButtons(62) = Btn_Sym62
        _formatButtons(63) = Btn_Sym63
        _formatButtons(64) = Btn_Sym64
        _formatButtons(65) = Btn_Sym65
        _formatButtons(66) = Btn_Sym66
        _formatButtons(67) = Btn_Sym67
        _formatButtons(68) = Btn_Sym68
        _formatButtons(69) = Btn_Sym69
        _formatButtons(70) = Btn_Sym70
        _formatButtons(71) = Btn_Sym71
        _formatButtons(72) = Btn_Sym72
        _formatButtons(73) = Btn_Sym73
        _formatButtons(74) = Btn_Sym74
        _formatButtons(75) = Btn_Sym75
        _formatButtons(76) = Btn_Sym76
        _formatButtons(77) = Btn_Sym77
        _formatButtons(78) = Btn_Sym78
        _formatButtons(79) = Btn_Sym79
        _formatButtons(80) = Btn_Sym80
        _formatButtons(81) = Btn_Sym81
        _formatButtons(82) = Btn_Sym82
        _formatButtons(83) = Btn_Sym83
        _formatButtons(84) = Btn_Sym84
        _formatButtons(85) = Btn_Sym85
        _formatButtons(86) = Btn_Sym86
        _formatButtons(87) = Btn_Sym87
        _formatButtons(88) = Btn_Sym88
        _formatButtons(89) = Btn_Sym89
        _formatButtons(90) = Btn_Sym90
        _formatButtons(91) = Btn_Sym91
        _formatButtons(92) = Btn_Sym92
        _formatButtons(93) = Btn_Sym93
        _formatButtons(94) = Btn_Sym94
        _formatButtons(95) = Btn_Sym95
        _formatButtons(96) = Btn_Sym96
        _formatButtons(97) = Btn_Sym97
        _formatButtons(98) = Btn_Sym98
        _formatButtons(99) = Btn_Sym99
        _formatButtons(100) = Btn_Sym100
        _formatButtons(101) = Btn_Sym101
    End Sub

    Private Sub InitializeButtons(ByVal s As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' The symbol count stays locked whenever the buttons are set up.
        SpinBoxNCSymbolCount.Enabled = False
        ' Handlers are attached only on the first call. Later calls go straight to refreshing the
        ' images, so a button never gets a second copy of each handler.
        If _handlersWired2 = False Then

            Dim i As Integer

            For i = 0 To ReportSettings.LastSymbolIndex
                AddHandler _formatButtons(i).ButtonClicked, AddressOf HandleSplitButtonClick
                AddHandler _formatButtons(i).CustomButtonClicked, AddressOf OnCustomButtonClicked
                AddHandler _formatButtons(i).GetWindowReady, AddressOf AdjustGroup
            Next i
        End If

        _handlersWired2 = True
        UpdateButtonImages()
    End Sub

    Private Sub OnRadiusValueChanged(ByVal s As Object, _
                                     ByVal e As System.EventArgs) Handles Spin_MaxPctSize.ValueChanged, Spin_MinPctSize.ValueChanged
        ' Changes that arrive before _handlersWired is set are dropped and leave both radius
        ' percentages unchanged.
        If _handlersWired = False Then Exit Sub
        ' The sender must be a SpinBoxNC, and the two spin boxes are told apart by name.
        Dim vname As String = CType(s, SpinBoxNC).Name

        'Set Max Radius for this group object
        If vname = Spin_MaxPctSize.Name Then
            ' CInt rounds the Decimal value to the nearest whole number, with halves going to the
            ' even one, so 12.5 stores 12 and 13.5 stores 14.
            SymbolGroups.RadiusPctMax = CInt(DirectCast(Spin_MaxPctSize, NumericUpDown).Value)
            'Set Min Radius for this group object
        ElseIf vname = Spin_MinPctSize.Name Then
            SymbolGroups.RadiusPctMin = CInt(DirectCast(Spin_MinPctSize, NumericUpDown).Value)
        End If
        DoDraw()
    End Sub

    Private Sub CopySymbolGroups(ByVal s As Object, ByVal e As System.EventArgs) Handles Btn_CopyToDefaults.Click
        Dim i As Integer

        If UseSingleBase = True Then
            ' The copy runs to the target set's LastIndex, not to the button count, so
            ' SymbolGroups.Group needs at least that many entries. Each entry is cloned rather
            ' than referenced.
            For i = 0 To ReportSettings.SymbolGroupSet.LastIndex
                ReportSettings.SymbolGroupSet.Symbols(i) = CType(SymbolGroups.Group(i).Clone(), SymbolStructure)
            Next i
            ' Applied once, after every entry has been copied.
            ReportSettings.SymbolGroupSet.ApplySymbols()
        Else
            For i = 0 To ReportSettings.FillGroupSet.LastIndex
                ReportSettings.FillGroupSet.Symbols(i) = CType(SymbolGroups.Group(i).Clone(), SymbolStructure)
            Next i
            ReportSettings.FillGroupSet.ApplyFills()
        End If
    End Sub

#End Region

End Class
End Namespace

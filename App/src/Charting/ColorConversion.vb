' Keeps a color panel's controls in step with per-region color tables, and builds palettes,
' shuffled grid orders and default palette settings. Region data is reached through
' s.RegionColors(s.iColorRegion), and ResetColorTables sizes it to entries 0 to 10. PaintMode acts
' as a guard: code sets it to 1 while it writes into panel controls, and ApplyChannelInput only
' acts while it is 0. As a result, those writes are not taken as user input.
Namespace Charting
Partial Module ColorConversion
    
    Public Sub RefreshPanel(ByRef s As PlotData.ColorPanelState, ByRef Flex As BRAVATRO.PanelFrm)
        Dim h As Short
        
        ' The grid is loaded under PaintMode 1 so that change events it raises are ignored by
        ' ApplyChannelInput.
        s.PaintMode = 1
        LoadColorGrid(s.RegionColors(s.iColorRegion), Flex)
        s.PaintMode = 0
        
        s.ColorScale.MaxY = 5000 : s.ColorScale.Divisions15 = 15
        For h = 0 To 330
            If Not (Tolerances.Cells.Ranks1(h).Selected = 0) Then
                
            End If
        Next h
        
        ' Lets pending window messages run before the sample, region colors, color bar, chart and
        ' swatches are drawn in that order.
        System.Windows.Forms.Application.DoEvents()
        
        DrawColorSample(s.RegionColors(s.iColorRegion), Flex)
        PanelActions.UpdateRegionColors(s, Flex)
        
        ShowColorBar(s.RegionColors(s.iColorRegion), Flex)
        PanelActions.RedrawChart(s, Flex)
        BuildColorSwatches(s, Flex)
    End Sub
    
    ''' <summary>
    ''' KeyCode serves both as the index of the edited control in its array and as the channel index
    ''' in Values. Empty text does nothing.
    ''' </summary>
    Public Sub ApplyChannelInput(ByRef KeyCode As Short, ByRef s As PlotData.ColorPanelState, ByRef Flex As BRAVATRO.PanelFrm)
        Dim tmp As String
        Dim lngColor As Double
        Dim ci As Single
        Dim cr As Double
        
        If s.PaintMode = 0 Then
            tmp = Trim(CallByName(CObj(Flex.Controls(ResourceStrings.GetString(532561)))(KeyCode), ResourceStrings.GetString(45174), CallType.Get))
            
            ' A numeric entry is clamped to 0..255 with a beep, so 300 becomes 255 and -4 becomes
            ' 0. ScaleChannelValue then turns the clamped value ci into cr, which is stored as
            ' that channel of the region's current color.
            If Len(tmp) > 0 Then
                If (IsNumeric(tmp)) Then
                    lngColor = CDbl(tmp)
                    If lngColor < 0 Then
                        Call Beep()
                        lngColor = 0
                    End If
                    If lngColor > 255 Then
                        Call Beep()
                        lngColor = 255
                    End If
                    
                    ci = lngColor
                    ScaleChannelValue(s.RegionColors(s.iColorRegion).ColorCount, KeyCode, ci, cr, Flex)
                    
                    s.RegionColors(s.iColorRegion).Colors(s.RegionColors(s.iColorRegion).ColorCount).Values(KeyCode) = cr
                    ' ConvertColorSpace is called with -1 for the current color, and ExtraValue is
                    ' then read as an OLE color for the sample control.
                    ConvertColorSpace(s.RegionColors(s.iColorRegion).ColorCount, -1, s.RegionColors(s.iColorRegion))
                    
                    ' The stored value is written back under PaintMode 1, so the change event it
                    ' fires does not re-enter this routine.
                    s.PaintMode = 1
                    
                    CallByName(CObj(Flex.Controls(ResourceStrings.GetString(532561)))(KeyCode), ResourceStrings.GetString(45174), CallType.Let, CStr(s.RegionColors(s.iColorRegion).Colors(s.RegionColors(s.iColorRegion).ColorCount).Values(KeyCode)))
                    s.PaintMode = 0
                    
                    CallByName(CObj(Flex.Controls(ResourceStrings.GetString(532572)))(0), ResourceStrings.GetString(532579), CallType.Let, System.Drawing.ColorTranslator.FromOle(s.RegionColors(s.iColorRegion).ExtraValue))
                    
                    PanelActions.UpdateRegionColors(s, Flex)
                    
                    ' The chart and swatches are redrawn only when this control property reads 0.
                    If CallByName(CObj(Flex.Controls(ResourceStrings.GetString(532598)))(0), ResourceStrings.GetString(288725), CallType.Get) = 0 Then
                        PanelActions.RedrawChart(s, Flex)
                        BuildColorSwatches(s, Flex)
                    End If
                Else
                    ' Non-numeric text beeps and is replaced by a fixed resource string.
                    Call Beep()
                    CallByName(CObj(Flex.Controls(ResourceStrings.GetString(532561)))(KeyCode), ResourceStrings.GetString(45174), CallType.Let, ResourceStrings.GetString(5584))
                End If
            End If
        End If
    End Sub
    
    
    ''' <summary>
    ''' Each of the 11 regions gets a fresh color and a three-slot Values array, indexes 0 to 2.
    ''' </summary>
    Public Sub ResetColorTables(ByRef s As PlotData.ColorPanelState)
        ReDim s.RegionColors(10)
        
        InitializeColor(s.RegionColors(0))
        
        ReDim s.BitMapData(10)
        ReDim s.BitMapData(0).Values(2)
        
        Dim i As Integer
        For i = 1 To 10
            InitializeColor(s.RegionColors(i))
            ReDim s.BitMapData(i).Values(2)
        Next i
    End Sub
    
    ''' <summary>
    ''' Clr is resized to 0..Count and filled from index 1. With Cnt 0 every entry is black, with
    ''' Cnt 1 every entry is Colors(1).ExtraValue, and with Count &lt;= Cnt the first Count colors
    ''' are copied.
    ''' </summary>
    Public Sub BuildGradientPalette(ByRef Count As Integer, ByRef Cnt As Integer, ByRef Colors() As PlotData.ColorType, ByRef Clr() As Integer)
        Dim i, j, k, m As Integer
        Dim R, b, c As Integer
        Dim D As Double
        Dim Clr2 As PlotData.ColorType
        
        InitializeColor(Clr2)
        
        ReDim Clr(Count)
        
        Dim vc(2) As Double
        
        Select Case Cnt
        Case 0
            For j = 1 To Count
                Clr(j) = RGB(0, 0, 0)
            Next
        Case 1
            For j = 1 To Count
                Clr(j) = Colors(1).ExtraValue
            Next
        Case Else
            If (Count <= Cnt) Then
                For j = 1 To Count
                    Clr(j) = Colors(j).ExtraValue
                Next
            Else
                Dim ClrC As Integer
                ' With more slots than colors, the Count-1 slots are dealt round-robin over the
                ' Cnt-1 segments, and the last color keeps one slot. Example: Count 5, Cnt 3 gives
                ' cClr = 2, 2, 1. Each segment gets at least one slot, since Count-1 >= Cnt.
                ClrC = Cnt - 1
                
                Dim cClr() As Integer
                ReDim cClr(Cnt)
                
                For j = 1 To Count - 1 ' buckets needed for every color
                    R = j Mod (ClrC) + 1
                    cClr(R) = cClr(R) + 1
                Next j
                cClr(Cnt) = 1
                
                k = 0
                For m = 1 To Cnt
                    Select Case cClr(m)
                    Case 1
                        k = k + 1
                        Clr(k) = Colors(m).ExtraValue
                    Case Else
                        ' The per-step channel increment is taken toward the next color's first
                        ' entry. Steps D = 0..cClr(m)-1 start at color m and stop short of color
                        ' m+1, which then supplies the following slot. Negative channels are
                        ' clamped to 0.
                        For i = 0 To 2
                            R = Colors(m).Colors(1).Values(i)
                            b = Colors(m + 1).Colors(1).Values(i)
                            vc(i) = CDbl(b - R) / cClr(m)
                        Next i
                        c = cClr(m) - 1
                        For D = 0 To c
                            k = k + 1
                            For i = 0 To 2
                                Clr2.Colors(1).Values(i) = CInt(Colors(m).Colors(1).Values(i) + vc(i) * D)
                                If Clr2.Colors(1).Values(i) < 0 Then Clr2.Colors(1).Values(i) = 0
                            Next i
                            Clr(k) = RGB(Clr2.Colors(1).Values(0), Clr2.Colors(1).Values(1), Clr2.Colors(1).Values(2))
                        Next D
                    End Select
                Next m
            End If
        End Select
    End Sub
    
    
    ''' <summary>
    ''' Gives each of the N×N grid cells a random slot, using RI and RJ indexes 1..N*N.
    ''' </summary>
    Public Sub ShuffleGridIndices(ByRef N As Integer, ByRef RI() As Integer, ByRef RJ() As Integer)
        Dim i, Ctr, j, m, z As Integer
        Dim n2 As Integer
        
        n2 = N * N
        m = N - 1
        Dim R(n2) As Integer
        
        ReDim RI(n2)
        ReDim RJ(n2)
        Dim rnd2(n2) As Double
        
        For j = 1 To n2
            rnd2(j) = Rnd(33)
        Next j
        ' R is filled by SortIndices2 from the random keys.
        RankUtilities.SortIndices2(n2, rnd2, R)
        
        ' The Ctr-th cell in row-major order is written at slot R(Ctr). For N 2, cells (0,0),
        ' (0,1), (1,0) and (1,1) go to R(1) through R(4). Index 0 of RI and RJ is left unset.
        Ctr = 0
        For i = 0 To m
            For z = 0 To m
                Ctr = Ctr + 1
                RI(R(Ctr)) = i
                RJ(R(Ctr)) = z
            Next z
        Next i
        
        rnd2 = Nothing
        R = Nothing
    End Sub
    Public Sub InitializeDefaults()
        With Tolerances.ColorPalettes
            .BackColor = Drawing.Color.WhiteSmoke
            .PlotBackColor = Drawing.Color.White
            .Row1Count = 30
            .Row2Count = 20
            .Row3Count = 20
            ' Row1 is filled from index 1 to Row1Count. Row2 and Row3 only get their counts here.
            ReDim .Row1(.Row1Count)
            .Row1(1) = -1
            .Row1(2) = -10066330
            .Row1(3) = -20047
            .Row1(4) = -9807
            .Row1(5) = -335
            .Row1(6) = -4522063
            .Row1(7) = -5113089
            .Row1(8) = -4673025
            .Row1(9) = -1986049
            .Row1(10) = -19981
            .Row1(11) = -3355444
            .Row1(12) = -13421773
            .Row1(13) = -131072
            .Row1(14) = -97536
            .Row1(15) = -66816
            .Row1(16) = -14746112
            .Row1(17) = -16715778
            .Row1(18) = -15204098
            .Row1(19) = -6618882
            .Row1(20) = -130857
            .Row1(21) = -6710887
            .Row1(22) = -16777216
            .Row1(23) = -7602176
            .Row1(24) = -7583744
            .Row1(25) = -4935168
            .Row1(26) = -15692800
            .Row1(27) = -16743284
            .Row1(28) = -15925108
            .Row1(29) = -11140980
            .Row1(30) = -7602057
        End With
        ' Runs after the palette rows are set.
        InitializeColorTables()
    End Sub
End Module
End Namespace

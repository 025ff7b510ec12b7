' Builds a fourteen-slot tab ruler from column positions and pushes it onto the paragraph format
' of the text editor's current selection. The SetTabStops overloads and the Wide, Wider and Widest
' variants each fill ruler.TB with positions and ruler.Style with alignment codes plus one. Each
' position over 0.5 is first reduced by 0.5, then multiplied by 1450 and rounded. Unused slots get
' position 0 and style 1, and NumItems always ends at 13. ApplyAlignedTabs and ApplyPresetTabs
' turn per-column widths into running totals and hand them to SetTabStopsWide or SetTabStopsWider.
' Nothing reaches the editor until the filled ruler is passed to ApplyTabsToSelection.
Namespace Charting
Partial Module ReportPrinter

    ''' <summary>
    ''' Copies slots 0 through ruler.NumItems, inclusive, into fresh 14-element arrays and assigns
    ''' them to the selection's paragraph format. The arrays span indexes 0..13, which matches the
    ''' upper bound of 13 that every setter in this module gives NumItems, TB and Style.
    ''' </summary>
    Public Sub ApplyTabsToSelection(ByRef ruler As PlotData.RulerType, ByVal heading As PlotData.HeType)
        ' An empty ruler, with NumItems zero or negative, leaves both the selection's tabs and
        ' ActiveTab untouched; ActiveTab is reset to -1 only when tabs are actually applied.
        If ruler.NumItems <= 0 Then Return
        Tolerances.PageLayout.ActiveTab = -1
        Dim tabTypes As TXTextControl.TabType() = New TXTextControl.TabType(13) {}
        Dim positions As Integer() = New Integer(13) {}

        Dim index As Integer = 0

        ' Do...Loop While runs the body before testing, so slot 0 is always copied. With NumItems
        ' = 13, the loop copies 14 slots, index 0 through 13.
        Do
            ' Style holds integers, and each one is converted to TXTextControl.TabType here, so a
            ' style value is read as a numeric value of that enumeration.
            tabTypes(index) = ruler.Style(index)
            positions(index) = ruler.TB(index)
            index += 1
        Loop While index <= ruler.NumItems

        With ReportSettings.EditorHost.textControl1.Selection.ParagraphFormat
            ' The format receives clones, so it holds its own arrays rather than the local buffers
            ' built above.
            .TabTypes = CType(tabTypes.Clone(), TXTextControl.TabType())
            .TabPositions = CType(positions.Clone(), Integer())
        End With
    End Sub

    ''' <summary>
    ''' Two-tab overload: only tab2 and align2 reach the ruler, in slot 0, and slots 1..13 are
    ''' filled with position 0 and style 1. The count argument is replaced by 13 before use, so the
    ''' ruler always ends with NumItems = 13 whatever the caller passes.
    ''' </summary>
    Public Sub SetTabStops(ByRef ruler As PlotData.RulerType, ByVal count As Long, ByVal tab1 As Double, ByVal tab2 As Double, ByVal align1 As Integer, ByVal align2 As Integer)
        count = 13

        ' Any position above 0.5 is pulled back by 0.5. Positions at or below 0.5, including zero
        ' and negatives, pass through unchanged. Examples: 2.0 becomes 1.5, 0.6 becomes 0.1, and
        ' 0.5 stays 0.5.
        If tab1 > 0.5 Then
            tab1 -= 0.5
        End If

        If tab2 > 0.5 Then
            tab2 -= 0.5
        End If

        ruler.NumItems = count
        ' ReDim with upper bound 13 creates 14 elements, indexes 0..13, and discards any earlier
        ' TB contents; the ByRef ruler lets the caller see the new array.
        ReDim ruler.TB(count)
        ' The stored position is the adjusted value times 1450, rounded by CInt to the nearest
        ' integer with ties to even. Examples: tab2 = 2.0 gives 1.5 * 1450 = 2175, and tab2 = 0.4
        ' gives 580. A product beyond the Integer range makes CInt throw OverflowException.
        ruler.TB(0) = CInt(tab2 * 1450)
        ruler.TB(1) = 0
        ruler.TB(2) = 0
        ruler.TB(3) = 0
        ruler.TB(4) = 0
        ruler.TB(5) = 0
        ruler.TB(6) = 0
        ruler.TB(7) = 0
        ruler.TB(8) = 0
        ruler.TB(9) = 0
        ruler.TB(10) = 0
        ruler.TB(11) = 0
        ruler.TB(12) = 0
        ruler.TB(13) = 0
        ReDim ruler.Style(count)
        ' Alignment codes are stored shifted up by one, so align2 = 0 gives style 1 and align2 = 1
        ' gives style 2. Padding slots get style 1, the same value that alignment code 0 produces.
        ruler.Style(0) = align2 + 1
        ruler.Style(1) = 1
        ruler.Style(2) = 1
        ruler.Style(3) = 1
        ruler.Style(4) = 1
        ruler.Style(5) = 1
        ruler.Style(6) = 1
        ruler.Style(7) = 1
        ruler.Style(8) = 1
        ruler.Style(9) = 1
        ruler.Style(10) = 1
        ruler.Style(11) = 1
        ruler.Style(12) = 1
        ruler.Style(13) = 1
    End Sub

    ''' <summary>
    ''' Seven-tab overload: tab2..tab7 go to TB(0..5) and align2..align7 go to Style(0..5). Each
    ''' uses the same 0.5 reduction, 1450 scale and +1 shift, and slots 6..13 hold position 0 and
    ''' style 1.
    ''' </summary>
    Public Sub SetTabStops(ByRef ruler As PlotData.RulerType, ByVal count As Long, ByVal tab1 As Double, ByVal tab2 As Double, ByVal tab3 As Double, ByVal tab4 As Double, ByVal tab5 As Double, ByVal tab6 As Double, ByVal tab7 As Double,
        ByVal align1 As Integer, ByVal align2 As Integer, ByVal align3 As Integer, ByVal align4 As Integer, ByVal align5 As Integer, ByVal align6 As Integer, ByVal align7 As Integer)
        count = 13

        ' Each argument gets the same 0.5 reduction on its own, so one value at or below 0.5 does
        ' not affect the others.
        If tab1 > 0.5 Then
            tab1 -= 0.5
        End If

        If tab2 > 0.5 Then
            tab2 -= 0.5
        End If

        If tab3 > 0.5 Then
            tab3 -= 0.5
        End If

        If tab4 > 0.5 Then
            tab4 -= 0.5
        End If

        If tab5 > 0.5 Then
            tab5 -= 0.5
        End If

        If tab6 > 0.5 Then
            tab6 -= 0.5
        End If

        If tab7 > 0.5 Then
            tab7 -= 0.5
        End If

        ruler.NumItems = count
        ReDim ruler.TB(count)
        ruler.TB(0) = CInt(tab2 * 1450)
        ruler.TB(1) = CInt(tab3 * 1450)
        ruler.TB(2) = CInt(tab4 * 1450)
        ruler.TB(3) = CInt(tab5 * 1450)
        ruler.TB(4) = CInt(tab6 * 1450)
        ruler.TB(5) = CInt(tab7 * 1450)
        ruler.TB(6) = 0
        ruler.TB(7) = 0
        ruler.TB(8) = 0
        ruler.TB(9) = 0
        ruler.TB(10) = 0
        ruler.TB(11) = 0
        ruler.TB(12) = 0
        ruler.TB(13) = 0
        ReDim ruler.Style(count)
        ruler.Style(0) = align2 + 1
        ruler.Style(1) = align3 + 1
        ruler.Style(2) = align4 + 1
        ruler.Style(3) = align5 + 1
        ruler.Style(4) = align6 + 1
        ruler.Style(5) = align7 + 1
        ruler.Style(6) = 1
        ruler.Style(7) = 1
        ruler.Style(8) = 1
        ruler.Style(9) = 1
        ruler.Style(10) = 1
        ruler.Style(11) = 1
        ruler.Style(12) = 1
        ruler.Style(13) = 1
    End Sub

    ''' <summary>
    ''' Eight-tab variant, called by ApplyAlignedTabs: tab2..tab8 fill TB(0..6), align2..align8 fill
    ''' Style(0..6), and slots 7..13 are padding.
    ''' </summary>
    Public Sub SetTabStopsWide(ByRef ruler As PlotData.RulerType, ByVal count As Long, ByVal tab1 As Double, ByVal tab2 As Double, ByVal tab3 As Double, ByVal tab4 As Double, ByVal tab5 As Double, ByVal tab6 As Double, ByVal tab7 As Double, ByVal tab8 As Double,
        ByVal align1 As Integer, ByVal align2 As Integer, ByVal align3 As Integer, ByVal align4 As Integer, ByVal align5 As Integer, ByVal align6 As Integer, ByVal align7 As Integer, ByVal align8 As Integer)
        count = 13

        If tab1 > 0.5 Then
            tab1 -= 0.5
        End If

        If tab2 > 0.5 Then
            tab2 -= 0.5
        End If

        If tab3 > 0.5 Then
            tab3 -= 0.5
        End If

        If tab4 > 0.5 Then
            tab4 -= 0.5
        End If

        If tab5 > 0.5 Then
            tab5 -= 0.5
        End If

        If tab6 > 0.5 Then
            tab6 -= 0.5
        End If

        If tab7 > 0.5 Then
            tab7 -= 0.5
        End If

        If tab8 > 0.5 Then
            tab8 -= 0.5
        End If

        ruler.NumItems = count
        ReDim ruler.TB(count)
        ruler.TB(0) = CInt(tab2 * 1450)
        ruler.TB(1) = CInt(tab3 * 1450)
        ruler.TB(2) = CInt(tab4 * 1450)
        ruler.TB(3) = CInt(tab5 * 1450)
        ruler.TB(4) = CInt(tab6 * 1450)
        ruler.TB(5) = CInt(tab7 * 1450)
        ruler.TB(6) = CInt(tab8 * 1450)
        ruler.TB(7) = 0
        ruler.TB(8) = 0
        ruler.TB(9) = 0
        ruler.TB(10) = 0
        ruler.TB(11) = 0
        ruler.TB(12) = 0
        ruler.TB(13) = 0
        ReDim ruler.Style(count)
        ruler.Style(0) = align2 + 1
        ruler.Style(1) = align3 + 1
        ruler.Style(2) = align4 + 1
        ruler.Style(3) = align5 + 1
        ruler.Style(4) = align6 + 1
        ruler.Style(5) = align7 + 1
        ruler.Style(6) = align8 + 1
        ruler.Style(7) = 1
        ruler.Style(8) = 1
        ruler.Style(9) = 1
        ruler.Style(10) = 1
        ruler.Style(11) = 1
        ruler.Style(12) = 1
        ruler.Style(13) = 1
    End Sub

    ''' <summary>
    ''' Nine-tab variant, called by ApplyPresetTabs: tab2..tab9 fill TB(0..7), align2..align9 fill
    ''' Style(0..7), and slots 8..13 are padding.
    ''' </summary>
    Public Sub SetTabStopsWider(ByRef ruler As PlotData.RulerType, ByVal count As Long, ByVal tab1 As Double, ByVal tab2 As Double, ByVal tab3 As Double, ByVal tab4 As Double, ByVal tab5 As Double, ByVal tab6 As Double, ByVal tab7 As Double, ByVal tab8 As Double, ByVal tab9 As Double,
        ByVal align1 As Integer, ByVal align2 As Integer, ByVal align3 As Integer, ByVal align4 As Integer, ByVal align5 As Integer, ByVal align6 As Integer, ByVal align7 As Integer, ByVal align8 As Integer, ByVal align9 As Integer)
        count = 13

        If tab1 > 0.5 Then
            tab1 -= 0.5
        End If

        If tab2 > 0.5 Then
            tab2 -= 0.5
        End If

        If tab3 > 0.5 Then
            tab3 -= 0.5
        End If

        If tab4 > 0.5 Then
            tab4 -= 0.5
        End If

        If tab5 > 0.5 Then
            tab5 -= 0.5
        End If

        If tab6 > 0.5 Then
            tab6 -= 0.5
        End If

        If tab7 > 0.5 Then
            tab7 -= 0.5
        End If

        If tab8 > 0.5 Then
            tab8 -= 0.5
        End If

        If tab9 > 0.5 Then
            tab9 -= 0.5
        End If

        ruler.NumItems = count
        ReDim ruler.TB(count)
        ruler.TB(0) = CInt(tab2 * 1450)
        ruler.TB(1) = CInt(tab3 * 1450)
        ruler.TB(2) = CInt(tab4 * 1450)
        ruler.TB(3) = CInt(tab5 * 1450)
        ruler.TB(4) = CInt(tab6 * 1450)
        ruler.TB(5) = CInt(tab7 * 1450)
        ruler.TB(6) = CInt(tab8 * 1450)
        ruler.TB(7) = CInt(tab9 * 1450)
        ruler.TB(8) = 0
        ruler.TB(9) = 0
        ruler.TB(10) = 0
        ruler.TB(11) = 0
        ruler.TB(12) = 0
        ruler.TB(13) = 0
        ReDim ruler.Style(count)
        ruler.Style(0) = align2 + 1
        ruler.Style(1) = align3 + 1
        ruler.Style(2) = align4 + 1
        ruler.Style(3) = align5 + 1
        ruler.Style(4) = align6 + 1
        ruler.Style(5) = align7 + 1
        ruler.Style(6) = align8 + 1
        ruler.Style(7) = align9 + 1
        ruler.Style(8) = 1
        ruler.Style(9) = 1
        ruler.Style(10) = 1
        ruler.Style(11) = 1
        ruler.Style(12) = 1
        ruler.Style(13) = 1
    End Sub

    ''' <summary>
    ''' Eleven-tab variant: tab2..tab11 fill TB(0..9), align2..align11 fill Style(0..9), and slots
    ''' 10..13 are padding.
    ''' </summary>
    Public Sub SetTabStopsWidest(ByRef ruler As PlotData.RulerType, ByVal count As Long, ByVal tab1 As Double, ByVal tab2 As Double, ByVal tab3 As Double, ByVal tab4 As Double, ByVal tab5 As Double, ByVal tab6 As Double, ByVal tab7 As Double, ByVal tab8 As Double, ByVal tab9 As Double, ByVal tab10 As Double, ByVal tab11 As Double,
        ByVal align1 As Integer, ByVal align2 As Integer, ByVal align3 As Integer, ByVal align4 As Integer, ByVal align5 As Integer, ByVal align6 As Integer, ByVal align7 As Integer, ByVal align8 As Integer, ByVal align9 As Integer, ByVal align10 As Integer, ByVal align11 As Integer)
        count = 13

        If tab1 > 0.5 Then
            tab1 -= 0.5
        End If

        If tab2 > 0.5 Then
            tab2 -= 0.5
        End If

        If tab3 > 0.5 Then
            tab3 -= 0.5
        End If

        If tab4 > 0.5 Then
            tab4 -= 0.5
        End If

        If tab5 > 0.5 Then
            tab5 -= 0.5
        End If

        If tab6 > 0.5 Then
            tab6 -= 0.5
        End If

        If tab7 > 0.5 Then
            tab7 -= 0.5
        End If

        If tab8 > 0.5 Then
            tab8 -= 0.5
        End If

        If tab9 > 0.5 Then
            tab9 -= 0.5
        End If

        If tab10 > 0.5 Then
            tab10 -= 0.5
        End If

        If tab11 > 0.5 Then
            tab11 -= 0.5
        End If

        ruler.NumItems = count
        ReDim ruler.TB(count)
        ruler.TB(0) = CInt(tab2 * 1450)
        ruler.TB(1) = CInt(tab3 * 1450)
        ruler.TB(2) = CInt(tab4 * 1450)
        ruler.TB(3) = CInt(tab5 * 1450)
        ruler.TB(4) = CInt(tab6 * 1450)
        ruler.TB(5) = CInt(tab7 * 1450)
        ruler.TB(6) = CInt(tab8 * 1450)
        ruler.TB(7) = CInt(tab9 * 1450)
        ruler.TB(8) = CInt(tab10 * 1450)
        ruler.TB(9) = CInt(tab11 * 1450)
        ruler.TB(10) = 0
        ruler.TB(11) = 0
        ruler.TB(12) = 0
        ruler.TB(13) = 0
        ReDim ruler.Style(count)
        ruler.Style(0) = align2 + 1
        ruler.Style(1) = align3 + 1
        ruler.Style(2) = align4 + 1
        ruler.Style(3) = align5 + 1
        ruler.Style(4) = align6 + 1
        ruler.Style(5) = align7 + 1
        ruler.Style(6) = align8 + 1
        ruler.Style(7) = align9 + 1
        ruler.Style(8) = align10 + 1
        ruler.Style(9) = align11 + 1
        ruler.Style(10) = 1
        ruler.Style(11) = 1
        ruler.Style(12) = 1
        ruler.Style(13) = 1
    End Sub

    ''' <summary>
    ''' Thirteen-tab overload: tab2..tab13 fill TB(0..11), align2..align13 fill Style(0..11), and
    ''' only slots 12 and 13 are padding.
    ''' </summary>
    Public Sub SetTabStops(ByRef ruler As PlotData.RulerType, ByVal count As Long, ByVal tab1 As Double, ByVal tab2 As Double, ByVal tab3 As Double, ByVal tab4 As Double, ByVal tab5 As Double, ByVal tab6 As Double, ByVal tab7 As Double, ByVal tab8 As Double, ByVal tab9 As Double, ByVal tab10 As Double, ByVal tab11 As Double, ByVal tab12 As Double, ByVal tab13 As Double,
        ByVal align1 As Integer, ByVal align2 As Integer, ByVal align3 As Integer, ByVal align4 As Integer, ByVal align5 As Integer, ByVal align6 As Integer, ByVal align7 As Integer, ByVal align8 As Integer, ByVal align9 As Integer, ByVal align10 As Integer, ByVal align11 As Integer, ByVal align12 As Integer, ByVal align13 As Integer)
        count = 13

        If tab1 > 0.5 Then
            tab1 -= 0.5
        End If

        If tab2 > 0.5 Then
            tab2 -= 0.5
        End If

        If tab3 > 0.5 Then
            tab3 -= 0.5
        End If

        If tab4 > 0.5 Then
            tab4 -= 0.5
        End If

        If tab5 > 0.5 Then
            tab5 -= 0.5
        End If

        If tab6 > 0.5 Then
            tab6 -= 0.5
        End If

        If tab7 > 0.5 Then
            tab7 -= 0.5
        End If

        If tab8 > 0.5 Then
            tab8 -= 0.5
        End If

        If tab9 > 0.5 Then
            tab9 -= 0.5
        End If

        If tab10 > 0.5 Then
            tab10 -= 0.5
        End If

        If tab11 > 0.5 Then
            tab11 -= 0.5
        End If

        If tab12 > 0.5 Then
            tab12 -= 0.5
        End If

        If tab13 > 0.5 Then
            tab13 -= 0.5
        End If

        ruler.NumItems = count
        ReDim ruler.TB(count)
        ruler.TB(0) = CInt(tab2 * 1450)
        ruler.TB(1) = CInt(tab3 * 1450)
        ruler.TB(2) = CInt(tab4 * 1450)
        ruler.TB(3) = CInt(tab5 * 1450)
        ruler.TB(4) = CInt(tab6 * 1450)
        ruler.TB(5) = CInt(tab7 * 1450)
        ruler.TB(6) = CInt(tab8 * 1450)
        ruler.TB(7) = CInt(tab9 * 1450)
        ruler.TB(8) = CInt(tab10 * 1450)
        ruler.TB(9) = CInt(tab11 * 1450)
        ruler.TB(10) = CInt(tab12 * 1450)
        ruler.TB(11) = CInt(tab13 * 1450)
        ruler.TB(12) = 0
        ruler.TB(13) = 0
        ReDim ruler.Style(count)
        ruler.Style(0) = align2 + 1
        ruler.Style(1) = align3 + 1
        ruler.Style(2) = align4 + 1
        ruler.Style(3) = align5 + 1
        ruler.Style(4) = align6 + 1
        ruler.Style(5) = align7 + 1
        ruler.Style(6) = align8 + 1
        ruler.Style(7) = align9 + 1
        ruler.Style(8) = align10 + 1
        ruler.Style(9) = align11 + 1
        ruler.Style(10) = align12 + 1
        ruler.Style(11) = align13 + 1
        ruler.Style(12) = 1
        ruler.Style(13) = 1
    End Sub

    ''' <summary>
    ''' Fourteen-tab overload: tab2..tab14 fill TB(0..12), align2..align14 fill Style(0..12), and
    ''' only slot 13 is padding.
    ''' </summary>
    Public Sub SetTabStops(ByRef ruler As PlotData.RulerType, ByVal count As Long, ByVal tab1 As Double, ByVal tab2 As Double, ByVal tab3 As Double, ByVal tab4 As Double, ByVal tab5 As Double, ByVal tab6 As Double, ByVal tab7 As Double, ByVal tab8 As Double, ByVal tab9 As Double, ByVal tab10 As Double, ByVal tab11 As Double, ByVal tab12 As Double, ByVal tab13 As Double, ByVal tab14 As Double,
        ByVal align1 As Integer, ByVal align2 As Integer, ByVal align3 As Integer, ByVal align4 As Integer, ByVal align5 As Integer, ByVal align6 As Integer, ByVal align7 As Integer, ByVal align8 As Integer, ByVal align9 As Integer, ByVal align10 As Integer, ByVal align11 As Integer, ByVal align12 As Integer, ByVal align13 As Integer, ByVal align14 As Integer)
        count = 13

        If tab1 > 0.5 Then
            tab1 -= 0.5
        End If

        If tab2 > 0.5 Then
            tab2 -= 0.5
        End If

        If tab3 > 0.5 Then
            tab3 -= 0.5
        End If

        If tab4 > 0.5 Then
            tab4 -= 0.5
        End If

        If tab5 > 0.5 Then
            tab5 -= 0.5
        End If

        If tab6 > 0.5 Then
            tab6 -= 0.5
        End If

        If tab7 > 0.5 Then
            tab7 -= 0.5
        End If

        If tab8 > 0.5 Then
            tab8 -= 0.5
        End If

        If tab9 > 0.5 Then
            tab9 -= 0.5
        End If

        If tab10 > 0.5 Then
            tab10 -= 0.5
        End If

        If tab11 > 0.5 Then
            tab11 -= 0.5
        End If

        If tab12 > 0.5 Then
            tab12 -= 0.5
        End If

        If tab13 > 0.5 Then
            tab13 -= 0.5
        End If

        If tab14 > 0.5 Then
            tab14 -= 0.5
        End If

        ruler.NumItems = count
        ReDim ruler.TB(count)
        ruler.TB(0) = CInt(tab2 * 1450)
        ruler.TB(1) = CInt(tab3 * 1450)
        ruler.TB(2) = CInt(tab4 * 1450)
        ruler.TB(3) = CInt(tab5 * 1450)
        ruler.TB(4) = CInt(tab6 * 1450)
        ruler.TB(5) = CInt(tab7 * 1450)
        ruler.TB(6) = CInt(tab8 * 1450)
        ruler.TB(7) = CInt(tab9 * 1450)
        ruler.TB(8) = CInt(tab10 * 1450)
        ruler.TB(9) = CInt(tab11 * 1450)
        ruler.TB(10) = CInt(tab12 * 1450)
        ruler.TB(11) = CInt(tab13 * 1450)
        ruler.TB(12) = CInt(tab14 * 1450)
        ruler.TB(13) = 0
        ReDim ruler.Style(count)
        ruler.Style(0) = align2 + 1
        ruler.Style(1) = align3 + 1
        ruler.Style(2) = align4 + 1
        ruler.Style(3) = align5 + 1
        ruler.Style(4) = align6 + 1
        ruler.Style(5) = align7 + 1
        ruler.Style(6) = align8 + 1
        ruler.Style(7) = align9 + 1
        ruler.Style(8) = align10 + 1
        ruler.Style(9) = align11 + 1
        ruler.Style(10) = align12 + 1
        ruler.Style(11) = align13 + 1
        ruler.Style(12) = align14 + 1
        ruler.Style(13) = 1
    End Sub

    ''' <summary>
    ''' Fifteen-tab overload: tab2..tab15 fill every slot TB(0..13) and Style(0..13) directly, so no
    ''' padding is written.
    ''' </summary>
    Public Sub SetTabStops(ByRef ruler As PlotData.RulerType, ByVal count As Long, ByVal tab1 As Double, ByVal tab2 As Double, ByVal tab3 As Double, ByVal tab4 As Double, ByVal tab5 As Double, ByVal tab6 As Double, ByVal tab7 As Double, ByVal tab8 As Double, ByVal tab9 As Double, ByVal tab10 As Double, ByVal tab11 As Double, ByVal tab12 As Double, ByVal tab13 As Double, ByVal tab14 As Double, ByVal tab15 As Double,
        ByVal align1 As Integer, ByVal align2 As Integer, ByVal align3 As Integer, ByVal align4 As Integer, ByVal align5 As Integer, ByVal align6 As Integer, ByVal align7 As Integer, ByVal align8 As Integer, ByVal align9 As Integer, ByVal align10 As Integer, ByVal align11 As Integer, ByVal align12 As Integer, ByVal align13 As Integer, ByVal align14 As Integer, ByVal align15 As Integer)
        count = 13

        If tab1 > 0.5 Then
            tab1 -= 0.5
        End If

        If tab2 > 0.5 Then
            tab2 -= 0.5
        End If

        If tab3 > 0.5 Then
            tab3 -= 0.5
        End If

        If tab4 > 0.5 Then
            tab4 -= 0.5
        End If

        If tab5 > 0.5 Then
            tab5 -= 0.5
        End If

        If tab6 > 0.5 Then
            tab6 -= 0.5
        End If

        If tab7 > 0.5 Then
            tab7 -= 0.5
        End If

        If tab8 > 0.5 Then
            tab8 -= 0.5
        End If

        If tab9 > 0.5 Then
            tab9 -= 0.5
        End If

        If tab10 > 0.5 Then
            tab10 -= 0.5
        End If

        If tab11 > 0.5 Then
            tab11 -= 0.5
        End If

        If tab12 > 0.5 Then
            tab12 -= 0.5
        End If

        If tab13 > 0.5 Then
            tab13 -= 0.5
        End If

        If tab14 > 0.5 Then
            tab14 -= 0.5
        End If

        If tab15 > 0.5 Then
            tab15 -= 0.5
        End If

        ruler.NumItems = count
        ReDim ruler.TB(count)
        ruler.TB(0) = CInt(tab2 * 1450)
        ruler.TB(1) = CInt(tab3 * 1450)
        ruler.TB(2) = CInt(tab4 * 1450)
        ruler.TB(3) = CInt(tab5 * 1450)
        ruler.TB(4) = CInt(tab6 * 1450)
        ruler.TB(5) = CInt(tab7 * 1450)
        ruler.TB(6) = CInt(tab8 * 1450)
        ruler.TB(7) = CInt(tab9 * 1450)
        ruler.TB(8) = CInt(tab10 * 1450)
        ruler.TB(9) = CInt(tab11 * 1450)
        ruler.TB(10) = CInt(tab12 * 1450)
        ruler.TB(11) = CInt(tab13 * 1450)
        ruler.TB(12) = CInt(tab14 * 1450)
        ' Slot 13 is the last index the ReDim allows. A further tab would need a larger bound both
        ' here and in the 14-element arrays of ApplyTabsToSelection.
        ruler.TB(13) = CInt(tab15 * 1450)
        ReDim ruler.Style(count)
        ruler.Style(0) = align2 + 1
        ruler.Style(1) = align3 + 1
        ruler.Style(2) = align4 + 1
        ruler.Style(3) = align5 + 1
        ruler.Style(4) = align6 + 1
        ruler.Style(5) = align7 + 1
        ruler.Style(6) = align8 + 1
        ruler.Style(7) = align9 + 1
        ruler.Style(8) = align10 + 1
        ruler.Style(9) = align11 + 1
        ruler.Style(10) = align12 + 1
        ruler.Style(11) = align13 + 1
        ruler.Style(12) = align14 + 1
        ruler.Style(13) = align15 + 1
    End Sub

    ''' <summary>
    ''' Adds alignment-dependent padding to eight column widths, turns the widths into running
    ''' positions, and writes those to the ruler through SetTabStopsWide. mode only changes the
    ''' padding for alignment code 0.
    ''' </summary>
    Public Sub ApplyAlignedTabs(ByRef ruler As PlotData.RulerType, ByVal mode As Integer, ByVal widths As Double(), ByVal alignments As Integer())
        Dim lastIndex As Integer

        lastIndex = 8
        ' Both arrays are resized to indexes 0..8: shorter input is padded with zeros and longer
        ' input is cut off. A padded alignment of 0 falls into Case 0 below, so it still adds
        ' width.
        ReDim Preserve widths(lastIndex)
        ReDim Preserve alignments(lastIndex)

        Dim index As Integer = 1

        ' Only columns 1..8 receive padding. widths(0) is never read, because the running total
        ' below starts from a fixed 0.
        Do
            Dim extra As Double = 0

            ' Examples: alignment 0 with mode 0 turns width 1.0 into 1.5, and with mode 3 into
            ' 1.2. Alignment 7 turns it into 1.1, alignment 4 or -1 leaves it at 1.0, and an
            ' unlisted code such as 9 gives 1.2.
            Select Case alignments(index)
                Case -1
                    extra = 0
                Case 0
                    If mode = 0 Then
                        extra = 0.5
                    Else
                        extra = 0.2
                    End If
                Case 1, 2, 3, 4, 5, 6
                    extra = 0
                Case 7, 8
                    extra = 0.1
                Case Else
                    extra = 0.2
            End Select

            widths(index) += extra
            index += 1
        Loop While index <= lastIndex

        ' positions(c) is the sum of widths(1..c), so each entry is the right edge of column c.
        ' Example: padded widths 1.5, 1.5 and 1.2 give positions 1.5, 3.0 and 4.2.
        Dim positions As Double() = New Double(lastIndex) {}
        Dim column As Integer
        positions(0) = 0
        column = 1

        Do
            positions(column) = positions(column - 1) + widths(column)
            column += 1
        Loop While column <= lastIndex
        ' positions(1) arrives as tab1, which SetTabStopsWide does not place on the ruler.
        ' positions(2..8) become TB(0..6), all with style 2 because align2..align8 are 1. Example:
        ' positions(2) = 3.0 becomes (3.0 - 0.5) * 1450 = 3625.
        SetTabStopsWide(ruler, 8, positions(1), positions(2), positions(3), positions(4), positions(5), positions(6), positions(7), positions(8), 0, 1, 1, 1, 1, 1, 1, 1)
    End Sub

    ''' <summary>
    ''' Turns nine column widths into running positions and writes them through SetTabStopsWider,
    ''' with the alignment pattern chosen by preset. widths is ByRef, so the resize below replaces
    ''' the caller's array with one whose upper bound is 9.
    ''' </summary>
    Public Sub ApplyPresetTabs(ByVal preset As Integer, ByRef widths As Double(), ByRef ruler As PlotData.RulerType)
        Dim lastIndex As Integer
        lastIndex = 9
        ' Shorter input is padded with zero widths, and each of those repeats the previous
        ' position. Longer input is cut to indexes 0..9, and widths(0) does not enter the sum.
        ReDim Preserve widths(lastIndex)

        Dim positions As Double() = New Double(lastIndex) {}
        positions(0) = 0

        Dim index As Integer = 1

        ' Same running total as in ApplyAlignedTabs, but with no padding added. Example:
        ' widths(1..9) all 1.0 give positions 1 through 9, and positions(9) becomes TB(7) = (9 -
        ' 0.5) * 1450 = 12325.
        Do
            positions(index) = positions(index - 1) + widths(index)
            index += 1
        Loop While index <= lastIndex

        ' Each preset supplies align1..align9, but only align2..align9 reach Style(0..7), each as
        ' value + 1. A preset outside 0..6 matches no case and leaves the ruler exactly as it was.
        Select Case preset
            Case 0
                ' Preset 0 sets Style(0..7) all to 2.
                SetTabStopsWider(ruler, 9, positions(1), positions(2), positions(3), positions(4), positions(5), positions(6), positions(7), positions(8), positions(9), 0, 1, 1, 1, 1, 1, 1, 1, 1)
            Case 1
                ' Preset 1 passes every alignment as 0, so Style(0..7) are all 1, the same as the
                ' padding slots.
                SetTabStopsWider(ruler, 9, positions(1), positions(2), positions(3), positions(4), positions(5), positions(6), positions(7), positions(8), positions(9), 0, 0, 0, 0, 0, 0, 0, 0, 0)
            Case 2
                ' Preset 2 gives Style(0) = 1 and Style(1..7) = 2.
                SetTabStopsWider(ruler, 9, positions(1), positions(2), positions(3), positions(4), positions(5), positions(6), positions(7), positions(8), positions(9), 0, 0, 1, 1, 1, 1, 1, 1, 1)
            Case 3
                ' Preset 3 gives Style(0..4) = 2 and Style(5..7) = 1.
                SetTabStopsWider(ruler, 9, positions(1), positions(2), positions(3), positions(4), positions(5), positions(6), positions(7), positions(8), positions(9), 0, 1, 1, 1, 1, 1, 0, 0, 0)
            Case 4
                ' Preset 4 gives Style(0..5) = 2 and Style(6..7) = 1.
                SetTabStopsWider(ruler, 9, positions(1), positions(2), positions(3), positions(4), positions(5), positions(6), positions(7), positions(8), positions(9), 0, 1, 1, 1, 1, 1, 1, 0, 0)
            Case 5
                ' Preset 5 gives Style values 1, 2, 2, 1, 2, 2, 1, 1 for slots 0..7.
                SetTabStopsWider(ruler, 9, positions(1), positions(2), positions(3), positions(4), positions(5), positions(6), positions(7), positions(8), positions(9), 0, 0, 1, 1, 0, 1, 1, 0, 0)
            Case 6
                ' Preset 6 gives Style values 2, 2, 2, 2, 1, 2, 1, 1 for slots 0..7.
                SetTabStopsWider(ruler, 9, positions(1), positions(2), positions(3), positions(4), positions(5), positions(6), positions(7), positions(8), positions(9), 0, 1, 1, 1, 1, 0, 1, 0, 0)
        End Select
    End Sub
End Module
End Namespace

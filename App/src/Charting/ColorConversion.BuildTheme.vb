' Fills two option tables, ChartOptions.Row1 and GridOptions.Row1, with fixed style entries built
' from a local 30-color palette. Each table is resized, then filled slot by slot through a running
' counter, and every slot is set with one ConfigureArrows call taking four numbers and a color.
' Both tables are rebuilt on every call, because ReDim without Preserve drops their earlier
' contents. SaveLineColumnColors runs after the chart rows are resized and before any of them is
' filled.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Module ColorConversion
    ''' <summary>
    ''' Takes no input, so each call produces the same entries.
    ''' </summary>
    Public Sub BuildTheme()
        ' Declaring with upper bound 30 gives 31 slots. Only slots 1 to 30 are assigned and read,
        ' and slot 0 keeps the default Color.
        Dim lngColors(30) As Color
        Dim lngColorCounter As Integer
        Dim lngLineCounter As Integer
        ' Each packed ARGB value starts with FF, so every palette color is fully opaque.
        lngColors(1) = Color.FromArgb(&HFFD5D5D5)
        lngColors(2) = Color.FromArgb(&HFF555555)
        lngColors(3) = Color.FromArgb(&HFFFFB1B1)
        lngColors(4) = Color.FromArgb(&HFFFFD9B1)
        lngColors(5) = Color.FromArgb(&HFFFFFEB1)
        lngColors(6) = Color.FromArgb(&HFFBAFFB1)
        lngColors(7) = Color.FromArgb(&HFFB1FAFF)
        lngColors(8) = Color.FromArgb(&HFFB8B1FF)
        lngColors(9) = Color.FromArgb(&HFFE1B1FF)
        lngColors(10) = Color.FromArgb(&HFFFFB1F3)
        lngColors(11) = Color.FromArgb(&HFFAAAAAA)
        lngColors(12) = Color.FromArgb(&HFF2B2B2B)
        lngColors(13) = Color.FromArgb(&HFFFE0000)
        lngColors(14) = Color.FromArgb(&HFFFE8300)
        lngColors(15) = Color.FromArgb(&HFFFEFB00)
        lngColors(16) = Color.FromArgb(&HFF1EFE00)
        lngColors(17) = Color.FromArgb(&HFF00EFFE)
        lngColors(18) = Color.FromArgb(&HFF1800FE)
        lngColors(19) = Color.FromArgb(&HFF9B00FE)
        lngColors(20) = Color.FromArgb(&HFFFE00D7)
        lngColors(21) = Color.FromArgb(&HFF808080)
        lngColors(22) = Color.FromArgb(&HFF000000)
        lngColors(23) = Color.FromArgb(&HFF8C0000)
        lngColors(24) = Color.FromArgb(&HFF8C4800)
        lngColors(25) = Color.FromArgb(&HFFB4B200)
        lngColors(26) = Color.FromArgb(&HFF108C00)
        lngColors(27) = Color.FromArgb(&HFF00848C)
        lngColors(28) = Color.FromArgb(&HFF0D008C)
        lngColors(29) = Color.FromArgb(&HFF56008C)
        lngColors(30) = Color.FromArgb(&HFF8C0077)
        ' The 120 chart slots split into three palette passes of 30 each (90 in total) plus 30
        ' hand-set black entries. Row2 and Row3 are sized here but never filled in this method.
        Tolerances.ChartOptions.Row1Count = 120
        Tolerances.ChartOptions.Row2Count = 20
        Tolerances.ChartOptions.Row3Count = 20
        ' ReDim takes an upper bound, so Row1 gets indices 0 to 120. The loops begin at 1, so
        ' index 0 is never configured.
        ReDim Tolerances.ChartOptions.Row1(Tolerances.ChartOptions.Row1Count)
        ReDim Tolerances.ChartOptions.Row2(Tolerances.ChartOptions.Row2Count)
        ReDim Tolerances.ChartOptions.Row3(Tolerances.ChartOptions.Row3Count)
        ' This call comes after the chart arrays are resized and before they are filled, so this
        ' order must be kept.
        SaveLineColumnColors()
        ' The counter carries across the three loops. For example, the second loop with color 15
        ' writes slot 30 + 15 = 45, with 2 as the fourth argument.
        lngLineCounter = 0
        For lngColorCounter = 1 To 30
            lngLineCounter = lngLineCounter + 1
            Tolerances.ChartOptions.Row1(lngLineCounter).ConfigureArrows(0, 0, 1, 1, lngColors(lngColorCounter))
        Next
        For lngColorCounter = 1 To 30
            lngLineCounter = lngLineCounter + 1
            Tolerances.ChartOptions.Row1(lngLineCounter).ConfigureArrows(0, 0, 1, 2, lngColors(lngColorCounter))
        Next
        ' The third pass fills slots 61 to 90 with 3 as the fourth argument, ending exactly where
        ' the fixed entries begin.
        For lngColorCounter = 1 To 30
            lngLineCounter = lngLineCounter + 1
            Tolerances.ChartOptions.Row1(lngLineCounter).ConfigureArrows(0, 0, 1, 3, lngColors(lngColorCounter))
        Next
        ' Slots 91 to 120 form three blocks of ten that repeat the same first three argument
        ' patterns. The blocks differ only in the fourth argument (1, 2, 3), and all of them use
        ' black.
        Tolerances.ChartOptions.Row1(91).ConfigureArrows(0, 0, 11, 1, Color.Black)
        Tolerances.ChartOptions.Row1(92).ConfigureArrows(0, 0, 21, 1, Color.Black)
        Tolerances.ChartOptions.Row1(93).ConfigureArrows(0, 0, 4, 1, Color.Black)
        Tolerances.ChartOptions.Row1(94).ConfigureArrows(0, 0, 7, 1, Color.Black)
        Tolerances.ChartOptions.Row1(95).ConfigureArrows(0, 0, 17, 1, Color.Black)
        Tolerances.ChartOptions.Row1(96).ConfigureArrows(0, 0, 9, 1, Color.Black)
        Tolerances.ChartOptions.Row1(97).ConfigureArrows(17, 0, 1, 1, Color.Black)
        Tolerances.ChartOptions.Row1(98).ConfigureArrows(0, 17, 1, 1, Color.Black)
        Tolerances.ChartOptions.Row1(99).ConfigureArrows(17, 17, 1, 1, Color.Black)
        Tolerances.ChartOptions.Row1(100).ConfigureArrows(37, 37, 11, 1, Color.Black)
        Tolerances.ChartOptions.Row1(101).ConfigureArrows(0, 0, 11, 2, Color.Black)
        Tolerances.ChartOptions.Row1(102).ConfigureArrows(0, 0, 21, 2, Color.Black)
        Tolerances.ChartOptions.Row1(103).ConfigureArrows(0, 0, 4, 2, Color.Black)
        Tolerances.ChartOptions.Row1(104).ConfigureArrows(0, 0, 7, 2, Color.Black)
        Tolerances.ChartOptions.Row1(105).ConfigureArrows(0, 0, 17, 2, Color.Black)
        Tolerances.ChartOptions.Row1(106).ConfigureArrows(0, 0, 9, 2, Color.Black)
        Tolerances.ChartOptions.Row1(107).ConfigureArrows(17, 0, 1, 2, Color.Black)
        Tolerances.ChartOptions.Row1(108).ConfigureArrows(0, 17, 1, 2, Color.Black)
        Tolerances.ChartOptions.Row1(109).ConfigureArrows(17, 17, 1, 2, Color.Black)
        Tolerances.ChartOptions.Row1(110).ConfigureArrows(37, 37, 11, 2, Color.Black)
        Tolerances.ChartOptions.Row1(111).ConfigureArrows(0, 0, 11, 3, Color.Black)
        Tolerances.ChartOptions.Row1(112).ConfigureArrows(0, 0, 21, 3, Color.Black)
        Tolerances.ChartOptions.Row1(113).ConfigureArrows(0, 0, 4, 3, Color.Black)
        Tolerances.ChartOptions.Row1(114).ConfigureArrows(0, 0, 7, 3, Color.Black)
        Tolerances.ChartOptions.Row1(115).ConfigureArrows(0, 0, 17, 3, Color.Black)
        Tolerances.ChartOptions.Row1(116).ConfigureArrows(0, 0, 9, 3, Color.Black)
        Tolerances.ChartOptions.Row1(117).ConfigureArrows(17, 0, 1, 3, Color.Black)
        Tolerances.ChartOptions.Row1(118).ConfigureArrows(0, 17, 1, 3, Color.Black)
        Tolerances.ChartOptions.Row1(119).ConfigureArrows(17, 17, 1, 3, Color.Black)
        Tolerances.ChartOptions.Row1(120).ConfigureArrows(37, 37, 11, 3, Color.Black)
        ' 130 = 90 from the three full palette passes plus 4 loops of 10. Row2 and Row3 get upper
        ' bound 0, so each keeps a single slot.
        Tolerances.GridOptions.Row1Count = 130
        Tolerances.GridOptions.Row2Count = 0
        Tolerances.GridOptions.Row3Count = 0
        ReDim Tolerances.GridOptions.Row1(Tolerances.GridOptions.Row1Count)
        ReDim Tolerances.GridOptions.Row2(Tolerances.GridOptions.Row2Count)
        ReDim Tolerances.GridOptions.Row3(Tolerances.GridOptions.Row3Count)
        ' The counter is reset here so that the grid table starts at slot 1 and does not continue
        ' from the chart's count of 90.
        lngLineCounter = 0
        For lngColorCounter = 1 To 30
            lngLineCounter = lngLineCounter + 1
            Tolerances.GridOptions.Row1(lngLineCounter).ConfigureArrows(0, 0, 1, 1, lngColors(lngColorCounter))
        Next
        For lngColorCounter = 1 To 30
            lngLineCounter = lngLineCounter + 1
            Tolerances.GridOptions.Row1(lngLineCounter).ConfigureArrows(0, 0, 1, 2, lngColors(lngColorCounter))
        Next
        For lngColorCounter = 1 To 30
            lngLineCounter = lngLineCounter + 1
            Tolerances.GridOptions.Row1(lngLineCounter).ConfigureArrows(0, 0, 1, 3, lngColors(lngColorCounter))
        Next
        ' These shorter loops read palette indices 11 to 20 through the +10 offset. Slot 91 gets
        ' color 11 and slot 100 gets color 20.
        For lngColorCounter = 1 To 10
            lngLineCounter = lngLineCounter + 1
            Tolerances.GridOptions.Row1(lngLineCounter).ConfigureArrows(0, 0, 11, 1, lngColors(lngColorCounter + 10))
        Next
        For lngColorCounter = 1 To 10
            lngLineCounter = lngLineCounter + 1
            Tolerances.GridOptions.Row1(lngLineCounter).ConfigureArrows(0, 0, 12, 1, lngColors(lngColorCounter + 10))
        Next
        For lngColorCounter = 1 To 10
            lngLineCounter = lngLineCounter + 1
            Tolerances.GridOptions.Row1(lngLineCounter).ConfigureArrows(0, 0, 4, 1, lngColors(lngColorCounter + 10))
        Next
        ' The last loop fills slots 121 to 130, which matches Row1Count exactly, so adding entries
        ' here requires raising that count.
        For lngColorCounter = 1 To 10
            lngLineCounter = lngLineCounter + 1
            Tolerances.GridOptions.Row1(lngLineCounter).ConfigureArrows(0, 0, 9, 1, lngColors(lngColorCounter + 10))
        Next
    End Sub
End Module
End Namespace

' Sets up the image grids of split and drop-down buttons and provides gradient, fill and line
' helpers for charting. Each Configure routine first applies ApplyDropDownStyle and sets the
' button's DDWT layout fields. It then reallocates DDWT.B to ButtonCount and passes B slots and
' entries from the Tolerances tables to AxisRangeCalculator.DrawSymbolImage, so the ReDim must
' come before any drawing. ConfigureSplitButton and ConfigureDropDownButton have identical bodies
' apart from the parameter type, as do the two Wide routines. The gradient routines build a
' Drawing2D.ColorBlend by ordering stops through RankUtilities.SortIndex and padding both ends at
' 0 and 1, while the Resolve and Load routines return clones of fills and lines chosen by group
' type or by a flat index.
Imports RENLEVO1

Namespace Charting
Partial Module ChartHelpers


    ''' <summary>
    ''' The three rows go end to end in B: row 1 fills slots 1 to Row1Count, row 2 follows, and row
    ''' 3 follows that. For example, if Row1Count were 70 and Row2Count 20, Row2(1) would go to
    ''' B(71) and Row3(1) to B(91). The three counts together must not exceed 110, or a slot index
    ''' falls outside B.
    ''' </summary>
    Public Sub ConfigureSplitButton(ByRef button As SplitButton)
        ApplyDropDownStyle(button)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        With button
            .DDWT.ButtonHeightInc = 7
            .DDWT.ButtonWidthInc = 7
            .DDWT.ButtonCount = 110
            .DDWT.ColumnCount = 10
            .DDWT.ButtonHeight = 26
            .DDWT.ButtonWidth = 26
            .DDWT.CustomButtonText = ""
            .DDWT.LabelLayoutString = ""
            .DDWT.LabelTextString = "Characters"
            .DDWT.CustomButtonHeight = 26
            .DDWT.CustomButtonImageAlign = Drawing.ContentAlignment.MiddleLeft
            .DDWT.CustomButtonPadding.All = 0

            ' ReDim without Preserve replaces any earlier B array. An upper bound of ButtonCount
            ' gives slots 0 to 110, and the loops start at 1, so slot 0 is never drawn.
            ReDim .DDWT.B(.DDWT.ButtonCount)
        End With

        'first row
        For i = 1 To Tolerances.LayoutConstants.Row1Count
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.LayoutConstants.Row1(i), button.DDWT.B(i).Image)
        Next i

        'second row
        For j = 1 To Tolerances.LayoutConstants.Row2Count
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.LayoutConstants.Row2(j), button.DDWT.B(Tolerances.LayoutConstants.Row1Count + j).Image)
        Next j

        'third row
        For k = 1 To Tolerances.LayoutConstants.Row3Count
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.LayoutConstants.Row3(k), button.DDWT.B(Tolerances.LayoutConstants.Row1Count + Tolerances.LayoutConstants.Row2Count + k).Image)
        Next k

    End Sub
    ''' <summary>
    ''' Mirrors ConfigureSplitButton for a DropDownButton, so change both together.
    ''' </summary>
    Public Sub ConfigureDropDownButton(ByRef button As DropDownButton)
        ApplyDropDownStyle(button)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        With button
            .DDWT.ButtonHeightInc = 7
            .DDWT.ButtonWidthInc = 7
            .DDWT.ButtonCount = 110
            .DDWT.ColumnCount = 10
            .DDWT.ButtonHeight = 26
            .DDWT.ButtonWidth = 26
            .DDWT.CustomButtonText = ""
            .DDWT.LabelLayoutString = ""
            .DDWT.LabelTextString = "Characters"
            .DDWT.CustomButtonHeight = 26
            .DDWT.CustomButtonImageAlign = Drawing.ContentAlignment.MiddleLeft
            .DDWT.CustomButtonPadding.All = 0

            ReDim .DDWT.B(.DDWT.ButtonCount)
        End With

        'first row
        For i = 1 To Tolerances.LayoutConstants.Row1Count
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.LayoutConstants.Row1(i), button.DDWT.B(i).Image)
        Next i

        'second row
        For j = 1 To Tolerances.LayoutConstants.Row2Count
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.LayoutConstants.Row2(j), button.DDWT.B(Tolerances.LayoutConstants.Row1Count + j).Image)
        Next j

        'third row
        For k = 1 To Tolerances.LayoutConstants.Row3Count
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.LayoutConstants.Row3(k), button.DDWT.B(Tolerances.LayoutConstants.Row1Count + Tolerances.LayoutConstants.Row2Count + k).Image)
        Next k

    End Sub
    ''' <summary>
    ''' ButtonCount follows SymbolValues.KeyCount, so each key code gets exactly one slot in a
    ''' nine-column grid.
    ''' </summary>
    Public Sub ConfigureSymbolSplitButton(ByRef button As SplitButton)
        ApplyDropDownStyle(button)
        Dim temp As ChartStructures.SymbolStructure
        Dim i As Integer
        With button
            .DDWT.ButtonHeightInc = 1
            .DDWT.ButtonWidthInc = 1
            .DDWT.ButtonCount = Tolerances.SymbolValues.KeyCount
            .DDWT.ColumnCount = 9
            .DDWT.ButtonHeight = 26
            .DDWT.ButtonWidth = 26
            .DDWT.CustomButtonText = ""
            .DDWT.LabelLayoutString = ""
            .DDWT.LabelTextString = "Shapes"
            .DDWT.CustomButtonHeight = 26
            .DDWT.CustomButtonImageAlign = Drawing.ContentAlignment.MiddleLeft
            .DDWT.CustomButtonPadding.All = 0
            ReDim .DDWT.B(.DDWT.ButtonCount)
        End With

        ' One template structure serves every image. Only Shape.Value changes inside the loop, so
        ' all shapes share font, fill, border, radius and size.
        temp.Shape.FontName = "Symbol"
        Dim ff As Object = Tolerances.ButtonLayoutCounts.Row1(22).Clone
        temp.Fill = ff
        temp.BorderColor = Color.Black
        temp.Radius = Tolerances.DefaultRadius
        temp.BorderWidth = 0
        temp.PcntSize = 100

        With button
            ' Slot i shows KeyCodes(i), drawn with a first argument of 2 rather than the 0 used by
            ' the character grids.
            For i = 1 To Tolerances.SymbolValues.KeyCount
                temp.Shape.Value = Tolerances.SymbolValues.KeyCodes(i)
                AxisRangeCalculator.DrawSymbolImage(2, temp, .DDWT.B(i).Image)
            Next i
        End With
    End Sub
    ''' <summary>
    ''' Builds a single column of 200 by 50 entries with text, with the custom button hidden. Only
    ''' B(1) to B(4) are set, so SymbolTable2.KeyCount must be at least 4 to keep those indices
    ''' inside the ReDim bound. Any slots above 4 stay as the ReDim left them.
    ''' </summary>
    Public Sub ConfigureSymbolDropDownButton(ByRef button As DropDownButton)
        ApplyDropDownStyle(button)
        Dim temp As ChartStructures.SymbolStructure
        With button
            .DDWT.ButtonHeightInc = 1
            .DDWT.ButtonWidthInc = 1
            .DDWT.ButtonCount = Tolerances.SymbolTable2.KeyCount
            .DDWT.ColumnCount = 1
            .DDWT.ButtonHeight = 50
            .DDWT.ButtonWidth = 200
            .DDWT.CustomButtonShow = False
            .DDWT.LabelLayoutString = ""
            .DDWT.LabelTextString = ""
            ReDim .DDWT.B(.DDWT.ButtonCount)
        End With

        temp.Shape.FontName = "Symbol"
        Dim ff As Object = Tolerances.ButtonLayoutCounts.Row1(22).Clone
        temp.Fill = ff
        temp.BorderColor = Color.Black
        temp.Radius = Tolerances.DefaultRadius
        temp.BorderWidth = 0
        temp.PcntSize = 100

        With button
            .DDWT.B(1).Text = "Name"
            temp.Shape.Value = Tolerances.SymbolTable2.KeyCodes(1)
            AxisRangeCalculator.DrawSymbolImage(2, temp, .DDWT.B(1).Image)

            .DDWT.B(2).Text = "Name2"
            temp.Shape.Value = Tolerances.SymbolTable2.KeyCodes(2)
            AxisRangeCalculator.DrawSymbolImage(2, temp, .DDWT.B(2).Image)

            .DDWT.B(3).Text = "Name3"
            temp.Shape.Value = Tolerances.SymbolTable2.KeyCodes(3)
            AxisRangeCalculator.DrawSymbolImage(2, temp, .DDWT.B(3).Image)

            .DDWT.B(4).Text = "Name4"
            temp.Shape.Value = Tolerances.SymbolTable2.KeyCodes(4)
            AxisRangeCalculator.DrawSymbolImage(2, temp, .DDWT.B(4).Image)
        End With
    End Sub

    ''' <summary>
    ''' Allocates 120 slots, but only ButtonTable.Row1Count entries are drawn, so that count must
    ''' not exceed 120.
    ''' </summary>
    Public Sub ConfigureWideSplitButton(ByRef button As SplitButton)
        ApplyDropDownStyle(button)
        Dim i As Integer
        With button
            .DDWT.ButtonHeightInc = 7
            .DDWT.ButtonWidthInc = 7
            .DDWT.ButtonCount = 120
            .DDWT.ColumnCount = 10
            .DDWT.ButtonHeight = 26
            .DDWT.ButtonWidth = 26
            .DDWT.CustomButtonText = ""
            .DDWT.LabelLayoutString = "right center"
            .DDWT.LabelTextString = "Alignment"
            .DDWT.CustomButtonHeight = 26
            .DDWT.CustomButtonImageAlign = Drawing.ContentAlignment.MiddleLeft
            .DDWT.CustomButtonPadding.All = 0
            ReDim .DDWT.B(.DDWT.ButtonCount)
        End With
        For i = 1 To Tolerances.ButtonTable.Row1Count
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.ButtonTable.Row1(i), button.DDWT.B(i).Image)
        Next

    End Sub
    ''' <summary>
    ''' Mirrors ConfigureWideSplitButton for a DropDownButton, so change both together.
    ''' </summary>
    Public Sub ConfigureWideDropDownButton(ByRef button As DropDownButton)
        ApplyDropDownStyle(button)
        Dim i As Integer
        With button
            .DDWT.ButtonHeightInc = 7
            .DDWT.ButtonWidthInc = 7
            .DDWT.ButtonCount = 120
            .DDWT.ColumnCount = 10
            .DDWT.ButtonHeight = 26
            .DDWT.ButtonWidth = 26
            .DDWT.CustomButtonText = ""
            .DDWT.LabelLayoutString = "right center"
            .DDWT.LabelTextString = "Alignment"
            .DDWT.CustomButtonHeight = 26
            .DDWT.CustomButtonImageAlign = Drawing.ContentAlignment.MiddleLeft
            .DDWT.CustomButtonPadding.All = 0
            ReDim .DDWT.B(.DDWT.ButtonCount)
        End With
        For i = 1 To Tolerances.ButtonTable.Row1Count
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.ButtonTable.Row1(i), button.DDWT.B(i).Image)
        Next

    End Sub

    ''' <summary>
    ''' Compares stop counts first, so gradients of different length are unequal without reading any
    ''' stops. With N of 0 both loops are skipped and the result is True. Positions must match
    ''' exactly as stored, and stops are compared slot by slot, not after sorting.
    ''' </summary>
    Public Function GradientsEqual(ByRef first As ChartStructures.GradientStructure, ByRef second As ChartStructures.GradientStructure) As Boolean
        Dim i, j As Integer
        GradientsEqual = True
        If first.N <> second.N Then
            GradientsEqual = False
            Exit Function
        End If
        For i = 1 To first.N
            If first.Position(i) <> second.Position(i) Then
                GradientsEqual = False
                Exit For
            End If
        Next
        For j = 1 To first.N
            ' ToArgb compares the packed colour value, so Color.Red and Color.FromArgb(255, 255,
            ' 0, 0) count as equal, whereas Color's = operator also compares the known-colour
            ' name.
            If first.Color(j).ToArgb <> second.Color(j).ToArgb Then
                GradientsEqual = False
                Exit For
            End If
        Next
    End Function

    ''' <summary>The fill of group index of fills alone: group 0's fill for use1st, else the group's own.</summary>
    Public Function ResolveFillGroup(ByVal index As Integer, ByVal fills As ChartStructures.FillGroupsStructure) As ChartStructures.FillStructure
        ' For index 0 with use1st, both paths return group 0's own fill.
        If fills.Group(index).FillType = FillTypeEnum.use1st Then Return CType(fills.Group(0).Fill.Clone, ChartStructures.FillStructure)
        Return CType(fills.Group(index).Fill.Clone, ChartStructures.FillStructure)
    End Function

    Public Function ResolveFillGroup(ByVal index As Integer, ByVal fills As ChartStructures.FillGroupsStructure, ByVal lineFills As ChartStructures.FillGroupsStructure) As ChartStructures.FillStructure
        ' Only Solid, use1st and MatchLine are handled. Any other FillType leaves the function's
        ' return value at its default.
        Select Case fills.Group(index).FillType
            Case FillTypeEnum.Solid
                ResolveFillGroup = fills.Group(index).Fill.Clone
                Exit Function
            ' This type always takes group 0's fill, whatever index is.
            Case FillTypeEnum.use1st
                ResolveFillGroup = fills.Group(0).Fill.Clone
                Exit Function
            ' The lookup uses the lineFills group with the same index. If that group is use1st,
            ' the result is lineFills group 0, not fills group 0.
            Case FillTypeEnum.MatchLine
                ' MatchLine resolves against lineFills through the two-argument overload.
                ResolveFillGroup = ResolveFillGroup(index, lineFills).Clone
                Exit Function
        End Select
    End Function

    ''' <summary>
    ''' alpha is applied to every colour and must lie in 0 to 255, or Color.FromArgb throws;
    ''' blend needs at least N + 2 colour and position slots, or 2 and 3 when N is 0 and 1.
    ''' </summary>
    Public Sub BuildColorBlendWithAlpha(ByVal alpha As Integer, ByRef blend As Drawing2D.ColorBlend, ByRef fill As ChartStructures.FillStructure)
        Dim i As Integer
        ' The blend layout depends on the stop count: 2 slots for none, 3 for one, and N + 2
        ' otherwise.
        Select Case fill.Gradient.N
            ' With no stops the blend is plain white at alpha alpha, from 0 to 1.
            Case 0
                blend.Colors(0) = Color.FromArgb(alpha, Color.White)
                blend.Positions(0) = 0
                blend.Colors(1) = Color.FromArgb(alpha, Color.White)
                blend.Positions(1) = 1
            ' A single stop fills three slots at 0, 0.5 and 1 with the same colour, which gives a
            ' flat fill.
            Case 1
                blend.Colors(0) = Color.FromArgb(alpha, fill.Gradient.Color(1))
                blend.Positions(0) = 0
                blend.Colors(1) = Color.FromArgb(alpha, fill.Gradient.Color(1))
                blend.Positions(1) = 0.5
                blend.Colors(2) = Color.FromArgb(alpha, fill.Gradient.Color(1))
                blend.Positions(2) = 1
            Case Else
                Dim t() As Single, temp() As Integer
                ' t holds the positions at indices 1 to N; slot 0 is allocated but never set.
                ReDim t(fill.Gradient.N)
                For i = 1 To fill.Gradient.N
                    t(i) = fill.Gradient.Position(i)
                Next
                ' SortIndex fills temp with an order over t, and slots 1 to N take colours and
                ' positions in that order. For example, with stop 1 red at 0.7 and stop 2 blue at
                ' 0.2, a temp of (2, 1) gives blue at 0.2 in slot 1 and red at 0.7 in slot 2.
                RankUtilities.SortIndex(fill.Gradient.N, t, temp)
                For i = 1 To fill.Gradient.N
                    blend.Colors(i) = Color.FromArgb(alpha, fill.Gradient.Color(temp(i)))
                    blend.Positions(i) = fill.Gradient.Position(temp(i))
                Next
                ' The end slots repeat the first and last ordered colours at positions 0 and 1, so
                ' the colour stays flat before the first stop and after the last. In the example
                ' above, slot 0 is blue at 0 and slot 3 is red at 1.
                blend.Colors(0) = Color.FromArgb(alpha, fill.Gradient.Color(temp(1)))
                blend.Positions(0) = 0
                blend.Colors(fill.Gradient.N + 1) = Color.FromArgb(alpha, fill.Gradient.Color(temp(fill.Gradient.N)))
                blend.Positions(fill.Gradient.N + 1) = 1
        End Select
    End Sub

    ''' <summary>
    ''' Same layout as BuildColorBlendWithAlpha without the alpha change; blend needs N + 2 slots and N
    ''' must be at least 1, since temp(1) is read.
    ''' </summary>
    Public Sub BuildColorBlendFromFill(ByRef blend As Drawing2D.ColorBlend, ByRef fill As ChartStructures.FillStructure)
        Dim t() As Single, temp() As Integer
        Dim i As Integer
        ReDim t(fill.Gradient.N)
        For i = 1 To fill.Gradient.N
            t(i) = fill.Gradient.Position(i)
        Next
        ' The ordering and end padding follow BuildColorBlendWithAlpha's N of 2 or more case.
        RankUtilities.SortIndex(fill.Gradient.N, t, temp)
        For i = 1 To fill.Gradient.N
            blend.Colors(i) = fill.Gradient.Color(temp(i))
            blend.Positions(i) = fill.Gradient.Position(temp(i))
        Next
        ' Colours keep the alpha they were stored with, since no FromArgb is applied here.
        blend.Colors(0) = fill.Gradient.Color(temp(1))
        blend.Positions(0) = 0
        blend.Colors(fill.Gradient.N + 1) = fill.Gradient.Color(temp(fill.Gradient.N))
        blend.Positions(fill.Gradient.N + 1) = 1
    End Sub
    ''' <summary>
    ''' Builds the same ordered, end-padded blend straight from a gradient. It needs N of at least 1
    ''' and N + 2 colour and position slots in blend.
    ''' </summary>
    Public Sub BuildColorBlendFromGradient(ByRef blend As Drawing2D.ColorBlend, ByRef gradient As ChartStructures.GradientStructure)
        Dim i As Integer
        Dim t() As Single, temp() As Integer
        ReDim t(gradient.N)
        For i = 1 To gradient.N
            t(i) = gradient.Position(i)
        Next
        RankUtilities.SortIndex(gradient.N, t, temp)
        For i = 1 To gradient.N
            blend.Colors(i) = gradient.Color(temp(i))
            blend.Positions(i) = gradient.Position(temp(i))
        Next
        blend.Colors(0) = gradient.Color(temp(1))
        blend.Positions(0) = 0
        blend.Colors(gradient.N + 1) = gradient.Color(temp(gradient.N))
        blend.Positions(gradient.N + 1) = 1
    End Sub

    ''' <summary>
    ''' Indices outside 1 to 110 leave fill unchanged; 95 loads Row3(5).
    ''' </summary>
    Public Sub LoadFillByIndex(ByVal index As Integer, ByRef fill As ChartStructures.FillStructure)
        ' Index 71 loads Row2(1) and 91 loads Row3(1). In each case the clone is assigned to fill
        ' and then passed to ColorConversion.PushFill, so PushFill runs only when a case matches.
        Select Case index
            Case 1 To 70
                fill = Tolerances.ButtonLayoutCounts.Row1(index).Clone
                ColorConversion.PushFill(fill)
            Case 71 To 90
                fill = Tolerances.ButtonLayoutCounts.Row2(index - 70).Clone
                ColorConversion.PushFill(fill)
            Case 91 To 110
                fill = Tolerances.ButtonLayoutCounts.Row3(index - 90).Clone
                ColorConversion.PushFill(fill)
        End Select
    End Sub


    ''' <summary>Sets a line's fill, style and transparency (each copied).</summary>
    Public Sub CopyLine(ByRef line As ChartStructures.LineStructure, ByVal fill As ChartStructures.FillStructure, ByVal style As ChartStructures.LineStyleStructure, ByVal transparency As Integer)
        line.Fill = CType(fill.Clone, ChartStructures.FillStructure)
        line.Style = CType(style.Clone, ChartStructures.LineStyleStructure)
        ' Transparency is stored as given, with no range check here.
        line.Transparency = transparency
    End Sub

    ''' <summary>
    ''' The literal bounds assume Row1Count is 120 and Row2Count is 20, while the offsets use the
    ''' counts themselves; change both together. With those counts, 150 loads Row3(10), and indices
    ''' outside 1 to 160 leave line unchanged.
    ''' </summary>
    Public Sub LoadLineByIndex(ByVal index As Integer, ByRef line As ChartStructures.LineStructure)
        Select Case index
            Case 1 To 120
                ' The With block reads the table entry's fields, and CopyLine receives fill and
                ' style by value and clones them into line.
                With Tolerances.ChartOptions.Row1(index)
                    CopyLine(line, .Fill, .Style, .Transparency)
                End With
            Case 121 To 140
                ' With Row1Count at 120, index 121 loads Row2(1), and with Row2Count at 20, index
                ' 141 loads Row3(1).
                With Tolerances.ChartOptions.Row2(index - Tolerances.ChartOptions.Row1Count)
                    CopyLine(line, .Fill, .Style, .Transparency)
                End With

            Case 141 To 160
                With Tolerances.ChartOptions.Row3(index - Tolerances.ChartOptions.Row1Count - Tolerances.ChartOptions.Row2Count)
                    CopyLine(line, .Fill, .Style, .Transparency)
                End With
        End Select
    End Sub
End Module
End Namespace

Imports RENLEVO1

Namespace Charting
Partial Module ChartHelpers


    Public Sub ConfigureSplitButton(ByRef p1 As SplitButton)
        ApplyDropDownStyle(p1)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        With p1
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

            ' ReDim without Preserve replaces any earlier buttons; slot 0 is unused, as buttons
            ' are numbered from 1.
            ReDim .DDWT.B(.DDWT.ButtonCount)
        End With

        'first row
        For i = 1 To Tolerances.LayoutConstants.Row1Count
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.LayoutConstants.Row1(i), p1.DDWT.B(i).Image)
        Next i

        'second row
        For j = 1 To Tolerances.LayoutConstants.Row2Count
            ' Each row continues numbering where the previous row ended, so Row1Count + Row2Count
            ' + Row3Count must not exceed ButtonCount.
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.LayoutConstants.Row2(j), p1.DDWT.B(Tolerances.LayoutConstants.Row1Count + j).Image)
        Next j

        'third row
        For k = 1 To Tolerances.LayoutConstants.Row3Count
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.LayoutConstants.Row3(k), p1.DDWT.B(Tolerances.LayoutConstants.Row1Count + Tolerances.LayoutConstants.Row2Count + k).Image)
        Next k

    End Sub
    Public Sub ConfigureDropDownButton(ByRef p1 As DropDownButton)
        ApplyDropDownStyle(p1)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        With p1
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

            ' As in ConfigureSplitButton, slot 0 is unused and the three row counts together must
            ' not exceed ButtonCount.
            ReDim .DDWT.B(.DDWT.ButtonCount)
        End With

        'first row
        For i = 1 To Tolerances.LayoutConstants.Row1Count
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.LayoutConstants.Row1(i), p1.DDWT.B(i).Image)
        Next i

        'second row
        For j = 1 To Tolerances.LayoutConstants.Row2Count
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.LayoutConstants.Row2(j), p1.DDWT.B(Tolerances.LayoutConstants.Row1Count + j).Image)
        Next j

        'third row
        For k = 1 To Tolerances.LayoutConstants.Row3Count
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.LayoutConstants.Row3(k), p1.DDWT.B(Tolerances.LayoutConstants.Row1Count + Tolerances.LayoutConstants.Row2Count + k).Image)
        Next k

    End Sub
    Public Sub ConfigureSymbolSplitButton(ByRef p1 As SplitButton)
        ApplyDropDownStyle(p1)
        Dim temp As ChartStructures.SymbolStructure
        Dim i As Integer
        With p1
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

        temp.Shape.FontName = "Symbol"
        ' One symbol template is shared by every button; only Shape.Value changes per button.
        Dim ff As Object = Tolerances.ButtonLayoutCounts.Row1(22).Clone
        temp.Fill = ff
        temp.BorderColor = Color.Black
        temp.Radius = Tolerances.DefaultRadius
        temp.BorderWidth = 0
        temp.PcntSize = 100

        With p1
            For i = 1 To Tolerances.SymbolValues.KeyCount
                temp.Shape.Value = Tolerances.SymbolValues.KeyCodes(i)
                AxisRangeCalculator.DrawSymbolImage(2, temp, .DDWT.B(i).Image)
            Next i
        End With
    End Sub
    ''' <summary>
    ''' Buttons 1 to 4 are always written, so SymbolTable2.SymbolCount must be at least 4.
    ''' </summary>
    Public Sub ConfigureSymbolDropDownButton(ByRef p1 As DropDownButton)
        ApplyDropDownStyle(p1)
        Dim temp As ChartStructures.SymbolStructure
        With p1
            .DDWT.ButtonHeightInc = 1
            .DDWT.ButtonWidthInc = 1
            .DDWT.ButtonCount = Tolerances.SymbolTable2.KeyCount
            ' A single column of wide buttons leaves room for each button's text beside its image.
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

        With p1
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

    Public Sub ConfigureWideSplitButton(ByRef p1 As SplitButton)
        ApplyDropDownStyle(p1)
        Dim i As Integer
        With p1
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
        ' Only Row1Count buttons get images; any further slots up to ButtonCount keep none.
        For i = 1 To Tolerances.ButtonTable.Row1Count
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.ButtonTable.Row1(i), p1.DDWT.B(i).Image)
        Next

    End Sub
    Public Sub ConfigureWideDropDownButton(ByRef p1 As DropDownButton)
        ApplyDropDownStyle(p1)
        Dim i As Integer
        With p1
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
            AxisRangeCalculator.DrawSymbolImage(0, Tolerances.ButtonTable.Row1(i), p1.DDWT.B(i).Image)
        Next

    End Sub

    ''' <summary>
    ''' Stop counts are compared first, so the loops below can index both gradients by the same
    ''' 1-based range; stops are matched by index, so the same stops stored in another order compare
    ''' unequal.
    ''' </summary>
    Public Function GradientsEqual(ByRef p1 As ChartStructures.GradientStructure, ByRef p2 As ChartStructures.GradientStructure) As Boolean
        Dim i, j As Integer
        GradientsEqual = True
        If p1.N <> p2.N Then
            GradientsEqual = False
            Exit Function
        End If
        For i = 1 To p1.N
            If p1.Position(i) <> p2.Position(i) Then
                GradientsEqual = False
                Exit For
            End If
        Next
        For j = 1 To p1.N
            ' Comparing ToArgb values makes a named colour equal to an unnamed colour with the
            ' same ARGB, which Color equality alone would not.
            If p1.Color(j).ToArgb <> p2.Color(j).ToArgb Then
                GradientsEqual = False
                Exit For
            End If
        Next
    End Function

    ''' <summary>The fill of group p1 of p2 alone: group 0's fill for use1st, else the group's own.</summary>
    Public Function ResolveFillGroup(ByVal p1 As Integer, ByVal p2 As ChartStructures.FillGroupsStructure) As ChartStructures.FillStructure
        If p2.Group(p1).FillType = FillTypeEnum.use1st Then Return CType(p2.Group(0).Fill.Clone, ChartStructures.FillStructure)
        Return CType(p2.Group(p1).Fill.Clone, ChartStructures.FillStructure)
    End Function

    ''' <summary>
    ''' Any fill type other than the three handled leaves the return value at its default.
    ''' </summary>
    Public Function ResolveFillGroup(ByVal p1 As Integer, ByVal p2 As ChartStructures.FillGroupsStructure, ByVal p3 As ChartStructures.FillGroupsStructure) As ChartStructures.FillStructure
        Select Case p2.Group(p1).FillType
            Case FillTypeEnum.Solid
                Dim tempstruct As Object = p2.Group(p1).Fill.Clone
                ResolveFillGroup = tempstruct
                Exit Function
            ' This type always takes group 0's fill, whatever p1 is.
            Case FillTypeEnum.use1st
                Dim tempstruct As Object = p2.Group(0).Fill.Clone
                ResolveFillGroup = tempstruct
                Exit Function
            Case FillTypeEnum.MatchLine
                ' MatchLine resolves against p3 through the two-argument overload.
                ResolveFillGroup = ResolveFillGroup(p1, p3).Clone
                Exit Function
        End Select
    End Function

    ''' <summary>
    ''' p1 is the alpha applied to every colour and must lie in 0 to 255, or Color.FromArgb throws;
    ''' p2 needs at least N + 2 colour and position slots, or 2 and 3 when N is 0 and 1.
    ''' </summary>
    Public Sub BuildColorBlendWithAlpha(ByVal p1 As Integer, ByRef p2 As Drawing2D.ColorBlend, ByRef p3 As ChartStructures.FillStructure)
        Dim i As Integer
        Select Case p3.Gradient.N
            ' With no stops the blend is plain white at alpha p1, from 0 to 1.
            Case 0
                p2.Colors(0) = Color.FromArgb(p1, Color.White)
                p2.Positions(0) = 0
                p2.Colors(1) = Color.FromArgb(p1, Color.White)
                p2.Positions(1) = 1
            ' A single stop becomes three equal colours at 0, 0.5 and 1, whatever that stop's own
            ' position.
            Case 1
                p2.Colors(0) = Color.FromArgb(p1, p3.Gradient.Color(1))
                p2.Positions(0) = 0
                p2.Colors(1) = Color.FromArgb(p1, p3.Gradient.Color(1))
                p2.Positions(1) = 0.5
                p2.Colors(2) = Color.FromArgb(p1, p3.Gradient.Color(1))
                p2.Positions(2) = 1
            Case Else
                Dim t() As Single, temp() As Integer
                ' Slot 0 of t stays unused so its indices match the 1-based stops handed to
                ' SortIndex.
                ReDim t(p3.Gradient.N)
                For i = 1 To p3.Gradient.N
                    t(i) = p3.Gradient.Position(i)
                Next
                RankUtilities.SortIndex(p3.Gradient.N, t, temp)
                For i = 1 To p3.Gradient.N
                    p2.Colors(i) = Color.FromArgb(p1, p3.Gradient.Color(temp(i)))
                    p2.Positions(i) = p3.Gradient.Position(temp(i))
                Next
                ' The first and last ranked colours are repeated at 0 and 1 so the blend always
                ' spans the whole range, whatever the stored positions; N stops fill N + 2 slots,
                ' so 3 stops use slots 0 to 4.
                p2.Colors(0) = Color.FromArgb(p1, p3.Gradient.Color(temp(1)))
                p2.Positions(0) = 0
                p2.Colors(p3.Gradient.N + 1) = Color.FromArgb(p1, p3.Gradient.Color(temp(p3.Gradient.N)))
                p2.Positions(p3.Gradient.N + 1) = 1
        End Select
    End Sub

    ''' <summary>
    ''' Same layout as BuildColorBlendWithAlpha without the alpha change; p1 needs N + 2 slots and N
    ''' must be at least 1, since temp(1) is read.
    ''' </summary>
    Public Sub BuildColorBlendFromFill(ByRef p1 As Drawing2D.ColorBlend, ByRef p2 As ChartStructures.FillStructure)
        Dim t() As Single, temp() As Integer
        Dim i As Integer
        ReDim t(p2.Gradient.N)
        For i = 1 To p2.Gradient.N
            t(i) = p2.Gradient.Position(i)
        Next
        RankUtilities.SortIndex(p2.Gradient.N, t, temp)
        For i = 1 To p2.Gradient.N
            p1.Colors(i) = p2.Gradient.Color(temp(i))
            p1.Positions(i) = p2.Gradient.Position(temp(i))
        Next
        p1.Colors(0) = p2.Gradient.Color(temp(1))
        p1.Positions(0) = 0
        p1.Colors(p2.Gradient.N + 1) = p2.Gradient.Color(temp(p2.Gradient.N))
        p1.Positions(p2.Gradient.N + 1) = 1
    End Sub
    ''' <summary>
    ''' Same as BuildColorBlendFromFill but reads the gradient directly; the same sizing rule
    ''' applies.
    ''' </summary>
    Public Sub BuildColorBlendFromGradient(ByRef p1 As Drawing2D.ColorBlend, ByRef p2 As ChartStructures.GradientStructure)
        Dim i As Integer
        Dim t() As Single, temp() As Integer
        ReDim t(p2.N)
        For i = 1 To p2.N
            t(i) = p2.Position(i)
        Next
        RankUtilities.SortIndex(p2.N, t, temp)
        For i = 1 To p2.N
            p1.Colors(i) = p2.Color(temp(i))
            p1.Positions(i) = p2.Position(temp(i))
        Next
        p1.Colors(0) = p2.Color(temp(1))
        p1.Positions(0) = 0
        p1.Colors(p2.N + 1) = p2.Color(temp(p2.N))
        p1.Positions(p2.N + 1) = 1
    End Sub

    ''' <summary>
    ''' Indices outside 1 to 110 leave p2 unchanged; 95 loads Row3(5).
    ''' </summary>
    Public Sub LoadFillByIndex(ByVal p1 As Integer, ByRef p2 As ChartStructures.FillStructure)
        Select Case p1
            Case 1 To 70
                p2 = Tolerances.ButtonLayoutCounts.Row1(p1).Clone
                ColorConversion.PushFill(p2)
            Case 71 To 90
                p2 = Tolerances.ButtonLayoutCounts.Row2(p1 - 70).Clone
                ColorConversion.PushFill(p2)
            Case 91 To 110
                p2 = Tolerances.ButtonLayoutCounts.Row3(p1 - 90).Clone
                ColorConversion.PushFill(p2)
        End Select
    End Sub


    ''' <summary>Sets a line's fill, style and transparency (each copied).</summary>
    Public Sub CopyLine(ByRef line As ChartStructures.LineStructure, ByVal fill As ChartStructures.FillStructure, ByVal style As ChartStructures.LineStyleStructure, ByVal transparency As Integer)
        line.Fill = CType(fill.Clone, ChartStructures.FillStructure)
        line.Style = CType(style.Clone, ChartStructures.LineStyleStructure)
        line.Transparency = transparency
    End Sub

    ''' <summary>
    ''' The literal bounds assume Row1Count is 120 and Row2Count is 20, while the offsets use the
    ''' counts themselves; change both together. With those counts, 150 loads Row3(10), and indices
    ''' outside 1 to 160 leave p2 unchanged.
    ''' </summary>
    Public Sub LoadLineByIndex(ByVal p1 As Integer, ByRef p2 As ChartStructures.LineStructure)
        Select Case p1
            Case 1 To 120
                With Tolerances.ChartOptions.Row1(p1)
                    CopyLine(p2, .Fill, .Style, .Transparency)
                End With
            Case 121 To 140
                With Tolerances.ChartOptions.Row2(p1 - Tolerances.ChartOptions.Row1Count)
                    CopyLine(p2, .Fill, .Style, .Transparency)
                End With

            Case 141 To 160
                With Tolerances.ChartOptions.Row3(p1 - Tolerances.ChartOptions.Row1Count - Tolerances.ChartOptions.Row2Count)
                    CopyLine(p2, .Fill, .Style, .Transparency)
                End With
        End Select
    End Sub
End Module
End Namespace

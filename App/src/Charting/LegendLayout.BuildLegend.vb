' Builds the legend entries for pie-slice groups. The caller runs BuildLegend once per phase, in
' order: phase 1 measures text and symbol sizes, phase 2 records each entry's sizes, and phase 3
' draws the entries. Each pass walks the legend groups in GroupOrder and copies that slice's fill,
' border and text into a local slice structure. It advances the shared Legend.VertPosition cursor
' the same way in every phase. Phase 1 stores measurements on each group label (TWidth, THeight,
' TitleWidth, TitleHeight, SymRadius) and accumulates MaxTHeight and MaxBoxHeight, which phases 2
' and 3 then reuse without measuring again.
Namespace Charting
    Partial Module LegendLayout

#Region "Subroutine Legend_Contents_Slices"

        ''' <summary>
        ''' ColumnNum picks the phase and must be 1, 2 or 3; other values still build the slice
        ''' structure and move VertPosition, but measure, store and draw nothing. Legend is ByRef
        ''' because each phase updates its counters, maxima and Entry array for the next. The caller
        ''' has to reset VertPosition, EntryId and the maxima between passes as the layout needs,
        ''' since this routine only adds to them.
        ''' </summary>
        Public Sub BuildLegend(ByVal ColumnNum As Integer, ByVal NumberDataCols As Integer, _
                                       ByVal PieChartType As ChartStructures.PieChartType, ByRef Legend As ChartStructures.LegendType, ByRef gr As System.Drawing.Graphics)
            'ColumnNum = 1 prepares the height calculations, 2 stores the entry sizes, 3 draws the legend contents

            Dim TLStructCheck As New ChartStructures.TextLineStructure
            Dim TLStructTitle As New ChartStructures.TextLineStructure
            Dim GLabel As Integer
            'Slices
            Dim LineInd As Integer, GLabelTemp As Integer
            ' SliceStruct and TLStructTitle are declared outside the loop, so any field not
            ' assigned in an iteration keeps the value from the previous group.
            Dim SliceStruct As ChartStructures.SliceStructure
            Dim tWidth1 As Single, tHeight1 As Single
            Dim TitleHeight As Single, TitleWidth As Single
            Dim TestVariantArrayCounter As Integer
            Dim SymbolSizeGroupPcnt As Single, SymbolSizeRelativeGroupPcnt As Single
            Dim CalculatedSymbolRadius As Single, x As Single, y As Integer
            Dim SymbolHortCenter As Single, SymbolVertCenter As Single
            Dim SliceFill As ChartStructures.FillStructure, SliceBorder As ChartStructures.LineStructure
            Dim TempTextY As Integer, VertSpace As Single, TempWidth As Single, TempHeight As Single, AddBlank As Single

            TLStructCheck.Initialize()
            TLStructTitle.Initialize()
            GLabelTemp = 0

            ' The loop runs from 1, so group label 0 is never listed as an entry; it is only read
            ' as the source of defaults (fill, border, font, layout, symbol size).
            For LineInd = 1 To Legend.NumGLab
                'GroupOrder puts legend groups in order shown in legend box.  If not plotted all together, then
                'legend boxes show in standard plot order
                GLabel = Legend.GroupOrder(LineInd)
                With Legend.GLab(GLabel)
                    GLabelTemp = 0
                    'If doing slices or pie and only showing one legend box, then use slice groups instead on legend groups
                    If CBool(.Show) And Legend.ShowGroups = 1 And GLabel <= NumberDataCols Then
                        'Set Slice Things
                        'Color
                        Select Case PieChartType.SliceFill.Group(GLabel).FillType
                            Case 1
                                SliceFill = PieChartType.SliceFill.Group(0).Fill.Clone
                                SliceStruct.Fill = SliceFill
                                SliceStruct.FillTransparency = PieChartType.SliceFill.Group(0).Transparency
                            Case Else
                                SliceFill = PieChartType.SliceFill.Group(GLabel).Fill.Clone
                                SliceStruct.Fill = SliceFill
                                SliceStruct.FillTransparency = PieChartType.SliceFill.Group(GLabel).Transparency
                        End Select
                        ' With slice fill turned off in the pie settings, the legend symbol's fill
                        ' is replaced by the value from Tolerances.ButtonLayoutCounts.Row1(1),
                        ' keeping the legend consistent with the unfilled slices.
                        If PieChartType.PD.ShowSliceFill = 0 Then
                            SliceStruct.Fill = Tolerances.ButtonLayoutCounts.Row1(1)
                        End If

                        'Border
                        Select Case PieChartType.SliceBorder.Line.Group(GLabel).FillType
                            Case BRAVATRO.Enums._FillType.Base
                                SliceBorder = PieChartType.SliceBorder.Line.Group(0).Clone
                                SliceStruct.BorderLine = SliceBorder
                            Case Else
                                SliceBorder = PieChartType.SliceBorder.Line.Group(GLabel).Clone
                                SliceStruct.BorderLine = SliceBorder
                        End Select
                        SliceStruct.Text = PieChartType.SliceText(GLabel)

                        ' Column breaks are resolved only in the measuring phase, so later phases
                        ' inherit the column layout worked out here.
                        If ColumnNum = 1 Then
                            StartNewColumn(GLabelTemp, Legend.GLab(GLabel).NewColumn, Legend)
                        End If
                        If .CustomTitle = 1 Then
                            TLStructTitle = .Title.Clone
                        End If
                        ' Without a custom font, the text starts as a clone of the default group-0
                        ' text. GLabColorSource then picks its colour: 0 keeps the default, 1 uses
                        ' the slice fill's ARGB and transparency, 2 uses the border line's fill
                        ' and transparency, and any other value leaves the cloned colour.
                        If .CustomFont = 0 Then
                            TLStructCheck = Legend.GLab(0).TxT.Clone
                            Select Case Legend.GLabColorSource
                                Case 0
                                    TLStructCheck.Color = Legend.GLab(0).TxT.Color
                                Case 1
                                    TLStructCheck.Color = ChartAxisHelpers.GetFillArgb(SliceStruct.Fill)
                                    TLStructCheck.Transparency = SliceStruct.FillTransparency
                                Case 2
                                    TLStructCheck.Color = ChartAxisHelpers.GetFillArgb(SliceStruct.BorderLine.Fill)
                                    TLStructCheck.Transparency = SliceStruct.BorderLine.Transparency
                                Case Else
                            End Select
                        Else
                            TLStructCheck = .TxT.Clone
                        End If
                        ' Layout is copied after the font step, so a group can use a custom font
                        ' while still taking its layout from group 0, or the other way round.
                        If .CustomLayout = 0 Then
                            With TLStructCheck
                                ChartAxisHelpers.CopyTextLayout(Legend.GLab(0).TxT, TLStructCheck)
                            End With
                        Else
                            ChartAxisHelpers.CopyTextLayout(.TxT, TLStructCheck)
                        End If
                        ' Vertical alignment for the active layout type is forced to 0, because
                        ' vertical placement is worked out below with AddBlank instead.
                        TLStructCheck.VertAlign(TLStructCheck.LayType) = 0
                        ' By default the label is the slice's own text; CustomLabel swaps in the
                        ' group label's text.
                        If .CustomLabel = 0 Then
                            TLStructCheck.Text = SliceStruct.Text
                        Else
                            TLStructCheck.Text = Legend.GLab(GLabel).TxT.Text
                        End If

                        ' EntryId is incremented before use, so if the caller starts it at 0, the
                        ' first entry lands at index 1 and Entry(0) stays unused.
                        Legend.EntryId = Legend.EntryId + 1
                        Select Case ColumnNum
                            Case 1
                                Legend.NumEntries = Legend.NumEntries + 1

                                ' The title is measured only when it is custom; otherwise its size
                                ' is stored as zero, so later phases and the Entry record add no
                                ' title space.
                                If .CustomTitle = 1 Then
                                    TextMeasurer.MeasureText(TLStructTitle, .TitleWidth, .TitleHeight, gr)
                                Else
                                    .TitleWidth = 0
                                    .TitleHeight = 0
                                End If
                                TitleHeight = .TitleHeight
                                TitleWidth = .TitleWidth

                                TextMeasurer.MeasureText(TLStructCheck, .TWidth, .THeight, gr)
                                If .THeight > Legend.MaxTHeight Then
                                    Legend.MaxTHeight = .THeight
                                End If
                                tWidth1 = .TWidth
                                tHeight1 = .THeight
                                ' Symbol size is a percentage of the text height. Example: text
                                ' height 17, group-0 SymbolSize 100 and no custom size gives 17 /
                                ' 3.4 × 1 × 1 = radius 5. A custom size of 50 would halve that to
                                ' 2.5.
                                SymbolSizeGroupPcnt = Legend.GLab(0).SymbolSize * 0.01
                                If .CustomSize = 0 Then
                                    SymbolSizeRelativeGroupPcnt = 1
                                Else
                                    SymbolSizeRelativeGroupPcnt = .SymbolSize * 0.01
                                End If

                                ' Every display type from 0 to 3 uses the same radius formula and
                                ' only sets a different Shape value. Any other GLabSymDisplayType
                                ' leaves Radius unchanged, carried over from the previous
                                ' iteration.
                                Select Case Legend.GLabSymDisplayType
                                    Case 0
                                        CalculatedSymbolRadius = tHeight1 / 3.4 * SymbolSizeGroupPcnt * SymbolSizeRelativeGroupPcnt
                                        'radius of pie's radius relative to the height
                                        SliceStruct.Shape.Value = 0
                                        SliceStruct.BorderWidth = 0
                                        SliceStruct.Radius = CalculatedSymbolRadius
                                        SliceStruct.PcntSize = 100

                                    Case 1
                                        CalculatedSymbolRadius = tHeight1 / 3.4 * SymbolSizeGroupPcnt * SymbolSizeRelativeGroupPcnt
                                        'radius of pie's radius relative to the height
                                        SliceStruct.Shape.Value = 1
                                        SliceStruct.BorderWidth = 0
                                        SliceStruct.Radius = CalculatedSymbolRadius
                                        SliceStruct.PcntSize = 100
                                    Case 2
                                        CalculatedSymbolRadius = tHeight1 / 3.4 * SymbolSizeGroupPcnt * SymbolSizeRelativeGroupPcnt
                                        'radius of pie's radius relative to the height
                                        SliceStruct.Shape.Value = 2
                                        SliceStruct.BorderWidth = 0
                                        SliceStruct.Radius = CalculatedSymbolRadius
                                        SliceStruct.PcntSize = 100
                                    Case 3
                                        CalculatedSymbolRadius = tHeight1 / 3.4 * SymbolSizeGroupPcnt * SymbolSizeRelativeGroupPcnt
                                        'radius of pie's radius relative to the height
                                        SliceStruct.Shape.Value = 3
                                        SliceStruct.BorderWidth = 0
                                        SliceStruct.Radius = CalculatedSymbolRadius
                                        SliceStruct.PcntSize = 100
                                End Select
                                ' The radius is saved on the group label, so phases 2 and 3
                                ' rebuild the symbol with the same size without measuring text
                                ' again.
                                .SymRadius = SliceStruct.Radius
                            ' Phase 2 reloads the sizes stored in phase 1. Shape is not set here,
                            ' so it keeps whatever the structure already holds.
                            Case 2 'doing phase two
                                tWidth1 = .TWidth
                                tHeight1 = .THeight
                                TitleHeight = .TitleHeight
                                TitleWidth = .TitleWidth

                                SliceStruct.Radius = .SymRadius
                                SliceStruct.PcntSize = 100
                                SliceStruct.BorderWidth = 0
                            Case 3
                                tWidth1 = .TWidth
                                tHeight1 = .THeight
                                TitleHeight = .TitleHeight
                                TitleWidth = .TitleWidth

                                SliceStruct.Radius = .SymRadius
                                SliceStruct.PcntSize = 100
                                Select Case Legend.GLabSymDisplayType
                                    Case 0
                                        SliceStruct.Shape.Value = 0
                                        SliceStruct.BorderWidth = 0
                                    Case 1
                                        SliceStruct.Shape.Value = 1
                                        SliceStruct.BorderWidth = 0
                                    Case 2
                                        SliceStruct.Shape.Value = 2
                                        SliceStruct.BorderWidth = 0
                                    Case 3
                                        SliceStruct.Shape.Value = 3
                                        SliceStruct.BorderWidth = 0
                                End Select
                        End Select

                        ' Spacing type 0 makes all rows the same height: phase 1 uses this entry's
                        ' own space, and phases 2 and 3 use MaxBoxHeight, the largest found so
                        ' far. Type 1 sizes each row on its own. Example: text height 17 with
                        ' radius 5 compares 17 against 14 (5 × 2.8).
                        Select Case Legend.VertSpacingType
                            Case 0
                                Select Case ColumnNum
                                    Case 1
                                        VertSpace = MathHelper.Larger(tHeight1, SliceStruct.Radius * 2.8)
                                    Case 2, 3
                                        VertSpace = Legend.MaxBoxHeight
                                End Select
                            Case 1
                                VertSpace = MathHelper.Larger(tHeight1, SliceStruct.Radius * 2.8)
                        End Select

                        ' The Entry array grows ten slots past the current id whenever it is too
                        ' short, so it is not resized on every entry. Preserve keeps the records
                        ' already written.
                        If IsNothing(Legend.Entry) Then
                            ReDim Legend.Entry(0)
                        End If
                        TestVariantArrayCounter = Legend.Entry.Count - 1
                        If TestVariantArrayCounter < Legend.EntryId Then
                            ReDim Preserve Legend.Entry(Legend.EntryId + 10)
                        End If
                        Select Case ColumnNum
                            ' The measuring phase records only the optional extra vertical space.
                            ' Size fields are filled in phase 2, once the column layout is known.
                            Case 1 'saves stuff in case of phase two rows, or automatic plot switching
                                If Legend.GLab(GLabel).ShowVertSpace <> 0 Then
                                    Legend.Entry(Legend.EntryId).VerticalSpace = Legend.GLab(GLabel).VerticalSpace
                                End If
                            Case 2
                                With Legend.Entry(Legend.EntryId)
                                    ' Height briefly holds the starting cursor position; the end
                                    ' of phase 2 turns it into the entry's height by subtracting
                                    ' it from the advanced cursor.
                                    .Height = Legend.VertPosition
                                    .TitleHeight = TitleHeight
                                    .TitleWidth = TitleWidth
                                    .WidthText = tWidth1
                                    ' Shape -999 asks ChartSymbolHelper for the symbol's width.
                                    ' Other shapes reserve 2.8 radii plus the border width.
                                    ' Example: radius 5, border 0 gives a symbol width of 14.
                                    Select Case SliceStruct.Shape.Value
                                        Case -999
                                            .WidthSymbol = ChartSymbolHelper.GetSymbolWidth(SliceStruct, gr)
                                        Case Else
                                            .WidthSymbol = SliceStruct.Radius * 2.8 + SliceStruct.BorderWidth
                                    End Select
                                    If Legend.GLab(GLabel).ShowVertSpace <> 0 Then
                                        .VerticalSpace = Legend.GLab(GLabel).VerticalSpace
                                    End If
                                End With
                            Case 3 'drawing the contents
                                ' In orientation 1 (entries side by side) the row's shared
                                ' MaxHeight is used for centring, so entries in a row line up.
                                ' Otherwise each entry is centred in its own vertical space.
                                If Legend.Orientation = 1 Then
                                    TempHeight = Legend.Entry(Legend.EntryId).MaxHeight
                                Else
                                    TempHeight = VertSpace
                                End If
                                ' The text top is the legend top plus the inner top margin (index
                                ' 2), the legend title height, the spacing before, and the entry's
                                ' vertical offset from layout.
                                TempTextY = Legend.Top + Legend.MarginInside(2) + Legend.THeightTitle + Legend.SpacingBefore + Legend.Entry(Legend.EntryId).Vert
                                If Legend.GLab(GLabel).CustomTitle = 1 Then
                                    TempWidth = Legend.Entry(Legend.EntryId).WidthEntry
                                    x = Legend.Left + Legend.MarginInside(0) + Legend.Entry(Legend.EntryId).HortSymbol
                                    AxisRangeCalculator.DrawText(TLStructTitle, TempWidth, TitleHeight, x, TempTextY, 1, gr)
                                    ' In orientation 0 the label sits below its own title. In
                                    ' orientation 1 it is pushed down by the row's tallest title,
                                    ' so labels in the row share one baseline.
                                    If Legend.Orientation = 0 Then
                                        TempTextY = TempTextY + TitleHeight
                                    End If
                                End If
                                If Legend.Orientation = 1 Then
                                    TempTextY = TempTextY + Legend.Entry(Legend.EntryId).MaxTitleHeight
                                End If
                                x = Legend.Left + Legend.MarginInside(0) + Legend.Entry(Legend.EntryId).HortText
                                ' The text starts 5% of its height below the top. y is an Integer,
                                ' so the result is rounded to whole pixels.
                                y = TempTextY + (tHeight1 * 0.05)
                                SymbolHortCenter = Legend.Left + Legend.MarginInside(0) + Legend.Entry(Legend.EntryId).HortSymbol _
                                                   + Legend.Entry(Legend.EntryId).SymbolSpace / 2
                                ' The symbol is centred in its reserved symbol space horizontally,
                                ' and placed at TempHeight / 2.1 below the text top vertically,
                                ' which is a little below the exact middle.
                                SymbolVertCenter = TempTextY + (TempHeight / 2.1)
                                ' A label shorter than its slot is moved down by half the gap to
                                ' centre it. Example: slot 20, text 16 gives y + 0.8 + 2.
                                If tHeight1 < TempHeight Then
                                    AddBlank = Math.Abs(TempHeight - tHeight1)
                                    y = y + (AddBlank * 0.5)
                                End If
                                ' A label shorter than the tallest legend text is moved right by
                                ' 15% of the height gap. Example: max 20, text 16 gives x + 0.6.
                                If tHeight1 < Legend.MaxTHeight Then
                                    AddBlank = Math.Abs(Legend.MaxTHeight - tHeight1)
                                    x = x + (AddBlank * 0.15)
                                End If
                                AxisRangeCalculator.DrawText(TLStructCheck, tWidth1, VertSpace, x, y, 1, gr)
                                ' The symbol is drawn with fixed arguments -45 and 90 at the
                                ' centre computed above, after the text.
                                ChartSymbolHelper.DrawSymbol(SliceStruct, SymbolHortCenter, SymbolVertCenter, -45,
                                           90, gr)
                        End Select

                        ' The cursor moves by the same amount used for spacing above, so all three
                        ' phases arrive at matching positions for each entry.
                        Select Case Legend.VertSpacingType
                            Case 0
                                Select Case ColumnNum
                                    Case 1
                                        Legend.VertPosition = Legend.VertPosition + VertSpace
                                    Case 2, 3
                                        Legend.VertPosition = Legend.VertPosition + Legend.MaxBoxHeight
                                End Select
                            Case 1
                                Legend.VertPosition = Legend.VertPosition + VertSpace
                        End Select

                        'adding the top and bottom to the legend
                        Legend.VertPosition = Legend.VertPosition + (Legend.SpacingBefore + Legend.SpacingAfter)

                        ' A group's extra vertical space adds to the cursor only in orientation 0;
                        ' in orientation 1 it is only stored on the entry.
                        If Legend.Orientation = 0 Then
                            If Legend.GLab(GLabel).ShowVertSpace <> 0 Then
                                Legend.VertPosition = Legend.VertPosition + Legend.GLab(GLabel).VerticalSpace
                            End If
                        End If

                        Select Case ColumnNum
                            Case 3 'doing drawing
                            Case 1
                                ' MaxBoxHeight grows in phases 1 and 2, so spacing type 0 in the
                                ' next phase uses the tallest entry found. This is why phase 1
                                ' must cover every group before phase 2 runs.
                                If VertSpace > Legend.MaxBoxHeight Then
                                    Legend.MaxBoxHeight = VertSpace
                                End If
                            Case 2 'doing phase two
                                If VertSpace > Legend.MaxBoxHeight Then
                                    Legend.MaxBoxHeight = VertSpace
                                End If
                                ' Example: cursor at 40, space 17, spacing 2 + 2, extra space 5 in
                                ' orientation 0 ends at 66, so the entry height is 26.
                                Legend.Entry(Legend.EntryId).Height = Legend.VertPosition - Legend.Entry(Legend.EntryId).Height
                        End Select
                    End If
                End With
            Next LineInd
        End Sub

#End Region

    End Module
End Namespace

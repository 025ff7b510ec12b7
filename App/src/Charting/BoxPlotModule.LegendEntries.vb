' Lays out and draws legend entries for extra symbols and for data groups in three passes selected
' by `pass`. Pass 1 measures text and titles and caches the results on each label. It also sizes
' symbols, counts entries, handles column breaks and tracks the tallest text and box. Pass 2
' writes each entry's height, text width, symbol width and vertical space into the legend's
' `Entry` array. Pass 3 draws titles, text and symbols at positions built from `Entry` fields
' these routines read but never set (`Vert`, `HortSymbol`, `HortText`, `SymbolSpace`, `MaxHeight`,
' `MaxTitleHeight`). Both routines advance the same `EntryId` counter and `VertPosition`, so an
' entry only finds its own slot if the counter starts from the same value on every pass and the
' same entries are shown.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule
    ''' <summary>
    ''' Walks symbol labels 1 to `NumSLab`, pairing each with the extra symbol at the same index.
    ''' `SLab(0)` is not an entry; it holds the default text style, symbol size and layout that
    ''' apply when an entry's custom flags are 0.
    ''' </summary>
    Public Sub DrawExtraSymbolEntries(ByVal pass As Integer, ByRef plot As BoxPlotStructure, ByRef g As Drawing.Graphics)
        Dim textLine As ChartStructures.TextLineStructure, titleLine As ChartStructures.TextLineStructure
        Dim textHeight, titleHeight, titleWidth, textWidth, boxHeight, reducedHeight As Single
        Dim symbol As ChartStructures.SymbolStructure, layoutType As Integer, lastIndex As Integer
        Dim symbolX, symbolY, baseSize, customSize, actualRadius, squareRadius, textX, maxHeight As Single
        Dim textY As Integer, entryTop As Integer
        Dim titleX, titleEntryWidth, heightGap, titleGap As Single
        textLine.Clear()
        titleLine.Clear()
        Dim columnIndex As Integer = 0
        For index As Integer = 1 To plot.Legend.NumSLab
            With plot.Legend.SLab(index)
                columnIndex = 0
                With plot.ExtraSymbols.Ref(index)
                    ' Validity is recomputed on every pass, and `Valid` becomes 1 only when both
                    ' `LocationX` and `LocationY` pass `IsNumeric`. For example, `LocationX` "3.5"
                    ' with `LocationY` "abc" leaves `Valid` at 0, so the entry is skipped and
                    ' takes no `EntryId`.
                    .Valid = 0 : If IsNumeric(.LocationX) Then
                        If IsNumeric(.LocationY) Then .Valid = 1
                    End If
                End With
                ' VB's `And` does not short-circuit, so all three tests are evaluated; an entry
                ' failing any of them is absent from every pass and from the `Entry` array.
                If (.Show <> 0) And (plot.ExtraSymbols.Ref(index).Active = 1) And (plot.ExtraSymbols.Ref(index).Valid = 1) Then
                    If pass = 1 Then
                        ' Column breaks are decided in pass 1 only, while the layout is being
                        ' measured.
                        LegendLayout.StartNewColumn(columnIndex, plot.Legend.SLab(index).NewColumn, plot.Legend)
                    End If
                    ' `titleLine` is refreshed only for custom titles; otherwise it keeps an
                    ' earlier entry's value, but it is then neither measured nor drawn.
                    If .CustomTitle = 1 Then : titleLine = CType(.Title.Clone(), ChartStructures.TextLineStructure)
                    End If
                    symbol = CType(plot.ExtraSymbols.Group(index).Clone(), ChartStructures.SymbolStructure)
                    If .CustomFont = 0 Then
                        textLine = CType(plot.Legend.SLab(0).TxT.Clone(), ChartStructures.TextLineStructure)
                        With symbol
                            ' Without a custom font, `SLabColorSource` picks the text colour: 0
                            ' keeps the default text colour, 1 uses the symbol's fill colour and
                            ' fill transparency, 2 its border colour and border transparency. Any
                            ' other value leaves the cloned default colour.
                            Select Case plot.Legend.SLabColorSource
                                Case 0 : textLine.Color = plot.Legend.SLab(0).TxT.Color
                                Case 1 : textLine.Color = ChartAxisHelpers.GetFillArgb(.Fill) : textLine.Transparency = .FillTransparency
                                Case 2 : textLine.Color = .BorderColor.ToArgb : textLine.Transparency = .BorderColorTransparency
                            End Select
                        End With
                    Else
                        textLine = CType(.TxT.Clone(), ChartStructures.TextLineStructure)
                    End If
                    ' Layout is chosen separately from the font, so an entry can combine the
                    ' default font with its own layout or the reverse.
                    If .CustomLayout = 0 Then
                        ChartAxisHelpers.CopyTextLayout(plot.Legend.SLab(0).TxT, textLine)
                    Else
                        ChartAxisHelpers.CopyTextLayout(.TxT, textLine)
                    End If

                    layoutType = textLine.LayType
                    ' The vertical alignment slot for the active layout type is zeroed; pass 3
                    ' positions the text vertically itself through `textY`.
                    textLine.VertAlign(layoutType) = 0
                    textLine.Text = plot.Legend.SLab(index).TxT.Text
                    ' The counter is advanced before use, so each shown entry works on the `Entry`
                    ' slot one past the counter's previous value.
                    plot.Legend.EntryId += 1
                    Select Case pass
                        Case 1
                            ' Measured widths and heights are stored on the label itself so passes
                            ' 2 and 3 reuse them without measuring again; `MaxTHeight` keeps the
                            ' tallest label text for the horizontal nudge in pass 3.
                            plot.Legend.NumEntries += 1
                            If .CustomTitle = 1 Then
                                TextMeasurer.MeasureText(titleLine, .TitleWidth, .TitleHeight, g)
                            Else : .TitleWidth = 0 : .TitleHeight = 0
                            End If
                            titleHeight = .TitleHeight
                            titleWidth = .TitleWidth
                            TextMeasurer.MeasureText(textLine, .TWidth, .THeight, g)
                            If .THeight > plot.Legend.MaxTHeight Then : plot.Legend.MaxTHeight = .THeight
                            End If
                            textWidth = .TWidth
                            textHeight = .THeight
                            ' Symbol sizes are percentages: a default `SymbolSize` of 120 and a
                            ' custom 50 give `baseSize` 1.2 and `customSize` 0.5; without a custom
                            ' size the second factor is 1.
                            baseSize = CSng(plot.Legend.SLab(0).SymbolSize * 0.01)
                            If plot.Legend.SLab(index).CustomSize = 0 Then
                                customSize = 1
                            Else : customSize = CSng(plot.Legend.SLab(index).SymbolSize * 0.01)
                            End If
                            Select Case plot.Legend.SLabDisplayAsSquares
                                Case 0
                                    Select Case plot.Legend.SLabUseActualSymSize
                                        Case 0
                                            ' Scales the symbol's own radius by both factors and
                                            ' its `PcntSize`, e.g. radius 4, 1.2, 0.5 and 150 give
                                            ' 3.6. A `PcntSize` of 0 or less uses
                                            ' `ReportSettings.DefaultRadius` instead. `PcntSize`
                                            ' is then pinned to 100 because the percentage is
                                            ' already folded into `Radius`.
                                            If symbol.PcntSize > 0 Then
                                                symbol.Radius = CSng(symbol.Radius * baseSize * customSize * symbol.PcntSize * 0.01)
                                            Else : symbol.Radius = ReportSettings.DefaultRadius * baseSize * customSize
                                            End If
                                            symbol.PcntSize = 100
                                        Case 1
                                            ' Actual-size mode ties the radius to the text: 17
                                            ' high with both factors 1 gives 5. The border scales
                                            ' with font size over 12, so width 2 at 18 points
                                            ' becomes 3.
                                            actualRadius = CSng(textHeight / 3.4 * baseSize * customSize)
                                            symbol.Radius = actualRadius
                                            symbol.PcntSize = 100 : symbol.BorderWidth = symbol.BorderWidth * (textLine.Font.Size / 12)
                                    End Select
                                Case 1
                                    ' Square display replaces the shape with -4 and no border,
                                    ' using the same text-based radius formula.
                                    squareRadius = CSng(textHeight / 3.4 * baseSize * customSize)
                                    symbol.Shape.Value = -4 : symbol.BorderWidth = 0 : symbol.Radius = squareRadius
                                    symbol.PcntSize = 100
                            End Select
                            ' The pass 1 radius is kept in `SymRadius`; later passes take it from
                            ' there instead of recomputing.
                            plot.Legend.SLab(index).SymRadius = symbol.Radius
                        ' Passes 2 and 3 start from a fresh symbol clone, so they reapply the
                        ' border scaling and square shape chosen in pass 1 but not the radius
                        ' formula.
                        Case 2
                            textWidth = .TWidth
                            textHeight = .THeight
                            titleHeight = .TitleHeight
                            titleWidth = .TitleWidth
                            symbol.Radius = plot.Legend.SLab(index).SymRadius
                            symbol.PcntSize = 100
                            Select Case plot.Legend.SLabDisplayAsSquares
                                Case 0
                                    Select Case plot.Legend.SLabUseActualSymSize
                                        Case 1 : symbol.BorderWidth = symbol.BorderWidth * (textLine.Font.Size / 12)
                                    End Select
                                Case 1
                                    symbol.Shape.Value = -4 : symbol.BorderWidth = 0
                            End Select
                        Case 3
                            textWidth = .TWidth
                            textHeight = .THeight
                            titleHeight = .TitleHeight
                            titleWidth = .TitleWidth
                            symbol.Radius = plot.Legend.SLab(index).SymRadius
                            symbol.PcntSize = 100
                            Select Case plot.Legend.SLabDisplayAsSquares
                                Case 0
                                    Select Case plot.Legend.SLabUseActualSymSize
                                        Case 1 : symbol.BorderWidth = symbol.BorderWidth * (textLine.Font.Size / 12)
                                    End Select
                                Case 1 : symbol.Shape.Value = -4 : symbol.BorderWidth = 0
                            End Select
                    End Select

                    ' `VertSpacingType` 0 gives uniform rows: pass 1 uses each entry's own box,
                    ' the larger of text height and 2.8 times the radius (text 17, radius 5 gives
                    ' 17), and passes 2 and 3 use the `MaxBoxHeight` found in pass 1. Type 1 keeps
                    ' each entry's own box in every pass.
                    Select Case plot.Legend.VertSpacingType
                        Case 0
                            Select Case pass
                                Case 1 : boxHeight = CSng(MathHelper.Larger(textHeight, symbol.Radius * 2.8))
                                Case 2, 3 : boxHeight = plot.Legend.MaxBoxHeight
                            End Select
                        Case 1 : boxHeight = CSng(MathHelper.Larger(textHeight, symbol.Radius * 2.8))
                    End Select
                    reducedHeight = CSng(boxHeight * 0.8)
                    ' The array starts with 11 slots and grows to `EntryId` plus 10 whenever the
                    ' counter passes its last index; `Preserve` keeps entries already written.
                    If plot.Legend.Entry Is Nothing Then : ReDim plot.Legend.Entry(10)
                    End If
                    lastIndex = plot.Legend.Entry.Count - 1
                    If lastIndex < plot.Legend.EntryId Then
                        ReDim Preserve plot.Legend.Entry(plot.Legend.EntryId + 10)
                    End If
                    Select Case pass
                        ' Pass 1 records only the label's extra vertical space; sizes are written
                        ' in pass 2.
                        Case 1 : If plot.Legend.SLab(index).ShowVertSpace <> 0 Then : plot.Legend.Entry(plot.Legend.EntryId).VerticalSpace = plot.Legend.SLab(index).VerticalSpace
                        End If
                        Case 2
                            ' `Height` temporarily holds the position at which this entry starts;
                            ' after the position is advanced below, it is replaced by the
                            ' difference.
                            With plot.Legend.Entry(plot.Legend.EntryId)
                                .Height = plot.Legend.VertPosition
                                .TitleHeight = titleHeight : .TitleWidth = titleWidth : .WidthText = textWidth
                                ' Shape -999 is measured through `MeasureSymbolSize`. Other shapes
                                ' take 2.8 times the radius plus the border, so radius 5 with
                                ' border 1 gives 15.
                                Select Case symbol.Shape.Value
                                    Case -999 : .WidthSymbol = ChartHelpers.MeasureSymbolSize(symbol, g)
                                    Case Else : .WidthSymbol = CSng(symbol.Radius * 2.8 + symbol.BorderWidth)
                                End Select
                                If plot.Legend.SLab(index).ShowVertSpace <> 0 Then : .VerticalSpace = plot.Legend.SLab(index).VerticalSpace
                                End If
                            End With
                        Case 3
                            ' Orientation 1 centres against the `MaxHeight` stored in the entry;
                            ' otherwise against this entry's own box height.
                            If plot.Legend.Orientation = 1 Then : maxHeight = plot.Legend.Entry(plot.Legend.EntryId).MaxHeight
                            Else
                                maxHeight = boxHeight
                            End If
                            ' The entry top stacks the legend top, the inside margin at index 2,
                            ' the legend title height, `SpacingBefore` and the entry's stored
                            ' `Vert` offset.
                            entryTop = CInt(plot.Legend.Top + plot.Legend.MarginInside(2) + plot.Legend.THeightTitle + plot.Legend.SpacingBefore + plot.Legend.Entry(plot.Legend.EntryId).Vert)
                            ' A custom title spans the entry's full `WidthEntry` from the symbol
                            ' column. In orientation 0 the text and symbol then drop below it by
                            ' the title height.
                            If plot.Legend.SLab(index).CustomTitle = 1 Then
                                titleEntryWidth = plot.Legend.Entry(plot.Legend.EntryId).WidthEntry
                                titleX = plot.Legend.Left + plot.Legend.MarginInside(0) + plot.Legend.Entry(plot.Legend.EntryId).HortSymbol
                                AxisRangeCalculator.DrawText(titleLine, titleEntryWidth, titleHeight, CInt(titleX), entryTop, 1, g)
                                If plot.Legend.Orientation = 0 Then : entryTop = CInt(entryTop + titleHeight)
                                End If
                            End If
                            ' In orientation 1 the content drops by the stored `MaxTitleHeight`,
                            ' whether or not this entry has its own title.
                            If plot.Legend.Orientation = 1 Then : entryTop = CInt(entryTop + plot.Legend.Entry(plot.Legend.EntryId).MaxTitleHeight)
                            End If
                            ' The text starts 5% of its height below the top, then drops by half
                            ' of any spare height. With top 100, text 16 and `maxHeight` 20,
                            ' `CInt(100.8)` gives 101, plus 2 gives 103.
                            textY = CInt(entryTop + textHeight * 0.05)
                            ' The symbol is centred in the entry's symbol space, and vertically at
                            ' `maxHeight` / 2.1, e.g. about 9.5 below the top for 20.
                            symbolX = plot.Legend.Left + plot.Legend.MarginInside(0) + plot.Legend.Entry(plot.Legend.EntryId).HortSymbol + plot.Legend.Entry(plot.Legend.EntryId).SymbolSpace / 2
                            symbolY = CSng(entryTop + maxHeight / 2.1)
                            textX = plot.Legend.Left + plot.Legend.MarginInside(0) + plot.Legend.Entry(plot.Legend.EntryId).HortText
                            If textHeight < maxHeight Then
                                heightGap = Math.Abs(maxHeight - textHeight)
                                textY = CInt(textY + heightGap * 0.5)
                            End If
                            ' Text shorter than the tallest label is nudged right by 15% of the
                            ' difference: `MaxTHeight` 20 and text 16 give 0.6.
                            If textHeight < plot.Legend.MaxTHeight Then
                                titleGap = Math.Abs(plot.Legend.MaxTHeight - textHeight)
                                textX = CSng(textX + titleGap * 0.15)
                            End If
                            AxisRangeCalculator.DrawText(textLine, textWidth, boxHeight, CInt(textX), textY, 1, g)
                            LineRenderer.DrawSymbol(symbol, symbolX, symbolY, g)
                    End Select
                    ' The position advance mirrors the box-height choice above, then adds spacing
                    ' before and after. In orientation 0 it also adds the label's extra vertical
                    ' space.
                    Select Case plot.Legend.VertSpacingType
                        Case 0
                            Select Case pass
                                Case 1
                                    plot.Legend.VertPosition = CInt(plot.Legend.VertPosition + boxHeight)
                                Case 2, 3
                                    plot.Legend.VertPosition = CInt(plot.Legend.VertPosition + plot.Legend.MaxBoxHeight)
                            End Select
                        Case 1
                            plot.Legend.VertPosition = CInt(plot.Legend.VertPosition + boxHeight)
                    End Select
                    plot.Legend.VertPosition += plot.Legend.SpacingBefore + plot.Legend.SpacingAfter
                    If plot.Legend.Orientation = 0 Then
                        If plot.Legend.SLab(index).ShowVertSpace <> 0 Then
                            plot.Legend.VertPosition = plot.Legend.VertPosition + plot.Legend.SLab(index).VerticalSpace
                        End If
                    End If
                    Select Case pass
                        Case 3
                        ' Pass 1 and pass 2 both raise `MaxBoxHeight`; pass 2 also turns the
                        ' stored start position into the entry's height, e.g. start 100, end 127
                        ' gives 27.
                        Case 1 : If boxHeight > plot.Legend.MaxBoxHeight Then : plot.Legend.MaxBoxHeight = boxHeight
                        End If
                        Case 2 : plot.Legend.Entry(plot.Legend.EntryId).Height = plot.Legend.VertPosition - plot.Legend.Entry(plot.Legend.EntryId).Height
                            If boxHeight > plot.Legend.MaxBoxHeight Then : plot.Legend.MaxBoxHeight = boxHeight
                            End If
                    End Select
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Runs the same three-pass scheme for group labels, visited in `GroupOrder`. Box-plot forms
    ''' draw two stacked square swatches, one from the primary and one from the secondary fills;
    ''' other forms draw one. Label text comes from `labels` unless the label is custom.
    ''' </summary>
    Public Sub DrawGroupEntries(ByVal pass As Integer, ByVal formType As _FormType, ByVal groupCount As Integer, ByVal primaryFills As ChartStructures.FillGroupsStructure, ByVal secondaryFills As ChartStructures.FillGroupsStructure, ByVal labels As String(), ByRef legend As ChartStructures.LegendType, ByRef g As Drawing.Graphics)
        Dim titleLine As ChartStructures.TextLineStructure, titleHeight, titleWidth, textWidth, boxHeight As Single, textLine As ChartStructures.TextLineStructure
        Dim symbol As ChartStructures.SymbolStructure, secondSymbol As ChartStructures.SymbolStructure, groupIndex As Integer, columnIndex As Integer
        Dim lastIndex As Integer, secondaryFormat As ChartStructures.FillFormatStructure, primaryFormat As ChartStructures.FillFormatStructure, textHeight As Single, baseSize As Single, customSize As Single
        Dim textY As Integer, entryTop As Integer, symbolX As Single, symbolY As Single, textX As Single, maxHeight As Single
        Dim titleX As Single, titleEntryWidth As Single, heightGap As Single, titleGap As Single
        textLine.Clear()
        titleLine.Clear()
        Dim isBoxPlot As Integer
        columnIndex = 0
        ' `isBoxPlot` is an integer because it also multiplies the symbol term in the box height.
        Select Case formType
            Case _FormType.BoxPlotFrm1, _FormType.BoxPlotFrm2 : isBoxPlot = 1
            Case Else : isBoxPlot = 0
        End Select
        For order As Integer = 1 To legend.NumGLab
            ' `GroupOrder` maps display position to group index. Groups above `groupCount` are
            ' skipped, and all groups are skipped unless `ShowGroups` is 1.
            groupIndex = legend.GroupOrder(order)
            With legend.GLab(groupIndex)
                columnIndex = 0
                If (.Show <> 0) And (legend.ShowGroups = 1) And (groupIndex <= groupCount) Then
                    primaryFormat = LineRenderer.ResolveFormat(groupIndex, primaryFills)
                    secondaryFormat = LineRenderer.ResolveFormat(groupIndex, secondaryFills)
                    ' Both swatches start as shape -3 in light gray. The second is cloned before
                    ' any fill is set, so the two differ only by the fills and transparencies
                    ' copied afterwards.
                    symbol.Initialize(-3, System.Drawing.Color.LightGray)
                    secondSymbol = CType(symbol.Clone(), ChartStructures.SymbolStructure)
                    symbol.Fill = CType(primaryFormat.Fill.Clone(), ChartStructures.FillStructure)
                    symbol.FillTransparency = primaryFormat.Transparency
                    secondSymbol.Fill = CType(secondaryFormat.Fill.Clone(), ChartStructures.FillStructure)
                    secondSymbol.FillTransparency = secondaryFormat.Transparency
                    If pass = 1 Then
                        LegendLayout.StartNewColumn(columnIndex, legend.GLab(groupIndex).NewColumn, legend)
                    End If
                    If .CustomTitle = 1 Then : titleLine = CType(.Title.Clone(), ChartStructures.TextLineStructure)
                    End If
                    If .CustomFont = 0 Then
                        textLine = CType(legend.GLab(0).TxT.Clone(), ChartStructures.TextLineStructure)
                        With symbol
                            ' `GLabColorSource` 0 keeps the default text colour, 1 takes the
                            ' primary fill colour and transparency, 2 the secondary; other values
                            ' leave the cloned colour.
                            Select Case legend.GLabColorSource
                                Case 0 : textLine.Color = legend.GLab(0).TxT.Color
                                Case 1 : textLine.Color = ChartAxisHelpers.GetFillArgb(primaryFormat.Fill) : textLine.Transparency = symbol.FillTransparency
                                Case 2 : textLine.Color = ChartAxisHelpers.GetFillArgb(secondaryFormat.Fill) : textLine.Transparency = secondSymbol.FillTransparency
                            End Select
                        End With
                    Else
                        textLine = CType(.TxT.Clone(), ChartStructures.TextLineStructure)
                    End If
                    If .CustomLayout = 0 Then
                        ChartAxisHelpers.CopyTextLayout(legend.GLab(0).TxT, textLine)
                    Else
                        ChartAxisHelpers.CopyTextLayout(.TxT, textLine)
                    End If
                    textLine.VertAlign(textLine.LayType) = 0
                    ' Default text is `labels(groupIndex)`, so `labels` needs an element at every
                    ' shown group index. At slot `MaxGroups`, when there are more groups than
                    ' that, a string from the string table is appended.
                    If .CustomLabel = 0 Then
                        textLine.Text = labels(groupIndex)
                        If (groupIndex = ReportSettings.MaxGroups) And (groupCount > ReportSettings.MaxGroups) Then : textLine.Text = labels(groupIndex) & StringTable2.GetText(181242)
                        End If
                    Else
                        textLine.Text = legend.GLab(groupIndex).TxT.Text
                    End If
                    legend.EntryId += 1
                    Select Case pass
                        Case 1
                            legend.NumEntries += 1
                            If .CustomTitle = 1 Then
                                TextMeasurer.MeasureText(titleLine, .TitleWidth, .TitleHeight, g)
                            Else : .TitleWidth = 0 : .TitleHeight = 0
                            End If
                            titleHeight = .TitleHeight
                            titleWidth = .TitleWidth
                            TextMeasurer.MeasureText(textLine, .TWidth, .THeight, g)
                            If .THeight > legend.MaxTHeight Then : legend.MaxTHeight = .THeight
                            End If
                            textWidth = .TWidth
                            textHeight = .THeight
                            baseSize = CSng(legend.GLab(0).SymbolSize * 0.01)
                            If (.CustomSize = 0) Then
                                customSize = 1
                            Else : customSize = CSng(.SymbolSize * 0.01)
                            End If
                            ' Display type 0 builds square swatches with the text-based radius
                            ' (text 17, factors 1 gives 5), the second only for box plots. Type 1
                            ' gives both shape -1 and radius 0, and pass 3 draws no swatch for it.
                            Select Case legend.GLabSymDisplayType
                                Case 0
                                    Dim squareRadius As Single
                                    squareRadius = CSng(textHeight / 3.4 * baseSize * customSize)

                                    symbol.Shape.Value = -4 : symbol.BorderWidth = 0 : symbol.Radius = squareRadius
                                    symbol.PcntSize = 100
                                    If isBoxPlot = 1 Then
                                        secondSymbol.Shape.Value = -4 : secondSymbol.BorderWidth = 0 : secondSymbol.Radius = squareRadius
                                        secondSymbol.PcntSize = 100
                                    End If
                                Case 1
                                    symbol.Shape.Value = -1 : symbol.BorderWidth = 0 : symbol.Radius = 0
                                    symbol.PcntSize = 100
                                    secondSymbol.Shape.Value = -1 : secondSymbol.BorderWidth = 0 : secondSymbol.Radius = 0
                                    secondSymbol.PcntSize = 100
                            End Select
                            ' The pass 1 radius is cached for passes 2 and 3.
                            .SymRadius = symbol.Radius
                        ' In pass 2 the shape is still -3 from `Initialize`, so the symbol width
                        ' is 2.8 times the radius with no border, e.g. 14 for radius 5, or 0 for
                        ' display type 1.
                        Case 2
                            textWidth = .TWidth
                            textHeight = .THeight
                            titleHeight = .TitleHeight
                            titleWidth = .TitleWidth
                            symbol.Radius = .SymRadius
                            symbol.PcntSize = 100
                            symbol.BorderWidth = 0
                            secondSymbol.Radius = .SymRadius
                            secondSymbol.PcntSize = 100
                            secondSymbol.BorderWidth = 0
                        Case 3
                            textWidth = .TWidth
                            textHeight = .THeight
                            titleHeight = .TitleHeight
                            titleWidth = .TitleWidth
                            symbol.Radius = .SymRadius
                            symbol.PcntSize = 100
                            symbol.BorderWidth = 0
                            secondSymbol.Radius = .SymRadius
                            secondSymbol.PcntSize = 100
                            secondSymbol.BorderWidth = 0
                            ' Only pass 3 forces the square shape back onto both swatches before
                            ' they are drawn.
                            symbol.Shape.Value = -4
                            secondSymbol.Shape.Value = -4
                    End Select
                    Dim symbolCount As Single
                    If isBoxPlot = 0 Then : symbolCount = 1
                    Else : symbolCount = 2
                    End If
                    Select Case legend.VertSpacingType
                        Case 0
                            Select Case pass
                                ' The symbol term is multiplied by `isBoxPlot`, so for
                                ' non-box-plot forms the box is the text height alone. For a box
                                ' plot with radius 5 and text 17 it is the larger of 17 and 14.
                                Case 1 : boxHeight = CSng(MathHelper.Larger(textHeight, symbol.Radius * 2.8 * isBoxPlot))
                                Case 2, 3 : boxHeight = legend.MaxBoxHeight
                            End Select
                        Case 1 : boxHeight = CSng(MathHelper.Larger(textHeight, symbol.Radius * 2.8 * isBoxPlot))
                    End Select
                    ' Unlike the symbol routine, the array starts with a single slot here, then
                    ' grows to `EntryId` plus 10 as needed.
                    If IsNothing(legend.Entry) Then : ReDim legend.Entry(0)
                    End If
                    lastIndex = legend.Entry.Count - 1
                    If lastIndex < legend.EntryId Then
                        ReDim Preserve legend.Entry(legend.EntryId + 10)
                    End If

                    Select Case pass
                        Case 1 : If legend.GLab(groupIndex).ShowVertSpace <> 0 Then : legend.Entry(legend.EntryId).VerticalSpace = legend.GLab(groupIndex).VerticalSpace
                        End If
                        Case 2
                            With legend.Entry(legend.EntryId)
                                .Height = legend.VertPosition
                                .TitleHeight = titleHeight : .TitleWidth = titleWidth : .WidthText = textWidth
                                Select Case symbol.Shape.Value
                                    Case -999 : .WidthSymbol = ChartHelpers.MeasureSymbolSize(symbol, g)
                                    Case Else : .WidthSymbol = CSng(symbol.Radius * 2.8 + symbol.BorderWidth)
                                End Select
                                If legend.GLab(groupIndex).ShowVertSpace <> 0 Then : .VerticalSpace = legend.GLab(groupIndex).VerticalSpace
                                End If
                            End With
                        Case 3
                            If legend.Orientation = 1 Then : maxHeight = legend.Entry(legend.EntryId).MaxHeight
                            Else
                                maxHeight = boxHeight
                            End If
                            ' Same entry top as for symbol labels: legend top, inside margin at
                            ' index 2, legend title height, spacing before and the entry's `Vert`
                            ' offset.
                            entryTop = CInt(legend.Top + legend.MarginInside(2) + legend.THeightTitle + legend.SpacingBefore + legend.Entry(legend.EntryId).Vert)
                            If legend.GLab(groupIndex).CustomTitle = 1 Then
                                titleEntryWidth = legend.Entry(legend.EntryId).WidthEntry
                                titleX = legend.Left + legend.MarginInside(0) + legend.Entry(legend.EntryId).HortSymbol
                                AxisRangeCalculator.DrawText(titleLine, titleEntryWidth, titleHeight, CInt(titleX), entryTop, 1, g)
                                If legend.Orientation = 0 Then
                                    entryTop = CInt(entryTop + titleHeight)
                                End If
                            End If
                            If legend.Orientation = 1 Then : entryTop = CInt(entryTop + legend.Entry(legend.EntryId).MaxTitleHeight)
                            End If
                            textX = legend.Left + legend.MarginInside(0) + legend.Entry(legend.EntryId).HortText
                            textY = CInt(entryTop + textHeight * 0.05)
                            symbolX = legend.Left + legend.MarginInside(0) + legend.Entry(legend.EntryId).HortSymbol + legend.Entry(legend.EntryId).SymbolSpace / 2
                            symbolY = CSng(entryTop + maxHeight / 2.1)
                            If textHeight < maxHeight Then
                                heightGap = Math.Abs(maxHeight - textHeight)
                                textY = CInt(textY + heightGap * 0.5)
                            End If
                            If textHeight < legend.MaxTHeight Then
                                titleGap = Math.Abs(legend.MaxTHeight - textHeight)
                                textX = CSng(textX + titleGap * 0.15)
                            End If
                            AxisRangeCalculator.DrawText(textLine, textWidth, boxHeight, CInt(textX), textY, 1, g)
                            ' Swatches are drawn only for display type 0. Box plots place the two
                            ' centres one radius above and one below the symbol centre.
                            If (legend.GLabSymDisplayType = 0) Then
                                If isBoxPlot = 1 Then
                                    LineRenderer.DrawSymbol(symbol, symbolX, symbolY - symbol.Radius, g)
                                    LineRenderer.DrawSymbol(secondSymbol, symbolX, symbolY + symbol.Radius, g)
                                Else
                                    LineRenderer.DrawSymbol(symbol, symbolX, symbolY, g)
                                End If
                            End If
                    End Select

                    ' Rows advance exactly as in the symbol routine, so both kinds of entry share
                    ' one vertical flow.
                    Select Case legend.VertSpacingType
                        Case 0
                            Select Case pass
                                Case 1
                                    legend.VertPosition = CInt(legend.VertPosition + boxHeight)
                                Case 2, 3
                                    legend.VertPosition = CInt(legend.VertPosition + legend.MaxBoxHeight)
                            End Select
                        Case 1
                            legend.VertPosition = CInt(legend.VertPosition + boxHeight)
                    End Select
                    legend.VertPosition += legend.SpacingBefore + legend.SpacingAfter
                    If legend.Orientation = 0 Then : If legend.GLab(groupIndex).ShowVertSpace <> 0 Then : legend.VertPosition += legend.GLab(groupIndex).VerticalSpace
                        End If
                    End If

                    Select Case pass
                        Case 3
                        Case 1 : If boxHeight > legend.MaxBoxHeight Then : legend.MaxBoxHeight = boxHeight
                        End If
                        ' Raising `MaxBoxHeight` before the height is stored does not change the
                        ' stored height, which depends only on the start and end positions.
                        Case 2 : If boxHeight > legend.MaxBoxHeight Then : legend.MaxBoxHeight = boxHeight
                            End If
                            legend.Entry(legend.EntryId).Height = legend.VertPosition - legend.Entry(legend.EntryId).Height
                    End Select
                End If
            End With
        Next
    End Sub
End Module
End Namespace

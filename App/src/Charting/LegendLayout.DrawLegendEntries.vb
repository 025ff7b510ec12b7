' Lays out and draws the group entries of a rose plot legend, one call per pass, walking the
' groups in legend.GroupOrder. Pass 1 measures each entry's title and text, works out the symbol
' radius, and records the results. It also tracks the largest text and box heights and counts the
' entries. Pass 2 reuses those stored sizes to fill each slot of legend.Entry with its widths and
' vertical extent. Pass 3 draws the title, text and symbol at the offsets held in legend.Entry
' (Vert, HortText, HortSymbol, SymbolSpace, WidthEntry, MaxHeight, MaxTitleHeight), which this
' method reads but never writes. Because EntryId and VertPosition only ever grow here, each pass
' must start them from the same values so the same group lands in the same Entry slot every time.
Imports BRAVATRO

Namespace Charting
Partial Module LegendLayout
    ''' <summary>
    ''' Called with pass 1, 2 or 3; any other pass value still counts entries and advances
    ''' VertPosition but neither stores sizes nor draws, and under equal spacing it leaves
    ''' entryHeight at 0.
    ''' </summary>
    Public Sub DrawLegendEntries(ByRef plot As ChartStructures.RosePlotType, ByVal pass As Integer, ByVal maxGroup As Integer, ByVal symbolGroups As ChartStructures.SymbolGroupsStructure, ByRef legend As ChartStructures.LegendType, ByRef gr As Graphics)
        ' Set back to 0 for every shown group before it is handed to StartNewColumn.
        Dim columnEntry As Integer

        Dim textLine As ChartStructures.TextLineStructure
        Dim textHeight As Single
        Dim titleLine As ChartStructures.TextLineStructure
        Dim entryHeight As Single
        Dim textWidth As Single
        Dim titleHeight As Single
        Dim titleWidth As Single

        ' titleLine is only replaced for groups with a custom title and is only read for those
        ' groups, so an older title left in it is never measured or drawn.
        textLine.Initialize()
        titleLine.Initialize()

        'entry counter for column
        columnEntry = 0
        ' Index 0 of GLab is never walked as an entry; it is the base label whose font, layout and
        ' symbol size supply the defaults for groups 1 to NumGLab.
        For index As Integer = 1 To legend.NumGLab

            Dim groupId As Integer

            'current group order
            groupId = legend.GroupOrder(index)

            'reset column entry counter
            columnEntry = 0

            ' Hidden groups, legends with groups switched off, and group ids above maxGroup
            ' produce no entry, so they consume no EntryId and no vertical space.
            If legend.GLab(groupId).Show <> 0 And legend.ShowGroups = 1 And groupId <= maxGroup Then

                'get current group
                Dim symbol As ChartStructures.SymbolStructure = LineRenderer.GetCurrentSymbol(groupId, symbolGroups)
                ' Column breaks are decided only while measuring; later passes rely on the Entry
                ' offsets that follow from them.
                If pass = 1 Then
                    StartNewColumn(columnEntry, legend.GLab(groupId).NewColumn, legend)
                End If
                ' The title is cloned so that measuring or drawing it leaves the group's stored
                ' title untouched.
                If legend.GLab(groupId).CustomTitle = 1 Then
                    titleLine = CType(legend.GLab(groupId).Title.Clone, ChartStructures.TextLineStructure)
                End If

                'start with base font
                If legend.GLab(groupId).CustomFont = 0 Then
                    ' Without a custom font the entry starts from a clone of the base text line,
                    ' and GLabColorSource then picks its colour: 0 keeps the base colour, 1 and 2
                    ' take the symbol's fill or border, and 3 and 4 take the plot's interior fill
                    ' or border.
                    textLine = CType(legend.GLab(0).TxT.Clone, ChartStructures.TextLineStructure)

                    'apply color
                    Select Case legend.GLabColorSource
                        Case 0
                            textLine.Color = legend.GLab(0).TxT.Color
                        Case 1 'fill color
                            textLine.Color = ChartAxisHelpers.GetFillArgb(symbol.Fill)
                            textLine.Transparency = symbol.FillTransparency
                        Case 2
                            textLine.Color = symbol.BorderColor.ToArgb
                            textLine.Transparency = symbol.BorderColorTransparency
                        Case 3 'symbol fill
                            ' With SingleBase every entry shares the colour of fill group 0;
                            ' otherwise each entry uses the fill of its own group id.
                            If plot.InteriorObjectsFills.FormatSource = Enums._ObjectFormatSource.SingleBase Then
                                textLine.Color = ChartAxisHelpers.GetFillArgb(plot.InteriorObjectsFills.Group(0).Fill)
                                textLine.Transparency = plot.InteriorObjectsFills.Group(0).Transparency
                            Else
                                textLine.Color = ChartAxisHelpers.GetFillArgb(plot.InteriorObjectsFills.Group(groupId).Fill)
                                textLine.Transparency = plot.InteriorObjectsFills.Group(groupId).Transparency
                            End If
                        Case 4 'symbol border
                            ' When borders are formatted by group, the text takes the interior
                            ' fill colour rather than a border colour, following the same
                            ' SingleBase rule as case 3.
                            Select Case plot.InteriorObjectsBorders.Line.FormatSource
                                Case Enums._ObjectFormatSource.Group
                                    If plot.InteriorObjectsFills.FormatSource = Enums._ObjectFormatSource.SingleBase Then
                                        textLine.Color = ChartAxisHelpers.GetFillArgb(plot.InteriorObjectsFills.Group(0).Fill)
                                        textLine.Transparency = plot.InteriorObjectsFills.Group(0).Transparency
                                    Else
                                        textLine.Color = ChartAxisHelpers.GetFillArgb(plot.InteriorObjectsFills.Group(groupId).Fill)
                                        textLine.Transparency = plot.InteriorObjectsFills.Group(groupId).Transparency
                                    End If
                                Case Enums._ObjectFormatSource.SingleBase
                                    textLine.Color = ChartAxisHelpers.GetFillArgb(plot.InteriorObjectsBorders.Line.Group(0).Fill)
                                    textLine.Transparency = plot.InteriorObjectsBorders.Line.Group(0).Transparency
                                Case Enums._ObjectFormatSource.Multiple
                                    textLine.Color = ChartAxisHelpers.GetFillArgb(plot.InteriorObjectsBorders.Line.Group(groupId).Fill)
                                    textLine.Transparency = plot.InteriorObjectsBorders.Line.Group(groupId).Transparency
                            End Select
                    End Select

                Else
                    ' With a custom font the group's own text line is used whole, so
                    ' GLabColorSource has no effect on it.
                    textLine = CType(legend.GLab(groupId).TxT.Clone, ChartStructures.TextLineStructure)
                End If

                'apply layout
                If legend.GLab(groupId).CustomLayout = 0 Then
                    ' Layout is copied after the font and colour have been chosen, so a group can
                    ' have a custom font but the base layout, or the other way round.
                    ChartAxisHelpers.CopyTextLayout(legend.GLab(0).TxT, textLine)
                Else
                    ChartAxisHelpers.CopyTextLayout(legend.GLab(groupId).TxT, textLine)
                End If
                'clear vert align
                textLine.VertAlign(textLine.LayType) = ChartStructures.LabelVerticalAlignmentConstants.cLabLayOptVertAlign0
                'set the text
                If legend.GLab(groupId).CustomLabel = 0 Then
                    ' By default the label is the symbol's own text; only CustomLabel switches to
                    ' the group's stored text.
                    textLine.Text = symbol.Text
                Else
                    textLine.Text = legend.GLab(groupId).TxT.Text
                End If

                'increment total entries
                legend.EntryId = legend.EntryId + 1

                ' Only pass 1 measures. Passes 2 and 3 read back the sizes and radius it stored on
                ' GLab, so pass 1 must run before the others.
                Select Case pass
                    Case 1 'maximum legend symbol and height for each group
                        ' Counted only in pass 1, so NumEntries is the number of shown groups and
                        ' not three times that.
                        legend.NumEntries = legend.NumEntries + 1
                        'get title text dimensions
                        If legend.GLab(groupId).CustomTitle = 1 Then
                            ' Without a custom title the stored title size is zeroed, so later
                            ' passes add no title height or width for that group.
                            TextMeasurer.MeasureText(titleLine, legend.GLab(groupId).TitleWidth, legend.GLab(groupId).TitleHeight, gr)
                        Else
                            legend.GLab(groupId).TitleWidth = 0
                            legend.GLab(groupId).TitleHeight = 0
                        End If
                        titleHeight = legend.GLab(groupId).TitleHeight
                        titleWidth = legend.GLab(groupId).TitleWidth
                        'get text dimensions
                        TextMeasurer.MeasureText(textLine, legend.GLab(groupId).TWidth, legend.GLab(groupId).THeight, gr)
                        'find max text height
                        If legend.GLab(groupId).THeight > legend.MaxTHeight Then legend.MaxTHeight = legend.GLab(groupId).THeight
                        ' Kept in locals because the entry height and Entry fields below are
                        ' computed from them.
                        textWidth = legend.GLab(groupId).TWidth
                        textHeight = legend.GLab(groupId).THeight
                        'calculate symbol radius
                        Dim baseScale As Single
                        Dim customScale As Single
                        'get base scale and custom scale
                        baseScale = CSng(legend.GLab(0).SymbolSize * 0.01)
                        ' SymbolSize is a percentage: a base size of 150 gives baseScale 1.5, and
                        ' a custom group size of 80 gives customScale 0.8. Groups without a custom
                        ' size use customScale 1.
                        If legend.GLab(groupId).CustomSize = 0 Then customScale = 1 Else customScale = CSng(legend.GLab(groupId).SymbolSize * 0.01)
                        Select Case legend.GLabSymDisplayType
                            Case 0 'original symbols are used in legend
                                Select Case legend.GLabUseActualSymSize
                                    Case 0 'symbols size is estimated
                                        ' Estimated size: Radius 10 with baseScale 1.5,
                                        ' customScale 0.8 and PcntSize 50 gives 10 × 1.5 × 0.8 ×
                                        ' 50 × 0.01 = 6. A PcntSize of 0 or less falls back to the
                                        ' report's default radius.
                                        If symbol.PcntSize > 0 Then
                                            symbol.Radius = CSng(symbol.Radius * baseScale * customScale * symbol.PcntSize * 0.01)
                                        Else
                                            symbol.Radius = ReportSettings.DefaultRadius * baseScale * customScale
                                        End If
                                        ' The percentage is now folded into Radius, so PcntSize is
                                        ' reset to 100.
                                        symbol.PcntSize = 100
                                    Case 1 'symbols are in original size
                                        Dim radius As Single
                                        ' Radius follows the text height: a height of 17 gives 17
                                        ' / 3.4 = 5 before the two scales are applied.
                                        radius = CSng(textHeight / 3.4 * baseScale * customScale)
                                        symbol.Radius = radius
                                        symbol.PcntSize = 100
                                        ' Border width grows with the font, taking size 8 as the
                                        ' reference: a 12 point font gives 1.5 times the width.
                                        symbol.BorderWidth = symbol.BorderWidth * (textLine.Font.Size / 8)
                                End Select
                            Case 1 'line symbol is used
                                Dim lineRadius As Single
                                lineRadius = CSng(textHeight / 3.4 * baseScale * customScale)
                                ' Shape -4 is the line symbol and -1 is no symbol, as the case
                                ' labels say. Border width is zeroed so it adds nothing to
                                ' WidthSymbol in pass 2.
                                symbol.Shape.Value = -4
                                symbol.BorderWidth = 0
                                symbol.Radius = lineRadius
                                symbol.PcntSize = 100
                            Case 2 'no symbol is used
                                symbol.Shape.Value = -1
                                symbol.BorderWidth = 0
                                symbol.Radius = 0
                                symbol.PcntSize = 100
                        End Select
                        ' Only the radius is stored for later passes, so the shape and border
                        ' changes above are made again in passes 2 and 3.
                        legend.GLab(groupId).SymRadius = symbol.Radius

                    Case 2

                        ' These come from pass 1 and are copied into locals, so entries are never
                        ' measured twice.
                        textWidth = legend.GLab(groupId).TWidth
                        textHeight = legend.GLab(groupId).THeight
                        titleHeight = legend.GLab(groupId).TitleHeight
                        titleWidth = legend.GLab(groupId).TitleWidth

                        'set symbol radius
                        symbol.Radius = legend.GLab(groupId).SymRadius
                        ' The stored radius already includes PcntSize, so 100 keeps that
                        ' percentage from being applied again.
                        symbol.PcntSize = 100

                        Select Case legend.GLabSymDisplayType
                            Case 0 'original
                                If legend.GLabUseActualSymSize = 1 Then
                                    ' Repeats pass 1's border scaling, because the border width is
                                    ' not stored between passes.
                                    symbol.BorderWidth = symbol.BorderWidth * (textLine.Font.Size / 8)
                                End If
                            Case 1 'line
                                symbol.Shape.Value = -4
                                symbol.BorderWidth = 0
                            Case 2 'none
                                symbol.Shape.Value = -1
                                symbol.BorderWidth = 0
                        End Select

                    ' Pass 3 prepares the text and symbol exactly as pass 2 does, so the drawn
                    ' symbol matches the size pass 2 recorded.
                    Case 3

                        textWidth = legend.GLab(groupId).TWidth
                        textHeight = legend.GLab(groupId).THeight
                        titleHeight = legend.GLab(groupId).TitleHeight
                        titleWidth = legend.GLab(groupId).TitleWidth

                        'set symbol radius
                        symbol.Radius = legend.GLab(groupId).SymRadius
                        symbol.PcntSize = 100

                        Select Case legend.GLabSymDisplayType
                            Case 0 'original
                                If legend.GLabUseActualSymSize = 1 Then
                                    symbol.BorderWidth = symbol.BorderWidth * (textLine.Font.Size / 8)
                                End If
                            Case 1 'line
                                symbol.Shape.Value = -4
                                symbol.BorderWidth = 0
                            Case 2 'none
                                symbol.Shape.Value = -1
                                symbol.BorderWidth = 0
                        End Select

                End Select

                'entry height
                Select Case legend.VertSpacingType
                    ' Under equal spacing, pass 1 measures each entry's own height. Passes 2 and 3
                    ' then give every entry the largest height found, so all rows are the same
                    ' height.
                    Case Enums._VertSpacingType.Equal
                        Select Case pass
                            Case 1
                                ' The height is the larger of the text height and 2.8 times the
                                ' radius: text 17 with radius 5 gives max(17, 14) = 17.
                                entryHeight = CSng(MathHelper.Larger(textHeight, (symbol.Radius * 2.8)))
                            Case 2, 3
                                entryHeight = legend.MaxBoxHeight
                        End Select
                    Case Enums._VertSpacingType.Exact
                        ' Under exact spacing, each entry keeps its own height in every pass.
                        entryHeight = CSng(MathHelper.Larger(textHeight, (symbol.Radius * 2.8)))
                End Select

                'initialize entry array
                If IsNothing(legend.Entry) Then ReDim legend.Entry(0)

                'redim entry array
                Dim lastEntry As Integer = legend.Entry.Count - 1
                ' The array grows 11 slots past EntryId at a time rather than one per entry. An
                ' empty legend first gets the single slot 0.
                If lastEntry < legend.EntryId Then ReDim Preserve legend.Entry(legend.EntryId + 10)

                Select Case pass
                    Case 1
                        ' Pass 1 records only the vertical space. The other Entry fields are
                        ' written in pass 2, once MaxBoxHeight is known.
                        If legend.GLab(groupId).ShowVertSpace Then legend.Entry(legend.EntryId).VerticalSpace = legend.GLab(groupId).VerticalSpace
                    Case 2
                        With legend.Entry(legend.EntryId)
                            ' Height first holds the starting position. After VertPosition has
                            ' been advanced it is turned into the entry's full vertical extent at
                            ' the end of pass 2.
                            .Height = legend.VertPosition
                            .TitleHeight = titleHeight
                            .TitleWidth = titleWidth
                            .WidthText = textWidth
                            Select Case symbol.Shape.Value
                                Case Is = -999 'not applicable
                                    ' For shape -999 the width is measured by a helper. Any other
                                    ' shape takes 2.8 × radius plus the border width, so radius 5
                                    ' with border 1 gives 15.
                                    .WidthSymbol = ChartHelpers.MeasureSymbolSize(symbol, gr)
                                Case Else
                                    .WidthSymbol = CSng(symbol.Radius * 2.8 + symbol.BorderWidth)
                            End Select
                            If legend.GLab(groupId).ShowVertSpace Then .VerticalSpace = legend.GLab(groupId).VerticalSpace
                        End With
                    Case 3
                        Dim boxHeight As Single
                        ' With orientation 1 the box height is the entry's MaxHeight, which is set
                        ' outside this method. Otherwise it is the height just computed.
                        If legend.Orientation = 1 Then
                            boxHeight = legend.Entry(legend.EntryId).MaxHeight
                        Else
                            boxHeight = entryHeight
                        End If

                        ' The entry's top sits below the legend's top inside margin, the legend
                        ' title, and the spacing before, offset by the entry's own Vert.
                        Dim top As Integer = CInt(legend.Top + legend.MarginInside(2) + legend.THeightTitle + legend.SpacingBefore + legend.Entry(legend.EntryId).Vert)

                        If legend.GLab(groupId).CustomTitle = 1 Then
                            Dim titleEntryWidth As Single = legend.Entry(legend.EntryId).WidthEntry
                            Dim titleLeft As Single = legend.Left + legend.MarginInside(0) + legend.Entry(legend.EntryId).HortSymbol
                            ' The title is drawn from the symbol's left edge across the entry's
                            ' full width. With orientation 0 the text and symbol then move down by
                            ' the title's height.
                            AxisRangeCalculator.DrawText(titleLine, titleEntryWidth, titleHeight, CInt(titleLeft), top, 1, gr)
                            If legend.Orientation = 0 Then top = CInt(top + titleHeight)
                        End If

                        ' With orientation 1, every entry moves down by MaxTitleHeight rather than
                        ' its own title height, so entries without a title still line up with
                        ' those that have one.
                        If legend.Orientation = 1 Then top = CInt(top + legend.Entry(legend.EntryId).MaxTitleHeight)
                        'left position for text
                        Dim textLeft As Single = legend.Left + legend.MarginInside(0) + legend.Entry(legend.EntryId).HortText

                        ' The text starts 5% of its height below the top. The symbol is centred
                        ' across SymbolSpace and placed at the box height divided by 2.1.
                        Dim textTop As Integer = CInt(top + textHeight * 0.05)
                        Dim symbolX As Single = legend.Left + legend.MarginInside(0) + legend.Entry(legend.EntryId).HortSymbol + legend.Entry(legend.EntryId).SymbolSpace / 2
                        Dim symbolY As Single = CSng(top + (boxHeight / 2.1))

                        'tweak
                        If textHeight < boxHeight Then
                            ' Text shorter than the box is pushed down by half the difference: a
                            ' box of 20 and text of 16 move it down by 2.
                            Dim heightDiff As Single = Math.Abs(boxHeight - textHeight)
                            textTop = CInt(textTop + heightDiff * 0.5)
                        End If

                        If textHeight < legend.MaxTHeight Then
                            ' Text shorter than the tallest text moves right by 15% of the height
                            ' difference: a tallest height of 20 and a text height of 16 move it
                            ' by 0.6.
                            Dim maxHeightDiff As Single = Math.Abs(legend.MaxTHeight - textHeight)
                            textLeft = CSng(textLeft + maxHeightDiff * 0.15)
                        End If

                        'print text
                        AxisRangeCalculator.DrawText(textLine, textWidth, entryHeight, CInt(textLeft), textTop, 1, gr)

                        'overwrite symbol colors
                        If plot.LegendSymbolColorFrom = Enums._PlotLegendSymbolFrom.BasePlot Then

                            'symbol fill
                            If plot.InteriorObjectsFills.FormatSource = Enums._ObjectFormatSource.SingleBase Then
                                ' With BasePlot the symbol takes the plot's interior fill and
                                ' border styling, using the same SingleBase, Group and Multiple
                                ' rules as text colour sources 3 and 4. Here the border takes a
                                ' Color rather than an ARGB integer.
                                symbol.Fill = CType(plot.InteriorObjectsFills.Group(0).Fill.Clone, ChartStructures.FillStructure)
                                symbol.FillTransparency = plot.InteriorObjectsFills.Group(0).Transparency
                            Else
                                symbol.Fill = CType(plot.InteriorObjectsFills.Group(groupId).Fill.Clone, ChartStructures.FillStructure)
                                symbol.FillTransparency = plot.InteriorObjectsFills.Group(groupId).Transparency
                            End If
                            'symbol border
                            Select Case plot.InteriorObjectsBorders.Line.FormatSource
                                Case Enums._ObjectFormatSource.Group
                                    If plot.InteriorObjectsFills.FormatSource = Enums._ObjectFormatSource.SingleBase Then
                                        symbol.BorderColor = ChartAxisHelpers.GetFillColor(plot.InteriorObjectsFills.Group(0).Fill)
                                        symbol.BorderColorTransparency = plot.InteriorObjectsFills.Group(0).Transparency
                                    Else
                                        symbol.BorderColor = ChartAxisHelpers.GetFillColor(plot.InteriorObjectsFills.Group(groupId).Fill)
                                        symbol.BorderColorTransparency = plot.InteriorObjectsFills.Group(groupId).Transparency
                                    End If
                                Case Enums._ObjectFormatSource.SingleBase
                                    symbol.BorderColor = ChartAxisHelpers.GetFillColor(plot.InteriorObjectsBorders.Line.Group(0).Fill)
                                    symbol.BorderColorTransparency = plot.InteriorObjectsBorders.Line.Group(0).Transparency
                                Case Enums._ObjectFormatSource.Multiple
                                    symbol.BorderColor = ChartAxisHelpers.GetFillColor(plot.InteriorObjectsBorders.Line.Group(groupId).Fill)
                                    symbol.BorderColorTransparency = plot.InteriorObjectsBorders.Line.Group(groupId).Transparency
                            End Select
                        End If

                        'plot symbol
                        LineRenderer.DrawSymbol(symbol, symbolX, symbolY, gr)

                End Select

                'increment vert position
                Select Case legend.VertSpacingType
                    ' The advance uses the same height rule as above: under equal spacing, pass 1
                    ' steps by each entry's own height and passes 2 and 3 step by MaxBoxHeight.
                    Case Enums._VertSpacingType.Equal
                        Select Case pass
                            Case 1
                                legend.VertPosition = CInt(legend.VertPosition + entryHeight)
                            Case 2, 3
                                legend.VertPosition = CInt(legend.VertPosition + legend.MaxBoxHeight)
                        End Select
                    Case Enums._VertSpacingType.Exact
                        legend.VertPosition = CInt(legend.VertPosition + entryHeight)
                End Select
                'add spacing
                legend.VertPosition = legend.VertPosition + (legend.SpacingBefore + legend.SpacingAfter)
                'add vert space if overall vertical
                If legend.Orientation = 0 Then
                    ' The group's extra vertical space is added to the running position only when
                    ' the legend is laid out vertically (orientation 0).
                    If legend.GLab(groupId).ShowVertSpace Then
                        legend.VertPosition = legend.VertPosition + legend.GLab(groupId).VerticalSpace
                    End If
                End If

                ' Pass 3 leaves the maxima alone, so drawing cannot change sizes that the layout
                ' between passes was based on.
                Select Case pass
                    Case 3
                        'do not do anything
                    Case 1
                        If entryHeight > legend.MaxBoxHeight Then legend.MaxBoxHeight = entryHeight
                    Case 2
                        ' Under equal spacing the pass 2 entryHeight already equals MaxBoxHeight,
                        ' so only exact spacing can raise it here. The Height update below then
                        ' stores the entry's extent, including spacing and any vertical space.
                        If entryHeight > legend.MaxBoxHeight Then legend.MaxBoxHeight = entryHeight
                        'entry title height
                        legend.Entry(legend.EntryId).Height = legend.VertPosition - legend.Entry(legend.EntryId).Height
                End Select

            End If

        Next

    End Sub

End Module
End Namespace

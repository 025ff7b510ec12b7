' Sizes and draws the box plot legend entries for connector lines and outlier symbols. The same
' label and group loops run in three passes. Pass 1 measures text, titles, line widths and symbol
' radii and builds legend-wide maxima. Pass 2 records each entry's widths, title size and height.
' Pass 3 draws titles, line segments, text and symbols at offsets read from each entry. Passes
' share state only through plot.Legend, where EntryId numbers entries in the same order every
' pass, VertPosition accumulates the running height, and MaxTHeight, MaxBoxHeight and the TLab and
' GLab size fields carry pass 1 results forward, so the caller must run pass 1 before 2 and 3; Abs
' comes from the System.Math import.
Imports System.Math

Namespace Charting
Partial Module BoxPlotModule
    '*****************************************************************
    'Sizes (pass 1) and draws (passes 2 and 3) the box plot legend
    '*****************************************************************
    Public Sub DrawLegend(ByVal pass As Int32, ByRef plot As BoxPlotStructure, ByRef g As Graphics)
        ' Working text, title and size variables are reused from label to label and from group to
        ' group; each is set again before it is read in the branch that uses it.
        Dim lineFormat As ChartStructures.LineStructure, legendText As ChartStructures.TextLineStructure, textHeight As Single, titleText As ChartStructures.TextLineStructure
        Dim titleHeight As Single, titleWidth As Single, textWidth As Single, boxHeight As Single, entryHeight As Single, lineHeight As Single, symbolHeight As Single
        ' centerOffset is an Int32, so the symbol row's vertical offset is rounded to whole units;
        ' columnCount is the counter handed to LegendLayout.StartNewColumn in pass 1.
        Dim centerOffset As Int32, columnCount As Int32

        'Connector lines
        Dim labelIndex As Int32, connector As ChartStructures.LineType, lastEntryIndex As Int32
        ' rowHeight is the band an entry's line and text are centred in: the entry's MaxHeight in
        ' horizontal legends, otherwise the entry's own boxHeight.
        Dim heightFactor As Single, symbolWidth As Single, rowHeight As Single, textLeft As Single
        ' These coordinates are Int32, so each Single expression assigned to them is rounded to
        ' the nearest whole unit, ties going to the even value, before any drawing call gets it.
        Dim connectorWidth As Int32, textTop As Int32, entryTop As Int32, lineLeft As Int32, lineRight As Int32, lineY As Int32, lineYEnd As Int32
        Dim titleLeft As Single, titleBoxWidth As Single, heightDiff As Single

        'Groups
        Dim firstShown As Int32, lastShown As Int32, groupScan As Int32, groupSearch As Int32, groupIndex As Int32
        ' Same 1.2 factor as heightFactor, used for the per-group line entries.
        Dim groupHeightFactor As Single
        Dim groupText0 As String, joinText0 As String, tLabText0 As String, groupText1 As String, joinText1 As String, tLabText1 As String, groupText2 As String, tLabText3 As String
        ' Group-branch counterparts of the label-level layout variables; groupLineLength is an
        ' Int32, so a fractional LineLength is rounded before centring.
        Dim groupSymbolWidth As Single, groupLineLength As Int32, groupRowHeight As Single, groupTop As Int32, groupTextLeft As Single, groupTextTop As Int32
        Dim groupLineLeft As Int32, groupLineRight As Int32, groupLineY As Int32, groupLineYEnd As Int32
        Dim groupTitleLeft As Single, groupTitleWidth As Single, groupHeightDiff As Single

        'Symbols
        Dim symbolGroup As Int32, symbol As ChartStructures.SymbolStructure
        ' halfSymbol is half the symbol row height and sets the minimum symbol column width;
        ' symbolX and symbolY are the symbol's centre point.
        Dim halfSymbol As Single, symHeightFactor As Single, symbolX As Single, symbolY As Single
        Dim symGroupText0 As String, symJoinText0 As String, symTLabText0 As String, symGroupText1 As String, symJoinText1 As String, symTLabText1 As String, symGroupText2 As String, symTLabText3 As String
        ' globalSymScale and groupSymScale are SymbolSize percentages turned into factors;
        ' autoRadius is the text-based radius used when the symbol size follows the label text.
        Dim autoRadius As Single, globalSymScale As Single, groupSymScale As Single, symLineLength1 As Single, symEntryWidth1 As Single, symLineLength2 As Single, symEntryWidth2 As Single
        Dim symLineLength3 As Single, symMaxHeight As Single, symRowHeight As Single, symTextLeft As Single
        Dim symTextTop As Int32, symTop As Int32, symLineLeft As Int32, symLineRight As Int32, symLineY As Int32, symLineYEnd As Int32
        ' symExtraHeight is the extra downward shift that centres text in the taller of the line
        ' and symbol heights.
        Dim symTitleLeft As Single, symTitleWidth As Single, symHeightDiff As Single, symExtraHeight As Single

        ' titleText is set only for labels with CustomTitle = 1, and it is measured and drawn only
        ' in that case, so a title left over from an earlier label is never shown for a label
        ' without one.
        legendText.Initialize()
        titleText.Initialize()
        'Size the temp connector line type array
        Dim tConLType As ChartStructures.LineType() = New ChartStructures.LineType(0) {}
        ' The connector set depends on the number of factors: one factor has four connectors, two
        ' factors have eight.
        If plot.NumFactors = 1 Then
            'One factor
            ReDim tConLType(4)
            ' One-factor order: 1 side 0 between, 2 between 50, 3 side 1 between, 4 between means.
            tConLType(1) = CType(plot.Box.Side(0).ConnectBetween.Clone, ChartStructures.LineType)
            tConLType(2) = CType(plot.Box.ConnectBetween50.Clone, ChartStructures.LineType)
            tConLType(3) = CType(plot.Box.Side(1).ConnectBetween.Clone, ChartStructures.LineType)
            tConLType(4) = CType(plot.Box.ConnectBetweenMeans.Clone, ChartStructures.LineType)
        Else
            'Two factors
            ReDim tConLType(8)
            ' Two-factor order keeps 1 to 3 as in the one-factor case, puts the three within
            ' connectors at 4 to 6, and moves between means and within means to 7 and 8.
            tConLType(1) = CType(plot.Box.Side(0).ConnectBetween.Clone, ChartStructures.LineType)
            tConLType(2) = CType(plot.Box.ConnectBetween50.Clone, ChartStructures.LineType)
            tConLType(3) = CType(plot.Box.Side(1).ConnectBetween.Clone, ChartStructures.LineType)
            tConLType(4) = CType(plot.Box.Side(0).ConnectWithin.Clone, ChartStructures.LineType)
            tConLType(5) = CType(plot.Box.ConnectWithin50.Clone, ChartStructures.LineType)
            tConLType(6) = CType(plot.Box.Side(1).ConnectWithin.Clone, ChartStructures.LineType)
            tConLType(7) = CType(plot.Box.ConnectBetweenMeans.Clone, ChartStructures.LineType)
            tConLType(8) = CType(plot.Box.ConnectWithinMeans.Clone, ChartStructures.LineType)
            'End if for one or two factors
        End If
        'Initialize the counter
        columnCount = 0
        '*****************************************************************
        'Loop for all text labels. This loop is for the line connectors and the outlier symbols
        '*****************************************************************
        For labelIndex = 1 To plot.Legend.NumTLab
            ' columnCount restarts at zero for each label, so a label's first entry always starts
            ' from a zero count when StartNewColumn is called.
            columnCount = 0
            ' A label makes entries only when it is shown and its connector is active. Because the
            ' same test runs in every pass, pass 1 and later passes skip the same labels and
            ' EntryId stays aligned. And evaluates both sides.
            If plot.Legend.TLab(labelIndex).Show <> 0 And tConLType(labelIndex).Active <> 0 Then
                ' connector is taken again from the table for each label that passes the test; the
                ' Grp and group widths set on it below are working values for this label only.
                connector = CType(tConLType(labelIndex).Clone, ChartStructures.LineType)
                '*****************************************************************
                'Look to see if we need to use a custom legend title
                '*****************************************************************
                If plot.Legend.TLab(labelIndex).CustomTitle = 1 Then
                    ' The custom title style and text come from the label's own Title.
                    titleText = CType(plot.Legend.TLab(labelIndex).Title.Clone, ChartStructures.TextLineStructure)
                End If
                '*****************************************************************
                'Select case for showing by group values or not. Values are NO (0) and YES (1)
                '*****************************************************************
                Select Case plot.Legend.TLab(labelIndex).ShowByGroups
                    ' ShowByGroups 0: a single entry for the whole label, drawn with line group 0
                    ' of the connector.
                    Case 0
                        If pass = 1 Then
                            ' Column breaks are decided only while sizing; passes 2 and 3 depend
                            ' on the layout that pass 1 settled.
                            LegendLayout.StartNewColumn(columnCount, plot.Legend.TLab(labelIndex).NewColumn, plot.Legend)
                        End If
                        '*****************************************************************
                        'Select case for color being used for legends
                        '*****************************************************************
                        Select Case plot.Legend.TLabColorSource
                            Case 0
                                'Global color
                                legendText.Color = plot.Legend.TLab(1).TxT.Color
                            Case 1
                                'Specific color of line segment
                                lineFormat = LineRenderer.GetLineFormat(1, connector.Line, plot.Box.Side(0).BoxFill)
                                legendText.Color = ChartAxisHelpers.GetFillArgb(lineFormat.Fill)
                                legendText.Transparency = lineFormat.Transparency
                        End Select
                        '*****************************************************************
                        'Use the global font unless a custom font is set
                        '*****************************************************************
                        If plot.Legend.TLab(labelIndex).CustomFont = 0 Then
                            ' Without a custom font, the style comes from TLab(1). TLabColorSource
                            ' 0 keeps TLab(1)'s colour. Source 1 takes the ARGB fill and
                            ' transparency of the connector's format for group 1, so the text
                            ' matches the drawn segment.
                            legendText = CType(plot.Legend.TLab(1).TxT.Clone, ChartStructures.TextLineStructure)
                            Select Case plot.Legend.TLabColorSource
                                Case 0
                                    'Global color
                                    legendText.Color = plot.Legend.TLab(1).TxT.Color
                                Case 1
                                    'Specific color of line segment
                                    lineFormat = LineRenderer.GetLineFormat(1, connector.Line, plot.Box.Side(0).BoxFill)
                                    legendText.Color = ChartAxisHelpers.GetFillArgb(lineFormat.Fill)
                                    legendText.Transparency = lineFormat.Transparency
                            End Select
                        Else
                            ' With a custom font, the label's own text style is used as is,
                            ' including its colour.
                            legendText = CType(plot.Legend.TLab(labelIndex).TxT.Clone, ChartStructures.TextLineStructure)
                        End If
                        '*****************************************************************
                        'Check for custom layout
                        '*****************************************************************
                        If plot.Legend.TLab(labelIndex).CustomLayout = 0 Then
                            ' Layout comes from TLab(1) unless CustomLayout is set, in which case
                            ' the label's own layout is copied back into the clone.
                            ChartAxisHelpers.CopyTextLayout(plot.Legend.TLab(1).TxT, legendText)
                        Else
                            ChartAxisHelpers.CopyTextLayout(plot.Legend.TLab(labelIndex).TxT, legendText)
                        End If
                        ' Vertical alignment for the active layout type is forced to 0 after the
                        ' layout copy, so a copied alignment cannot shift the text; the textTop
                        ' arithmetic below does the vertical centring.
                        legendText.VertAlign(legendText.LayType) = 0
                        '*****************************************************************
                        'Set the text of the legend
                        '*****************************************************************
                        legendText.Text = plot.Legend.TLab(labelIndex).TxT.Text
                        ' EntryId advances before any pass-specific work, so this entry lives at
                        ' Entry(EntryId) in all three passes; the routine never resets EntryId, so
                        ' the numbering matches only if the counter starts from the same value in
                        ' each pass.
                        plot.Legend.EntryId = plot.Legend.EntryId + 1
                        '*****************************************************************
                        'Select case for pass. 1 is for sizing, 2 and 3 for drawing
                        '*****************************************************************
                        Select Case pass
                            Case 1
                                ' NumEntries is counted only in pass 1, once per entry this
                                ' routine produces.
                                plot.Legend.NumEntries = plot.Legend.NumEntries + 1
                                ' The title size is measured into the label's TitleWidth and
                                ' TitleHeight in pass 1, or set to zero when there is no custom
                                ' title. Passes 2 and 3 read these stored values instead of
                                ' measuring again.
                                If plot.Legend.TLab(labelIndex).CustomTitle = 1 Then
                                    'Compute the size of the title
                                    TextMeasurer.MeasureText(titleText, plot.Legend.TLab(labelIndex).TitleWidth, plot.Legend.TLab(labelIndex).TitleHeight, g)
                                Else
                                    plot.Legend.TLab(labelIndex).TitleWidth = 0
                                    plot.Legend.TLab(labelIndex).TitleHeight = 0
                                End If
                                titleHeight = plot.Legend.TLab(labelIndex).TitleHeight
                                titleWidth = plot.Legend.TLab(labelIndex).TitleWidth
                                'Compute the text size
                                TextMeasurer.MeasureText(legendText, plot.Legend.TLab(labelIndex).TWidth, plot.Legend.TLab(labelIndex).THeight, g)
                                ' MaxTHeight keeps the tallest label text over all entries
                                ' measured so far; pass 3 uses it to nudge shorter text to the
                                ' right.
                                If plot.Legend.TLab(labelIndex).THeight > plot.Legend.MaxTHeight Then plot.Legend.MaxTHeight = plot.Legend.TLab(labelIndex).THeight
                                ' TWidth and THeight were just filled by MeasureText; they are
                                ' copied into locals because later passes read the same stored
                                ' fields.
                                textWidth = plot.Legend.TLab(labelIndex).TWidth
                                textHeight = plot.Legend.TLab(labelIndex).THeight
                                'Test if we use global or custom length
                                If plot.Legend.TLab(labelIndex).CustomLength = 0 Then
                                    ' Line length is the global TLab(0).Length unless the label
                                    ' has CustomLength set.
                                    plot.Legend.TLab(labelIndex).LineLength = plot.Legend.TLab(0).Length
                                Else
                                    plot.Legend.TLab(labelIndex).LineLength = plot.Legend.TLab(labelIndex).Length
                                End If
                                ' LineWidth is set in order and the last write wins: the
                                ' connector's group 0 width, then TLab(0).Width if TLabWidthSource
                                ' is 1, then the label's own Width if CustomWidth is 1. Example:
                                ' connector 2, global 3, source 1, no custom width gives 3.
                                plot.Legend.TLab(labelIndex).LineWidth = connector.Line.Group(0).Style.Width
                                '*****************************************************************
                                'Set if all line widths use global source (1) or individual (0)
                                '*****************************************************************
                                If plot.Legend.TLabWidthSource = 1 Then
                                    plot.Legend.TLab(labelIndex).LineWidth = plot.Legend.TLab(0).Width
                                End If
                                'Test if using custom width
                                If plot.Legend.TLab(labelIndex).CustomWidth = 1 Then plot.Legend.TLab(labelIndex).LineWidth = plot.Legend.TLab(labelIndex).Width
                                ' Grp = 0 selects line group 0, the whole-label settings, for the
                                ' format and drawing calls.
                                connector.Line.Grp = 0
                            ' Pass 2 does no measuring. It reloads the text and title sizes that
                            ' pass 1 stored on the label.
                            Case 2
                                textWidth = plot.Legend.TLab(labelIndex).TWidth
                                textHeight = plot.Legend.TLab(labelIndex).THeight
                                titleHeight = plot.Legend.TLab(labelIndex).TitleHeight
                                titleWidth = plot.Legend.TLab(labelIndex).TitleWidth
                                'Set the group in the array to the width of the line
                                connector.Line.Group(0).Style.Width = plot.Legend.TLab(labelIndex).LineWidth
                            Case 3
                                textWidth = plot.Legend.TLab(labelIndex).TWidth
                                textHeight = plot.Legend.TLab(labelIndex).THeight
                                titleHeight = plot.Legend.TLab(labelIndex).TitleHeight
                                titleWidth = plot.Legend.TLab(labelIndex).TitleWidth
                                ' Pass 3 selects group 0 again before drawing, because connector
                                ' is re-taken from the table for each label.
                                connector.Line.Grp = 0
                        End Select
                        ' The space a line needs is 1.2 times its width. Example: width 15 needs
                        ' 18, so an 18-high row beats 14-high text.
                        heightFactor = 1.2
                        '*****************************************************************
                        'Select Case for global spacing (0) and custom spacing (1)
                        '*****************************************************************
                        Select Case plot.Legend.VertSpacingType
                            ' Global spacing (0): pass 1 uses the larger of text height and 1.2 ×
                            ' LineWidth. Passes 2 and 3 replace the text height with MaxBoxHeight
                            ' from pass 1, so rows share one height unless a line is thicker.
                            ' Example: text 14, width 2, MaxBoxHeight 18 gives 14 in pass 1 and 18
                            ' later.
                            Case 0
                                Select Case pass
                                    Case 1
                                        'Take the max value of either the line or text for the global spacing
                                        boxHeight = MathHelper.Larger(textHeight, plot.Legend.TLab(labelIndex).LineWidth * heightFactor)
                                    Case 2, 3
                                        boxHeight = MathHelper.Larger(plot.Legend.MaxBoxHeight, plot.Legend.TLab(labelIndex).LineWidth * heightFactor)
                                End Select
                            ' Custom spacing (1): each entry keeps its own height in every pass,
                            ' so pass 1 and pass 3 heights agree.
                            Case 1
                                'Vert space for individual entry
                                boxHeight = MathHelper.Larger(textHeight, plot.Legend.TLab(labelIndex).LineWidth * heightFactor)
                        End Select
                        '*****************************************************************
                        'Make sure there are enough entry structures
                        '*****************************************************************
                        If plot.Legend.Entry Is Nothing Then ReDim plot.Legend.Entry(10)
                        ' Entry starts with slots 0 to 10 when it does not exist, and grows to
                        ' EntryId + 10 when EntryId passes the last index. Example: 11 slots (last
                        ' index 10) and EntryId 11 give ReDim Preserve to 0–21, keeping earlier
                        ' entries.
                        lastEntryIndex = plot.Legend.Entry.Count - 1
                        If lastEntryIndex < plot.Legend.EntryId Then ReDim Preserve plot.Legend.Entry(plot.Legend.EntryId + 10)
                        Select Case pass
                            Case 1
                                ' In pass 1 the label's VerticalSpace is recorded on its entry
                                ' only when ShowVertSpace is on.
                                If plot.Legend.TLab(labelIndex).ShowVertSpace <> 0 Then plot.Legend.Entry(plot.Legend.EntryId).VerticalSpace = plot.Legend.TLab(labelIndex).VerticalSpace
                            Case 2
                                ' The symbol column width of a connector entry is just its line
                                ' length.
                                symbolWidth = plot.Legend.TLab(labelIndex).LineLength
                                '*****************************************************************
                                'Array the values
                                '*****************************************************************
                                plot.Legend.Entry(plot.Legend.EntryId).Height = plot.Legend.VertPosition
                                ' Entry.Height was just set to the running VertPosition at the
                                ' start of this entry. Once the position is advanced below, it is
                                ' turned into the entry's own height by subtraction.
                                plot.Legend.Entry(plot.Legend.EntryId).TitleHeight = titleHeight
                                plot.Legend.Entry(plot.Legend.EntryId).TitleWidth = titleWidth
                                plot.Legend.Entry(plot.Legend.EntryId).WidthText = textWidth
                                plot.Legend.Entry(plot.Legend.EntryId).WidthSymbol = symbolWidth
                                If plot.Legend.TLab(labelIndex).ShowVertSpace <> 0 Then plot.Legend.Entry(plot.Legend.EntryId).VerticalSpace = plot.Legend.TLab(labelIndex).VerticalSpace
                            Case 3
                                'Set the group in the array to the width of the line
                                connector.Line.Group(0).Style.Width = plot.Legend.TLab(labelIndex).LineWidth
                                '*****************************************************************
                                'Test for legend orientation. Vertical or horizontal
                                '*****************************************************************
                                If plot.Legend.Orientation = 1 Then
                                    ' Horizontal orientation (1): the row height is the entry's
                                    ' MaxHeight, so entries that share it are centred on the same
                                    ' line.
                                    rowHeight = plot.Legend.Entry(plot.Legend.EntryId).MaxHeight
                                Else
                                    rowHeight = boxHeight
                                End If
                                ' WidthSymbol was stored in pass 2 as the line length; it is
                                ' rounded to Int32 here.
                                connectorWidth = plot.Legend.Entry(plot.Legend.EntryId).WidthSymbol
                                ' Entry top is the legend Top plus MarginInside(2), the legend
                                ' title height, SpacingBefore and the entry's Vert offset. This
                                ' routine never writes Vert, HortSymbol, HortText, SymbolSpace,
                                ' MaxHeight, MaxTitleHeight or WidthEntry, so they must hold their
                                ' layout values before pass 3.
                                entryTop = plot.Legend.Top + plot.Legend.MarginInside(2) + plot.Legend.THeightTitle + plot.Legend.SpacingBefore + plot.Legend.Entry(plot.Legend.EntryId).Vert
                                If plot.Legend.TLab(labelIndex).CustomTitle = 1 Then
                                    ' The title spans the whole entry width, WidthEntry, starting
                                    ' at the symbol column's left edge.
                                    titleBoxWidth = plot.Legend.Entry(plot.Legend.EntryId).WidthEntry
                                    titleLeft = plot.Legend.Left + plot.Legend.MarginInside(0) + plot.Legend.Entry(plot.Legend.EntryId).HortSymbol
                                    AxisRangeCalculator.DrawText(titleText, titleBoxWidth, titleHeight, titleLeft, entryTop, 1, g)
                                    '*****************************************************************
                                    'Test for orientation. 0 = vertical; 1 = horizontal
                                    '*****************************************************************
                                    If plot.Legend.Orientation = 0 Then
                                        ' In vertical legends the title takes its own band, so the
                                        ' line and text move down by its height.
                                        entryTop = entryTop + titleHeight
                                    End If
                                End If
                                If plot.Legend.Orientation = 1 Then
                                    ' In horizontal legends every entry moves down by the entry's
                                    ' MaxTitleHeight, whether or not this label has a title, so
                                    ' lines and text line up across the row.
                                    entryTop = entryTop + plot.Legend.Entry(plot.Legend.EntryId).MaxTitleHeight
                                End If
                                ' The line sits at mid-height of the row. Example: entryTop 100
                                ' and rowHeight 15 give 107.5, which rounds to 108.
                                lineY = entryTop + rowHeight / 2
                                lineYEnd = lineY
                                lineLeft = plot.Legend.Left + plot.Legend.MarginInside(0) + plot.Legend.Entry(plot.Legend.EntryId).HortSymbol
                                'Center the line with respect to the symbol space requested by the user
                                lineLeft = lineLeft + (plot.Legend.Entry(plot.Legend.EntryId).SymbolSpace - connectorWidth) / 2
                                ' With the start shifted by half the spare symbol space, the
                                ' segment is centred. Example: SymbolSpace 40 and width 30 put it
                                ' 5 to 35 units into the symbol column.
                                lineRight = lineLeft + connectorWidth
                                ' A horizontal segment (same y at both ends) drawn with the
                                ' connector's line settings.
                                ChartAxisHelpers.DrawLineSegment(0, lineLeft, lineY, lineRight, lineYEnd, connector.Line, g)
                                ' Text starts at the entry's HortText offset inside the left inner
                                ' margin.
                                textLeft = plot.Legend.Left + plot.Legend.MarginInside(0) + plot.Legend.Entry(plot.Legend.EntryId).HortText
                                '*****************************************************************
                                'Test for entry height here
                                '*****************************************************************
                                If textHeight < plot.Legend.MaxTHeight Then
                                    ' Text shorter than the tallest legend text is moved right by
                                    ' 15% of the height gap. Example: MaxTHeight 20 and textHeight
                                    ' 14 give a 0.9 shift.
                                    heightDiff = Abs(plot.Legend.MaxTHeight - textHeight)
                                    textLeft = textLeft + heightDiff * 0.15
                                End If
                                ' The text is centred vertically in the row. Abs means text taller
                                ' than the row is also moved down, by half the excess, rather than
                                ' up. Example: row 18 and text 14 put the text 2 below entryTop.
                                textTop = entryTop + Abs(rowHeight - textHeight) / 2
                                ' The text box height passed is boxHeight, not the row height.
                                AxisRangeCalculator.DrawText(legendText, textWidth, boxHeight, textLeft, textTop, 1, g)
                        End Select
                        '*****************************************************************
                        'Select case for global spacing (0) and custom spacing (1)
                        '*****************************************************************
                        Select Case plot.Legend.VertSpacingType
                            ' The running position advances by the same height rule used for
                            ' boxHeight. In global spacing, passes 2 and 3 advance by MaxBoxHeight
                            ' alone, so every row steps by the same amount.
                            Case 0
                                Select Case pass
                                    Case 1
                                        'Increment the position by line height
                                        plot.Legend.VertPosition = plot.Legend.VertPosition + boxHeight
                                    Case 2, 3
                                        plot.Legend.VertPosition = plot.Legend.VertPosition + plot.Legend.MaxBoxHeight
                                End Select
                            Case 1
                                plot.Legend.VertPosition = plot.Legend.VertPosition + boxHeight
                        End Select
                        '*****************************************************************
                        'Increment the position by spacing before and after
                        '*****************************************************************
                        plot.Legend.VertPosition = plot.Legend.VertPosition + (plot.Legend.SpacingBefore + plot.Legend.SpacingAfter)
                        ' In vertical legends the label's VerticalSpace adds a gap after its
                        ' entry; horizontal legends only record it on the entry.
                        If plot.Legend.Orientation = 0 Then
                            'Add a blank line after the label
                            If plot.Legend.TLab(labelIndex).ShowVertSpace <> 0 Then
                                plot.Legend.VertPosition = plot.Legend.VertPosition + plot.Legend.TLab(labelIndex).VerticalSpace
                            End If
                        End If
                        Select Case pass
                            Case 1
                                ' Pass 1 builds MaxBoxHeight from every entry. Pass 2 can still
                                ' raise it when a thick line gives 1.2 × width above the earlier
                                ' maximum.
                                If boxHeight > plot.Legend.MaxBoxHeight Then plot.Legend.MaxBoxHeight = boxHeight
                            Case 2
                                If boxHeight > plot.Legend.MaxBoxHeight Then plot.Legend.MaxBoxHeight = boxHeight
                                ' Example: VertPosition 120 at the start of the entry and 142
                                ' after spacing gives Height 22. This includes SpacingBefore,
                                ' SpacingAfter and any VerticalSpace.
                                plot.Legend.Entry(plot.Legend.EntryId).Height = plot.Legend.VertPosition - plot.Legend.Entry(plot.Legend.EntryId).Height
                        End Select
                    ' ShowByGroups 1: one entry per shown group for this label, each drawn with
                    ' that group's line settings.
                    Case 1
                        '*****************************************************************
                        'Find the last and the first group shown
                        '*****************************************************************
                        lastShown = 0
                        ' lastShown is the highest shown group number. If no group is shown, both
                        ' scans leave 0 and the group loops make no entries.
                        For groupScan = 1 To plot.PD.NumGroups
                            If plot.Legend.GLab(groupScan).Show <> 0 Then lastShown = groupScan
                        Next

                        firstShown = 0
                        ' firstShown is the lowest shown group number. Only that group's entry
                        ' carries the label's title.
                        For groupSearch = 1 To plot.PD.NumGroups
                            If plot.Legend.GLab(groupSearch).Show <> 0 Then
                                firstShown = groupSearch
                                Exit For
                            End If
                        Next
                        '*****************************************************************
                        'Select case for showing the symbols
                        '*****************************************************************
                        Select Case plot.Legend.TLab(labelIndex).ShowSymbols
                            ' ShowSymbols 0: group entries show only the connector line, with no
                            ' outlier symbol.
                            Case 0
                                columnCount = 0
                                ' Hidden groups are skipped in every pass, so EntryId numbers stay
                                ' in step between passes.
                                For groupIndex = 1 To plot.PD.NumGroups
                                    If plot.Legend.GLab(groupIndex).Show <> 0 Then
                                        If pass = 1 Then
                                            LegendLayout.StartNewColumn(columnCount, plot.Legend.TLab(labelIndex).NewColumn, plot.Legend)
                                        End If
                                        '*****************************************************************
                                        'Set the group in the array to be the same as the legend for the groups
                                        '*****************************************************************
                                        connector.Line.Grp = groupIndex
                                        ' Without a custom font, the text style comes from
                                        ' TLab(1). Colour source 1 uses the format of this group's
                                        ' line, so each group's text matches its own segment.
                                        If plot.Legend.TLab(labelIndex).CustomFont = 0 Then
                                            'TLab(1) holds the first group
                                            legendText = CType(plot.Legend.TLab(1).TxT.Clone, ChartStructures.TextLineStructure)
                                            Select Case plot.Legend.TLabColorSource
                                                Case 0
                                                    'Global color
                                                    legendText.Color = plot.Legend.TLab(1).TxT.Color
                                                Case 1
                                                    'Specific color of line segment
                                                    lineFormat = LineRenderer.GetLineFormat(groupIndex, connector.Line, plot.Box.Side(0).BoxFill)
                                                    legendText.Color = ChartAxisHelpers.GetFillArgb(lineFormat.Fill)
                                                    legendText.Transparency = lineFormat.Transparency
                                            End Select
                                        Else
                                            ' With a custom font, the label's own style is used
                                            ' for every group.
                                            legendText = CType(plot.Legend.TLab(labelIndex).TxT.Clone, ChartStructures.TextLineStructure)
                                        End If
                                        '*****************************************************************
                                        'If custom layout is on, the TLab(x).TxT layout is used
                                        '*****************************************************************
                                        If plot.Legend.TLab(labelIndex).CustomLayout = 0 Then
                                            ' Same layout rule as the whole-label entry: TLab(1)
                                            ' unless CustomLayout is set.
                                            ChartAxisHelpers.CopyTextLayout(plot.Legend.TLab(1).TxT, legendText)
                                        Else
                                            ChartAxisHelpers.CopyTextLayout(plot.Legend.TLab(labelIndex).TxT, legendText)
                                        End If
                                        legendText.VertAlign(legendText.LayType) = 0
                                        '*****************************************************************
                                        'Set the text depending on the label order
                                        '*****************************************************************
                                        Select Case plot.Legend.TLab(labelIndex).LabelOrder
                                            ' LabelOrder builds the entry text. Example: group
                                            ' "A", combining text " - ", label "Mean" gives "A -
                                            ' Mean" for 0, "Mean - A" for 1, "A" for 2 and "Mean"
                                            ' for 3. Any other value leaves the text copied with
                                            ' the style.
                                            Case 0
                                                'Group then the text in the TLab
                                                groupText0 = plot.Legend.GLab(groupIndex).TxT.Text
                                                joinText0 = plot.Legend.TLab(labelIndex).CombiningText
                                                tLabText0 = plot.Legend.TLab(labelIndex).TxT.Text
                                                legendText.Text = groupText0 & joinText0 & tLabText0
                                            Case 1
                                                'TLab then group
                                                groupText1 = plot.Legend.GLab(groupIndex).TxT.Text
                                                joinText1 = plot.Legend.TLab(labelIndex).CombiningText
                                                tLabText1 = plot.Legend.TLab(labelIndex).TxT.Text
                                                legendText.Text = tLabText1 & joinText1 & groupText1
                                            Case 2
                                                'Label is the group label
                                                groupText2 = plot.Legend.GLab(groupIndex).TxT.Text
                                                legendText.Text = groupText2
                                            Case 3
                                                'Label is the TLab label, for all groups
                                                tLabText3 = plot.Legend.TLab(labelIndex).TxT.Text
                                                legendText.Text = tLabText3
                                        End Select
                                        '*****************************************************************
                                        'Increment the number of entries in the legend
                                        '*****************************************************************
                                        plot.Legend.EntryId = plot.Legend.EntryId + 1
                                        ' As with whole-label entries, pass 1 measures, pass 2
                                        ' records and pass 3 draws.
                                        Select Case pass
                                            Case 1
                                                plot.Legend.NumEntries = plot.Legend.NumEntries + 1
                                                ' The title is measured for each group. The stored
                                                ' size is the same each time, but only the first
                                                ' shown group's entry takes it.
                                                If plot.Legend.TLab(labelIndex).CustomTitle = 1 Then
                                                    'Compute the size of the title
                                                    TextMeasurer.MeasureText(titleText, plot.Legend.TLab(labelIndex).TitleWidth, plot.Legend.TLab(labelIndex).TitleHeight, g)
                                                Else
                                                    plot.Legend.TLab(labelIndex).TitleWidth = 0
                                                    plot.Legend.TLab(labelIndex).TitleHeight = 0
                                                End If
                                                'Only the first group shown carries the title
                                                If groupIndex = firstShown Then
                                                    ' Other groups get zero title size, so only the
                                                    ' first shown group's entry reserves title space.
                                                    titleHeight = plot.Legend.TLab(labelIndex).TitleHeight
                                                    titleWidth = plot.Legend.TLab(labelIndex).TitleWidth
                                                Else
                                                    titleHeight = 0
                                                    titleWidth = 0
                                                End If
                                                'Compute the text size
                                                TextMeasurer.MeasureText(legendText, plot.Legend.TLab(labelIndex).TWidth, plot.Legend.TLab(labelIndex).THeight, g)
                                                ' MaxTHeight and the label's TWidth and THeight are
                                                ' overwritten per group, so each group's text is
                                                ' measured just before its own size is read.
                                                If plot.Legend.TLab(labelIndex).THeight > plot.Legend.MaxTHeight Then plot.Legend.MaxTHeight = plot.Legend.TLab(labelIndex).THeight
                                                textWidth = plot.Legend.TLab(labelIndex).TWidth
                                                textHeight = plot.Legend.TLab(labelIndex).THeight
                                                'Test if we use global or custom length
                                                If plot.Legend.TLab(labelIndex).CustomLength = 0 Then
                                                    ' In this branch the global length comes from
                                                    ' TLab(1).Length unless CustomLength is set.
                                                    plot.Legend.TLab(labelIndex).LineLength = plot.Legend.TLab(1).Length
                                                Else
                                                    plot.Legend.TLab(labelIndex).LineLength = plot.Legend.TLab(labelIndex).Length
                                                End If
                                                ' Same width priority as before: the connector's
                                                ' group 0 width, then TLab(1).Width when
                                                ' TLabWidthSource is 1, then the label's own Width
                                                ' when CustomWidth is 1.
                                                plot.Legend.TLab(labelIndex).LineWidth = connector.Line.Group(0).Style.Width
                                                '*****************************************************************
                                                'Set if all line widths use global source (1) or individual (0)
                                                '*****************************************************************
                                                If plot.Legend.TLabWidthSource = 1 Then
                                                    plot.Legend.TLab(labelIndex).LineWidth = plot.Legend.TLab(1).Width
                                                End If
                                                'Test if using custom width
                                                If plot.Legend.TLab(labelIndex).CustomWidth = 1 Then plot.Legend.TLab(labelIndex).LineWidth = plot.Legend.TLab(labelIndex).Width
                                            ' Pass 2 reloads the sizes measured in pass 1. The
                                            ' title size is again kept only for the first shown
                                            ' group.
                                            Case 2
                                                textWidth = plot.Legend.TLab(labelIndex).TWidth
                                                textHeight = plot.Legend.TLab(labelIndex).THeight
                                                If groupIndex = firstShown Then
                                                    titleHeight = plot.Legend.TLab(labelIndex).TitleHeight
                                                    titleWidth = plot.Legend.TLab(labelIndex).TitleWidth
                                                Else
                                                    titleHeight = 0
                                                    titleWidth = 0
                                                End If
                                                ' The chosen width is written into this group's line
                                                ' settings, the group that Grp now selects.
                                                connector.Line.Group(groupIndex).Style.Width = plot.Legend.TLab(labelIndex).LineWidth
                                            Case 3
                                                textWidth = plot.Legend.TLab(labelIndex).TWidth
                                                textHeight = plot.Legend.TLab(labelIndex).THeight
                                                If groupIndex = firstShown Then
                                                    titleHeight = plot.Legend.TLab(labelIndex).TitleHeight
                                                    titleWidth = plot.Legend.TLab(labelIndex).TitleWidth
                                                Else
                                                    titleHeight = 0
                                                    titleWidth = 0
                                                End If
                                        End Select
                                        ' Group entries use the same 1.2 line-height factor as
                                        ' whole-label entries.
                                        groupHeightFactor = 1.2
                                        '*****************************************************************
                                        'Select Case for global spacing (0) and custom spacing (1)
                                        '*****************************************************************
                                        Select Case plot.Legend.VertSpacingType
                                            ' Same spacing rule as boxHeight: in global spacing,
                                            ' later passes use the larger of MaxBoxHeight and the
                                            ' line need.
                                            Case 0
                                                Select Case pass
                                                    Case 1
                                                        entryHeight = MathHelper.Larger(textHeight, plot.Legend.TLab(labelIndex).LineWidth * groupHeightFactor)
                                                    Case 2, 3
                                                        entryHeight = MathHelper.Larger(plot.Legend.MaxBoxHeight, plot.Legend.TLab(labelIndex).LineWidth * groupHeightFactor)
                                                End Select
                                            Case 1
                                                entryHeight = MathHelper.Larger(textHeight, plot.Legend.TLab(labelIndex).LineWidth * groupHeightFactor)
                                        End Select
                                        Select Case pass
                                            Case 1
                                                If plot.Legend.TLab(labelIndex).ShowVertSpace <> 0 Then
                                                    ' VerticalSpace is recorded only on the last shown
                                                    ' group's entry, so the gap follows the label's
                                                    ' group run rather than each group.
                                                    If groupIndex = lastShown Then plot.Legend.Entry(plot.Legend.EntryId).VerticalSpace = plot.Legend.TLab(labelIndex).VerticalSpace
                                                End If
                                            Case 2
                                                ' As with whole-label entries, the symbol column
                                                ' width is the line length.
                                                groupSymbolWidth = plot.Legend.TLab(labelIndex).LineLength
                                                '*****************************************************************
                                                'Array the values
                                                '*****************************************************************
                                                plot.Legend.Entry(plot.Legend.EntryId).Height = plot.Legend.VertPosition
                                                ' Height holds the starting VertPosition until the
                                                ' subtraction at the end of this entry.
                                                plot.Legend.Entry(plot.Legend.EntryId).TitleHeight = titleHeight
                                                plot.Legend.Entry(plot.Legend.EntryId).TitleWidth = titleWidth
                                                plot.Legend.Entry(plot.Legend.EntryId).WidthText = textWidth
                                                plot.Legend.Entry(plot.Legend.EntryId).WidthSymbol = groupSymbolWidth
                                                If plot.Legend.TLab(labelIndex).ShowVertSpace <> 0 Then
                                                    If groupIndex = lastShown Then plot.Legend.Entry(plot.Legend.EntryId).VerticalSpace = plot.Legend.TLab(labelIndex).VerticalSpace
                                                End If
                                            Case 3
                                                ' Rounded to Int32 because the centring below works
                                                ' in whole units.
                                                groupLineLength = plot.Legend.TLab(labelIndex).LineLength
                                                'Set the group values in the line structure
                                                connector.Line.Group(0).Style.Width = plot.Legend.TLab(labelIndex).LineWidth
                                                connector.Line.Group(groupIndex).Style.Width = plot.Legend.TLab(labelIndex).LineWidth
                                                If plot.Legend.Orientation = 1 Then
                                                    'Horizontally drawn. Use the entry's max height
                                                    groupRowHeight = plot.Legend.Entry(plot.Legend.EntryId).MaxHeight
                                                Else
                                                    ' In vertical legends the row is the entry's own
                                                    ' height.
                                                    groupRowHeight = entryHeight
                                                End If
                                                ' Same top offset as whole-label entries: legend
                                                ' Top, MarginInside(2), legend title height,
                                                ' SpacingBefore and the entry's Vert.
                                                groupTop = plot.Legend.Top + plot.Legend.MarginInside(2) + plot.Legend.THeightTitle + plot.Legend.SpacingBefore + plot.Legend.Entry(plot.Legend.EntryId).Vert
                                                ' The title is drawn only above the first shown
                                                ' group, and only when the label has a custom title.
                                                If plot.Legend.TLab(labelIndex).CustomTitle = 1 AndAlso groupIndex = firstShown Then
                                                    groupTitleWidth = plot.Legend.Entry(plot.Legend.EntryId).WidthEntry
                                                    groupTitleLeft = plot.Legend.Left + plot.Legend.MarginInside(0) + plot.Legend.Entry(plot.Legend.EntryId).HortSymbol
                                                    AxisRangeCalculator.DrawText(titleText, groupTitleWidth, titleHeight, groupTitleLeft, groupTop, 1, g)
                                                    '*****************************************************************
                                                    'Test for orientation. 0 = vertical; 1 = horizontal
                                                    '*****************************************************************
                                                    If plot.Legend.Orientation = 0 Then
                                                        ' In vertical legends only the titled entry moves
                                                        ' down by the title height; the other groups have
                                                        ' titleHeight 0 and are drawn without the extra
                                                        ' band.
                                                        groupTop = groupTop + titleHeight
                                                    End If
                                                End If
                                                If plot.Legend.Orientation = 1 Then
                                                    ' Horizontal legends shift every group entry by
                                                    ' MaxTitleHeight, keeping untitled groups level with
                                                    ' the titled one.
                                                    groupTop = groupTop + plot.Legend.Entry(plot.Legend.EntryId).MaxTitleHeight
                                                End If
                                                ' The line's y position is mid-row, rounded to
                                                ' Int32.
                                                groupLineY = groupTop + groupRowHeight / 2
                                                groupLineYEnd = groupLineY
                                                groupLineLeft = plot.Legend.Left + plot.Legend.MarginInside(0) + plot.Legend.Entry(plot.Legend.EntryId).HortSymbol
                                                groupLineLeft = groupLineLeft + (plot.Legend.Entry(plot.Legend.EntryId).SymbolSpace - groupLineLength) / 2
                                                groupLineRight = groupLineLeft + groupLineLength
                                                groupTextLeft = plot.Legend.Left + plot.Legend.MarginInside(0) + plot.Legend.Entry(plot.Legend.EntryId).HortText
                                                '*****************************************************************
                                                'Test for entry height here
                                                '*****************************************************************
                                                If textHeight < plot.Legend.MaxTHeight Then
                                                    ' Same 15% rightward nudge for text shorter than the
                                                    ' tallest legend text.
                                                    groupHeightDiff = Abs(plot.Legend.MaxTHeight - textHeight)
                                                    groupTextLeft = groupTextLeft + groupHeightDiff * 0.15
                                                End If
                                                ' Text is centred in the group row, using Abs as in
                                                ' the whole-label entry.
                                                groupTextTop = groupTop + Abs(groupRowHeight - textHeight) / 2
                                                ' The group's label text is drawn with entryHeight
                                                ' as its box height.
                                                AxisRangeCalculator.DrawText(legendText, textWidth, entryHeight, groupTextLeft, groupTextTop, 1, g)
                                        End Select
                                        '*****************************************************************
                                        'Select case for global spacing (0) and custom spacing (1)
                                        '*****************************************************************
                                        Select Case plot.Legend.VertSpacingType
                                            ' Position advance matches the entryHeight rule:
                                            ' MaxBoxHeight for later passes under global spacing,
                                            ' the entry's own height otherwise.
                                            Case 0
                                                Select Case pass
                                                    Case 1
                                                        'Increment the position by line height
                                                        plot.Legend.VertPosition = plot.Legend.VertPosition + entryHeight
                                                    Case 2, 3
                                                        plot.Legend.VertPosition = plot.Legend.VertPosition + plot.Legend.MaxBoxHeight
                                                End Select
                                            Case 1
                                                plot.Legend.VertPosition = plot.Legend.VertPosition + entryHeight
                                        End Select
                                        '*****************************************************************
                                        'Increment the position by spacing before and after
                                        '*****************************************************************
                                        plot.Legend.VertPosition = plot.Legend.VertPosition + (plot.Legend.SpacingBefore + plot.Legend.SpacingAfter)
                                        If plot.Legend.Orientation = 0 Then
                                            'Add a blank line after the last group of the label
                                            If Not (plot.Legend.TLab(labelIndex).ShowVertSpace = 0) And groupIndex = lastShown Then
                                                ' The VerticalSpace gap is added only after the last
                                                ' shown group, in vertical legends, matching where
                                                ' pass 1 recorded it.
                                                plot.Legend.VertPosition = plot.Legend.VertPosition + plot.Legend.TLab(labelIndex).VerticalSpace
                                            End If
                                        End If
                                        Select Case pass
                                            Case 1
                                                ' MaxBoxHeight is raised from group entries the same
                                                ' way as from whole-label entries.
                                                If entryHeight > plot.Legend.MaxBoxHeight Then plot.Legend.MaxBoxHeight = entryHeight
                                            Case 2
                                                If entryHeight > plot.Legend.MaxBoxHeight Then plot.Legend.MaxBoxHeight = entryHeight
                                                ' Converts the starting position into this group
                                                ' entry's height, spacing and any trailing
                                                ' VerticalSpace included.
                                                plot.Legend.Entry(plot.Legend.EntryId).Height = plot.Legend.VertPosition - plot.Legend.Entry(plot.Legend.EntryId).Height
                                        End Select
                                    End If
                                Next
                            ' ShowSymbols 1: each shown group's entry has the connector line plus
                            ' that group's outlier symbol drawn at the centre of the symbol
                            ' column.
                            Case 1
                                '*****************************************************************
                                'Show the outlier symbols by group
                                '*****************************************************************
                                columnCount = 0
                                ' Symbols use the same shown-group test and the same firstShown
                                ' and lastShown limits as the line-only groups.
                                For symbolGroup = 1 To plot.PD.NumGroups
                                    If plot.Legend.GLab(symbolGroup).Show <> 0 Then
                                        If pass = 1 Then
                                            LegendLayout.StartNewColumn(columnCount, plot.Legend.TLab(labelIndex).NewColumn, plot.Legend)
                                        End If
                                        ' Grp selects this group's line settings for the format
                                        ' lookup and the segment.
                                        connector.Line.Grp = symbolGroup
                                        '*****************************************************************
                                        'Set up the symbol properties
                                        '*****************************************************************
                                        symbol = LineRenderer.GetCurrentSymbol(symbolGroup, plot.Box.Side(0).OutlierMildSymbols)
                                        If plot.Legend.TLab(labelIndex).CustomFont = 0 Then
                                            ' In the symbol branch the default style, colour and
                                            ' layout come from TLab(0) rather than TLab(1).
                                            legendText = CType(plot.Legend.TLab(0).TxT.Clone, ChartStructures.TextLineStructure)
                                            Select Case plot.Legend.TLabColorSource
                                                Case 0
                                                    'Global color
                                                    legendText.Color = plot.Legend.TLab(0).TxT.Color
                                                Case 1
                                                    'Specific color of the symbol
                                                    lineFormat = LineRenderer.GetLineFormat(symbolGroup, connector.Line, plot.Box.Side(0).OutlierMildSymbols)
                                                    legendText.Color = ChartAxisHelpers.GetFillArgb(lineFormat.Fill)
                                                    legendText.Transparency = lineFormat.Transparency
                                            End Select
                                        Else
                                            legendText = CType(plot.Legend.TLab(labelIndex).TxT.Clone, ChartStructures.TextLineStructure)
                                        End If
                                        '*****************************************************************
                                        'If custom layout is on, the TLab(x).TxT layout is used
                                        '*****************************************************************
                                        If plot.Legend.TLab(labelIndex).CustomLayout = 0 Then
                                            ChartAxisHelpers.CopyTextLayout(plot.Legend.TLab(0).TxT, legendText)
                                        Else
                                            ' With CustomLayout set, the label's own layout is
                                            ' copied back into the text style.
                                            ChartAxisHelpers.CopyTextLayout(plot.Legend.TLab(labelIndex).TxT, legendText)
                                        End If
                                        ' Vertical alignment is zeroed after the layout copy, as
                                        ' for the line entries.
                                        legendText.VertAlign(legendText.LayType) = 0
                                        '*****************************************************************
                                        'Set the text depending on the label order
                                        '*****************************************************************
                                        Select Case plot.Legend.TLab(labelIndex).LabelOrder
                                            ' Same LabelOrder rule as the line-only groups: group
                                            ' then label, label then group, group only, or label
                                            ' only.
                                            Case 0
                                                'Group then the text in the TLab
                                                symGroupText0 = plot.Legend.GLab(symbolGroup).TxT.Text
                                                symJoinText0 = plot.Legend.TLab(labelIndex).CombiningText
                                                symTLabText0 = plot.Legend.TLab(labelIndex).TxT.Text
                                                legendText.Text = symGroupText0 & symJoinText0 & symTLabText0
                                            Case 1
                                                'TLab then group
                                                symGroupText1 = plot.Legend.GLab(symbolGroup).TxT.Text
                                                symJoinText1 = plot.Legend.TLab(labelIndex).CombiningText
                                                symTLabText1 = plot.Legend.TLab(labelIndex).TxT.Text
                                                legendText.Text = symTLabText1 & symJoinText1 & symGroupText1
                                            Case 2
                                                'Label is the group label
                                                symGroupText2 = plot.Legend.GLab(symbolGroup).TxT.Text
                                                legendText.Text = symGroupText2
                                            Case 3
                                                'Label is the TLab label
                                                symTLabText3 = plot.Legend.TLab(labelIndex).TxT.Text
                                                legendText.Text = symTLabText3
                                        End Select
                                        ' One entry per shown group, numbered in the same order in
                                        ' every pass.
                                        plot.Legend.EntryId = plot.Legend.EntryId + 1
                                        '*****************************************************************
                                        'First pass will be (1) sizing. Subsequent passes are (2 and 3)
                                        '*****************************************************************
                                        Select Case pass
                                            Case 1
                                                plot.Legend.NumEntries = plot.Legend.NumEntries + 1
                                                ' The title size is measured as for the line-only
                                                ' groups; only firstShown keeps it.
                                                If plot.Legend.TLab(labelIndex).CustomTitle = 1 Then
                                                    'Compute the size of the title
                                                    TextMeasurer.MeasureText(titleText, plot.Legend.TLab(labelIndex).TitleWidth, plot.Legend.TLab(labelIndex).TitleHeight, g)
                                                Else
                                                    plot.Legend.TLab(labelIndex).TitleWidth = 0
                                                    plot.Legend.TLab(labelIndex).TitleHeight = 0
                                                End If
                                                'Only the first group shown carries the title
                                                If symbolGroup = firstShown Then
                                                    titleHeight = plot.Legend.TLab(labelIndex).TitleHeight
                                                    titleWidth = plot.Legend.TLab(labelIndex).TitleWidth
                                                Else
                                                    titleHeight = 0
                                                    titleWidth = 0
                                                End If
                                                'Compute the text size
                                                TextMeasurer.MeasureText(legendText, plot.Legend.TLab(labelIndex).TWidth, plot.Legend.TLab(labelIndex).THeight, g)
                                                If plot.Legend.TLab(labelIndex).THeight > plot.Legend.MaxTHeight Then plot.Legend.MaxTHeight = plot.Legend.TLab(labelIndex).THeight
                                                textWidth = plot.Legend.TLab(labelIndex).TWidth
                                                textHeight = plot.Legend.TLab(labelIndex).THeight
                                                'Test if we use global or custom length
                                                If plot.Legend.TLab(labelIndex).CustomLength = 0 Then
                                                    ' Global length comes from TLab(0).Length here,
                                                    ' unless CustomLength is set.
                                                    plot.Legend.TLab(labelIndex).LineLength = plot.Legend.TLab(0).Length
                                                Else
                                                    plot.Legend.TLab(labelIndex).LineLength = plot.Legend.TLab(labelIndex).Length
                                                End If
                                                ' Width priority: the connector's group 0 width,
                                                ' then TLab(0).Width when TLabWidthSource is 1, then
                                                ' the label's own Width when CustomWidth is 1.
                                                plot.Legend.TLab(labelIndex).LineWidth = connector.Line.Group(0).Style.Width
                                                '*****************************************************************
                                                'Set if all line widths use global source (1) or individual (0)
                                                '*****************************************************************
                                                If plot.Legend.TLabWidthSource = 1 Then
                                                    plot.Legend.TLab(labelIndex).LineWidth = plot.Legend.TLab(0).Width
                                                End If
                                                'Test if using custom width
                                                If plot.Legend.TLab(labelIndex).CustomWidth = 1 Then plot.Legend.TLab(labelIndex).LineWidth = plot.Legend.TLab(labelIndex).Width
                                                'Global symbol size
                                                globalSymScale = CSng(plot.Legend.GLab(0).SymbolSize * 0.01)
                                                '*****************************************************************
                                                'Test if the symbol size is custom
                                                '*****************************************************************
                                                If plot.Legend.GLab(symbolGroup).CustomSize = 0 Then
                                                    ' SymbolSize is a percentage. GLab(0) sets the
                                                    ' global factor, and a group's own size applies on
                                                    ' top only when CustomSize is set; otherwise the
                                                    ' group factor is 1. Example: global 150 and custom
                                                    ' group 80 give 1.5 × 0.8 = 1.2.
                                                    groupSymScale = 1
                                                Else
                                                    groupSymScale = CSng(plot.Legend.GLab(symbolGroup).SymbolSize * 0.01)
                                                End If
                                                'Radius relative to the text height
                                                autoRadius = CSng(textHeight / 3.4 * globalSymScale * groupSymScale)
                                                '*****************************************************************
                                                'Select case on the symbol display options
                                                '*****************************************************************
                                                Select Case plot.Legend.GLabSymDisplayType
                                                    ' GLabSymDisplayType 0 keeps the symbol's own shape
                                                    ' and chooses between its stored size and a
                                                    ' text-based size. Type 1 uses the text-based radius
                                                    ' with a zero border. Type 2 gives radius 0 with a
                                                    ' zero border.
                                                    Case 0
                                                        '*****************************************************************
                                                        'Select case for using actual symbol size (0) or text based size (1)
                                                        '*****************************************************************
                                                        Select Case plot.Legend.GLabUseActualSymSize
                                                            ' Actual size: the stored radius is scaled by both
                                                            ' factors and by PcntSize as a percentage. Example:
                                                            ' radius 4, PcntSize 50, factors 1 and 1 give 2. A
                                                            ' PcntSize of zero or less falls back to
                                                            ' Tolerances.DefaultRadius times the factors.
                                                            Case 0
                                                                If symbol.PcntSize > 0 Then
                                                                    symbol.Radius = symbol.Radius * globalSymScale * groupSymScale * symbol.PcntSize * 0.01
                                                                Else
                                                                    symbol.Radius = Tolerances.DefaultRadius * globalSymScale * groupSymScale
                                                                End If
                                                                ' PcntSize is reset to 100 because the percentage is
                                                                ' now folded into Radius, so it is not applied twice
                                                                ' when drawing.
                                                                symbol.PcntSize = 100
                                                            Case 1
                                                                'The radius is given by the text label sizing
                                                                symbol.Radius = autoRadius
                                                                ' The text-based radius is textHeight / 3.4 times
                                                                ' both factors. Example: text 17 with factors 1 and
                                                                ' 1 gives 5.
                                                                symbol.PcntSize = 100
                                                        End Select
                                                    Case 1
                                                        'Switch to line
                                                        symbol.Shape.Value = -4
                                                        symbol.BorderWidth = 0
                                                        symbol.Radius = autoRadius
                                                        symbol.PcntSize = 100
                                                    Case 2
                                                        'Set to point
                                                        symbol.Shape.Value = -1
                                                        symbol.BorderWidth = 0
                                                        symbol.Radius = 0
                                                        symbol.PcntSize = 100
                                                End Select
                                                'Save the symbol radius
                                                plot.Legend.GLab(symbolGroup).SymRadiusTrend = symbol.Radius
                                            ' Pass 2 reloads sizes and restores the radius saved
                                            ' in pass 1. symbolHeight depends on it, so pass 2
                                            ' heights match pass 1.
                                            Case 2
                                                textWidth = plot.Legend.TLab(labelIndex).TWidth
                                                textHeight = plot.Legend.TLab(labelIndex).THeight
                                                If symbolGroup = firstShown Then
                                                    titleHeight = plot.Legend.TLab(labelIndex).TitleHeight
                                                    titleWidth = plot.Legend.TLab(labelIndex).TitleWidth
                                                Else
                                                    titleHeight = 0
                                                    titleWidth = 0
                                                End If
                                                ' The chosen width is written into this group's line
                                                ' settings.
                                                connector.Line.Group(symbolGroup).Style.Width = plot.Legend.TLab(labelIndex).LineWidth
                                                'Use the saved symbol radius
                                                symbol.Radius = plot.Legend.GLab(symbolGroup).SymRadiusTrend
                                                symbol.PcntSize = 100
                                            Case 3
                                                textWidth = plot.Legend.TLab(labelIndex).TWidth
                                                textHeight = plot.Legend.TLab(labelIndex).THeight
                                                If symbolGroup = firstShown Then
                                                    titleHeight = plot.Legend.TLab(labelIndex).TitleHeight
                                                    titleWidth = plot.Legend.TLab(labelIndex).TitleWidth
                                                Else
                                                    titleHeight = 0
                                                    titleWidth = 0
                                                End If
                                                'Use the saved symbol radius
                                                symbol.Radius = plot.Legend.GLab(symbolGroup).SymRadiusTrend
                                                ' The saved radius already includes PcntSize, so it
                                                ' is reset to 100 again.
                                                symbol.PcntSize = 100
                                                ' Shape changes from pass 1 are re-applied because
                                                ' the symbol was fetched again. Type 0 keeps the
                                                ' fetched shape, and type 2 keeps the radius 0 saved
                                                ' in pass 1.
                                                Select Case plot.Legend.GLabSymDisplayType
                                                    Case 1
                                                        'Switch to line
                                                        symbol.Shape.Value = -4
                                                        symbol.BorderWidth = 0
                                                    Case 2
                                                        'Set to point
                                                        symbol.Shape.Value = -1
                                                End Select
                                        End Select
                                        ' Line height uses the same 1.2 factor; symbol height is
                                        ' the larger of text height and 2.8 × radius.
                                        symHeightFactor = 1.2
                                        '*****************************************************************
                                        'Select Case for global spacing (0) and custom spacing (1)
                                        '*****************************************************************
                                        Select Case plot.Legend.VertSpacingType
                                            Case 0
                                                Select Case pass
                                                    Case 1
                                                        ' Example: text 17 with radius 5 gives a symbol
                                                        ' height of 17, while radius 8 gives 22.4. The line
                                                        ' height rule matches the line-only entries.
                                                        lineHeight = MathHelper.Larger(textHeight, plot.Legend.TLab(labelIndex).LineWidth * symHeightFactor)
                                                        symbolHeight = MathHelper.Larger(textHeight, symbol.Radius * 2.8)
                                                    Case 2, 3
                                                        lineHeight = MathHelper.Larger(plot.Legend.MaxBoxHeight, plot.Legend.TLab(labelIndex).LineWidth * symHeightFactor)
                                                        symbolHeight = MathHelper.Larger(textHeight, symbol.Radius * 2.8)
                                                End Select
                                            Case 1
                                                lineHeight = MathHelper.Larger(textHeight, plot.Legend.TLab(labelIndex).LineWidth * symHeightFactor)
                                                symbolHeight = MathHelper.Larger(textHeight, symbol.Radius * 2.8)
                                        End Select
                                        ' Half the symbol height is the smallest symbol column
                                        ' width a symbol entry gets.
                                        halfSymbol = symbolHeight * 0.5
                                        Select Case pass
                                            Case 1
                                                ' Pass 1 records VerticalSpace only on the last
                                                ' shown group's entry, as for the line-only groups.
                                                symLineLength1 = plot.Legend.TLab(labelIndex).LineLength
                                                'Take the max of the line length and the symbol
                                                symEntryWidth1 = MathHelper.Larger(symLineLength1, halfSymbol)
                                                If plot.Legend.TLab(labelIndex).ShowVertSpace <> 0 Then
                                                    If symbolGroup = lastShown Then plot.Legend.Entry(plot.Legend.EntryId).VerticalSpace = plot.Legend.TLab(labelIndex).VerticalSpace
                                                End If
                                            Case 2
                                                symLineLength2 = plot.Legend.TLab(labelIndex).LineLength
                                                symEntryWidth2 = MathHelper.Larger(symLineLength2, halfSymbol)
                                                plot.Legend.Entry(plot.Legend.EntryId).Height = plot.Legend.VertPosition
                                                plot.Legend.Entry(plot.Legend.EntryId).TitleHeight = titleHeight
                                                plot.Legend.Entry(plot.Legend.EntryId).TitleWidth = titleWidth
                                                plot.Legend.Entry(plot.Legend.EntryId).WidthText = textWidth
                                                ' This width is what pass 3 reads back as the
                                                ' entry's symbol width.
                                                plot.Legend.Entry(plot.Legend.EntryId).WidthSymbol = symEntryWidth2
                                                If plot.Legend.TLab(labelIndex).ShowVertSpace <> 0 Then
                                                    If symbolGroup = lastShown Then
                                                        ' VerticalSpace is again kept only on the last shown
                                                        ' group's entry.
                                                        plot.Legend.Entry(plot.Legend.EntryId).VerticalSpace = plot.Legend.TLab(labelIndex).VerticalSpace
                                                    End If
                                                End If
                                            Case 3
                                                'Set the group values in the line structure
                                                connector.Line.Group(symbolGroup).Style.Width = plot.Legend.TLab(labelIndex).LineWidth
                                                connector.Line.Group(0).Style.Width = plot.Legend.TLab(labelIndex).LineWidth
                                                ' The drawn segment uses the stored line length, not
                                                ' the wider symbol column width.
                                                symLineLength3 = plot.Legend.TLab(labelIndex).LineLength
                                                'Take the max of the line and the symbol height
                                                symMaxHeight = MathHelper.Larger(lineHeight, symbolHeight)
                                                ' Horizontal legends use the entry's MaxHeight.
                                                ' Vertical legends use the symbol height as the row,
                                                ' not the line height.
                                                If plot.Legend.Orientation = 1 Then
                                                    'Horizontally drawn. Use the entry's max height
                                                    symRowHeight = plot.Legend.Entry(plot.Legend.EntryId).MaxHeight
                                                Else
                                                    symRowHeight = symbolHeight
                                                End If
                                                ' Same top offset as the other entries; the terms
                                                ' are only added in a different order.
                                                symTop = plot.Legend.Top + plot.Legend.MarginInside(2) + plot.Legend.SpacingBefore + plot.Legend.THeightTitle + plot.Legend.Entry(plot.Legend.EntryId).Vert
                                                ' The title is drawn only above the first shown
                                                ' group, as in the line-only branch.
                                                If plot.Legend.TLab(labelIndex).CustomTitle = 1 AndAlso symbolGroup = firstShown Then
                                                    symTitleWidth = plot.Legend.Entry(plot.Legend.EntryId).WidthEntry
                                                    symTitleLeft = plot.Legend.Left + plot.Legend.MarginInside(0) + plot.Legend.Entry(plot.Legend.EntryId).HortSymbol
                                                    AxisRangeCalculator.DrawText(titleText, symTitleWidth, titleHeight, symTitleLeft, symTop, 1, g)
                                                    '*****************************************************************
                                                    'Test for orientation. 0 = vertical; 1 = horizontal
                                                    '*****************************************************************
                                                    If plot.Legend.Orientation = 0 Then
                                                        ' In vertical legends the titled entry moves down by
                                                        ' the title height.
                                                        symTop = symTop + titleHeight
                                                    End If
                                                End If
                                                If plot.Legend.Orientation = 1 Then
                                                    ' In horizontal legends every symbol entry moves
                                                    ' down by MaxTitleHeight so the row stays level.
                                                    symTop = symTop + plot.Legend.Entry(plot.Legend.EntryId).MaxTitleHeight
                                                End If
                                                ' Line and symbol centre sit at the row height
                                                ' divided by 2.1, just above mid-row, rounded to
                                                ' Int32. Custom spacing uses the row alone: row 21
                                                ' gives 10. Global spacing uses the larger of line
                                                ' height and row: 18 and 17 give 18 / 2.1 ≈ 8.57,
                                                ' which rounds to 9.
                                                Select Case plot.Legend.VertSpacingType
                                                    Case 1
                                                        centerOffset = symRowHeight / 2.1
                                                    Case 0
                                                        centerOffset = MathHelper.Larger(lineHeight, symRowHeight) / 2.1
                                                End Select
                                                ' The segment is horizontal at the centre height,
                                                ' and the symbol is drawn on the same y.
                                                symLineY = symTop + centerOffset
                                                symLineYEnd = symLineY
                                                '*****************************************************************
                                                'Center the line horizontally in the symbol space
                                                '*****************************************************************
                                                symLineLeft = plot.Legend.Left + plot.Legend.MarginInside(0) + plot.Legend.Entry(plot.Legend.EntryId).HortSymbol
                                                ' The segment is centred in SymbolSpace using the
                                                ' stored line length. Example: SymbolSpace 40 and
                                                ' length 20 start it 10 in.
                                                symLineLeft = symLineLeft + (plot.Legend.Entry(plot.Legend.EntryId).SymbolSpace - symLineLength3) / 2
                                                symLineRight = symLineLeft + symLineLength3
                                                ' The line is drawn before the text and the symbol,
                                                ' so the symbol is painted over the line's middle.
                                                ChartAxisHelpers.DrawLineSegment(0, symLineLeft, symLineY, symLineRight, symLineYEnd, connector.Line, g)
                                                'Set the text string and draw it
                                                symTextLeft = plot.Legend.Left + plot.Legend.MarginInside(0) + plot.Legend.Entry(plot.Legend.EntryId).HortText
                                                '*****************************************************************
                                                'Test for entry height here
                                                '*****************************************************************
                                                If textHeight < plot.Legend.MaxTHeight Then
                                                    ' Same 15% rightward nudge for text shorter than
                                                    ' MaxTHeight.
                                                    symHeightDiff = Abs(plot.Legend.MaxTHeight - textHeight)
                                                    symTextLeft = symTextLeft + symHeightDiff * 0.15
                                                End If
                                                ' The text is first centred in the symbol row.
                                                symTextTop = symTop + Abs(symRowHeight - textHeight) / 2
                                                '*****************************************************************
                                                'Test if the text is smaller than the legend box
                                                '*****************************************************************
                                                If textHeight < symMaxHeight Then
                                                    ' When the line or symbol is taller than the text,
                                                    ' the text moves down by a further half of the gap.
                                                    ' Example: line height 20 and text 17 add 1.5.
                                                    symExtraHeight = Abs(symMaxHeight - textHeight)
                                                    symTextTop = symTextTop + symExtraHeight * 0.5
                                                End If
                                                ' The text box height passed here is lineHeight.
                                                AxisRangeCalculator.DrawText(legendText, textWidth, lineHeight, symTextLeft, symTextTop, 1, g)
                                                '*****************************************************************
                                                'Draw the symbol in the middle of the symbol space
                                                '*****************************************************************
                                                symbolX = plot.Legend.Left + plot.Legend.MarginInside(0) + plot.Legend.Entry(plot.Legend.EntryId).HortSymbol + plot.Legend.Entry(plot.Legend.EntryId).SymbolSpace / 2
                                                ' The symbol is centred horizontally in SymbolSpace
                                                ' and vertically on the line. Example: symbol column
                                                ' starting at 60 with SymbolSpace 40 puts the centre
                                                ' at x 80.
                                                symbolY = symLineY
                                                ' Drawn last with the radius and shape settled for
                                                ' this pass.
                                                LineRenderer.DrawSymbol(symbol, symbolX, symbolY, g)
                                        End Select
                                        '*****************************************************************
                                        'Select case for global spacing (0) and custom spacing (1)
                                        '*****************************************************************
                                        Select Case plot.Legend.VertSpacingType
                                            ' The position advances by the larger of line and
                                            ' symbol height, or by MaxBoxHeight in later passes
                                            ' under global spacing.
                                            Case 0
                                                Select Case pass
                                                    Case 1
                                                        'Increment the position by line height
                                                        plot.Legend.VertPosition = plot.Legend.VertPosition + MathHelper.Larger(lineHeight, symbolHeight)
                                                    Case 2, 3
                                                        plot.Legend.VertPosition = plot.Legend.VertPosition + plot.Legend.MaxBoxHeight
                                                End Select
                                            Case 1
                                                plot.Legend.VertPosition = plot.Legend.VertPosition + MathHelper.Larger(lineHeight, symbolHeight)
                                        End Select
                                        '*****************************************************************
                                        'Increment the position by spacing before and after
                                        '*****************************************************************
                                        plot.Legend.VertPosition = plot.Legend.VertPosition + (plot.Legend.SpacingBefore + plot.Legend.SpacingAfter)
                                        If plot.Legend.Orientation = 0 Then
                                            'Add a blank line after the last group of the label
                                            If Not (plot.Legend.TLab(labelIndex).ShowVertSpace = 0) And symbolGroup = lastShown Then
                                                ' The gap after the label's group run is added only
                                                ' for the last shown group, in vertical legends.
                                                plot.Legend.VertPosition = plot.Legend.VertPosition + plot.Legend.TLab(labelIndex).VerticalSpace
                                            End If
                                        End If
                                        Select Case pass
                                            Case 1
                                                ' Both line height and symbol height can raise
                                                ' MaxBoxHeight, so rows with large symbols set the
                                                ' shared row height used under global spacing.
                                                If lineHeight > plot.Legend.MaxBoxHeight Then plot.Legend.MaxBoxHeight = lineHeight
                                                If symbolHeight > plot.Legend.MaxBoxHeight Then plot.Legend.MaxBoxHeight = symbolHeight
                                            Case 2
                                                If lineHeight > plot.Legend.MaxBoxHeight Then plot.Legend.MaxBoxHeight = lineHeight
                                                If symbolHeight > plot.Legend.MaxBoxHeight Then plot.Legend.MaxBoxHeight = symbolHeight
                                                ' Converts the starting position into this symbol
                                                ' entry's height, the same way as for the other
                                                ' entries.
                                                plot.Legend.Entry(plot.Legend.EntryId).Height = plot.Legend.VertPosition - plot.Legend.Entry(plot.Legend.EntryId).Height
                                        End Select
                                    End If
                                Next
                        End Select
                End Select
            End If
        Next
        '*****************************************************************
        'End routine
        '*****************************************************************
    End Sub
End Module
End Namespace

' Measures, arranges and draws the line entries of a chart legend. The three label drawers make
' one DrawLegendEntry call per visible entry, and each call ends in LayoutLineEntry, which is run
' once for each of passes 1, 2 and 3. Pass 2 stores each entry's sizes in legend.Entry.
' LayoutLegendByEntries (rows) or LayoutLegendByColumns turns those sizes into the Vert,
' HortSymbol, HortText and SymbolSpace values that pass 3 reads, so a layout routine must run
' between passes 2 and 3. Across calls the passes share legend.EntryId, VertPosition,
' MaxBoxHeight, MaxTHeight and NumEntries. UpdateLegendVisibility decides whether the legend is
' shown at all, and CountActiveLines counts the vertical labels that will produce an entry.
Option Strict Off
Option Explicit On

Imports System.Math

Namespace Charting
Partial Module LegendLayout

    '***** Places entries row by row, wrapping on width, column count or section *****
    Public Sub LayoutLegendByEntries(ByVal extraColumns As Integer, ByRef availableWidth As Integer, ByRef legend As ChartStructures.LegendType, ByRef layout As ChartStructures.LegendTempType)

        Dim colInRow As Integer
        Dim rowStart As Integer = 0
        Dim vertPos As Single
        Dim rowHeight As Single
        Dim maxWidth As Single
        Dim vertTitle As Single
        Dim rowTitleHeight As Single
        Dim usableWidth As Single
        Dim rowCount As Integer
        Dim rowWidth As Single
        Dim entryInSection As Integer
        Dim section As Integer
        Dim entryWidth As Single
        Dim newRow As Boolean
        Dim titleEnd As Single
        Dim symbolWidth As Single
        Dim reason As Integer

        ' With no fixed column count, layout.NumColumns is set to 4, but the wrapping below checks
        ' legend.NumColumns, so rows then break only on section ends or on width. Otherwise the
        ' count is the requested columns plus extraColumns, capped at the number of entries.
        If legend.NumColumns = 0 Then
            layout.NumColumns = 4
        Else
            layout.NumColumns = MathHelper.MinValue(legend.NumColumns + extraColumns, legend.NumEntries)
        End If
        layout.NumSections = 0
        ' Sized one past the legend's section count so there is room for the compacted, 1-based
        ' list built next.
        ReDim layout.SectionCount(legend.NumSections + 1)

        ' Drops empty sections and renumbers the rest from 1. For example, legend counts 0, 3, 0,
        ' 2 for sections 0 to 3 give layout.SectionCount(1)=3, layout.SectionCount(2)=2 and
        ' NumSections=2.
        For k As Integer = 0 To legend.NumSections
            If legend.SectionCount(k) > 0 Then
                layout.NumSections = layout.NumSections + 1
                layout.SectionCount(layout.NumSections) = legend.SectionCount(k)
            End If
        Next k

        ReDim layout.MaxSymWidth(legend.NumEntries)
        ReDim layout.MaxTextWidth(legend.NumEntries)
        ReDim layout.CumHort(legend.NumEntries)
        ReDim layout.MaxColHeight(legend.NumEntries)

        ' Usable row width is the available width minus the inner and outer left and right
        ' margins. It is never narrower than the legend title, so a title wider than the space
        ' still sets the limit.
        usableWidth = availableWidth - legend.MarginInside(1) - legend.MarginInside(0) - legend.Margin(0) - legend.Margin(1)
        usableWidth = MathHelper.Larger(usableWidth, legend.TWidthTitle)
        maxWidth = legend.TWidthTitle
        rowWidth = 0
        rowCount = 0
        rowHeight = 0
        vertPos = 0
        rowTitleHeight = 0
        vertTitle = 0
        ' Height starts with the inner top and bottom margins plus the title. The row heights are
        ' added as each row closes.
        legend.Height = CInt(legend.MarginInside(3) + legend.MarginInside(2) + legend.THeightTitle)
        entryInSection = 0
        section = 1
        colInRow = 0

        For entry As Integer = 1 To legend.NumEntries
            symbolWidth = legend.Entry(entry).WidthSymbol + legend.MarginInsideBetweenSymText
            entryWidth = symbolWidth + legend.Entry(entry).WidthText + legend.Entry(entry).VerticalSpace
            entryInSection = entryInSection + 1
            colInRow = colInRow + 1
            newRow = False
            reason = 0
            ' Wrap reasons are tested in priority order. Running past the current section's count
            ' comes first, then a fixed column count, then width overflow, and last the very first
            ' entry. When a fixed column count is set, width is never checked.
            If entryInSection > layout.SectionCount(section) Then
                section = section + 1
                entryInSection = 1
                newRow = True
                reason = 1
            ElseIf legend.NumColumns > 0 Then
                If colInRow > legend.NumColumns Then
                    newRow = True
                End If
                reason = 2
            ElseIf rowWidth + entryWidth > usableWidth Then
                newRow = True
                reason = 3
            ElseIf entry = 1 Then
                reason = 4
                newRow = True
            End If

            ' Closing a row moves the next row down by the finished row's tallest entry height and
            ' tallest title height. At entry 1 both are still 0, so nothing is added.
            If newRow Then
                vertPos = vertPos + rowHeight
                vertTitle = vertTitle + rowTitleHeight
                ' The extra section gap goes only between sections, never above the first row.
                If entry > 1 AndAlso reason = 1 Then
                    vertPos = vertPos + legend.MarginBetweenRowSections
                    legend.Height = legend.Height + legend.MarginBetweenRowSections
                End If
                legend.Height = CInt(legend.Height + (rowHeight + rowTitleHeight))
                ' rowStart marks the first entry of the open row, so the loop below can restamp
                ' all of its entries.
                rowStart = entry
                rowCount = rowCount + 1
                rowHeight = legend.Entry(entry).Height
                rowTitleHeight = legend.Entry(entry).TitleHeight
                rowWidth = 0
                colInRow = 1
            End If

            If legend.Entry(entry).Height > rowHeight Then
                rowHeight = legend.Entry(entry).Height
            End If
            If legend.Entry(entry).TitleHeight > rowTitleHeight Then
                rowTitleHeight = legend.Entry(entry).TitleHeight
            End If

            ' A later entry can raise the row's height, so every entry already placed in this row
            ' gets the current Vert and the row-wide maxima again. Pass 3 then centres all of them
            ' on the same row height and title offset.
            For k As Integer = rowStart To entry
                legend.Entry(k).Vert = vertPos + vertTitle
                legend.Entry(k).MaxHeight = rowHeight
                legend.Entry(k).MaxTitleHeight = rowTitleHeight
            Next k

            ' Each entry's VerticalSpace is already part of its entryWidth, so only the column
            ' margin is added between entries in a row. A new row starts from zero.
            If colInRow > 1 Then
                rowWidth = rowWidth + legend.MarginInsideBetweenColumns
            End If
            ' Example: with a column margin of 6 and a first entry 50 wide, the second entry's
            ' symbol starts at 56. Its text then starts 56 plus the symbol width plus the
            ' symbol-to-text gap.
            legend.Entry(entry).HortSymbol = rowWidth
            legend.Entry(entry).SymbolSpace = legend.Entry(entry).WidthSymbol
            legend.Entry(entry).HortText = rowWidth + symbolWidth
            titleEnd = legend.Entry(entry).TitleWidth + rowWidth
            rowWidth = rowWidth + entryWidth
            If rowWidth > maxWidth Then
                maxWidth = rowWidth
            End If
            ' A title longer than its entry can stick out past the row, so the legend width also
            ' covers the title's right end.
            If titleEnd > maxWidth Then
                maxWidth = titleEnd
            End If
        Next entry

        ' The last row is never closed by a new-row step, so its height is added here.
        legend.Height = CInt(legend.Height + (rowHeight + rowTitleHeight))
        legend.Width = CInt(maxWidth + legend.MarginInside(1) + legend.MarginInside(0))

    End Sub

    '***** Places entries column by column *****
    Public Sub LayoutLegendByColumns(ByVal extraColumns As Integer, ByRef legend As ChartStructures.LegendType, ByRef layout As ChartStructures.LegendTempType)

        Dim entryIndex As Integer
        Dim prevIndex As Integer
        Dim colWidth As Single

        ' Columns are the requested count plus extraColumns, capped at the number of entries. For
        ' example, 3 requested, 1 extra and 2 entries give 2 columns.
        layout.NumColumns = MathHelper.MinValue(legend.NumColumns + extraColumns, legend.NumEntries)
        layout.NumSections = 0
        ReDim layout.SectionCount(legend.NumSections + 1)

        For k As Integer = 0 To legend.NumSections
            If legend.SectionCount(k) > 0 Then
                layout.NumSections = layout.NumSections + 1
                layout.SectionCount(layout.NumSections) = legend.SectionCount(k)
            End If
        Next k

        ' The result is read below as the number of entries in each column, and entries are dealt
        ' into columns in order.
        Call AxisGeometry.DistributeRows(layout.NumColumns, layout.NumSections, layout.SectionCount, layout.RowsThisColumn)

        ReDim layout.MaxTitleWidth(layout.NumColumns)
        ReDim layout.MaxSymWidth(layout.NumColumns)
        ReDim layout.MaxTextWidth(layout.NumColumns)
        ReDim layout.CumHort(layout.NumColumns)
        ReDim layout.MaxColHeight(layout.NumColumns)

        ' MaxRows takes the first column's row count. With no columns it is 0, and the loops below
        ' do nothing.
        If layout.NumColumns >= 1 Then
            layout.MaxRows = layout.RowsThisColumn(1)
            legend.Entry(1).Vert = 0
        Else
            layout.MaxRows = 0
        End If

        entryIndex = 0
        ' Entries are taken column by column in index order. Each row sits below the previous
        ' entry's height plus its title height; for example, Vert 0, Height 18 and TitleHeight 12
        ' put the next entry at 30.
        For col As Integer = 1 To layout.NumColumns
            layout.CumHort(col) = 0
            For row As Integer = 1 To layout.RowsThisColumn(col)
                entryIndex = entryIndex + 1
                prevIndex = entryIndex - 1
                If row = 1 Then
                    legend.Entry(entryIndex).Vert = 0
                Else
                    legend.Entry(entryIndex).Vert = legend.Entry(prevIndex).Vert + legend.Entry(prevIndex).Height + legend.Entry(prevIndex).TitleHeight
                End If
                ' Column maxima for title, symbol and text widths start at zero from the ReDim
                ' above, so any entry width wins on the first row.
                If layout.MaxTitleWidth(col) < legend.Entry(entryIndex).TitleWidth Then
                    layout.MaxTitleWidth(col) = legend.Entry(entryIndex).TitleWidth
                End If
                If layout.MaxSymWidth(col) < legend.Entry(entryIndex).WidthSymbol Then
                    layout.MaxSymWidth(col) = legend.Entry(entryIndex).WidthSymbol
                End If
                If layout.MaxTextWidth(col) < legend.Entry(entryIndex).WidthText Then
                    layout.MaxTextWidth(col) = legend.Entry(entryIndex).WidthText
                End If
                ' Each row after the first adds the title height of the entry before it. The
                ' column's own last title height is added after the loop.
                layout.MaxColHeight(col) += legend.Entry(entryIndex).Height + If(row = 1, 0, legend.Entry(prevIndex).TitleHeight)
            Next row
            ' Adds the title height of the column's last entry, which the row loop has not yet
            ' counted.
            layout.MaxColHeight(col) += legend.Entry(entryIndex).TitleHeight
        Next col

        ' A column is as wide as its widest symbol plus its widest text plus the symbol-to-text
        ' gap, but at least as wide as its widest title.
        For col As Integer = 1 To layout.NumColumns
            colWidth = layout.MaxSymWidth(col) + layout.MaxTextWidth(col) + legend.MarginInsideBetweenSymText
            colWidth = MathHelper.Larger(colWidth, layout.MaxTitleWidth(col))
            If layout.CumHort(col) < colWidth Then
                layout.CumHort(col) = colWidth
            End If
        Next col

        ' Turns the widths into running right edges, with a column gap after every column but the
        ' last. CumHort(0) stays 0, so column 1 starts at 0. Widths 40 and 50 with a gap of 6 give
        ' 46 and 96.
        For col As Integer = 1 To layout.NumColumns
            layout.CumHort(col) += layout.CumHort(col - 1)
            If col < layout.NumColumns Then
                layout.CumHort(col) += legend.MarginInsideBetweenColumns
            End If
        Next col

        layout.MaxHeight = 0
        For col As Integer = 1 To layout.NumColumns
            If layout.MaxHeight < layout.MaxColHeight(col) Then
                layout.MaxHeight = CInt(layout.MaxColHeight(col))
            End If
        Next col

        ' Runs the same column-major order again now that the column edges are known. SymbolSpace
        ' is the column's widest symbol, so pass 3 centres shorter line samples within it.
        entryIndex = 0
        For col As Integer = 1 To layout.NumColumns
            For row As Integer = 1 To layout.RowsThisColumn(col)
                entryIndex = entryIndex + 1
                With legend.Entry(entryIndex)
                    .SymbolSpace = layout.MaxSymWidth(col)
                    .HortSymbol = layout.CumHort(col - 1)
                    .HortText = .HortSymbol + .SymbolSpace + legend.MarginInsideBetweenSymText
                    ' WidthEntry holds the column's right edge, and pass 3 passes it as the width
                    ' when drawing an entry's title.
                    .WidthEntry = layout.CumHort(col)
                End With
            Next row
        Next col

        ' Width is the wider of the title and the last column's right edge, plus the inner left
        ' and right margins.
        legend.Width = CInt(MathHelper.Larger(legend.TWidthTitle, layout.CumHort(layout.NumColumns)) + legend.MarginInside(1) + legend.MarginInside(0))
        legend.Height = CInt(legend.MarginInside(3) + legend.MarginInside(2) + legend.THeightTitle + layout.MaxHeight)

    End Sub

    Public Sub UpdateLegendVisibility(ByVal numberOfGroups As Integer, ByVal forceShow As Boolean, ByRef legend As ChartStructures.LegendType)

        ' Starts hidden and then turns the legend on at the first condition that holds. The order
        ' is: groups (always, or only when there is more than one group), then forceShow, then any
        ' shown vertical label, then any shown line label. An inactive legend stays hidden.
        legend.ShowLegend = 0
        legend.ShowGroupsInLegend = False
        If legend.Active <> 0 Then
            If legend.ShowGroups <> 0 Then
                If legend.ActiveOnlyIfMultiGroups = 0 Then
                    legend.ShowLegend = 1
                    legend.ShowGroupsInLegend = True
                    Exit Sub
                End If
                If numberOfGroups > 1 Then
                    legend.ShowLegend = 1
                    legend.ShowGroupsInLegend = True
                    Exit Sub
                End If
            End If
            ' Reached when group display is off, or when it needs several groups and there is only
            ' one; group labels then stay off.
            If forceShow Then
                legend.ShowLegend = 1
                Exit Sub
            End If
            For i As Integer = 1 To legend.NumVLab
                If legend.VLab(i).Show <> 0 Then
                    legend.ShowLegend = 1
                    Exit Sub
                End If
            Next i
            For j As Integer = 1 To legend.NumSLab
                If legend.SLab(j).Show <> 0 Then
                    legend.ShowLegend = 1
                    Exit Sub
                End If
            Next j
        End If

    End Sub

    ''' <summary>
    ''' Adds to the caller's count without resetting it. The first numActiveLines vertical labels
    ''' depend on activeLines and the rest on extraLines, mapped from numActiveLines+1 onward. The
    ''' test matches DrawVerticalLabels, so the count equals the entries it draws.
    ''' </summary>
    Public Sub CountActiveLines(ByRef count As Integer, ByRef numActiveLines As Integer, ByRef legend As ChartStructures.LegendType, ByRef extraLines() As ChartStructures.ExtraLineStructure, ByRef activeLines() As ChartStructures.ActiveLineStructure)

        Dim isActive As Integer
        Dim isValid As Integer

        For k As Integer = 1 To legend.NumVLab
            With legend.VLab(k)
                isActive = 0
                If k <= numActiveLines Then
                    isValid = 0
                    With activeLines(k)
                        If IsNumeric(.X1) And IsNumeric(.X2) And IsNumeric(.Y1) And IsNumeric(.Y2) Then
                            isValid = 1
                        End If
                        ' An active line counts only when all four coordinates are numeric.
                        ' Multiplying by 0 or 1 turns the Active flag off when any coordinate is
                        ' not.
                        isActive = .Active * isValid
                    End With
                Else
                    isActive = extraLines(k - numActiveLines).Active
                End If
                If .Show <> 0 And isActive <> 0 Then
                    count = count + 1
                End If
            End With
        Next k

    End Sub

    '***** Vertical line labels *****
    Public Sub DrawVerticalLabels(ByVal position As Integer, ByRef numActiveLines As Integer, ByRef legend As ChartStructures.LegendType, ByRef extraLines() As ChartStructures.ExtraLineStructure, ByRef activeLines() As ChartStructures.ActiveLineStructure, ByRef gr As System.Drawing.Graphics)

        Dim counter As Integer = 0
        Dim isActive As Integer
        Dim isValid As Integer
        Dim lineFormat As ChartStructures.LineStructure
        Dim labelText As String

        For k As Integer = 1 To legend.NumVLab
            ' The counter is reset for each label and passed by reference as the column tracker
            ' that StartNewColumn uses in pass 1.
            counter = 0
            With legend.VLab(k)
                isActive = 0
                If k <= numActiveLines Then
                    isValid = 0
                    With activeLines(k)
                        If IsNumeric(.X1) And IsNumeric(.X2) And IsNumeric(.Y1) And IsNumeric(.Y2) Then
                            isValid = 1
                        End If
                        isActive = .Active * isValid
                    End With
                Else
                    isActive = extraLines(k - numActiveLines).Active
                End If
                If .Show <> 0 And isActive <> 0 Then
                    If k <= numActiveLines Then
                        lineFormat = LineRenderer.GetLineFormat(activeLines(k).Line)
                    Else
                        ' Extra lines take their format from a clone of their Line, while active
                        ' lines get theirs from LineRenderer.GetLineFormat.
                        lineFormat = CType(extraLines(k - numActiveLines).Line.Clone, ChartStructures.LineStructure)
                    End If
                    labelText = legend.VLab(k).TxT.Text
                    ' Kind 2 makes LayoutLineEntry read the VLab settings. One entry per label
                    ' means it is both first and last.
                    Call DrawLegendEntry(2, position, k, counter, labelText, True, True, legend, lineFormat, gr)
                End If
            End With
        Next k

    End Sub

    '***** Line labels, optionally by group *****
    Friend Sub DrawTextLabels(ByVal position As Integer, ByVal numberOfGroups As Integer, ByRef lines() As ChartStructures.LineType, ByRef lineGroups As ChartStructures.LineGroupsStructure, ByRef legend As ChartStructures.LegendType, ByRef gr As System.Drawing.Graphics)

        Dim counter As Integer = 0
        Dim lineFormat As ChartStructures.LineStructure
        Dim labelText As String
        Dim firstGroup As Integer
        Dim lastGroup As Integer
        Dim group As Integer
        Dim groupFormat As ChartStructures.LineStructure
        Dim groupText As String
        Dim combiningText As String
        Dim titleText As String
        Dim entryText As String

        For k As Integer = 1 To legend.NumTLab
            counter = 0
            With legend.TLab(k)
                If .Show <> 0 And lines(k).Active <> 0 Then
                    ' ShowByGroups 0 draws one entry per label in group 1's format, forcing a
                    ' black fill when several groups exist. Value 1 draws one entry per shown
                    ' group.
                    Select Case .ShowByGroups
                        Case 0
                            lineFormat = LineRenderer.GetLineFormat(1, lines(k).Line, lineGroups)
                            If numberOfGroups > 1 Then
                                lineFormat.Fill.Initialize(System.Drawing.Color.Black)
                            End If
                            labelText = legend.TLab(k).TxT.Text
                            Call DrawLegendEntry(1, position, k, counter, labelText, True, True, legend, lineFormat, gr)
                        Case 1
                            ' The last and first shown groups are found in GroupOrder. Only they
                            ' receive isFirst (title and column break) and isLast (trailing
                            ' vertical space), so a label's group entries stay together.
                            lastGroup = 0
                            For g As Integer = 1 To numberOfGroups
                                group = legend.GroupOrder(g)
                                If legend.GLab(group).Show <> 0 Then
                                    lastGroup = group
                                End If
                            Next g

                            firstGroup = 0
                            For g As Integer = 1 To numberOfGroups
                                group = legend.GroupOrder(g)
                                If legend.GLab(group).Show <> 0 Then
                                    firstGroup = group
                                    Exit For
                                End If
                            Next g

                            counter = 0
                            ' Walks GroupOrder over all group labels but skips groups beyond
                            ' numberOfGroups, so firstGroup and lastGroup cover the same groups
                            ' that are drawn.
                            For g As Integer = 1 To legend.NumGLab
                                group = legend.GroupOrder(g)
                                If legend.GLab(group).Show <> 0 And group <= numberOfGroups Then
                                    groupFormat = LineRenderer.GetLineFormat(group, lines(k).Line, lineGroups)
                                    If legend.GLab(group).CustomLabel = 0 Then
                                        groupText = lineGroups.Group(group).Text
                                    Else
                                        groupText = legend.GLab(group).TxT.Text
                                    End If
                                    ' LabelOrder 0 gives group, joining text, title; 1 gives
                                    ' title, joining text, group; 2 gives the group text alone; 3
                                    ' gives the title alone.
                                    Select Case legend.TLab(k).LabelOrder
                                        Case 0
                                            combiningText = legend.TLab(k).CombiningText
                                            titleText = legend.TLab(k).TxT.Text
                                            entryText = groupText & combiningText & titleText
                                        Case 1
                                            combiningText = legend.TLab(k).CombiningText
                                            titleText = legend.TLab(k).TxT.Text
                                            entryText = titleText & combiningText & groupText
                                        Case 2
                                            entryText = groupText
                                        Case 3
                                            titleText = legend.TLab(k).TxT.Text
                                            entryText = titleText
                                    End Select
                                    Call DrawLegendEntry(1, position, k, counter, entryText, group = firstGroup, group = lastGroup, legend, groupFormat, gr)
                                End If
                            Next g
                    End Select
                End If
            End With
        Next k

    End Sub

    '***** Symbol labels, optionally by group *****
    Friend Sub DrawSymbolLabels(ByVal position As Integer, ByVal numberOfGroups As Integer, ByRef lines() As ChartStructures.LineType, ByRef symbolGroups As ChartStructures.SymbolGroupsStructure, ByRef legend As ChartStructures.LegendType, ByRef gr As System.Drawing.Graphics)

        Dim counter As Integer = 0
        Dim lineFormat As ChartStructures.LineStructure
        Dim labelText As String
        Dim firstGroup As Integer
        Dim lastGroup As Integer
        Dim groupLimit As Integer
        Dim group As Integer
        Dim groupFormat As ChartStructures.LineStructure
        Dim groupSymbol As ChartStructures.SymbolStructure
        Dim groupText As String
        Dim combiningText As String
        Dim titleText As String
        Dim entryText As String

        For k As Integer = 1 To legend.NumTLab
            counter = 0
            With legend.TLab(k)
                If .Show <> 0 And lines(k).Active <> 0 Then
                    Select Case .ShowByGroups
                        Case 0
                            lineFormat = LineRenderer.GetLineFormat(1, lines(k).Line, symbolGroups)
                            If numberOfGroups > 1 Then
                                lineFormat.Fill.Initialize(System.Drawing.Color.Black)
                            End If
                            labelText = legend.TLab(k).TxT.Text
                            Call DrawLegendEntry(1, position, k, counter, labelText, True, True, legend, lineFormat, gr)
                        Case 1
                            lastGroup = 0
                            ' Limits the group scan for first and last by the report's maximum
                            ' group setting. A group must also have ShowGroup set, unlike the
                            ' line-label version.
                            groupLimit = MathHelper.BoundValue(numberOfGroups, ReportSettings.MaxGroups)
                            For g As Integer = 1 To groupLimit
                                group = legend.GroupOrder(g)
                                If legend.GLab(group).Show <> 0 And legend.GLab(group).ShowGroup Then
                                    lastGroup = group
                                End If
                            Next g

                            firstGroup = 0
                            For g As Integer = 1 To groupLimit
                                group = legend.GroupOrder(g)
                                If legend.GLab(group).Show <> 0 And legend.GLab(group).ShowGroup Then
                                    firstGroup = group
                                    Exit For
                                End If
                            Next g

                            counter = 0
                            For g As Integer = 1 To legend.NumGLab
                                group = legend.GroupOrder(g)
                                If legend.GLab(group).Show <> 0 And legend.GLab(group).ShowGroup And group <= numberOfGroups Then
                                    groupFormat = LineRenderer.GetLineFormat(group, lines(k).Line, symbolGroups)
                                    ' Each group's current symbol goes to the symbol overload,
                                    ' which draws it on the line sample and lets it raise the
                                    ' entry height.
                                    groupSymbol = LineRenderer.GetCurrentSymbol(group, symbolGroups)
                                    If legend.GLab(group).CustomLabel = 0 Then
                                        groupText = symbolGroups.Group(group).Text
                                    Else
                                        groupText = legend.GLab(group).TxT.Text
                                    End If
                                    Select Case legend.TLab(k).LabelOrder
                                        Case 0
                                            combiningText = legend.TLab(k).CombiningText
                                            titleText = legend.TLab(k).TxT.Text
                                            entryText = groupText & combiningText & titleText
                                        Case 1
                                            combiningText = legend.TLab(k).CombiningText
                                            titleText = legend.TLab(k).TxT.Text
                                            entryText = titleText & combiningText & groupText
                                        Case 2
                                            entryText = groupText
                                        Case 3
                                            titleText = legend.TLab(k).TxT.Text
                                            entryText = titleText
                                    End Select
                                    Call DrawLegendEntry(1, position, k, counter, entryText, group = firstGroup, group = lastGroup, legend, groupFormat, groupSymbol, gr)
                                End If
                            Next g
                    End Select
                End If
            End With
        Next k

    End Sub

    ''' <summary>A line legend entry without a symbol on its line sample (see the overload with one).</summary>
    Friend Sub DrawLegendEntry(ByVal kind As Integer, ByVal pass As Integer, ByVal labelIndex As Integer, ByRef column As Integer, ByVal entryText As String, ByVal isFirst As Boolean, ByVal isLast As Boolean, ByRef legend As ChartStructures.LegendType, ByRef lineFormat As ChartStructures.LineStructure, ByRef gr As System.Drawing.Graphics)
        ' An empty symbol with hasSymbol False means the symbol takes no part in sizing or
        ' drawing.
        Dim noSymbol As ChartStructures.SymbolStructure
        LayoutLineEntry(kind, pass, labelIndex, column, entryText, isFirst, isLast, legend, lineFormat, noSymbol, False, gr)
    End Sub

    ''' <summary>A line legend entry with the group's symbol drawn in the middle of its line sample.</summary>
    Friend Sub DrawLegendEntry(ByVal kind As Integer, ByVal pass As Integer, ByVal labelIndex As Integer, ByRef column As Integer, ByVal entryText As String, ByVal isFirst As Boolean, ByVal isLast As Boolean, ByRef legend As ChartStructures.LegendType, ByRef lineFormat As ChartStructures.LineStructure, ByRef symbol As ChartStructures.SymbolStructure, ByRef gr As System.Drawing.Graphics)
        LayoutLineEntry(kind, pass, labelIndex, column, entryText, isFirst, isLast, legend, lineFormat, symbol, True, gr)
    End Sub

    ''' <summary>
    ''' One line legend entry in the three passes of LayoutEntry (1 measures, 2 records positions in
    ''' legend.Entry, 3 draws): kind 1 the line labels (TLab), kind 2 the vertical line labels (VLab).
    ''' The label's title and its column break belong to its first entry (isFirst); the label's extra
    ''' vertical space follows its last entry (isLast). The line sample is the label's length long and
    ''' its width thick, as the label or the labels' common settings give.
    ''' </summary>
    Private Sub LayoutLineEntry(ByVal kind As Integer, ByVal pass As Integer, ByVal labelIndex As Integer, ByRef column As Integer, ByVal entryText As String, ByVal isFirst As Boolean, ByVal isLast As Boolean, ByRef legend As ChartStructures.LegendType, ByVal lineFormat As ChartStructures.LineStructure, ByVal symbol As ChartStructures.SymbolStructure, ByVal hasSymbol As Boolean, ByRef gr As System.Drawing.Graphics)

        Dim groups() As ChartStructures.LegendGroupType
        Dim colorSource As Integer
        Dim widthSource As Integer
        Dim textLine As New ChartStructures.TextLineStructure
        Dim titleLine As New ChartStructures.TextLineStructure
        Dim textWidth, textHeight, titleWidth, titleHeight, boxHeight As Single
        Dim showTitle As Boolean

        textLine.Initialize()
        titleLine.Initialize()

        ' groups(0) holds the common settings for the kind. A label that does not customise its
        ' font, layout, length or width takes that setting from element 0.
        If kind = 2 Then
            groups = legend.VLab
            colorSource = legend.VLabColorSource
            widthSource = legend.VLabWidthSource
        Else
            groups = legend.TLab
            colorSource = legend.TLabColorSource
            widthSource = legend.TLabWidthSource
        End If

        With groups(labelIndex)

            If pass = 1 Then
                ' Only the first entry of a label can start a new column. Later entries pass 0, so
                ' a label's group entries are not split.
                StartNewColumn(column, If(isFirst, .NewColumn, 0), legend)
            End If

            showTitle = isFirst And .CustomTitle = 1
            If showTitle Then
                titleLine = CType(.Title.Clone(), ChartStructures.TextLineStructure)
            End If

            If .CustomFont = 0 Then
                ' Shared font from element 0. With colour source 1, the text takes the line's fill
                ' colour and transparency, so the text matches its line.
                textLine = CType(groups(0).TxT.Clone(), ChartStructures.TextLineStructure)
                If colorSource = 1 Then
                    textLine.Color = ChartAxisHelpers.GetFillArgb(lineFormat.Fill)
                    textLine.Transparency = lineFormat.Transparency
                End If
            Else
                textLine = CType(.TxT.Clone(), ChartStructures.TextLineStructure)
            End If
            If .CustomLayout = 0 Then
                ChartAxisHelpers.CopyTextLayout(groups(0).TxT, textLine)
            Else
                ChartAxisHelpers.CopyTextLayout(.TxT, textLine)
            End If
            textLine.VertAlign(textLine.LayType) = 0
            textLine.Text = entryText

            ' EntryId goes up by one on every call in every pass. Each pass must start it from the
            ' same value and make the same calls in the same order, so that an entry keeps one
            ' index in legend.Entry.
            legend.EntryId += 1

            ' Each entry of a label has its own text, so the text is measured in every pass.
            TextMeasurer.MeasureText(textLine, textWidth, textHeight, gr)
            If showTitle Then
                TextMeasurer.MeasureText(titleLine, titleWidth, titleHeight, gr)
            End If

            If pass = 1 Then
                legend.NumEntries += 1
                If textHeight > legend.MaxTHeight Then legend.MaxTHeight = textHeight
                ' Line width precedence: the line format's width, replaced by the common width
                ' when the width source is 1, then by the label's own width when CustomWidth is 1.
                If .CustomLength = 0 Then
                    .LineLength = groups(0).Length
                Else
                    .LineLength = .Length
                End If
                .LineWidth = lineFormat.Style.Width
                If widthSource = 1 Then .LineWidth = groups(0).Width
                If .CustomWidth = 1 Then .LineWidth = .Width
            End If
            ' The line is drawn at the chosen legend line width, not the chart line's width.
            lineFormat.Style.Width = .LineWidth

            ' Spacing type 0 gives every entry the same height. Pass 1 sizes each box from its own
            ' text and line and builds MaxBoxHeight, and later passes use that maximum. Type 1
            ' always uses each entry's own box. For example, text 12 high and line width 5 give
            ' max(12, 6) = 12.
            Select Case legend.VertSpacingType
                Case 0
                    If pass = 1 Then
                        boxHeight = MathHelper.Larger(textHeight, .LineWidth * 1.2)
                    Else
                        boxHeight = MathHelper.Larger(legend.MaxBoxHeight, .LineWidth * 1.2)
                    End If
                Case 1
                    boxHeight = MathHelper.Larger(textHeight, .LineWidth * 1.2)
            End Select
            ' A symbol enlarges the box to 2.8 times its radius; for example, radius 5 gives 14.
            ' In type 0 later passes, MaxBoxHeight already includes this from pass 1.
            If hasSymbol And (pass = 1 Or legend.VertSpacingType = 1) Then
                boxHeight = MathHelper.Larger(boxHeight, symbol.Radius * 2.8)
            End If

            ' The entry array grows in steps of ten and keeps existing data, so it always covers
            ' the current EntryId.
            If legend.Entry Is Nothing Then ReDim legend.Entry(10)
            If legend.Entry.Count - 1 < legend.EntryId Then ReDim Preserve legend.Entry(legend.EntryId + 10)

            Select Case pass
                Case 1
                    If isLast And .ShowVertSpace <> 0 Then legend.Entry(legend.EntryId).VerticalSpace = .VerticalSpace
                Case 2
                    With legend.Entry(legend.EntryId)
                        ' Height temporarily holds the starting vertical position. After
                        ' VertPosition has advanced, it is replaced by the difference, which is
                        ' the space the entry takes.
                        .Height = legend.VertPosition
                        .TitleHeight = titleHeight
                        .TitleWidth = titleWidth
                        .WidthText = textWidth
                        .WidthSymbol = groups(labelIndex).LineLength
                        If isLast And groups(labelIndex).ShowVertSpace <> 0 Then .VerticalSpace = groups(labelIndex).VerticalSpace
                    End With
                Case 3
                    Dim rowHeight As Single
                    ' Orientation 1 (row layout) uses the row's tallest height so that every entry
                    ' in a row shares one centre line. Otherwise the entry's own box is used.
                    If legend.Orientation = 1 Then
                        rowHeight = legend.Entry(legend.EntryId).MaxHeight
                    Else
                        rowHeight = boxHeight
                    End If
                    Dim left As Single = legend.Left + legend.MarginInside(0)
                    ' The entry top is the legend top plus the inner top margin, the legend title,
                    ' the space before an entry, and the Vert from layout.
                    Dim entryTop As Single = legend.Top + legend.MarginInside(2) + legend.THeightTitle + legend.SpacingBefore + legend.Entry(legend.EntryId).Vert
                    If showTitle Then
                        AxisRangeCalculator.DrawText(titleLine, legend.Entry(legend.EntryId).WidthEntry, titleHeight, left + legend.Entry(legend.EntryId).HortSymbol, entryTop, 1, gr)
                        If legend.Orientation = 0 Then entryTop = entryTop + titleHeight
                    End If
                    ' In row layout all entries drop by the row's tallest title height, so entries
                    ' with and without titles line up.
                    If legend.Orientation = 1 Then entryTop = entryTop + legend.Entry(legend.EntryId).MaxTitleHeight

                    Dim lineWidth As Single = legend.Entry(legend.EntryId).WidthSymbol
                    Dim lineY As Integer = CInt(entryTop + rowHeight / 2)
                    ' Centres the line sample in the symbol space. For example, space 30 and
                    ' length 20 start it 5 in from HortSymbol.
                    Dim lineLeft As Single = left + legend.Entry(legend.EntryId).HortSymbol + (legend.Entry(legend.EntryId).SymbolSpace - lineWidth) / 2
                    LineRenderer.DrawSimpleLine(BRAVATRO.Enums._LineDirection.Horizontal, CInt(lineLeft), lineY, CInt(lineLeft + lineWidth), lineY, lineFormat, gr)
                    If hasSymbol Then
                        LineRenderer.DrawSymbol(symbol, lineLeft + lineWidth / 2, lineY, gr)
                    End If

                    Dim textX As Single = left + legend.Entry(legend.EntryId).HortText
                    ' Text starts 5% of its height below the top, plus half of any spare row
                    ' height. Text 10 high in a 14-high row starts 2.5 below the top.
                    Dim textY As Single = entryTop + textHeight * 0.05
                    If textHeight < rowHeight Then textY += (rowHeight - textHeight) * 0.5
                    ' Text shorter than the tallest legend text is moved right by 15% of the
                    ' difference.
                    If textHeight < legend.MaxTHeight Then textX += (legend.MaxTHeight - textHeight) * 0.15
                    AxisRangeCalculator.DrawText(textLine, textWidth, boxHeight, textX, textY, 1, gr)
            End Select

            ' Advances by this entry's box, or in spacing type 0 after pass 1 by the common
            ' MaxBoxHeight. The spacing before and after is then added, and in column orientation
            ' the label's extra vertical space is added after its last entry.
            If pass = 1 Or legend.VertSpacingType = 1 Then
                legend.VertPosition = legend.VertPosition + boxHeight
            Else
                legend.VertPosition = legend.VertPosition + legend.MaxBoxHeight
            End If
            legend.VertPosition = legend.VertPosition + (legend.SpacingBefore + legend.SpacingAfter)
            If legend.Orientation = 0 And isLast And .ShowVertSpace <> 0 Then
                legend.VertPosition = legend.VertPosition + .VerticalSpace
            End If

            ' Pass 3 does not change MaxBoxHeight, so the value it reads comes from passes 1 and
            ' 2.
            If pass <> 3 And boxHeight > legend.MaxBoxHeight Then legend.MaxBoxHeight = boxHeight
            If pass = 2 Then
                ' Example: starting at 40 with a box of 14 and spacing of 2 before and 2 after,
                ' Height becomes 18.
                legend.Entry(legend.EntryId).Height = legend.VertPosition - legend.Entry(legend.EntryId).Height
            End If
        End With

    End Sub

End Module
End Namespace

Namespace Charting
Partial Module LegendLayout

#Region "Method 28: Display a Specific Legend"

    ''' <summary>
    ''' Lays out one legend entry in three passes that must visit entries in the same order. Pass 1
    ''' measures the entry and stores its sizes on the group. Pass 2 records positions in
    ''' legend.Entry. Pass 3 draws.
    ''' </summary>
    Friend Sub LayoutEntry(ByVal labelSet As Integer, ByVal pass As Integer, ByVal groupIndex As Integer, ByRef column As Integer, ByVal entryText As String, ByRef legend As ChartStructures.LegendType, ByRef symbol As ChartStructures.SymbolStructure, ByRef canvas As System.Drawing.Graphics)

        Dim colorSource As Integer
        Dim groups() As ChartStructures.LegendGroupType
        Dim displaySymbols As BRAVATRO.Enums._LegendDisplaySymbols
        Dim textLine As New ChartStructures.TextLineStructure
        Dim textHeight As Single
        Dim titleLine As New ChartStructures.TextLineStructure
        Dim titleHeight, TWidth, textWidth As Single
        Dim symbolSize As BRAVATRO.Enums._LegendSymbolSize
        Dim boxHeight As Single

        textLine.Initialize()
        titleLine.Initialize()

        ' labelSet must be 0, 1 or 2. Any other value leaves groups unset.
        Select Case labelSet
            Case 0
                groups = legend.GLab
                colorSource = legend.GLabColorSource
                displaySymbols = legend.GLabSymDisplayType
                symbolSize = legend.GLabUseActualSymSize
            Case 1
                groups = legend.TLab
                colorSource = legend.TLabColorSource
                displaySymbols = legend.TLabDisplayAsSquares
                symbolSize = legend.TLabUseActualSymSize
            Case 2
                groups = legend.SLab
                colorSource = legend.SLabColorSource
                displaySymbols = legend.SLabDisplayAsSquares
                symbolSize = legend.SLabUseActualSymSize
        End Select

        With groups(groupIndex)

            If pass = 1 Then
                ' A new column is decided only while measuring.
                StartNewColumn(column, .NewColumn, legend)
            End If

            If .CustomTitle = 1 Then
                titleLine = CType(.Title.Clone(), ChartStructures.TextLineStructure)
            End If

            'Set field indicator font.  If a custom font is used, 
            'get the properties from the structure. Do not get 
            'field indicator properties from Field.Font here. 
            If .CustomFont = 0 Then
                ' Without a custom font, the first group's text style is the default for the whole
                ' set.
                textLine = CType(groups(0).TxT.Clone(), ChartStructures.TextLineStructure)

                ' Source 0 keeps the default text colour, 1 follows the symbol's fill, and 2
                ' follows its border colour with that transparency.
                Select Case colorSource
                    Case 0
                        textLine.Color = groups(0).TxT.Color
                    Case 1
                        textLine.Color = ChartAxisHelpers.GetFillArgb(symbol.Fill)
                        textLine.Transparency = symbol.FillTransparency
                    Case 2
                        textLine.Color = symbol.BorderColor.ToArgb()
                        textLine.Transparency = symbol.BorderColorTransparency
                End Select

            Else
                textLine = CType(.TxT.Clone(), ChartStructures.TextLineStructure)

            End If

            ' The first group's layout is likewise the default unless this group has its own.
            If .CustomLayout = 0 Then
                ChartAxisHelpers.CopyTextLayout(groups(0).TxT, textLine)
            Else
                ChartAxisHelpers.CopyTextLayout(.TxT, textLine)
            End If

            ' Vertical alignment is reset for the active layout type, so the offsets computed in
            ' pass 3 alone place the text.
            textLine.VertAlign(textLine.LayType) = 0
            textLine.Text = entryText

            ' EntryId advances on every call in every pass. Entry(EntryId) only lines up across
            ' passes if each pass makes the same calls in the same order.
            legend.EntryId += 1

            Select Case pass
                Case 1
                    legend.NumEntries += 1

                    If .CustomTitle = 1 Then
                        TextMeasurer.MeasureText(titleLine, .TitleWidth, .TitleHeight, canvas)
                    Else
                        .TitleWidth = 0
                        .TitleHeight = 0
                    End If
                    titleHeight = .TitleHeight
                    TWidth = .TitleWidth

                    'Legend Symbols
                    TextMeasurer.MeasureText(textLine, .TWidth, .THeight, canvas)

                    If .THeight > legend.MaxTHeight Then
                        legend.MaxTHeight = .THeight
                    End If

                    textWidth = .TWidth
                    textHeight = .THeight
                    ' SymbolSize is a percentage, so 150 becomes a factor of 1.5.
                    Dim groupScale As Single = groups(0).SymbolSize * 0.01
                    Dim customScale As Single
                    If .CustomSize = 0 Then
                        customScale = 1
                    Else
                        customScale = .SymbolSize * 0.01
                    End If

                    Dim fontRadius As Single

                    Select Case displaySymbols

                        Case BRAVATRO.Enums._LegendDisplaySymbols.Symbols
                            'Symbols    
                            Select Case symbolSize
                                Case BRAVATRO.Enums._LegendSymbolSize.Actual 'Actual-size marks
                                    If symbol.PcntSize > 0 Then
                                        ' Example: radius 10, groupScale 1.5, customScale 1 and
                                        ' PcntSize 80 give 10 * 1.5 * 1 * 0.8 = 12. PcntSize is
                                        ' then set to 100 so the percentage is not applied again
                                        ' when drawing.
                                        symbol.Radius = symbol.Radius * groupScale * customScale * symbol.PcntSize * 0.01
                                    Else
                                        symbol.Radius = Tolerances.DefaultRadius * groupScale * customScale
                                    End If
                                    symbol.PcntSize = 100

                                Case BRAVATRO.Enums._LegendSymbolSize.Font

                                    'The symbol radius should be slightly larger than
                                    'the height of the text font.  Note that the 
                                    'radius of a square is an incircle to the square,
                                    'not a circumcircle, so the radius of the square
                                    'should be a bit bigger than the radius of a 
                                    'circle.  A factor of 3.3 to 3.5 works best for 
                                    'legend squares.
                                    fontRadius = textHeight / 3.4 * groupScale * customScale
                                    ' Example: text 17 high with both scales at 1 gives a radius
                                    ' of 5.
                                    symbol.Radius = fontRadius
                                    symbol.PcntSize = 100
                                    ' Border width scales with font size relative to 8 points, so
                                    ' a 12-point font makes the border 1.5 times wider.
                                    symbol.BorderWidth = symbol.BorderWidth * (textLine.Font.Size / 8)

                            End Select
                        Case BRAVATRO.Enums._LegendDisplaySymbols.Squares
                            Dim squareRadius As Single = textHeight / 3.4 * groupScale * customScale
                            symbol.Shape.Value = -4
                            symbol.BorderWidth = 0
                            symbol.Radius = squareRadius
                            symbol.PcntSize = 100

                        Case BRAVATRO.Enums._LegendDisplaySymbols.LabelOnly
                            symbol.Shape.Value = -1
                            symbol.BorderWidth = 0
                            symbol.Radius = 0
                            symbol.PcntSize = 100
                    End Select

                    ' The pass-1 radius is kept here. Passes 2 and 3 restore it instead of
                    ' recomputing, so they must follow a pass 1 on the same group.
                    .SymRadius = symbol.Radius

                Case 2
                    textWidth = .TWidth
                    textHeight = .THeight
                    titleHeight = .TitleHeight
                    TWidth = .TitleWidth

                    symbol.Radius = .SymRadius
                    symbol.PcntSize = 100
                    Select Case displaySymbols

                        Case BRAVATRO.Enums._LegendDisplaySymbols.Symbols
                            'Symbols
                            If symbolSize = BRAVATRO.Enums._LegendSymbolSize.Font Then
                                symbol.BorderWidth = symbol.BorderWidth * (textLine.Font.Size / 8)
                            End If
                        Case BRAVATRO.Enums._LegendDisplaySymbols.Squares
                            symbol.Shape.Value = -4
                            symbol.BorderWidth = 0
                        Case BRAVATRO.Enums._LegendDisplaySymbols.LabelOnly
                            symbol.Shape.Value = -1
                            symbol.BorderWidth = 0
                    End Select

                Case 3
                    textWidth = .TWidth
                    textHeight = .THeight
                    titleHeight = .TitleHeight
                    TWidth = .TitleWidth

                    symbol.Radius = .SymRadius
                    symbol.PcntSize = 100
                    Select Case displaySymbols

                        Case BRAVATRO.Enums._LegendDisplaySymbols.Symbols
                            'Symbols
                            If symbolSize = BRAVATRO.Enums._LegendSymbolSize.Font Then

                                symbol.BorderWidth = symbol.BorderWidth * (textLine.Font.Size / 8)
                            End If
                        Case BRAVATRO.Enums._LegendDisplaySymbols.Squares
                            symbol.Shape.Value = -4
                            symbol.BorderWidth = 0

                        Case BRAVATRO.Enums._LegendDisplaySymbols.LabelOnly
                            symbol.Shape.Value = -1
                            symbol.BorderWidth = 0
                    End Select

            End Select

            'Find the maximum height of the text box or the symbol, whichever is larger
            Select Case legend.VertSpacingType
                Case 0  'vertical spacing is equal between the maximum height of the text or symbol
                    Select Case pass
                        Case 1

                            boxHeight = MathHelper.Larger(textHeight, symbol.Radius * 2.8)

                        Case 2, 3
                            ' Passes 2 and 3 use the tallest box found earlier, so equal spacing
                            ' gives every row the same height.
                            boxHeight = legend.MaxBoxHeight
                    End Select
                Case 1  'Fixed spacing, use the spacing as set or default
                    'Find the maximum height of the text box or the symbol, whichever is larger
                    boxHeight = MathHelper.Larger(textHeight, symbol.Radius * 2.8)

            End Select

            If IsNothing(legend.Entry) Then
                ' Growing the array to EntryId + 10 leaves room for later entries without a resize
                ' on every call. Preserve keeps what earlier passes stored. Example: 3 elements
                ' and EntryId 5 give 16 elements.
                ReDim legend.Entry(0)
            End If
            Dim upperBound As Integer = legend.Entry.Count - 1
            If upperBound < legend.EntryId Then
                ReDim Preserve legend.Entry(legend.EntryId + 10)
            End If

            Select Case pass

                Case 1          'First collect all the data

                    If .ShowVertSpace <> 0 Then legend.Entry(legend.EntryId).VerticalSpace = .VerticalSpace

                Case 2
                    With legend.Entry(legend.EntryId)
                        ' Height holds the starting VertPosition for now. The end of pass 2
                        ' subtracts it from the advanced position, which turns it into the entry's
                        ' real height.
                        .Height = legend.VertPosition
                        .TitleHeight = titleHeight 'Get height of title text box
                        .TitleWidth = TWidth 'Get width of title text box
                        .WidthText = textWidth

                        'Compute Symbol WidthSymbol
                        Select Case symbol.Shape.Value

                            ' This shape is measured by the helper. Every other shape takes 2.8
                            ' radii plus the border width.
                            Case -999

                                .WidthSymbol = ChartHelpers.MeasureSymbolSize(symbol, canvas)

                            Case Else
                                .WidthSymbol = symbol.Radius * 2.8 + symbol.BorderWidth
                        End Select
                        If groups(groupIndex).ShowVertSpace <> 0 Then .VerticalSpace = legend.Entry(legend.EntryId).VerticalSpace
                    End With

                Case 3

                    Dim rowHeight As Single
                    ' In horizontal orientation, rows use the row's MaxHeight so entries side by
                    ' side line up.
                    If legend.Orientation = 1 Then
                        rowHeight = legend.Entry(legend.EntryId).MaxHeight
                    Else
                        rowHeight = boxHeight
                    End If
                    Dim entryTop As Integer
                    Dim textX As Single
                    Dim textY As Integer
                    ' This method reads Vert, HortSymbol, HortText, WidthEntry, MaxHeight and
                    ' MaxTitleHeight but never writes them, so they must be filled before pass 3.
                    ' entryTop is an Integer, so the sum is rounded to a whole unit.
                    entryTop = (legend.Top + legend.MarginInside(2)) + legend.THeightTitle + legend.SpacingBefore + legend.Entry(legend.EntryId).Vert

                    'Draw title if present (will only occur when labeling groups
                    If groups(groupIndex).CustomTitle = 1 Then

                        Dim entryWidth As Single = legend.Entry(legend.EntryId).WidthEntry
                        'Alternate title code
                        Dim titleX As Single = (legend.Left + legend.MarginInside(0)) + legend.Entry(legend.EntryId).HortSymbol

                        AxisRangeCalculator.DrawText(titleLine, entryWidth, titleHeight, titleX, entryTop, 1, canvas)

                        ' In vertical orientation the text sits below the title. Horizontal rows
                        ' offset by MaxTitleHeight instead, so every entry in a row starts at the
                        ' same height.
                        If legend.Orientation = 0 Then
                            entryTop = entryTop + titleHeight
                        End If

                    End If


                    If legend.Orientation = 1 Then

                        entryTop = entryTop + legend.Entry(legend.EntryId).MaxTitleHeight
                    End If

                    'Move to next position
                    textX = (legend.Left + legend.MarginInside(0)) + legend.Entry(legend.EntryId).HortText

                    textY = entryTop + textHeight * 0.05 'small fudge factor because the font renderer pads the bottom of the font to leave room for underlining

                    Dim symbolX As Single = (legend.Left + legend.MarginInside(0)) + legend.Entry(legend.EntryId).HortSymbol + (legend.Entry(legend.EntryId).SymbolSpace / 2)
                    ' Dividing by 2.1 instead of 2 puts the symbol centre slightly above the
                    ' middle of the row.
                    Dim symbolY As Single = entryTop + (rowHeight / 2.1)

                    ' Centres shorter text in the row. Example: row 30 and text 20 move the text
                    ' down by 5.
                    If textHeight < rowHeight Then
                        Dim heightGap As Single = (Math.Abs(rowHeight - textHeight))
                        textY += heightGap * 0.5
                    End If

                    ' Shorter text is nudged right by 15% of the height gap. Example: max 20 and
                    ' text 14 shift it by 0.9.
                    If textHeight < legend.MaxTHeight Then
                        Dim maxHeightGap As Single = (Math.Abs((legend.MaxTHeight - textHeight)))
                        textX += maxHeightGap * 0.15
                    End If

                    'Write text
                    AxisRangeCalculator.DrawText(textLine, textWidth, boxHeight, textX, textY, 1, canvas)

                    'Draw symbol
                    LineRenderer.DrawSymbol(symbol, symbolX, symbolY, canvas)
            End Select

            'Update the vertical position
            Select Case legend.VertSpacingType
                Case 0  'vertical spacing is equal between the maximum height of the text or symbol
                    Select Case pass
                        Case 1

                            legend.VertPosition = legend.VertPosition + boxHeight
                        Case 2, 3
                            legend.VertPosition = legend.VertPosition + legend.MaxBoxHeight
                    End Select
                Case 1  'Fixed spacing, use the spacing as set or default
                    'Find the maximum height of the text box or the symbol, whichever is larger
                    legend.VertPosition = legend.VertPosition + boxHeight

            End Select
            ' Spacing before and after is added in every pass, so the positions recorded in pass 2
            ' match those measured in pass 1.
            legend.VertPosition = legend.VertPosition + (legend.SpacingBefore + legend.SpacingAfter)

            'Check for a vertical spacing value
            If legend.Orientation = 0 Then
                ' Only vertical orientation adds the group's extra vertical space.
                If groups(groupIndex).ShowVertSpace <> 0 Then legend.VertPosition = legend.VertPosition + groups(groupIndex).VerticalSpace
            End If

            Select Case pass
                Case 1
                    ' MaxBoxHeight must be complete after pass 1, because equal spacing reads it
                    ' in passes 2 and 3.
                    If boxHeight > legend.MaxBoxHeight Then
                        legend.MaxBoxHeight = boxHeight
                    End If
                Case 2
                    If boxHeight > legend.MaxBoxHeight Then
                        legend.MaxBoxHeight = boxHeight
                    End If
                    legend.Entry(legend.EntryId).Height = legend.VertPosition - legend.Entry(legend.EntryId).Height
                Case 3
            End Select
        End With

    End Sub

#End Region


    ''' <summary>
    ''' Counts one more legend entry while measuring. An entry marked to start a new column opens a new section
    ''' (when the current one holds entries); entryInSection is the entry's place in its section.
    ''' </summary>
    Friend Sub StartNewColumn(ByRef entryInSection As Integer, ByVal newColumn As Integer, ByRef legend As ChartStructures.LegendType)
        If legend.SectionCount Is Nothing Then ReDim legend.SectionCount(legend.NumSections)
        If newColumn <> 0 And entryInSection > 0 Then
            legend.NumSections += 1
            ReDim Preserve legend.SectionCount(legend.NumSections)
            entryInSection = 0
        End If
        entryInSection += 1
        legend.SectionCount(legend.NumSections) = entryInSection
    End Sub
    ''' <summary>
    ''' The group entries of a legend for one pass of LayoutEntry: each shown group in the legend's
    ''' group order, up to numberOfGroups, with its symbol and its own or the custom label text.
    ''' </summary>
    Friend Sub DrawGroupSymbolEntries(ByVal pass As Integer, ByVal numberOfGroups As Integer, ByRef symbolGroups As ChartStructures.SymbolGroupsStructure, ByRef legend As ChartStructures.LegendType, ByRef canvas As System.Drawing.Graphics)
        Dim column As Integer
        Dim group As Integer
        Dim symbol As ChartStructures.SymbolStructure
        Dim entryText As String
        column = 0
        For g As Integer = 1 To legend.NumGLab
            group = legend.GroupOrder(g)
            If legend.GLab(group).Show <> 0 And legend.GLab(group).ShowGroup And group <= numberOfGroups Then
                symbol = LineRenderer.GetCurrentSymbol(group, symbolGroups)
                If legend.GLab(group).CustomLabel = 0 Then
                    entryText = symbolGroups.Group(group).Text
                Else
                    entryText = legend.GLab(group).TxT.Text
                End If
                LayoutEntry(0, pass, group, column, entryText, legend, symbol, canvas)
            End If
        Next g
    End Sub

    ''' <summary>
    ''' The extra-symbol entries for one pass of LayoutEntry: each shown symbol label whose extra
    ''' symbol is active and has a numeric location, drawn with that symbol.
    ''' </summary>
    Friend Sub DrawExtraSymbolEntries(ByVal pass As Integer, ByRef legend As ChartStructures.LegendType, ByRef extraSymbols As ChartStructures.SymbolGroupsStructure, ByRef canvas As System.Drawing.Graphics)
        Dim column As Integer
        Dim symbol As ChartStructures.SymbolStructure
        column = 0
        For index As Integer = 1 To legend.NumSLab
            With extraSymbols.Ref(index)
                .Valid = 0
                If IsNumeric(.LocationX) AndAlso IsNumeric(.LocationY) Then .Valid = 1
            End With
            If legend.SLab(index).Show <> 0 And extraSymbols.Ref(index).Active = 1 And extraSymbols.Ref(index).Valid = 1 Then
                symbol = CType(extraSymbols.Group(index).Clone(), ChartStructures.SymbolStructure)
                LayoutEntry(2, pass, index, column, legend.SLab(index).TxT.Text, legend, symbol, canvas)
            End If
        Next index
    End Sub

End Module
End Namespace

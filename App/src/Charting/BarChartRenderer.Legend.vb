' Draws the bar-chart legend and extra data symbols onto a Graphics surface, and holds helpers
' that rescale plot values and decide on extension lines and bar fill bounds. DrawLegend fills and
' frames the legend box, calls LegendLayout, then calls DrawLegendEntries, which walks the
' configured entry order and hands each section to the group, line or extra-symbol drawer. The
' group drawer works in numbered passes that share state through the Legend structure. Pass 1
' measures entries, pass 2 records per-entry sizes in Legend.Entry, and pass 3 paints. EntryId,
' VertPosition, MaxBoxHeight and MaxTHeight carry values between entries and passes, and
' VertPosition is never reset in this code.
Namespace Charting
    Partial Module BarChartRenderer


        ''' <summary>
        ''' Plots every extra symbol that is both active and valid at its data location, mapping
        ''' each coordinate through its axis's scale transform and then to pixels with that axis's
        ''' intercept and slope.
        ''' </summary>
        Friend Sub DrawExtraSymbols(ByVal Chart As BarChartStructure, ByRef g As System.Drawing.Graphics)

            Dim I, xi, yi As Integer
            Dim x, y As Single
            Dim xValue, yValue As Double


            ' References are indexed from 1 through NumRefs, so a count of zero draws nothing.
            For I = 1 To Chart.ExtraSymbols.NumRefs
                ' The flags are multiplied, so the symbol is drawn only when the product is
                ' nonzero, which needs both flags to be nonzero.
                If Chart.ExtraSymbols.Ref(I).Active * Chart.ExtraSymbols.Ref(I).Valid Then


                    ' A rotated chart swaps which axis serves each data coordinate: axis 0 takes
                    ' the X value and axis 2 the Y value, and an unrotated chart uses the reverse.
                    If Chart.Meta.Rotated Then
                        xi = 0
                        yi = 2
                    Else
                        xi = 2
                        yi = 0
                    End If


                    ' TransformValue applies the axis scale setting and log base first, so ToPixel
                    ' always works on values in transformed axis space.
                    xValue = AxisRangeCalculator.TransformValue(CDbl(Chart.ExtraSymbols.Ref(I).LocationX), Chart.Axis(xi).Scale, Chart.Axis(xi).LogBaseId)
                    x = AxisGeometry.ToPixel(xValue, xValue, Chart.Axis(xi).Intercept, Chart.Axis(xi).Slope)


                    yValue = AxisRangeCalculator.TransformValue(CDbl(Chart.ExtraSymbols.Ref(I).LocationY), Chart.Axis(yi).Scale, Chart.Axis(yi).LogBaseId)
                    y = AxisGeometry.ToPixel(yValue, yValue, Chart.Axis(yi).Intercept, Chart.Axis(yi).Slope)


                    ' On a rotated chart the computed y pixel becomes the horizontal position and
                    ' x becomes the vertical one, which keeps the symbol aligned with the swapped
                    ' axes.
                    If (Chart.Meta.Rotated) Then
                        LineRenderer.DrawSymbol(Chart.ExtraSymbols.Group(I), y, x, g)
                    Else
                        LineRenderer.DrawSymbol(Chart.ExtraSymbols.Group(I), x, y, g)
                    End If


                End If
            Next I


        End Sub


        'This subroutine draws the legend.


        Friend Sub DrawLegend(ByVal Chart As BarChartStructure, ByRef g As System.Drawing.Graphics)


            Dim PPenWidth As Integer
            PPenWidth = 0

            ' **** Draw the legend fill
            Dim ax, ay As Integer


            ' ax is the left edge and ay is the right edge (left plus width), while k below is the
            ' bottom edge, so the fill and frame calls get left, right, top and bottom in that
            ' order.
            ax = Chart.Legend.Left
            ' When ShowLegend is off, nothing at all is drawn, including fill, frame and entries.
            If (Chart.Legend.ShowLegend) Then


                ay = (Chart.Legend.Left + Chart.Legend.Width)
                Dim k = (Chart.Legend.Top + Chart.Legend.Height)


                ' The fill is painted before the frame, so the frame stays visible on top of it.
                If (Chart.Legend.ShowFill <> 0) Then
                    LineRenderer.FillLegendArea(Chart.Legend.Transparency, Chart.Legend.Fill, ax, ay, Chart.Legend.Top, k, g)
                End If


                If (Chart.Legend.ShowFrame <> 0) Then

                    LineRenderer.DrawLegendFrame(Chart.Legend.Frame, ax, ay, Chart.Legend.Top, k, g)
                End If

                ' Both calls use pass 3, the painting pass. Pass 3 of the group drawer reads Entry
                ' fields such as Vert, HortText, HortSymbol and WidthEntry, which that drawer
                ' never writes, so they must already be filled when this runs.
                LegendLayout.LayoutLegendSections(3, Chart.Legend, g)

                DrawLegendEntries(3, Chart, g)

            End If

        End Sub


        ''' <summary>
        ''' Runs one pass over all legend sections in the order given by EntryOrder, so the same
        ''' pass number reaches the group, line and extra-symbol drawers in turn.
        ''' </summary>
        Friend Sub DrawLegendEntries(ByVal pass As Integer, ByRef Chart As BarChartStructure, ByRef g As System.Drawing.Graphics)

            Dim i As Integer

            ' EntryId restarts at 0 for every pass, and each drawer raises it before use, so entry
            ' numbering starts at 1 and is identical across passes.
            Chart.Legend.EntryId = 0

            ' The loop bound is inclusive, so NumEntryOrder is the last index of EntryOrder, not
            ' its count.
            For i = 0 To Chart.Legend.NumEntryOrder
                ' Codes 0, 1 and 2 select groups, lines and extra symbols, and any other code adds
                ' no entries.
                Select Case Chart.Legend.EntryOrder(i)
                    Case 0 ' Groups
                        ' The form type decides whether the first or second grouping supplies the
                        ' group count and names, and any other form type shows no group entries.
                        Select Case Chart.Formtype
                            Case BRAVATRO.Enums._FormType.BarChartFrm1
                                DrawLegendGroupEntries(pass, Chart.Formtype, Chart.BD.NumGrp1s, Chart.BarS.FillGroups, Chart.BarS.Border.Line, Chart.BarS.SymGroups, Chart.BD.Grp1Name, Chart.Legend, Chart.BarS.BarOrDot, g)
                            Case BRAVATRO.Enums._FormType.BarChartFrm2
                                DrawLegendGroupEntries(pass, Chart.Formtype, Chart.BD.NumGrp2s, Chart.BarS.FillGroups, Chart.BarS.Border.Line, Chart.BarS.SymGroups, Chart.BD.Grp2Name, Chart.Legend, Chart.BarS.BarOrDot, g)
                        End Select
                    Case 1 ' Lines
                        LegendLayout.DrawVerticalLabels(pass, Chart.NumLines, Chart.Legend, Chart.ExtraLines, Chart.Line, g)
                    Case 2 ' Extra symbols
                        LegendLayout.DrawExtraSymbolEntries(pass, Chart.Legend, Chart.ExtraSymbols, g)
                End Select
            Next i

        End Sub


        ''' <summary>
        ''' Handles one pass for the group section of the legend. Each shown group gets a symbol
        ''' built from its fill, line and symbol formats and a label with font, color and layout
        ''' resolved against the defaults in GLab(0). Pass 1 counts entries, measures text and
        ''' symbols and tracks maxima. Pass 2 stores widths and heights in Legend.Entry. Pass 3
        ''' draws the optional title, the label and the symbol. Every pass advances
        ''' Legend.VertPosition by the same rules.
        ''' </summary>
        Friend Sub DrawLegendGroupEntries(ByVal pass As Integer, ByVal CurForm As BRAVATRO.Enums._FormType, ByVal NumGrpS As Integer, ByVal BFG As ChartStructures.FillGroupsStructure, ByVal BarLineGroups As ChartStructures.LineGroupsStructure, ByVal SymGroups As ChartStructures.SymbolGroupsStructure, ByVal X1() As String, ByRef Legend As ChartStructures.LegendType, ByVal IsBar As BRAVATRO.Enums._BarOrDot, ByRef g As System.Drawing.Graphics)
            Dim sym As ChartStructures.SymbolStructure
            Dim temp, tempTitle As ChartStructures.TextLineStructure
            Dim tFill As ChartStructures.FillStructure
            Dim tLine As ChartStructures.LineStructure

            Dim TextWidth, TextHeight As Single
            Dim s, symWidth, tempf As Single
            Dim fModBoxHeight, fModBoxWidth, flmod, SymLabVertCenter, VertLabCenter, SLModHeight, ModBoxHeight As Single
            Dim SymBoxScale As Single
            Dim count, pos As Integer


            If (Legend.ShowGroupsInLegend) Then

                temp.Reset()
                tempTitle.Reset()

                Dim j1 As Integer
                Dim K1 As Integer
                j1 = 0
                ' Groups are visited in the order listed in GroupOrder, and count is the actual
                ' group index; index 0 of GLab holds the defaults that groups without custom
                ' settings fall back to.
                For K1 = 1 To Legend.NumGLab ' check if the Fill groups are to be shown
                    count = Legend.GroupOrder(K1)

                    With Legend.GLab(count)
                        j1 = 0
                        ' An entry needs its own Show and ShowGroup flags, the section-wide
                        ' ShowGroups equal to 1, and a group index within the number of groups;
                        ' otherwise it is skipped in every pass.
                        If ((.Show <> 0) And (.ShowGroup) And (Legend.ShowGroups = 1) And (count <= NumGrpS)) Then
                            ' Get FillGroup 
                            Dim FillFormat As ChartStructures.FillFormatStructure
                            FillFormat = LineRenderer.GetFillFormat(count, BFG, SymGroups)

                            tFill = FillFormat.Fill
                            tLine = LineRenderer.GetLineFormat(count, BarLineGroups, BFG)
                            ' For bars the legend symbol is built from the group's fill and its
                            ' border line, taking width, color and transparency from the line
                            ' format. For dots the group's own symbol is used with its fill
                            ' applied.
                            If IsBar = BRAVATRO.Enums._BarOrDot.Bar Then
                                With sym
                                    .Initialize(-4, ChartAxisHelpers.GetFillColor(tLine.Fill))
                                    .BorderWidth = tLine.Style.Width
                                    .BorderColorTransparency = tLine.Transparency
                                    .Fill = DirectCast(tFill.Clone, ChartStructures.FillStructure)
                                    .FillTransparency = LineRenderer.ResolveFormat(count, BFG).Transparency
                                End With

                            Else
                                sym = LineRenderer.GetSymbolWithFill(count, SymGroups, BFG)
                            End If
                            ' New columns are started only during the measuring pass; j1 is reset
                            ' to 0 for each group before the call.
                            If pass = 1 Then LegendLayout.StartNewColumn(j1, Legend.GLab(count).NewColumn, Legend)

                            If (.CustomTitle = 1) Then
                                tempTitle = DirectCast(.Title.Clone, ChartStructures.TextLineStructure)

                            End If

                            ' Without a custom font the default text style from GLab(0) is used,
                            ' and its color depends on GLabColorSource. Source 0 keeps the default
                            ' color, and source 1 takes the series color from the bar fill or the
                            ' symbol fill, along with that fill's transparency.
                            If (.CustomFont = 0) Then


                                temp = DirectCast(Legend.GLab(0).TxT.Clone, ChartStructures.TextLineStructure)
                                Select Case (Legend.GLabColorSource)
                                    Case 0 ' Custom color

                                        temp.Color = Legend.GLab(0).TxT.Color
                                    Case 1 ' Series Color

                                        If IsBar = BRAVATRO.Enums._BarOrDot.Bar Then
                                            temp.Color = ChartAxisHelpers.GetFillArgb(tFill)
                                            temp.Transparency = LineRenderer.ResolveFormat(count, BFG).Transparency
                                        Else
                                            temp.Color = ChartAxisHelpers.GetFillArgb(sym.Fill)
                                            temp.Transparency = sym.FillTransparency


                                        End If
                                End Select


                            Else
                                temp = DirectCast(.TxT.Clone, ChartStructures.TextLineStructure)
                            End If
                            ' The layout is copied from the defaults or from the group's own text,
                            ' whatever the font choice, so font and layout can come from different
                            ' sources.
                            If (.CustomLayout = 0) Then
                                ChartAxisHelpers.CopyTextLayout(Legend.GLab(0).TxT, temp)
                            Else
                                ChartAxisHelpers.CopyTextLayout(.TxT, temp)


                            End If
                            ' The vertical alignment for the current layout type is forced to 0
                            ' whichever source supplied the layout.
                            temp.VertAlign(temp.LayType) = 0


                            ' Default labels come from the group names. The group at position
                            ' NumG1s gets an extra text suffix only when the chart has more groups
                            ' than that. For example, with NumG1s 5 and 7 groups, group 5 gets the
                            ' suffix and groups 6 and 7 do not.
                            If (.CustomLabel = 0) Then
                                temp.Text = X1(count)
                                If ((count = ReportSettings.NumG1s) And (NumGrpS > ReportSettings.NumG1s)) Then
                                    temp.Text = X1(count) & StringTable2.GetText(181242)
                                End If
                            Else
                                temp.Text = Legend.GLab(count).TxT.Text

                            End If

                            ' EntryId keeps counting from wherever the previous section in this
                            ' pass stopped, so it indexes Legend.Entry across all sections.
                            Legend.EntryId = Legend.EntryId + 1

                            Select Case pass

                                Case 1
                                    ' NumEntries only grows here and is not reset, so it counts
                                    ' entries only if it starts at zero before pass 1.
                                    Legend.NumEntries = Legend.NumEntries + 1
                                    If (.CustomTitle = 1) Then
                                        TextMeasurer.MeasureText(tempTitle, .TitleWidth, .TitleHeight, g)
                                    Else
                                        .TitleWidth = 0
                                        .TitleHeight = 0
                                    End If

                                    ' During the measuring and recording passes, VertLabCenter and
                                    ' SLModHeight hold the title height and width. Pass 3 reuses
                                    ' them as the text and symbol y positions.
                                    VertLabCenter = .TitleHeight
                                    SLModHeight = .TitleWidth
                                    TextMeasurer.MeasureText(temp, .TWidth, .THeight, g)
                                    ' MaxTHeight keeps the tallest label height seen, and pass 3
                                    ' uses it to shift shorter labels to the right.
                                    If (.THeight > Legend.MaxTHeight) Then
                                        Legend.MaxTHeight = (.THeight)
                                    End If

                                    TextWidth = .TWidth
                                    TextHeight = .THeight
                                    ' Both sizes are percentages turned into factors. For example,
                                    ' a default size of 100 and a custom size of 50 give symWidth
                                    ' 1 and SymBoxScale 0.5, and SymBoxScale stays 1 when the
                                    ' group has no custom size.
                                    symWidth = Legend.GLab(0).SymbolSize * 0.01
                                    If (.CustomSize = 0) Then
                                        SymBoxScale = 1
                                    Else
                                        SymBoxScale = .SymbolSize * 0.01
                                    End If

                                    Select Case Legend.GLabSymDisplayType
                                        Case 0 ' Actual Symbol in the legend
                                            Select Case Legend.GLabUseActualSymSize
                                                Case 0  ' Symbol Radius - This is the old way

                                                    ' The symbol's own percentage is folded into the
                                                    ' radius, after which PcntSize is set to 100. For
                                                    ' example, radius 4, symWidth 1, SymBoxScale 0.5 and
                                                    ' PcntSize 50 give 4 × 1 × 0.5 × 0.5 = 1.
                                                    If (sym.PcntSize > 0) Then
                                                        sym.Radius = sym.Radius * symWidth * SymBoxScale * sym.PcntSize * 0.01
                                                    Else
                                                        sym.Radius = ReportSettings.DefaultRadius * symWidth * SymBoxScale
                                                    End If

                                                    sym.PcntSize = 100

                                                Case 1 ' Scale symbol to font text height

                                                    ' Here the radius follows the label height rather
                                                    ' than the symbol. For example, a TextHeight of 17
                                                    ' with both factors at 1 gives 17 / 3.4 = 5. The
                                                    ' border grows with font size relative to 8, so a
                                                    ' 16-point font doubles it.
                                                    tempf = TextHeight / 3.4 * symWidth * SymBoxScale
                                                    sym.Radius = tempf
                                                    sym.PcntSize = 100
                                                    sym.BorderWidth = sym.BorderWidth * (temp.Font.Size / 8.0F)
                                            End Select
                                        Case 1 ' Diamond symbol in legend
                                            tempf = TextHeight / 3.4 * symWidth * SymBoxScale
                                            sym.Shape.Value = -4
                                            sym.BorderWidth = 0
                                            sym.Radius = tempf
                                            sym.PcntSize = 100


                                        Case 2 ' Invisible symbol in legend
                                            sym.Shape.Value = -1
                                            sym.BorderWidth = 0
                                            sym.Radius = 0
                                            sym.PcntSize = 100
                                    End Select
                                    ' The symbol is rebuilt for every group on every pass, so the
                                    ' radius worked out in pass 1 is stored in SymRadius for
                                    ' passes 2 and 3 to reload.
                                    Legend.GLab(count).SymRadius = sym.Radius




                                ' Passes 2 and 3 do no measuring; they reload text and title sizes
                                ' and the symbol radius that pass 1 stored on the group label.
                                Case 2 ' symbol with and without lines

                                    TextWidth = .TWidth
                                    TextHeight = .THeight
                                    VertLabCenter = .TitleHeight
                                    SLModHeight = .TitleWidth


                                    sym.Radius = .SymRadius
                                    sym.PcntSize = 100
                                    sym.BorderWidth = 0
                                    Select Case Legend.GLabSymDisplayType
                                        Case 0 ' Actual Symbol in the legend
                                            If (Legend.GLabUseActualSymSize = 1) Then
                                                sym.BorderWidth = sym.BorderWidth * (temp.Font.Size / 8.0F)
                                            End If

                                        Case 1 ' Diamond symbol in legend
                                            sym.Shape.Value = -4
                                            sym.BorderWidth = 0

                                        Case 2 ' Invisible symbol in legend
                                            sym.Shape.Value = -1
                                            sym.BorderWidth = 0
                                    End Select



                                ' Unlike pass 2, this pass does not zero the border width first,
                                ' so with GLabUseActualSymSize 1 the border of the freshly built
                                ' symbol is scaled by the font size.
                                Case 3 ' Symbol only

                                    TextWidth = .TWidth
                                    TextHeight = .THeight
                                    VertLabCenter = .TitleHeight
                                    SLModHeight = .TitleWidth


                                    sym.Radius = .SymRadius
                                    sym.PcntSize = 100
                                    Select Case Legend.GLabSymDisplayType
                                        Case 0 ' Actual Symbol in the legend
                                            If (Legend.GLabUseActualSymSize = 1) Then
                                                sym.BorderWidth = sym.BorderWidth * (temp.Font.Size / 8.0F)
                                            End If
                                        Case 1 ' Diamond symbol in legend
                                            sym.Shape.Value = -4
                                            sym.BorderWidth = 0

                                        Case 2 ' Invisible symbol in legend
                                            sym.Shape.Value = -1
                                            sym.BorderWidth = 0
                                    End Select
                            End Select
                            ' With spacing type 0, pass 1 sizes each row as the larger of the text
                            ' height and 2.8 times the radius, and passes 2 and 3 give every row
                            ' MaxBoxHeight. Type 1 always uses the per-entry size. For example,
                            ' TextHeight 12 and radius 5 give max(12, 14) = 14.
                            Select Case (Legend.VertSpacingType)
                                Case 0 ' Fit to symbols
                                    Select Case pass
                                        Case 1
                                            ModBoxHeight = MathHelper.Larger(TextHeight, sym.Radius * 2.8)
                                        Case 2, 3
                                            ModBoxHeight = Legend.MaxBoxHeight
                                    End Select
                                Case 1 ' Uniform (Fit to Text)
                                    ModBoxHeight = MathHelper.Larger(TextHeight, sym.Radius * 2.8)
                                    ' Fill in legend box with values.
                            End Select


                            ' The entry array is created if missing and grown with spare room when
                            ' EntryId passes its last index. For example, a one-element array
                            ' reached with EntryId 1 is resized to indices 0 through 11, keeping
                            ' existing data.
                            If (IsNothing(Legend.Entry)) Then
                                ReDim Legend.Entry(0)
                            End If
                            Dim q = Legend.Entry.Count - 1

                            If (q < Legend.EntryId) Then
                                ReDim Preserve Legend.Entry(Legend.EntryId + 10)
                            End If
                            Select Case pass
                                Case 1

                                    ' Pass 1 only copies the group's extra vertical space into its
                                    ' entry; sizes are recorded in pass 2.
                                    If (Legend.GLab(count).ShowVertSpace <> 0) Then
                                        Legend.Entry(Legend.EntryId).VerticalSpace = Legend.GLab(count).VerticalSpace
                                    End If

                                Case 2
                                    With Legend.Entry(Legend.EntryId)
                                        ' Height briefly holds the starting VertPosition and
                                        ' becomes the real row height at the end of this pass. For
                                        ' example, a start of 40, a box of 14 and spacings of 2
                                        ' and 2 leave VertPosition at 58 and Height at 18.
                                        .Height = Legend.VertPosition
                                        .TitleHeight = VertLabCenter
                                        .TitleWidth = SLModHeight
                                        .WidthText = TextWidth
                                        ' Shape -999 is measured by ChartHelpers, and any other
                                        ' shape is 2.8 times the radius plus the border. For
                                        ' example, radius 5 and border 1 give 15.
                                        Select Case sym.Shape.Value
                                            Case -999
                                                .WidthSymbol = ChartHelpers.MeasureSymbolSize(sym, g)
                                            Case Else
                                                .WidthSymbol = CSng(((sym.Radius * 2.8) + sym.BorderWidth))
                                        End Select
                                        If (Legend.GLab(count).ShowVertSpace <> 0) Then
                                            .VerticalSpace = Legend.GLab(count).VerticalSpace
                                        End If
                                    End With
                                Case 3

                                    ' In orientation 1 the row height comes from the entry's
                                    ' MaxHeight; otherwise it is this entry's box height.
                                    If (Legend.Orientation = 1) Then
                                        s = Legend.Entry(Legend.EntryId).MaxHeight
                                    Else
                                        s = ModBoxHeight

                                    End If


                                    ' pos is the entry's top: the legend top plus the top inside
                                    ' margin, the legend title height, the spacing before, and the
                                    ' entry's Vert offset.
                                    pos = CInt(Legend.Top + Legend.MarginInside(2) + Legend.THeightTitle + Legend.SpacingBefore + Legend.Entry(Legend.EntryId).Vert)
                                    ' A custom title is drawn at the symbol column. In orientation
                                    ' 0 it pushes this entry's label down by its own height.
                                    ' fModBoxHeight holds the x position here, not a height.
                                    If Legend.GLab(count).CustomTitle = 1 Then
                                        fModBoxWidth = Legend.Entry(Legend.EntryId).WidthEntry
                                        fModBoxHeight = Legend.Left + (Legend.MarginInside(0)) + (Legend.Entry(Legend.EntryId).HortSymbol)
                                        AxisRangeCalculator.DrawText(tempTitle, fModBoxWidth, VertLabCenter, fModBoxHeight, pos, 1, g)
                                        If (Legend.Orientation = 0) Then
                                            pos = CInt(pos + VertLabCenter)
                                        End If
                                    End If

                                    ' In orientation 1 every entry moves down by the row's
                                    ' MaxTitleHeight, so labels in one row line up whether or not
                                    ' they have a title.
                                    If Legend.Orientation = 1 Then
                                        pos = CInt(pos + Legend.Entry(Legend.EntryId).MaxTitleHeight)
                                    End If

                                    ' flmod is the label x, VertLabCenter the label y (pos plus 5%
                                    ' of text height), SymLabVertCenter the symbol center x in the
                                    ' middle of its space, and SLModHeight the symbol center y at
                                    ' pos plus s / 2.1.
                                    flmod = Legend.Left + (Legend.MarginInside(0)) + (Legend.Entry(Legend.EntryId).HortText)
                                    VertLabCenter = CInt(pos + TextHeight * 0.05)
                                    SymLabVertCenter = Legend.Left + Legend.MarginInside(0) + Legend.Entry(Legend.EntryId).HortSymbol + Legend.Entry(Legend.EntryId).SymbolSpace / 2

                                    SLModHeight = CSng(pos + (s / 2.1))


                                    ' A label shorter than the row is moved down by half the gap.
                                    ' For example, with pos 100, TextHeight 10 and s 14, the label
                                    ' y goes from 100 to 102.
                                    If TextHeight < s Then
                                        Dim d2 As Single
                                        d2 = Math.Abs(s - TextHeight)
                                        VertLabCenter = CInt(VertLabCenter + (d2 * 0.5))
                                    End If
                                    ' A label shorter than the tallest one moves right by 15% of
                                    ' the difference. For example, 16 against 10 shifts it by 0.9.
                                    If TextHeight < Legend.MaxTHeight Then
                                        Dim d2 As Single
                                        d2 = Math.Abs(Legend.MaxTHeight - TextHeight)
                                        flmod = flmod + (d2 * 0.15)
                                    End If


                                    AxisRangeCalculator.DrawText(temp, TextWidth, ModBoxHeight, flmod, VertLabCenter, 1, g)


                                    ' Display type 2 draws only the text, with no symbol.
                                    If Legend.GLabSymDisplayType <> 2 Then
                                        LineRenderer.DrawSymbol(sym, SymLabVertCenter, SLModHeight, g)
                                    End If

                            End Select

                            ' VertPosition advances by the same rule as the row height above, so
                            ' pass 1 sums individual heights while passes 2 and 3 step by
                            ' MaxBoxHeight under spacing type 0.
                            Select Case Legend.VertSpacingType
                                Case 0
                                    Select Case pass
                                        Case 1
                                            Legend.VertPosition = CInt(Legend.VertPosition + ModBoxHeight)
                                        Case 2, 3
                                            Legend.VertPosition = CInt(Legend.VertPosition + Legend.MaxBoxHeight)
                                    End Select
                                Case 1
                                    Legend.VertPosition = CInt(Legend.VertPosition + ModBoxHeight)
                            End Select
                            Legend.VertPosition = Legend.VertPosition + (Legend.SpacingBefore + Legend.SpacingAfter)


                            ' A group's extra vertical space adds to the running position only in
                            ' orientation 0.
                            If ((Legend.Orientation = 0) And (Legend.GLab(count).ShowVertSpace <> 0)) Then
                                Legend.VertPosition = Legend.VertPosition + Legend.GLab(count).VerticalSpace
                            End If

                            ' Passes 1 and 2 raise MaxBoxHeight, and pass 2 also turns the
                            ' starting position saved in Height into the entry's full height
                            ' including spacing. Pass 3 changes neither.
                            Select Case pass
                                Case 3

                                Case 1
                                    If (ModBoxHeight > Legend.MaxBoxHeight) Then
                                        Legend.MaxBoxHeight = ModBoxHeight
                                    End If

                                Case 2
                                    If (ModBoxHeight > Legend.MaxBoxHeight) Then Legend.MaxBoxHeight = ModBoxHeight
                                    Legend.Entry(Legend.EntryId).Height = (Legend.VertPosition - Legend.Entry(Legend.EntryId).Height)


                            End Select




                        End If
                    End With


                Next K1
            End If


        End Sub
        ''' <summary>
        ''' Maps every non-missing Y in ybMat from the reference axis's nice range onto its actual
        ''' range, then rebuilds MinLinearValue and MaxLinearValue from the new values. For
        ''' ChartType 2 the range comes from per-group running totals of positive and negative
        ''' values, which are returned in yValue1 and yValue2.
        ''' </summary>
        Private Sub ScalePlotValues(ByVal n0 As Integer, ByVal k As Integer, ByRef MinLinearValue As Double, ByRef MaxLinearValue As Double, ByRef yValue1 As Double(,), ByRef yValue2 As Double(,), ByRef Axis As ChartStructures.AxisParmsType, ByRef ybMat As ChartStructures.PlotArrayType(), ByVal ChartType As Integer)

            Dim RefAxis As ChartStructures.AxisParmsType
            Dim yPos(,) As Double
            Dim yNeg(,) As Double


            ' A cloned axis takes the data range and computed scale, so the caller's Axis is not
            ' changed by SetAxisRange or ComputeAxisScale here.
            RefAxis = DirectCast(Axis.Clone, ChartStructures.AxisParmsType)

            RefAxis.Ref.DataMax = MaxLinearValue
            RefAxis.Ref.DataMin = MinLinearValue

            AxisRangeCalculator.SetAxisRange(RefAxis, RefAxis, MinLinearValue, MaxLinearValue)

            ChartHelpers.ComputeAxisScale(RefAxis)

            Dim Ref_Max = RefAxis.Ref.Maximum
            Dim Ref_Max_Nice = RefAxis.Ref.DataMaxNice
            Dim Ref_Min = RefAxis.Ref.Minimum
            Dim Ref_Min_Nice = RefAxis.Ref.DataMinNice

            ' ChartType 2 starts the range and both minimums at 0, so zero always stays inside the
            ' result. Other types start from opposite extremes, so the first value sets both
            ' bounds.
            If ChartType = 2 Then
                Ref_Min_Nice = 0.0
                Ref_Min = 0.0
                MinLinearValue = 0.0
                MaxLinearValue = 0.0
            Else
                MinLinearValue = 1.0E+308
                MaxLinearValue = -1.0E+308
            End If

            ' PctScale is the ratio of the actual span to the nice span. For example, actual 0 to
            ' 90 and nice 0 to 100 give 0.9, so a value of 50 becomes (50 − 0) × 0.9 + 0 = 45.
            Dim PctScale = (Ref_Max - Ref_Min) / (Ref_Max_Nice - Ref_Min_Nice)
            ' The totals arrays have rows 0 through k and are indexed by each point's Grp1, so
            ' every Grp1 must lie in that range.
            ReDim yPos(k, 0)
            ReDim yNeg(k, 0)

            Dim i2 As Integer
            Dim j = 1
            ' Points are read from index 1 through n0; index 0 of ybMat is not touched.
            For i2 = j To n0
                ' Only missing values (-1.7E+308) are left unchanged and do not affect the range.
                If ybMat(i2).Y <> -1.7E+308 Then
                    ybMat(i2).Y = ((ybMat(i2).Y - Ref_Min_Nice) * PctScale) + Ref_Min

                    If (ChartType <> 2) Then
                        If (ybMat(i2).Y > MaxLinearValue) Then
                            MaxLinearValue = ybMat(i2).Y
                        End If
                        If (ybMat(i2).Y < MinLinearValue) Then
                            MinLinearValue = ybMat(i2).Y
                        End If

                    Else
                        ' Zero values go to the negative total, where adding them changes nothing.
                        If (ybMat(i2).Y > 0) Then
                            yPos(ybMat(i2).Grp1, 0) = yPos(ybMat(i2).Grp1, 0) + ybMat(i2).Y
                        Else
                            yNeg(ybMat(i2).Grp1, 0) = yNeg(ybMat(i2).Grp1, 0) + ybMat(i2).Y
                        End If


                        ' Both running totals are checked against both bounds after every point,
                        ' so the range covers every partial sum, not only the final totals.
                        If (yPos(ybMat(i2).Grp1, 0) > MaxLinearValue) Then
                            MaxLinearValue = yPos(ybMat(i2).Grp1, 0)
                        End If

                        If (yPos(ybMat(i2).Grp1, 0) < MinLinearValue) Then
                            MinLinearValue = yPos(ybMat(i2).Grp1, 0)
                        End If


                        If (yNeg(ybMat(i2).Grp1, 0) > MaxLinearValue) Then
                            MaxLinearValue = yNeg(ybMat(i2).Grp1, 0)
                        End If

                        If (yNeg(ybMat(i2).Grp1, 0) < MinLinearValue) Then
                            MinLinearValue = yNeg(ybMat(i2).Grp1, 0)
                        End If

                    End If
                End If
            Next i2

            ' Only ChartType 2 writes yValue1 and yValue2; for other types the caller's arrays are
            ' left as they were.
            If ChartType = 2 Then
                yValue1 = yPos
                yValue2 = yNeg

            End If

        End Sub
        ''' <summary>
        ''' Returns False when there are no extension lines, or when an active group axis line
        ''' already sits on or beyond the reference value ExtensionLines(1). Each of the two axis
        ''' checks can only clear the result, never set it back to True.
        ''' </summary>
        Private Function ShouldDrawExtensionLines(ByRef Chart As BarChartStructure) As Boolean

            ' This function tests if the top extension line is needed.


            Dim HiAxisLine, TestVal, LoPosVal, HiPosVal, XAxisLine As Double


            ShouldDrawExtensionLines = True

            XAxisLine = Chart.ExtensionLines(1).Value   'this is the reference line for the groups
            LoPosVal = Chart.Axis(Chart.Meta.LoNum).Ref.Minimum
            HiPosVal = Chart.Axis(Chart.Meta.LoNum).Ref.Maximum

            TestVal = Chart.Axis(Chart.Meta.LoNum).Ref.Minimum  ' lowest value of reference axis

            If Chart.NumExtensionLines > 0 Then

                With Chart.Axis(Chart.Meta.LoGrp)

                    ' For the low group axis, a numeric crossing equal to the reference value
                    ' suppresses the lines. Without a numeric crossing, a reference at the axis
                    ' minimum suppresses them only when iExtend of the high group is 0, and a
                    ' reference below the minimum always does.
                    If (.Line.Active <> 0) Then ' Check for referenced axis line

                        If (IsNumeric(.CrossesAxis)) Then    ' Check for groups axis line
                            ' The crossing value is read through an Object temporary and then
                            ' written back to CrossesAxis as a string.
                            Dim Temp As Object = .CrossesAxis
                            Dim d = MathHelper.ReadDouble(Temp)
                            .CrossesAxis = CStr(Temp)
                            HiAxisLine = d
                            If (HiAxisLine = XAxisLine) Then
                                ShouldDrawExtensionLines = False
                            End If
                        Else
                            If (XAxisLine = TestVal) Then
                                If (Chart.Meta.iExtend(Chart.Meta.HiGrp) = 0) Then  'defined by user
                                    ShouldDrawExtensionLines = False
                                End If
                            Else
                                If (XAxisLine < TestVal) Then ShouldDrawExtensionLines = False
                            End If
                        End If
                    End If
                End With


                ' The high group axis mirrors the low-axis check against the reference axis
                ' maximum, testing iExtend of the low group and suppressing when the reference
                ' lies above the maximum.
                With Chart.Axis(Chart.Meta.HiGrp)
                    If (.Line.Active <> 0) Then

                        If (IsNumeric(.CrossesAxis)) Then    ' Check for groups axis line
                            Dim Temp As Object = .CrossesAxis
                            Dim d = MathHelper.ReadDouble(Temp)
                            .CrossesAxis = CStr(Temp)
                            HiAxisLine = d
                            If (HiAxisLine = XAxisLine) Then ShouldDrawExtensionLines = False

                        Else
                            If (XAxisLine = HiPosVal) Then
                                If (Chart.Meta.iExtend(Chart.Meta.LoGrp) = 0) Then  'defined by user
                                    ShouldDrawExtensionLines = False
                                End If
                            Else
                                If (XAxisLine > HiPosVal) Then ShouldDrawExtensionLines = False
                            End If
                        End If
                    End If
                End With

            Else
                ShouldDrawExtensionLines = False
            End If
        End Function
        ''' <summary>
        ''' Pads one end of the value range by 1% of its span, but only for extended-bar plots or
        ''' bar display. Fill direction Zero leaves both ends alone. Up raises Max only when it is
        ''' below the reference line, and Down lowers Min only when it is above it. For example, Min
        ''' 0, Max 50, a line at 60 and Up give Max 50.5.
        ''' </summary>
        Private Sub AdjustBarFillBounds(ByRef Min As Double, ByRef Max As Double, ByRef Chart As BarChartStructure)
            Dim tmpMin As Double

            tmpMin = ((Max - Min) / 100)
            If (((Chart.PlotType = PlotKind.ExtendedBar) Or (Chart.BarS.BarOrDot = BRAVATRO.Enums._BarOrDot.Bar))) Then
                Select Case (Chart.BarFillDirection)
                    Case BRAVATRO.Enums._BarFillDirection.Zero
                    Case BRAVATRO.Enums._BarFillDirection.Up
                        If (Max < Chart.ExtensionLines(1).Value) Then
                            Max = Max + tmpMin
                        End If

                    Case BRAVATRO.Enums._BarFillDirection.Down
                        If (Min > Chart.ExtensionLines(1).Value) Then
                            Min = Min - tmpMin
                        End If

                End Select


            End If
        End Sub


    End Module
End Namespace

' RenderLegend walks the legend's EntryOrder list and sends each slot to the routine for its kind:
' group entries chosen by form type, the legend itself, line entries, or extra symbol entries. For
' a combined form it switches Formtype to one concrete plot type and re-enters itself with the
' module flag ComboGroupPass set, so only group slots run and EntryId keeps counting.
' LayoutLegendEntries handles line entries in three passes picked by apass: pass 1 measures text
' and chooses line lengths and widths, pass 2 records each entry's geometry in Legend.Entry, and
' pass 3 draws title, line symbol and text from the stored values. Legend.EntryId, VertPosition
' and MaxBoxHeight carry across entries and passes, so the passes must run in order on the same
' Legend.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule

    ''' <summary>
    ''' apass is handed unchanged to every drawing routine. BP is ByRef because Formtype is changed
    ''' and then restored inside the combined-form branches.
    ''' </summary>
    Sub RenderLegend(ByVal apass As Integer, _
                     ByRef BP As BoxPlotStructure, _
                     ByRef g As Graphics)

        Dim i As Integer
        Dim j As Integer

        ' EntryId restarts at 0 on each call, so every pass numbers its entries from the same
        ' start. The group call of a combined plot continues the numbering instead.
        If Not ComboGroupPass Then BP.Legend.EntryId = 0

        ' EntryOrder slot values select the entry kind: 0 group entries, 1 DrawLegend, 2 line
        ' entries, 3 extra symbol entries.
        For i = 0 To BP.Legend.NumEntryOrder
            ' During the nested combined-form call only group slots (value 0) run, so the legend,
            ' line and symbol entries are not handled twice.
            If ComboGroupPass AndAlso BP.Legend.EntryOrder(i) <> 0 Then Continue For
            Select Case BP.Legend.EntryOrder(i)
                Case 0
                    Select Case BP.Formtype
                        Case _FormType.BoxPlotFrm1
                            ' With no box sections both fill arguments come from Side(0).
                            ' Otherwise the second fill comes from Side(1).
                            If BP.Box.NumSections = 0 Then
                                j = 0
                            Else
                                j = 1
                            End If
                            Call DrawGroupEntries(apass, BP.Formtype, BP.BD.NumGrp1s, BP.Box.Side(0).BoxFill, _
                                                  BP.Box.Side(j).BoxFill, BP.BD.Grp1Name, BP.Legend, g)
                        Case _FormType.BoxPlotFrm2
                            If BP.Box.NumSections = 0 Then
                                j = 0
                            Else
                                j = 1
                            End If
                            Call DrawGroupEntries(apass, BP.Formtype, BP.BD.NumGrp2s, BP.Box.Side(0).BoxFill, _
                                                  BP.Box.Side(j).BoxFill, BP.BD.Grp2Name, BP.Legend, g)
                        ' Density and histogram entries pass the same fill twice, because these
                        ' forms have a single fill.
                        Case _FormType.DensityPlotFrm1
                            Call DrawGroupEntries(apass, BP.Formtype, BP.BD.NumGrp1s, BP.Density.Fill, _
                                                  BP.Density.Fill, BP.BD.Grp1Name, BP.Legend, g)
                        Case _FormType.DensityPlotFrm2
                            Call DrawGroupEntries(apass, BP.Formtype, BP.BD.NumGrp2s, BP.Density.Fill, _
                                                  BP.Density.Fill, BP.BD.Grp2Name, BP.Legend, g)
                        Case _FormType.DotPlotFrm1
                            Call DrawDotPlotEntries(apass, BP.BD.NumGrp1s, BP.DotPlot, BP.BD.Grp1Name, BP.Legend, g)
                        Case _FormType.DotPlotFrm2
                            Call DrawDotPlotEntries(apass, BP.BD.NumGrp2s, BP.DotPlot, BP.BD.Grp2Name, BP.Legend, g)
                        Case _FormType.ErrorBarFrm1
                            Call DrawErrorBarEntries(apass, BP.Formtype, BP.BD.NumGrp1s, BP.ErrBar, BP.BD.Grp1Name, BP.Legend, g)
                        Case _FormType.ErrorBarFrm2
                            Call DrawErrorBarEntries(apass, BP.Formtype, BP.BD.NumGrp2s, BP.ErrBar, BP.BD.Grp2Name, BP.Legend, g)
                        Case _FormType.HistogramFrm1
                            Call DrawGroupEntries(apass, BP.Formtype, BP.BD.NumGrp1s, BP.HP.Histo.FillG, _
                                                  BP.HP.Histo.FillG, BP.BD.Grp1Name, BP.Legend, g)
                        Case _FormType.HistogramFrm2
                            Call DrawGroupEntries(apass, BP.Formtype, BP.BD.NumGrp2s, BP.HP.Histo.FillG, _
                                                  BP.HP.Histo.FillG, BP.BD.Grp2Name, BP.Legend, g)
                        ' Percentile forms draw the group entries with the fill of segment 1, then
                        ' add the percentile entries after them.
                        Case _FormType.PercentileFrm1
                            Call DrawGroupEntries(apass, BP.Formtype, BP.BD.NumGrp1s, BP.PTile.Segments(1).FillGroups, _
                                                  BP.PTile.Segments(1).FillGroups, BP.BD.Grp1Name, BP.Legend, g)
                            Call DrawPercentileEntries(apass, BP, g)
                        Case _FormType.PercentileFrm2
                            Call DrawGroupEntries(apass, BP.Formtype, BP.BD.NumGrp2s, BP.PTile.Segments(1).FillGroups, _
                                                  BP.PTile.Segments(1).FillGroups, BP.BD.Grp2Name, BP.Legend, g)
                            Call DrawPercentileEntries(apass, BP, g)
                        ' The combined form picks the first shown plot in this order: percentile
                        ' or box, density, dot, error bar, histogram, falling back to box plot. A
                        ' shown percentile plot maps to the box plot form, not to a percentile
                        ' form.
                        Case _FormType.ComboFrm1
                            If BP.PTile.ShowPercentilePlot = 1 Then
                                BP.Formtype = _FormType.BoxPlotFrm1
                            ElseIf BP.Box.ShowBoxPlot = 1 Then
                                BP.Formtype = _FormType.BoxPlotFrm1
                            ElseIf BP.Density.ShowDensity = 1 Then
                                BP.Formtype = _FormType.DensityPlotFrm1
                            ElseIf BP.Box.ShowDotPlot = 1 Then
                                BP.Formtype = _FormType.DotPlotFrm1
                            ElseIf BP.ErrBar.ShowErrorBar = 1 Then
                                BP.Formtype = _FormType.ErrorBarFrm1
                            ElseIf BP.HP.Active = 1 Then
                                BP.Formtype = _FormType.HistogramFrm1
                            Else
                                BP.Formtype = _FormType.BoxPlotFrm1
                            End If
                            ' Re-enters RenderLegend, which now takes the concrete Formtype branch
                            ' above for each group slot and skips every other slot.
                            Call RenderComboGroupEntries(apass, BP, g)
                            ' BP is ByRef, so Formtype must be put back or the caller and later
                            ' passes would see the concrete form instead of the combined one.
                            BP.Formtype = _FormType.ComboFrm1
                        Case _FormType.ComboFrm2
                            If BP.PTile.ShowPercentilePlot = 1 Then
                                BP.Formtype = _FormType.BoxPlotFrm2
                            ElseIf BP.Box.ShowBoxPlot = 1 Then
                                BP.Formtype = _FormType.BoxPlotFrm2
                            ElseIf BP.Density.ShowDensity = 1 Then
                                BP.Formtype = _FormType.DensityPlotFrm2
                            ElseIf BP.Box.ShowDotPlot = 1 Then
                                BP.Formtype = _FormType.DotPlotFrm2
                            ElseIf BP.ErrBar.ShowErrorBar = 1 Then
                                BP.Formtype = _FormType.ErrorBarFrm2
                            ElseIf BP.HP.Active = 1 Then
                                BP.Formtype = _FormType.HistogramFrm2
                            Else
                                BP.Formtype = _FormType.BoxPlotFrm2
                            End If
                            Call RenderComboGroupEntries(apass, BP, g)
                            BP.Formtype = _FormType.ComboFrm2
                    End Select
                Case 1
                    Call DrawLegend(apass, BP, g)
                Case 2
                    Call LayoutLegendEntries(apass, BP.NumLines, BP.Legend, BP.ExtraLines, BP.Line, g)
                Case 3
                    Call DrawExtraSymbolEntries(apass, BP, g)
            End Select
        Next i
    End Sub

    ''' <summary>
    ''' Module-level flag read by RenderLegend: when True, EntryId is not reset and only group slots
    ''' are processed.
    ''' </summary>
    Private ComboGroupPass As Boolean

    Private Sub RenderComboGroupEntries(ByVal apass As Integer, _
                                        ByRef BP As BoxPlotStructure, _
                                        ByRef g As Graphics)
        ' The flag is set before the nested call and cleared in Finally, so an exception inside
        ' the nested call cannot leave later legend renders skipping non-group slots.
        ComboGroupPass = True
        Try
            Call RenderLegend(apass, BP, g)
        Finally
            ComboGroupPass = False
        End Try
    End Sub

    ''' <summary>
    ''' Entries 1 to NumLines come from Line(); higher indices map to ExtraLines(i - NumLines).
    ''' VLab(0) holds default text, length and width settings and is never an entry itself.
    ''' VertPosition is advanced by each shown entry.
    ''' </summary>
    Sub LayoutLegendEntries(ByVal apass As Integer, _
                            ByRef NumLines As Integer, _
                            ByRef Legend As ChartStructures.LegendType, _
                            ByRef ExtraLines() As ChartStructures.ExtraLineStructure, _
                            ByRef Line() As ChartStructures.ActiveLineStructure, _
                            ByRef g As Graphics)

        Dim abc_Title As ChartStructures.TextLineStructure
        Dim TitleWidth As Single
        Dim TitleHeight As Single
        Dim TW As Single
        Dim TH As Single
        Dim GT As ChartStructures.LineGroupsStructure

        Dim ltitle As ChartStructures.TextLineStructure 'used for temporary fonts
        Dim LineWidth As Single
        Dim VertSpace As Single
        Dim icont As Integer
        Dim SymbolLength As Integer
        Dim BeginX As Integer
        Dim EndX As Integer
        Dim EndY As Integer
        Dim HPos1 As Single
        Dim VPos1 As Integer
        Dim VPos2 As Integer
        Dim HPos2 As Single
        Dim BoxHeight As Single
        Dim EntryWidth As Single
        Dim LineActive As Integer
        Dim ValidLine As Integer
        Dim i As Integer

        ' Both text structures start from defaults, so abc_Title is valid even when no entry has a
        ' custom title.
        ltitle.LL_TextLineDefault()
        abc_Title.LL_TextLineDefault()

        icont = 0

        For i = 1 To Legend.NumVLab
            ' icont is reset for every label before StartNewColumn can update it.
            icont = 0
            With Legend.VLab(i)

                LineActive = 0
                ' A plotted line counts only if it is Active and all four coordinates are numeric.
                ' Active is multiplied by the 0/1 validity flag, so any non-numeric coordinate
                ' gives 0.
                If i <= NumLines Then
                    ValidLine = 0
                    With Line(i)
                        If IsNumeric(.X1) And IsNumeric(.X2) And IsNumeric(.Y1) And IsNumeric(.Y2) Then
                            ValidLine = 1
                        End If
                        LineActive = .Active * ValidLine
                    End With
                Else
                    ' Extra lines skip the coordinate check and use only their Active flag.
                    With ExtraLines(i - NumLines)
                        LineActive = .Active
                    End With
                End If

                'Check to see if the line will be shown
                If .Show <> 0 And LineActive <> 0 Then
                    ' Column breaks are decided only while measuring, and the later passes rely on
                    ' that layout.
                    If apass = 1 Then
                        Call LegendLayout.StartNewColumn(icont, Legend.VLab(i).NewColumn, Legend)
                    End If
                    'Check on title
                    If .CustomTitle = 1 Then
                        ' The custom title is cloned into abc_Title. Without CustomTitle,
                        ' abc_Title keeps whatever it held from an earlier entry, but it is then
                        ' neither measured nor drawn.
                        abc_Title = CType(.Title.Clone(), ChartStructures.TextLineStructure)
                    End If

                    ' GT is the style used to draw the legend's line sample. Width and Grp are set
                    ' on this cloned value.
                    If i <= NumLines Then
                        GT = CType(Line(i).Line.Clone(), ChartStructures.LineGroupsStructure)
                    Else
                        GT = CType(ExtraLines(i - NumLines).Line.Clone(), ChartStructures.LineGroupsStructure)
                    End If

                    'Set Default Font Attributes
                    If .CustomFont = 0 Then
                        ' Without a custom font the entry uses the default label font from
                        ' VLab(0), and VLabColorSource chooses the colour.
                        ltitle = CType(Legend.VLab(0).TxT.Clone(), ChartStructures.TextLineStructure)

                        Select Case Legend.VLabColorSource
                            Case 0
                                ltitle.Color = Legend.VLab(0).TxT.Color
                            ' Colour source 1 takes the colour and transparency of the line's
                            ' first group, so the label matches its line. Other values keep the
                            ' font's own colour.
                            Case 1
                                'Use Map Color
                                ltitle.Color = ChartAxisHelpers.GetFillArgb(GT.Group(0).Fill)
                                ltitle.Transparency = GT.Group(0).Transparency
                            Case Else
                                'do nothing
                        End Select

                    Else
                        ltitle = CType(.TxT.Clone(), ChartStructures.TextLineStructure)
                    End If

                    ' Layout settings are copied separately from the font, so an entry can use a
                    ' custom font with the default layout or the reverse.
                    If .CustomLayout = 0 Then
                        Call ChartAxisHelpers.CopyTextLayout(Legend.VLab(0).TxT, ltitle)
                    Else
                        Call ChartAxisHelpers.CopyTextLayout(.TxT, ltitle)
                    End If

                    ' BeginX is borrowed to hold the layout index, and vertical alignment for that
                    ' layout is forced to 0. The entry's own text is always used, whichever font
                    ' was chosen.
                    BeginX = ltitle.LayType
                    ltitle.VertAlign(BeginX) = 0
                    ltitle.Text = Legend.VLab(i).TxT.Text

                    ' EntryId rises once per shown entry, in the same order in every pass, so pass
                    ' 2 and 3 find the Entry slot that pass 1 filled.
                    Legend.EntryId = Legend.EntryId + 1

                    Select Case apass
                        Case 1
                            ' Pass 1 measures and stores results on the label (TWidth, THeight,
                            ' TitleWidth, TitleHeight, LineLength, LineWidth). Passes 2 and 3 read
                            ' these back instead of measuring again.
                            Legend.NumEntries = Legend.NumEntries + 1

                            'Variable Label First
                            If .CustomTitle = 1 Then
                                Call TextMeasurer.MeasureText(abc_Title, .TitleWidth, _
                                                                 .TitleHeight, g)
                            Else
                                .TitleWidth = 0
                                .TitleHeight = 0
                            End If
                            TitleHeight = .TitleHeight
                            TitleWidth = .TitleWidth

                            'Variable Text
                            Call TextMeasurer.MeasureText(ltitle, .TWidth, .THeight, g)
                            ' MaxTHeight records the tallest label text across entries and is used
                            ' in pass 3 to nudge shorter text.
                            If .THeight > Legend.MaxTHeight Then
                                Legend.MaxTHeight = .THeight
                            End If

                            TW = .TWidth
                            TH = .THeight
                            'Select Line
                            If Legend.VLab(i).CustomLength = 0 Then
                                .LineLength = Legend.VLab(0).Length ' Default length
                            Else
                                .LineLength = Legend.VLab(i).Length
                            End If

                            'Set WidthLine
                            .LineWidth = GT.Group(0).Style.Width  'Default
                            ' Width precedence: the line's own style width, then the legend
                            ' default if VLabWidthSource is 1, then the entry's custom width,
                            ' which wins last.
                            If Legend.VLabWidthSource = 1 Then
                                .LineWidth = Legend.VLab(0).Width
                            End If
                            If Legend.VLab(i).CustomWidth = 1 Then
                                .LineWidth = Legend.VLab(i).Width
                            End If

                            GT.Grp = 0

                        ' Pass 2 restores the measured values and applies the chosen width to the
                        ' sample line.
                        Case 2
                            TW = .TWidth
                            TH = .THeight
                            TitleHeight = .TitleHeight
                            TitleWidth = .TitleWidth
                            GT.Group(0).Style.Width = .LineWidth
                        Case 3
                            TW = .TWidth
                            TH = .THeight
                            TitleHeight = .TitleHeight
                            TitleWidth = .TitleWidth
                            GT.Grp = 0
                    End Select

                    'VertSpace
                    Dim height As Single
                    Dim VS As Single

                    ' Spacing type 0 gives uniform rows: pass 1 finds each entry's own height, and
                    ' passes 2 and 3 use MaxBoxHeight from pass 1. Type 1 sizes each row
                    ' independently. Row height is the larger of text height and 1.2 times the
                    ' line width; for example, TH 14 and width 20 gives 24, while width 3 gives
                    ' 14.
                    height = 1.2
                    Select Case Legend.VertSpacingType
                        Case 0 'Max Height
                            Select Case apass
                                Case 1 'Set Linewidth
                                    VS = MathHelper.Larger(TH, .LineWidth * height)
                                Case 2, 3
                                    VS = Legend.MaxBoxHeight
                            End Select
                        Case 1 'All independent
                            VS = MathHelper.Larger(TH, .LineWidth * height)
                    End Select

                    ' Entry starts with 11 slots (0 to 10). When EntryId passes the upper bound,
                    ' it grows to EntryId + 10, keeping existing data; for example, 11 slots and
                    ' EntryId 11 give 22 slots.
                    If Legend.Entry Is Nothing Then
                        ReDim Legend.Entry(10)
                    End If
                    BeginX = Legend.Entry.Count - 1
                    If BeginX < 0 Then BeginX = 0
                    If BeginX < Legend.EntryId Then
                        ReDim Preserve Legend.Entry(Legend.EntryId + 10)
                    End If

                    Select Case apass
                        Case 1 'Vert Pos and Vert Space
                            ' Any extra vertical gap is stored on the entry from pass 1 so the
                            ' layout can account for it.
                            If Legend.VLab(i).ShowVertSpace Then
                                Legend.Entry(Legend.EntryId).VerticalSpace = _
                                Legend.VLab(i).VerticalSpace
                            End If
                        Case 2 'Vert Pos and Vert Space

                            'Define the Line Length
                            LineWidth = .LineLength
                            'define end of entry
                            With Legend.Entry(Legend.EntryId)
                                ' Height first holds the starting VertPosition. After VertPosition
                                ' advances below, it is replaced by the difference, giving the
                                ' entry's full height.
                                .Height = Legend.VertPosition
                                .TitleHeight = TitleHeight
                                .TitleWidth = TitleWidth
                                .WidthText = TW
                                ' WidthSymbol is the sample line length, which LineWidth holds
                                ' here.
                                .WidthSymbol = LineWidth
                                If Legend.VLab(i).ShowVertSpace Then
                                    .VerticalSpace = Legend.VLab(i).VerticalSpace
                                End If
                            End With

                        ' Pass 3 draws using Vert, HortSymbol, HortText, SymbolSpace and
                        ' WidthEntry from Legend.Entry, which are read here but not set in this
                        ' method.
                        Case 3 'Draw

                            SymbolLength = .LineLength
                            GT.Group(0).Style.Width = .LineWidth

                            ' Horizontal legends (Orientation 1) use the entry's MaxHeight so all
                            ' items in a row share one box height. Vertical legends use the row
                            ' spacing VS.
                            If Legend.Orientation = 1 Then
                                BoxHeight = Legend.Entry(Legend.EntryId).MaxHeight
                            Else
                                BoxHeight = VS
                            End If

                            ' Top of the entry: legend top, inner top margin (index 2), legend
                            ' title height, SpacingBefore, then the entry's own vertical offset.
                            VPos2 = CInt(Legend.Top + Legend.MarginInside(2) + Legend.THeightTitle + _
                                         Legend.SpacingBefore + Legend.Entry(Legend.EntryId).Vert)

                            ' The custom title is drawn at the symbol's x position across the full
                            ' entry width. In a vertical legend it pushes the line and text down
                            ' by its height.
                            If Legend.VLab(i).CustomTitle = 1 Then
                                EntryWidth = Legend.Entry(Legend.EntryId).WidthEntry
                                HPos2 = Legend.Left + Legend.MarginInside(0) + _
                                        Legend.Entry(Legend.EntryId).HortSymbol
                                Call AxisRangeCalculator.DrawText(abc_Title, EntryWidth, TitleHeight, _
                                                                              CInt(HPos2), VPos2, 1, g)
                                If Legend.Orientation = 0 Then
                                    VPos2 = VPos2 + TitleHeight
                                End If
                            End If

                            ' In a horizontal legend every entry is shifted by the tallest title
                            ' in its row, whether or not it has a title, so symbols and text line
                            ' up.
                            If Legend.Orientation = 1 Then
                                VPos2 = VPos2 + Legend.Entry(Legend.EntryId).MaxTitleHeight
                            End If

                            ' The line sample is horizontal, at the vertical middle of the box.
                            VPos1 = CInt(VPos2 + BoxHeight / 2)
                            EndY = VPos1

                            'Line Begin X
                            BeginX = Legend.Left + Legend.MarginInside(0) + _
                            Legend.Entry(Legend.EntryId).HortSymbol
                            ' Centres the sample in its symbol space; for example, SymbolSpace 40
                            ' and length 30 start it 5 units in.
                            BeginX = CInt(BeginX + _
                                     (Legend.Entry(Legend.EntryId).SymbolSpace - SymbolLength) / 2)

                            'Line End X
                            EndX = BeginX + SymbolLength

                            Call LineRenderer.DrawLine(0, BeginX, VPos1, EndX, EndY, GT, g)

                            'Text
                            HPos1 = Legend.Left + Legend.MarginInside(0) + _
                            Legend.Entry(Legend.EntryId).HortText
                            ' Text shorter than the tallest label is moved right by 15% of the
                            ' height difference; for example, MaxTHeight 20 and TH 14 give 0.9.
                            If TH < Legend.MaxTHeight Then
                                LineWidth = Math.Abs(Legend.MaxTHeight - TH)
                                HPos1 = HPos1 + LineWidth * 0.15
                            End If
                            ' The text is first offset by half of the box-to-text height gap. When
                            ' the text is shorter than the box, half of the VS-to-text gap is
                            ' added too; for example, box and VS 24 with TH 14 give 5 + 5 = 10.
                            VPos1 = CInt(VPos2 + (Math.Abs(BoxHeight - TH)) / 2)
                            If TH < BoxHeight Then
                                VertSpace = Math.Abs(VS - TH)
                                VPos1 = CInt(VPos1 + VertSpace * 0.5)
                            End If
                            Call AxisRangeCalculator.DrawText(ltitle, TW, VS, HPos1, VPos1, 1, g)

                    End Select

                    ' The advance matches the row height chosen above: MaxBoxHeight for uniform
                    ' rows in passes 2 and 3, otherwise the entry's own VS.
                    Select Case Legend.VertSpacingType
                        Case 0
                            Select Case apass
                                Case 1
                                    Legend.VertPosition = CInt(Legend.VertPosition + VS)
                                Case 2, 3
                                    Legend.VertPosition = CInt(Legend.VertPosition + Legend.MaxBoxHeight)
                            End Select
                        Case 1
                            Legend.VertPosition = CInt(Legend.VertPosition + VS)
                    End Select

                    ' Spacing before and after is added after every shown entry in every pass, so
                    ' the running positions stay equal across passes.
                    Legend.VertPosition = Legend.VertPosition + (Legend.SpacingBefore + _
                                                                 Legend.SpacingAfter)

                    ' Per-entry extra gaps add to the running position only in vertical legends.
                    ' Horizontal legends leave them in the stored Entry data.
                    If Legend.Orientation = 0 Then
                        If Legend.VLab(i).ShowVertSpace Then
                            Legend.VertPosition = Legend.VertPosition + _
                                Legend.VLab(i).VerticalSpace
                        End If
                    End If

                    ' Pass 3 keeps no running maxima. Passes 1 and 2 raise MaxBoxHeight to the
                    ' largest row height seen.
                    Select Case apass
                        Case 3
                        Case 1
                            If VS > Legend.MaxBoxHeight Then
                                Legend.MaxBoxHeight = VS
                            End If
                            VertSpace = Legend.HortPosition + TW
                        Case 2
                            ' Entry height is the VertPosition advance for this entry, including
                            ' spacing and any extra gap.
                            Legend.Entry(Legend.EntryId).Height = Legend.VertPosition - _
                            Legend.Entry(Legend.EntryId).Height
                            If VS > Legend.MaxBoxHeight Then
                                Legend.MaxBoxHeight = VS
                            End If

                            VertSpace = Legend.HortPosition + TW
                    End Select
                End If 'Check on Show

            End With
        Next i
    End Sub

End Module
End Namespace

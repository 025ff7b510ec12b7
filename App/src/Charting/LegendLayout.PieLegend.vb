' Lays out and draws the labels around a pie chart's slices, plus the one or two title lines at
' the top of a legend box. Each routine is called once per pass with an ID of 1, 2 or 3. Pass 1
' measures text and symbol sizes and keeps running maxima. Pass 2 stores each entry's widths and
' heights in the entry array. Pass 3 draws titles, labels and connecting lines at positions read
' back from that array and from the sizes kept in pass 1. Both routines move VertPosition forward
' in the same way in every pass, so the vertical layout found while measuring matches the one used
' while drawing.
Option Strict Off

Namespace Charting

Partial Module LegendLayout

    ''' <summary>
    ''' D is read from index 1 to Pie.PD.N for the totals and from 1 to Length for the entries.
    ''' LabeledType picks value, percent or slice text for labels that are not customised, and it
    ''' also decides which connecting lines are drawn. L.EntryId and L.VertPosition are only
    ''' increased here, never reset, so they must be set back before each pass for entry numbers to
    ''' line up between passes.
    ''' </summary>
    Public Sub LayoutPieLegendEntries(ByVal D() As ChartStructures.PieArrayType, ByVal ID As Integer, ByVal Length As Integer, ByVal Pie As ChartStructures.PieChartType, ByRef L As ChartStructures.LegendPieLabelType, ByRef G As Graphics, ByVal LabeledType As BRAVATRO.Enums._CustomLabelType)

        Dim T1 As Single
        Dim cs1 As ChartStructures.TextPieLineStructure
        Dim FW As Single
        Dim FH As Single
        Dim FH1 As Single

        Dim ctb As ChartStructures.TextLineStructure

        Dim FWT As Single

        Dim SW As Single
        Dim SH1 As Single
        Dim SW1 As Single
        Dim LabelX As Integer
        Dim LabelY As Integer
        Dim LineStartX As Single
        Dim LineEndX As Single
        Dim BoxH As Single

        Dim XX As Single
        Dim YY As Integer
        Dim SSS As ChartStructures.SliceStructure

        Dim TitleH As Single
        Dim TitleW As Single

        Dim cg As ChartStructures.LineGroupsStructure

        cs1.Initialize()
        ctb.Initialize()


        Dim ThetaPX As Single
        Dim ThetaCI As Single
        Dim ThetaCI1 As Single
        Dim YY1 As Single
        Dim YY2 As Single
        Dim ThetaAngle As Single

        Dim X As Double
        Dim Y As Double
        Dim M As Integer
        Dim XK As Integer
        Dim J As Integer
        Dim K As Integer
        Dim Y1 As Single
        Dim Y2 As Single
        Dim PieChartSlice As Single
        Dim LineStartType As BRAVATRO.Enums._LineStartType
        Dim LabeledTypeC As BRAVATRO.Enums._CustomLabelType

        Dim ThetaAngle1 As Single

        Dim YY3 As Single
        Dim YY4 As Single
        Dim YYI As Integer
        Dim MaxY As Double
        Dim MinY As Double
        ' T1 keeps the starting angle while ThetaAngle1 moves past each slice drawn in pass 3;
        ' with a StartAngle of 90 both start at 270.
        ThetaAngle1 = 360 - Pie.PD.StartAngle
        T1 = ThetaAngle1
        Dim LineOnTop As Single
        Dim I10 As Integer


        Dim Sum1 As Double
        Dim X0 As Double
        Dim Y0 As Double


        ' MaxY and MinY start at opposite extremes so that the first accepted point sets both.
        MaxY = -1.0E+308
        MinY = 1.0E+308


        ' Each point is passed through its axis's scale transform. Points whose transformed X or Y
        ' equals -1.7E+308 are left out. Absolute values are summed, so for Y values 10, -30 and
        ' 60 the result is Sum1 = 100, MaxY = 60 and MinY = -30.
        For I10 = 1 To Pie.PD.N
            X0 = AxisRangeCalculator.TransformValue(D(I10).X, Pie.Axis(2).Scale, Pie.Axis(2).LogBaseId)
            Y0 = AxisRangeCalculator.TransformValue(D(I10).Y, Pie.Axis(0).Scale, Pie.Axis(0).LogBaseId)
            If (X0 <> -1.7E+308) And (Y0 <> -1.7E+308) Then
                Sum1 += Math.Abs(Y0)
                If Y0 > MaxY Then MaxY = Y0
                If Y0 < MinY Then MinY = Y0

            End If
        Next
        ' Without this, all-zero data would divide by zero in the percent and angle formulas; with
        ' Sum1 = 1 every percent and angle comes out as 0.
        If Sum1 = 0 Then Sum1 = 1
        ' X and Y are the fixed coordinates that pass 3 converts to the pixel centre handed to
        ' PlacePieLabel.
        X = 50
        Y = 50
        ' Automatic decimals are worked out only when the data has a spread; one value, or all
        ' equal values, gives 0 decimals. BuildFormatStrings must run after NumDecimals is set,
        ' because the OutNumberFormatString used for the labels is built from it.
        If Pie.LegendLabelsValues.LabelFormat.DecimalsAuto Then
            If MaxY > MinY Then
                Call LineRenderer.SetAutoDecimals(MinY, MaxY, Pie.LegendLabelsValues.LabelFormat)
            Else
                Pie.LegendLabelsValues.LabelFormat.NumDecimals = 0
            End If
        Else
            Pie.LegendLabelsValues.LabelFormat.NumDecimals = Pie.LegendLabelsValues.LabelFormat.NumCustomDecimals
        End If
        Pie.LegendLabelsValues.LabelFormat.BuildFormatStrings()

        If Pie.LegendLabelsPercents.LabelFormat.DecimalsAuto Then
            If MaxY > MinY Then
                ' The percent format takes its decimals from the smallest and largest absolute
                ' values as percentages of Sum1; with the sample data above that is 30 and 60.
                Call LineRenderer.SetAutoDecimals(100 * Math.Abs(MinY) / Sum1, 100 * Math.Abs(MaxY) / Sum1, Pie.LegendLabelsPercents.LabelFormat)
            Else
                Pie.LegendLabelsPercents.LabelFormat.NumDecimals = 0
            End If
        Else
            Pie.LegendLabelsPercents.LabelFormat.NumDecimals = Pie.LegendLabelsPercents.LabelFormat.NumCustomDecimals
        End If
        Pie.LegendLabelsPercents.LabelFormat.BuildFormatStrings()


        ' K indexes the data and slice text, while J indexes the style groups and is capped at
        ' 100. Entry 150, for example, shows D(150) and SliceText(150) but uses group 100's fill,
        ' border, label and line settings.
        For XK = 1 To Length
            J = XK
            K = XK
            If J > 100 Then
                J = 100
            End If

            With L.GLab(J)

                If L.ShowGroups = 1 And J <= Length Then

                    ' A FillType of 1 makes the entry use group 0's fill and transparency instead
                    ' of its own. The border below does the same when its type is Base.
                    Select Case Pie.SliceFill.Group(J).FillType
                        Case 1
                            SSS.Fill = CType(Pie.SliceFill.Group(0).Fill.Clone, ChartStructures.FillStructure)
                            SSS.FillTransparency = Pie.SliceFill.Group(0).Transparency
                        Case Else
                            SSS.Fill = CType(Pie.SliceFill.Group(J).Fill.Clone, ChartStructures.FillStructure)
                            SSS.FillTransparency = Pie.SliceFill.Group(J).Transparency
                    End Select
                    ' With slice fill switched off, the legend symbol takes
                    ' Tolerances.ButtonLayoutCounts.Row1(1) instead of the slice fill.
                    If Pie.PD.ShowSliceFill = 0 Then
                        SSS.Fill = Tolerances.ButtonLayoutCounts.Row1(1)
                    End If

                    Select Case Pie.SliceBorder.Line.Group(J).FillType
                        Case BRAVATRO.Enums._FillType.Base
                            SSS.BorderLine = CType(Pie.SliceBorder.Line.Group(0).Clone, ChartStructures.LineStructure)
                        Case Else
                            SSS.BorderLine = CType(Pie.SliceBorder.Line.Group(J).Clone, ChartStructures.LineStructure)
                    End Select
                    ' The slice text is kept so that labels which are neither value nor percent
                    ' can show it.
                    SSS.Text = Pie.SliceText(K)
                    ' ctb is filled only for entries with a custom title, and it is read only
                    ' under the same condition in passes 1 and 3.
                    If .CustomTitle = 1 Then
                        ctb = CType(.Title.Clone, ChartStructures.TextLineStructure)
                    End If
                    ' Without a custom font the entry takes the common label's text settings. The
                    ' color source then chooses its colour: 0 keeps the common colour, 1 uses the
                    ' slice fill's ARGB and transparency, and 2 uses the border line's fill and
                    ' transparency. Any other value leaves the cloned colour unchanged.
                    If .CustomFont = 0 Then
                        cs1 = CType(L.GLab(0).TxT.Clone, ChartStructures.TextPieLineStructure)
                        Select Case L.GLabColorSource
                            Case 0
                                cs1.Color = L.GLab(0).TxT.Color
                            Case 1
                                cs1.Color = ChartAxisHelpers.GetFillArgb(SSS.Fill)
                                cs1.Transparency = SSS.FillTransparency
                            Case 2
                                cs1.Color = ChartAxisHelpers.GetFillArgb(SSS.BorderLine.Fill)
                                cs1.Transparency = SSS.BorderLine.Transparency
                        End Select
                    Else
                        cs1 = CType(.TxT.Clone, ChartStructures.TextPieLineStructure)
                    End If

                    ' Either layout path also changes the common label's RotationType, so group 0
                    ' is left holding the setting of the last entry processed. Custom rotation
                    ' types 0 and 1 are mapped to rotation types 1 and 2.
                    If .CustomLayout = 0 Then
                        L.GLab(0).TxT.RotationType = L.GLabAngleAll
                        Call ChartAxisHelpers.CopyTextLayout(L.GLab(0).TxT, cs1)
                    Else
                        L.GLab(0).TxT.RotationType = 2
                        Call ChartAxisHelpers.CopyTextLayout(.TxT, cs1)
                        Select Case cs1.CustomRotationType
                            Case 0
                                cs1.RotationType = 1
                            Case 1
                                cs1.RotationType = 2
                        End Select
                    End If
                    ' Vertical alignment is forced to 0 for the label's current layout type, so
                    ' that the centring offsets computed in pass 3 are applied to top-aligned
                    ' text.
                    cs1.VertAlign(cs1.LayType) = 0

                    ' With the sample data, a value of -30 gives the percent label Math.Abs(-30) /
                    ' 100 = 0.3, which is then formatted with the percent format string.
                    ' Non-numeric Y values produce an empty label.
                    If .CustomLabel = 0 Then
                        Select Case LabeledType
                            Case BRAVATRO.Enums._CustomLabelType.Value
                                If IsNumeric(D(K).Y) Then
                                    cs1.Text = Format(D(K).Y, Pie.LegendLabelsValues.LabelFormat.OutNumberFormatString)
                                Else
                                    cs1.Text = ""
                                End If
                            Case BRAVATRO.Enums._CustomLabelType.Percent
                                If IsNumeric(D(K).Y) Then
                                    cs1.Text = Format(Math.Abs(D(K).Y) / Sum1, Pie.LegendLabelsPercents.LabelFormat.OutNumberFormatString)
                                Else
                                    cs1.Text = ""
                                End If
                            Case Else
                                cs1.Text = SSS.Text
                        End Select
                    Else
                        cs1.Text = L.GLab(J).TxT.Text
                    End If

                    ' Every shown entry takes the next EntryId in every pass, so the same id
                    ' refers to the same slice in passes 2 and 3.
                    L.EntryId = L.EntryId + 1
                    Select Case ID
                        ' Pass 1 measures the title and label, tracks the tallest label in
                        ' MaxTHeight, and sizes the symbol from the label height. The symbol
                        ' radius is saved in SymRadius for later passes.
                        Case 1
                            L.NumEntries = L.NumEntries + 1
                            If .CustomTitle = 1 Then
                                Call TextMeasurer.MeasureText(ctb, .TitleWidth, .TitleHeight, G)
                            Else
                                .TitleWidth = 0
                                .TitleHeight = 0
                            End If
                            TitleH = .TitleHeight
                            TitleW = .TitleWidth
                            Call TextMeasurer.MeasureText(cs1, .TWidth, .THeight, G)
                            If .THeight > L.MaxTHeight Then
                                L.MaxTHeight = .THeight
                            End If
                            FW = .TWidth
                            FH = .THeight
                            ' With a text height FH of 17, a common SymbolSize of 100 and no
                            ' custom size, SW = 17 / 3.4 × 1 × 1 = 5.
                            ThetaCI = L.GLab(0).SymbolSize * 0.01
                            If .CustomSize = 0 Then
                                ThetaCI1 = 1
                            Else
                                ThetaCI1 = .SymbolSize * 0.01
                            End If
                            ' SSS is declared outside the loop. A display type outside 0–3
                            ' therefore leaves the shape and radius from the previous entry.
                            Select Case L.GLabSymDisplayType
                                Case 0
                                    SW = FH / 3.4 * ThetaCI * ThetaCI1
                                    SSS.Shape.Value = 0
                                    SSS.BorderWidth = 0
                                    SSS.Radius = SW
                                    SSS.PcntSize = 100
                                Case 1
                                    SW = FH / 3.4 * ThetaCI * ThetaCI1
                                    SSS.Shape.Value = 1
                                    SSS.BorderWidth = 0
                                    SSS.Radius = SW
                                    SSS.PcntSize = 100
                                Case 2
                                    SW = FH / 3.4 * ThetaCI * ThetaCI1
                                    SSS.Shape.Value = 2
                                    SSS.BorderWidth = 0
                                    SSS.Radius = SW
                                    SSS.PcntSize = 100
                                Case 3
                                    SW = FH / 3.4 * ThetaCI * ThetaCI1
                                    SSS.Shape.Value = 3
                                    SSS.BorderWidth = 0
                                    SSS.Radius = SW
                                    SSS.PcntSize = 100
                            End Select
                            .SymRadius = SSS.Radius
                        ' Passes 2 and 3 do not measure again. They reuse the sizes and radius
                        ' stored on the entry in pass 1.
                        Case 2
                            FW = .TWidth
                            FH = .THeight
                            TitleH = .TitleHeight
                            TitleW = .TitleWidth
                            SSS.Radius = .SymRadius
                            SSS.PcntSize = 100
                            SSS.BorderWidth = 0
                        Case 3
                            FW = .TWidth
                            FH = .THeight
                            TitleH = .TitleHeight
                            TitleW = .TitleWidth
                            SSS.Radius = .SymRadius
                            SSS.PcntSize = 100
                            Select Case L.GLabSymDisplayType
                                Case 0
                                    SSS.Shape.Value = 0
                                    SSS.BorderWidth = 0
                                Case 1
                                    SSS.Shape.Value = 1
                                    SSS.BorderWidth = 0
                                Case 2
                                    SSS.Shape.Value = 2
                                    SSS.BorderWidth = 0
                                Case 3
                                    SSS.Shape.Value = 3
                                    SSS.BorderWidth = 0
                            End Select
                    End Select
                    ' FH1 is the row height: the taller of the text and a box 2.8 radii high, so
                    ' FH 17 with radius 5 gives Larger(17, 14) = 17. With spacing type 0, passes 2
                    ' and 3 use the uniform MaxBoxHeight found in pass 1 instead.
                    Select Case L.VertSpacingType
                        Case 0
                            Select Case ID
                                Case 1
                                    FH1 = CSng(MathHelper.Larger(FH, SSS.Radius * 2.8))
                                Case 2, 3
                                    FH1 = L.MaxBoxHeight
                            End Select
                        Case 1
                            FH1 = CSng(MathHelper.Larger(FH, SSS.Radius * 2.8))
                    End Select

                    ' The entry array grows ten slots ahead. Starting from one element, EntryId 1
                    ' gives ReDim Preserve to upper bound 11, and no further growth happens until
                    ' EntryId reaches 12.
                    If IsNothing(L.Entry) Then
                        ReDim L.Entry(0)
                    End If
                    M = Enumerable.Count(L.Entry) - 1
                    If M < L.EntryId Then
                        ReDim Preserve L.Entry(L.EntryId + 10)
                    End If

                    Select Case ID
                        Case 1
                            If L.GLab(J).ShowVertSpace Then L.Entry(L.EntryId).VerticalSpace = L.GLab(J).VerticalSpace
                        Case 2
                            With L.Entry(L.EntryId)
                                ' Height briefly holds the starting VertPosition; after the
                                ' position is moved forward at the end of the entry, it is turned
                                ' into the entry's height.
                                .Height = L.VertPosition
                                .TitleHeight = TitleH
                                .TitleWidth = TitleW
                                .WidthText = FW
                                Select Case SSS.Shape.Value
                                    Case -999
                                        .WidthSymbol = ChartSymbolHelper.GetSymbolWidth(SSS, G)
                                    Case Else
                                        ' The symbol width uses the same 2.8 × radius box as FH1,
                                        ' so a radius of 5 and border width 0 give 14.
                                        .WidthSymbol = SSS.Radius * 2.8 + SSS.BorderWidth
                                End Select
                                If L.GLab(J).ShowVertSpace Then .VerticalSpace = L.GLab(J).VerticalSpace
                            End With
                        ' In vertical orientation (1) the box height comes from the entry's
                        ' MaxHeight; otherwise it is the row height FH1. The row top is built from
                        ' the legend top, the inner margin, the title block height, SpacingBefore
                        ' and the entry's Vert offset.
                        Case 3
                            If L.Orientation = 1 Then
                                BoxH = L.Entry(L.EntryId).MaxHeight
                            Else
                                BoxH = FH1
                            End If
                            YY = CInt(L.Top + L.MarginInside(2) + L.THeightTitle + L.SpacingBefore + L.Entry(L.EntryId).Vert)
                            ' A custom title is drawn across the entry width. In orientation 0 it
                            ' pushes the label down by its own height; in orientation 1 every
                            ' entry is pushed down by MaxTitleHeight instead.
                            If L.GLab(J).CustomTitle = 1 Then
                                FWT = L.Entry(L.EntryId).WidthEntry
                                XX = L.Left + L.MarginInside(0) + L.Entry(L.EntryId).HortSymbol
                                Call AxisRangeCalculator.DrawText(ctb, FWT, TitleH, CInt(XX), YY, 1, G)
                                If L.Orientation = 0 Then
                                    YY = CInt(YY + TitleH)
                                End If
                            End If
                            If L.Orientation = 1 Then
                                YY = CInt(YY + L.Entry(L.EntryId).MaxTitleHeight)
                            End If
                            XX = L.Left + L.MarginInside(0) + L.Entry(L.EntryId).HortText
                            ' The text starts 5% of its height below the row top. It is then
                            ' centred in a taller box: BoxH 20 and FH 16 add 2 pixels.
                            YYI = CInt(YY + FH * 0.05)
                            SW1 = L.Left + L.MarginInside(0) + L.Entry(L.EntryId).HortSymbol + L.Entry(L.EntryId).SymbolSpace / 2
                            SH1 = YY + BoxH / 2.1
                            If FH < BoxH Then
                                Y1 = Math.Abs(BoxH - FH)
                                YYI = CInt(YYI + Y1 * 0.5)
                            End If
                            ' Labels shorter than the tallest label are moved right by 15% of the
                            ' difference in height.
                            If FH < L.MaxTHeight Then
                                Y2 = Math.Abs(L.MaxTHeight - FH)
                                XX = XX + Y2 * 0.15
                            End If
                            ' Each slice's angle is its share of Sum1 in degrees, so 30 out of 100
                            ' gives 108. YY3 and YY4 are the pixel centre found from X and Y
                            ' through the intercept and slope of axes 2 and 0.
                            PieChartSlice = CSng(Math.Abs(D(K).Y))
                            If (X <> -1.7E+308) And (Y <> -1.7E+308) Then
                                YY3 = CSng(AxisGeometry.ToPixel(X, X, Pie.Axis(2).Intercept, Pie.Axis(2).Slope))
                                YY4 = CSng(AxisGeometry.ToPixel(Y, Y, Pie.Axis(0).Intercept, Pie.Axis(0).Slope))
                                ThetaAngle = CSng(360 * PieChartSlice / Sum1)
                                ' Direction 0 starts the slice at the running angle, 270 in the
                                ' example, giving a label angle of 270 + 54 = 324. Any other
                                ' direction mirrors it about T1: 2 × 270 − (270 + 108) = 162,
                                ' giving a label angle of 216.
                                Select Case Pie.PD.SliceDirection
                                    Case 0
                                        LineOnTop = ThetaAngle1
                                    Case Else
                                        LineOnTop = 2 * T1 - (ThetaAngle1 + ThetaAngle)
                                End Select
                                ThetaPX = LineOnTop + ThetaAngle / 2
                                ' The line's start and end references come from the entry's group
                                ' when it is customised, and from group 0 otherwise.
                                If Pie.ConnectingLines.GLine(J).CustomStart Then
                                    LineStartType = CType(Pie.ConnectingLines.GLine(J).StartReference, BRAVATRO.Enums._LineStartType)
                                Else
                                    LineStartType = CType(Pie.ConnectingLines.GLine(0).StartReference, BRAVATRO.Enums._LineStartType)
                                End If
                                If Pie.ConnectingLines.GLine(J).CustomEnd Then
                                    LabeledTypeC = CType(Pie.ConnectingLines.GLine(J).EndReference, BRAVATRO.Enums._CustomLabelType)
                                Else
                                    LabeledTypeC = CType(Pie.ConnectingLines.GLine(0).EndReference, BRAVATRO.Enums._CustomLabelType)
                                End If
                                ' The label position and the connecting line's end points used
                                ' below come only from the variables passed to this call; nothing
                                ' else in pass 3 sets them.
                                Call ChartSymbolHelper.PlacePieLabel(Pie, J, YY3, YY4, LineOnTop, ThetaAngle, G, LabelX, LabelY, FW, FH1, cs1.ExtraRadius(0), cs1.RotationType, LineStartX, YY2, LineEndX, YY1, LineStartType)
                                If .Show Then
                                    Call AxisRangeCalculator.DrawPieText(cs1, FW, FH1, LabelX, LabelY, 1, G, ThetaPX)
                                End If
                                If Pie.ConnectingLines.ShowGroups Then
                                    If Pie.ConnectingLines.GLine(J).Show Then
                                        ' A connecting line is drawn only when its end reference
                                        ' matches the label type of this call. The label end moves
                                        ' by the text shifts and, for custom groups, by the
                                        ' group's own start and end shifts. Y shifts are
                                        ' subtracted, so a positive shift moves the point up on
                                        ' the screen.
                                        If LabeledTypeC = LabeledType Then
                                            LineEndX += cs1.ShiftH(0)
                                            YY1 -= cs1.ShiftV(0)
                                            If Pie.ConnectingLines.GLine(J).CustomFormat Then cg = CType(Pie.ConnectingLines.GLine(J).LineFormat.Clone, ChartStructures.LineGroupsStructure) Else cg = CType(Pie.ConnectingLines.GLine(0).LineFormat.Clone(), ChartStructures.LineGroupsStructure)
                                            If Pie.ConnectingLines.GLine(J).CustomStart Then
                                                LineStartX += Pie.ConnectingLines.GLine(J).ShiftStartX
                                                YY2 -= Pie.ConnectingLines.GLine(J).ShiftStartY
                                            End If
                                            If Pie.ConnectingLines.GLine(J).CustomEnd Then
                                                LineEndX += Pie.ConnectingLines.GLine(J).ShiftEndX
                                                YY1 -= Pie.ConnectingLines.GLine(J).ShiftEndY
                                            End If

                                            Call LineRenderer.DrawLine(2, CInt(LineStartX), CInt(YY2), CInt(LineEndX), CInt(YY1), cg, G)

                                        End If
                                    End If
                                End If
                                ' The running angle moves forward only in pass 3, so each call of
                                ' pass 3 starts from the StartAngle again.
                                ThetaAngle1 = ThetaAngle1 + ThetaAngle
                            End If
                    End Select
                    ' VertPosition moves forward by the same rule in every pass, so pass 3 ends at
                    ' the same place pass 1 measured.
                    Select Case L.VertSpacingType
                        Case 0
                            Select Case ID
                                Case 1
                                    L.VertPosition = CInt(L.VertPosition + FH1)
                                Case 2, 3
                                    L.VertPosition = CInt(L.VertPosition + L.MaxBoxHeight)
                            End Select
                        Case 1
                            L.VertPosition = CInt(L.VertPosition + FH1)
                    End Select
                    ' Entry spacing is added after every entry; the entry's own vertical space is
                    ' added only in orientation 0.
                    L.VertPosition = L.VertPosition + (L.SpacingBefore + L.SpacingAfter)
                    If L.Orientation = 0 Then
                        If L.GLab(J).ShowVertSpace Then
                            L.VertPosition = L.VertPosition + L.GLab(J).VerticalSpace
                        End If
                    End If
                    ' MaxBoxHeight collects the tallest row in passes 1 and 2; pass 3 only reads
                    ' it.
                    Select Case ID
                        Case 1
                            If FH1 > L.MaxBoxHeight Then
                                L.MaxBoxHeight = FH1
                            End If
                        Case 2
                            If FH1 > L.MaxBoxHeight Then
                                L.MaxBoxHeight = FH1
                            End If
                            ' The height becomes the difference between the current position and
                            ' the start stored at the top of pass 2, so it includes the spacing
                            ' added above.
                            L.Entry(L.EntryId).Height = L.VertPosition - L.Entry(L.EntryId).Height
                        Case 3
                    End Select

                End If
            End With

        Next

    End Sub

    ''' <summary>
    ''' ID 1 measures the legend's two title lines into THeightTitle and TWidthTitle, ID 2 only
    ''' moves the position past them, and ID 3 draws them. Each pass leaves VertPosition just below
    ''' the titles.
    ''' </summary>
    Public Sub LayoutLegendSections(ByVal ID As Integer, ByRef L As ChartStructures.LegendType, ByRef G As Graphics)

        Dim LT As ChartStructures.TextLineStructure
        Dim LT1 As ChartStructures.TextLineStructure
        Dim T1 As Single
        Dim Y1 As Single


        ' Working copies are taken so that setting the vertical alignment does not change the
        ' legend's stored labels.
        LT = CType(L.Label.Clone, ChartStructures.TextLineStructure)
        LT1 = CType(L.Label2.Clone, ChartStructures.TextLineStructure)

        LT.VertAlign(LT.LayType) = 0
        LT1.VertAlign(LT1.LayType) = 0

        ' Only pass 1 resets the sections, maxima, entry count and title size, so passes 2 and 3
        ' depend on the totals it leaves behind.
        Select Case ID
            Case 1
                L.NumSections = 0
                ReDim L.SectionCount(L.NumSections)
                L.MaxTHeight = 0
                L.MaxBoxHeight = 0
                L.NumEntries = 0
                L.THeightTitle = 0
                L.TWidthTitle = 0
        End Select
        ' The position starts at the legend top plus the inner top margin, and the horizontal
        ' position at the left inner margin.
        L.VertPosition = L.Top + L.MarginInside(2)
        L.HortPosition = L.MarginInside(0)
        If LT.Active Then
            L.VertPosition = L.VertPosition + LT.MarginAbove(LT.LayType)
            Select Case ID
                Case 1
                    Call TextMeasurer.MeasureText(LT, T1, Y1, G)
                    ' The title block height counts the text with both of its margins, the same
                    ' amount the position moves past below.
                    L.THeightTitle = Y1 + LT.MarginAbove(LT.LayType) + LT.MarginBelow(LT.LayType)
                    L.TWidthTitle = T1
                Case 2
                    Call TextMeasurer.MeasureText(LT, T1, Y1, G)
                Case 3
                    Call TextMeasurer.MeasureText(LT, T1, Y1, G)
                    ' The drawing width is the larger of the inner width and the widest title
                    ' line: width 200 with margins of 10 and 10 against a title of 150 gives 180.
                    T1 = MathHelper.Larger(L.Width - L.MarginInside(0) - L.MarginInside(1), L.TWidthTitle)
                    Call AxisRangeCalculator.DrawText(LT, T1, Y1, CInt(L.Left + L.HortPosition), L.VertPosition, 1, G)
            End Select
            L.VertPosition = CInt(L.VertPosition + (Y1 + LT.MarginBelow(LT.LayType)))
        End If
        If LT1.Active Then
            L.VertPosition = L.VertPosition + LT1.MarginAbove(LT1.LayType)
            Select Case ID
                Case 1
                    Call TextMeasurer.MeasureText(LT1, T1, Y1, G)
                    ' The second line adds its height and margins to the title block; the title
                    ' width becomes the wider of the two lines.
                    L.THeightTitle = L.THeightTitle + (Y1 + LT1.MarginAbove(LT1.LayType) + LT1.MarginBelow(LT1.LayType))
                    L.TWidthTitle = MathHelper.Larger(T1, L.TWidthTitle)
                Case 2
                    Call TextMeasurer.MeasureText(LT1, T1, Y1, G)
                Case 3
                    Call TextMeasurer.MeasureText(LT1, T1, Y1, G)
                    ' The second line is drawn at the same width as the first, using the title
                    ' width measured in pass 1.
                    T1 = MathHelper.Larger(L.Width - L.MarginInside(0) - L.MarginInside(1), L.TWidthTitle)
                    Call AxisRangeCalculator.DrawText(LT1, T1, Y1, CInt(L.Left + L.HortPosition), L.VertPosition, 1, G)
            End Select
            ' Moving past the second line here keeps all three passes in step for the entries that
            ' follow.
            L.VertPosition = CInt(L.VertPosition + (Y1 + LT1.MarginBelow(LT1.LayType)))
        End If

    End Sub

End Module
End Namespace

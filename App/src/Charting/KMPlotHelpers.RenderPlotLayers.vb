' Draws a survival-style chart with censoring marks onto a Graphics surface, using a plot
' description P and per-line point sets PT. The chart parts are the curve layers, the legend and
' any extra symbols. RenderPlotLayers is called once per layer with a task number and returns as
' soon as that layer is drawn, so the caller sets the stacking order by the sequence of task
' numbers it passes. Between layers it polls a BackgroundWorker and stops when cancellation is
' pending. RenderLegend draws the legend box, then RenderLegendEntries walks the legend's entry
' order and hands groups and lines to RenderGroupLabels and RenderLineLegendEntry. Data positions
' go through AxisRangeCalculator.TransformValue and AxisGeometry.ToPixel, with Axis(2) for x and
' Axis(0) for y.
Imports System.ComponentModel
Imports Charting.ChartStructures
Imports BRAVATRO.Enums

Namespace Charting
Partial Module KMPlotHelpers
#Region "Subroutines"
#Region "Primary Plot Utilities"
#Region "Primary Plots"
    Private Sub RenderPlotLayers(ByVal Task As Integer, ByVal PT() As LinePlotLineDataType, ByVal P As KMPlotType, ByRef g As Graphics, ByRef Worker As BackgroundWorker)

        'plot curve
        If P.PlotLines(1).PlotLine.Active <> 0 And Task = 18 Then
            ' For the centered and reference data kinds the first curve is drawn as points placed
            ' with RefLineSingleValue; every other kind is drawn as connected lines.
            Select Case P.DataType
                Case DataKind.DataCentered, DataKind.DataReference
                    DrawLinePlotPoints(P.RefLineSingleValue, PT(1), P.PlotLines(1), P.Meta, g)
                Case Else
                    DrawLinePlotLines(PT(1), P.PlotLines(1), P.PlotLines(1), P.Meta, g)
            End Select
            ' Returning here also skips the later cancellation checks and the symbol loop for a
            ' task-18 call.
            Exit Sub
        End If
        'check for cancellation pending
        If Worker.CancellationPending = True Then Exit Sub
        'plot confidence limits for survival curve
        'only do this for 1st group in each var
        If P.PlotLines(1).CLLine.Active <> 0 And Task = 17 Then
            DrawConfidenceBands(PT(1).Groups, PT(1).NumGroups, P.PlotLines(1), P.PlotLines(1), P.Meta, g)
            Exit Sub
        End If
        'check for cancellation pending
        If Worker.CancellationPending = True Then Exit Sub
        'if we have 2 plot lines
        If P.NumPlotLinesDisplayed >= 2 Then
            If P.PlotLines(2).PlotLine.Active <> 0 And Task = 16 Then
                'plot survival curve
                'second y variable
                DrawLinePlotLines(PT(2), P.PlotLines(2), P.PlotLines(1), P.Meta, g)
                Exit Sub
            End If
            'check for cancellation pending
            If Worker.CancellationPending = True Then Exit Sub
            'plot confidence limits for survival curve
            'only do this for 1st group in each var
            If P.PlotLines(2).CLLine.Active <> 0 And Task = 15 And P.HasFitCI Then
                DrawConfidenceBands(PT(2).Groups, PT(2).NumGroups, P.PlotLines(2), P.PlotLines(1), P.Meta, g)
                Exit Sub
            End If
            'check for cancellation pending
            If Worker.CancellationPending = True Then Exit Sub
        End If
        'plot reference lines
        'only need to do this once and not for each variable or group
        If Task = 22 Then
            ' Under task 22 both the X and the Y reference value sets can be drawn in the same
            ' call. If P.HasRefLines is False nothing is drawn and control skips the whole else
            ' branch.
            If P.HasRefLines = True Then
                If P.XRefValsLine.Active <> 0 Then
                    'plot a vertical line through each point specified
                    DrawReferenceValues(_VertHort.Horizontal, P, PT(1).Groups, g)
                End If
                If P.YRefValsLine.Active <> 0 Then
                    'plot a horizontal line through each point specified
                    DrawReferenceValues(_VertHort.Vertical, P, PT(1).Groups, g)
                End If
                Exit Sub
            End If
        Else
            'check for cancellation pending
            If Worker.CancellationPending = True Then Exit Sub
            'plot reference line single
            If Task = 14 Then
                If P.HasRefLineSingle = True Then
                    If P.RefLineSingle.Active <> 0 Then
                        ' The single reference line's position depends on the data kind.
                        ' Percent-reference data uses DrawReferenceLine, bounded data uses the
                        ' first group's RefValue, and all other kinds use P.RefLineSingleValue.
                        Select Case P.DataType
                            Case DataKind.DataPercentRefLine
                                DrawReferenceLine(P, g)
                            Case DataKind.DataBounded
                                ' A RefValue equal to -1.7E+308 is not drawn; the symbol loop
                                ' below tests transformed coordinates against the same value.
                                If PT(1).Groups(1).RefValue <> -1.7E+308 Then
                                    DrawVerticalReferenceLine(P, PT(1).Groups(1).RefValue, g)
                                End If
                            Case Else
                                DrawVerticalReferenceLine(P, P.RefLineSingleValue, g)
                        End Select
                    End If
                    Exit Sub
                End If
                'shade cl around survival curve
            Else
                'check for cancellation pending
                If Worker.CancellationPending = True Then Exit Sub
                If P.PlotLines(1).PlotLineShade.Active <> _YesNo.No And Task = 13 Then
                    DrawShadedPlotLines(PT(1).Groups, PT(1).NumGroups, P.PlotLines(1), P.PlotLines(1), P.Meta, g)
                    Exit Sub
                End If
                'check for cancellation pending
                If Worker.CancellationPending = True Then Exit Sub
                If P.PlotLines(1).CLShade.Active <> _YesNo.No And Task = 12 Then
                    ShadeConfidenceBands(PT(1).Groups, PT(1).NumGroups, P.PlotLines(1), P.PlotLines(1), P.Meta, g)
                    Exit Sub
                End If
                'check for cancellation pending
                If Worker.CancellationPending = True Then Exit Sub
                'fill in with 2nd plot line if necessary
                If P.NumPlotLinesDisplayed >= 2 Then
                    'shade confidence limits around survivor curve
                    If P.PlotLines(2).PlotLineShade.Active <> _YesNo.No And Task = 11 Then
                        DrawShadedPlotLines(PT(2).Groups, PT(2).NumGroups, P.PlotLines(2), P.PlotLines(1), P.Meta, g)
                        Exit Sub
                    End If
                    'check for cancellation pending
                    If Worker.CancellationPending = True Then Exit Sub
                    If P.PlotLines(2).CLShade.Active <> _YesNo.No And Task = 10 Then
                        ShadeConfidenceBands(PT(2).Groups, PT(2).NumGroups, P.PlotLines(2), P.PlotLines(1), P.Meta, g)
                        Exit Sub
                    End If
                    'check for cancellation pending
                    If Worker.CancellationPending = True Then Exit Sub
                End If


                'plot symbols for censored observations
                'plot symbols for data
                If P.HasCensorSyms = True Or P.HasDataSyms = True Then
                    ' One loop serves tasks 19, 20 and 21. Each point is transformed once, and the
                    ' Task checks inside decide whether a tick, a censor symbol or a data symbol
                    ' is drawn for it.
                    Dim TickLine As LineGroupsStructure = New LineGroupsStructure
                    Dim i As Integer
                    Dim PXTickTop, PXTickBottom As Integer
                    Dim j, Code, prevY As Integer
                    Dim XBreak1, YBreak1 As Double
                    Dim PXValue, PYValue As Single
                    Dim PXVal, PYVal As Integer
                    Dim yprevind As Double
                    Dim Line As New LineStructure
                    Dim DoSym As Boolean
                    Dim Offset As Integer
                    'set up tickmark line for censored observations
                    'only need to set up ticks if censored sym command is active
                    If P.HasCensorSyms = True Then
                        If P.CensorTick.Active <> 0 And Task = 19 Then
                            'always plot the censor ticks with the black pen
                            TickLine.InitGroups(_ObjectNumType.Group, _LineDirection.Vertical, 1, Color.Black)
                            For i = 1 To P.PD.NumGroups
                                LineRenderer.ApplyLineGroupFill(i, P.CensorTick, TickLine, Line, P.PlotLines(1).PlotLine.Line, 90)
                            Next
                        End If
                    End If
                    ' Points come from PT(P.DataSymIndex), so censor marks and data symbols follow
                    ' whichever plot line that index selects. The group count comes from
                    ' P.PD.NumGroups.
                    For i = 1 To P.PD.NumGroups
                        For j = 1 To PT(P.DataSymIndex).Groups(i).NumDataPoints
                            ' Cancellation is polled only at j = 1000, 2000 and so on, so a long
                            ' group can still be stopped part way without a check on every point.
                            If j Mod 1000 = 0 Then
                                If Worker.CancellationPending = True Then Exit Sub
                            End If
                            With PT(P.DataSymIndex).Groups(i).XYData(j)
                                ' Points outside the axis bounds are skipped. Code takes the
                                ' absolute censor value, so positive and negative codes act alike,
                                ' and only zero leads to the data-symbol path.
                                If .XYInBounds = True Then
                                    XBreak1 = AxisRangeCalculator.TransformValue(.X, P.Axis(2).Scale, P.Axis(2).LogBaseId)
                                    YBreak1 = AxisRangeCalculator.TransformValue(.Y, P.Axis(0).Scale, P.Axis(0).LogBaseId)
                                    Code = Math.Abs(.Censor)
                                    'convert to screen coords
                                    If XBreak1 <> -1.7E+308 And YBreak1 <> -1.7E+308 Then
                                        PXValue = AxisGeometry.ToPixel(XBreak1, XBreak1, P.Axis(2).Intercept, P.Axis(2).Slope)
                                        PYValue = AxisGeometry.ToPixel(YBreak1, YBreak1, P.Axis(0).Intercept, P.Axis(0).Slope)
                                        PXVal = CInt(PXValue)
                                        PYVal = CInt(PYValue)

                                        ' yprevind holds the pixel Y of the last data symbol drawn
                                        ' in the current group, and prevY holds that group's
                                        ' index. Both are reset to the current point on a group's
                                        ' first point, or on the first in-bounds point after the
                                        ' group index changes.
                                        If j = 1 Or prevY <> i Then
                                            yprevind = PYValue
                                            prevY = i
                                        End If

                                        'plot censor ticks
                                        'only plot ticks when censor sym command is active
                                        If P.HasCensorSyms Then
                                            ' The tick offset is half the plot line width, rounded
                                            ' by CInt with banker's rounding: width 3 gives
                                            ' CInt(1.5) = 2 and width 5 gives CInt(2.5) = 2. With
                                            ' the plot line inactive the offset is 0.
                                            If (Task = 19 And Code <> 0) And P.CensorTick.Active <> 0 Then
                                                'get offset from line width
                                                If P.PlotLines(1).PlotLine.Active <> 0 Then
                                                    Line = LineRenderer.GetLineFormat(i, P.PlotLines(1).PlotLine.Line)
                                                    Offset = CInt(Line.Style.Width / 2)
                                                Else
                                                    Offset = 0
                                                End If
                                                'get pixel values of ticks
                                                ChartHelpers.GetLabelOffsets(0, P.CensorTick.Position, Offset, P.CensorTick.Length, CInt(PYValue), PXTickTop, PXTickBottom)
                                                'have to force the ticks to swing from the data value in the y direction
                                                '(for the axis line shift requirement)
                                                LineRenderer.DrawSimpleLine(1, CInt(PXValue), PXTickTop, CInt(PXValue), PXTickBottom, TickLine.Group(i), g)
                                            End If
                                        End If

                                        'plot censoring symbol for current data point
                                        If P.HasCensorSyms Then
                                            ' On task 20 a censor symbol is drawn only for a
                                            ' nonzero code, at the point's pixel Y minus
                                            ' CensorSymShift.
                                            If Task = 20 And P.CensorSymbols.ShowSymbols = 1 Then
                                                If Code <> 0 Then
                                                    LineRenderer.DrawSymbol(LineRenderer.GetSymbolFromLineGroups(i, P.CensorSymbols, P.PlotLines(1).PlotLine.Line), PXValue, PYValue - P.CensorSymShift, g)
                                                End If
                                            End If
                                        End If

                                        If P.HasDataSyms Then
                                            If Task = 21 Then
                                                If P.DataSymbols.ShowSymbols = 1 Then
                                                    ' Data symbols are thinned by data kind.
                                                    ' PercentPlain draws a symbol only when its pixel Y
                                                    ' is greater than yprevind, and NumberPlain,
                                                    ' PercentBand and DataPercentSymbols only when it is
                                                    ' smaller. Other kinds draw every zero-code point.
                                                    ' Because yprevind starts at the group's first
                                                    ' point, that point fails the strict comparison for
                                                    ' these kinds. Example for NumberPlain with yprevind
                                                    ' 120: a point at 118 is drawn, a following point at
                                                    ' 118 is skipped, and one at 115 is drawn.
                                                    If Code = 0 Then
                                                        'dead subject code is 0
                                                        Select Case P.DataType
                                                            Case DataKind.PercentPlain
                                                                DoSym = PYValue > yprevind
                                                            Case DataKind.NumberPlain, DataKind.PercentBand, DataKind.DataPercentSymbols
                                                                DoSym = PYValue < yprevind
                                                            Case Else
                                                                DoSym = True
                                                        End Select
                                                        If DoSym Then
                                                            'plot data symbol for data point
                                                            LineRenderer.DrawSymbol(LineRenderer.GetSymbolFromLineGroups(i, P.DataSymbols, P.PlotLines(1).PlotLine.Line), PXValue, PYValue - P.DataSymShift, g)
                                                            ' Only a drawn symbol moves yprevind, so a skipped
                                                            ' point leaves the threshold unchanged for the next
                                                            ' one.
                                                            yprevind = PYValue
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If


                                    End If
                                End If
                            End With
                        Next
                    Next
                End If
            End If
        End If
    End Sub


#End Region

#Region "Legend"

    ''' <summary>
    ''' The box's right and bottom edges come from its corner and size, so Left 500 and Width 120
    ''' give a right edge of 620. The fill is drawn before the frame so the frame lies over it. The
    ''' sections and entries are then drawn with task value 3.
    ''' </summary>
    Private Sub RenderLegend(ByVal P As KMPlotType, ByRef g As Graphics)
        Dim TextWidth As Integer = 0
        Dim LegendLeft As Integer = P.Legend.Left
        Dim LegendRight As Integer = 0
        Dim LegendBottom As Integer = 0
        'draw the legend if it is to be displayed
        If P.Legend.ShowLegend <> 0 Then
            LegendRight = P.Legend.Left + P.Legend.Width
            LegendBottom = P.Legend.Top + P.Legend.Height
            'fill shade the legend
            If P.Legend.ShowFill <> 0 Then
                LineRenderer.FillLegendArea(P.Legend.Transparency, P.Legend.Fill, LegendLeft, LegendRight, P.Legend.Top, LegendBottom, g)
            End If
            'draw legend frame
            If P.Legend.ShowFrame <> 0 Then
                LineRenderer.DrawLegendFrame(P.Legend.Frame, LegendLeft, LegendRight, P.Legend.Top, LegendBottom, g)
            End If
            'write legend title
            LegendLayout.LayoutLegendSections(3, P.Legend, g)
            'write legend entries
            RenderLegendEntries(3, P, g)
        End If
    End Sub
    ''' <summary>
    ''' P.Legend.EntryId is set to 0 before the walk. Because P is ByRef, that reset and the
    ''' GLabLineSymSource values set below are written to the caller's plot.
    ''' </summary>
    Private Sub RenderLegendEntries(ByVal Task As Integer, ByRef P As KMPlotType, ByRef g As Graphics)
        Dim Symbol As New SymbolGroupsStructure
        Dim EmptyTick As New TickmarkStructure
        Dim l As Integer

        'draw the legend if it is to be displayed
        P.Legend.EntryId = 0
        ' EntryOrder is read from index 0 through NumEntryOrder inclusive, which is NumEntryOrder
        ' + 1 slots. Code 0 draws group labels, 1 the plot and confidence line entries, 2 the
        ' extra lines and 3 the extra symbols; other codes are ignored.
        For l = 0 To P.Legend.NumEntryOrder
            Select Case P.Legend.EntryOrder(l)
                ' The group mark comes from the data symbols or the censor symbols with
                ' GLabLineSymSource 2. Otherwise it comes from an empty symbol set paired with the
                ' censor tick and GLabLineSymSource 1.
                Case 0
                    'group line/symbol
                    If P.LegendLineSymSource = LegendSymbolSource.DataMark Then
                        P.Legend.GLabLineSymSource = 2
                        RenderGroupLabels(Task, P.PD.NumGroups, P.PlotLines(1).PlotLine.Line, P.DataSymbols, EmptyTick, P.Legend, g)
                    ElseIf P.LegendLineSymSource = LegendSymbolSource.CensorMark Then
                        P.Legend.GLabLineSymSource = 2
                        RenderGroupLabels(Task, P.PD.NumGroups, P.PlotLines(1).PlotLine.Line, P.CensorSymbols, EmptyTick, P.Legend, g)
                    Else
                        P.Legend.GLabLineSymSource = 1
                        RenderGroupLabels(Task, P.PD.NumGroups, P.PlotLines(1).PlotLine.Line, Symbol, P.CensorTick, P.Legend, g)
                    End If
                    'confidence lines
                Case 1
                    'confidence lines
                    'label as cl in legend
                    RenderLineLegendEntry(Task, 1, P.PD.NumGroups, P.PlotLines(1).CLLine, P.PlotLines(1).PlotLine.Line, P.PlotLines(1).PlotLine.Line, P.Legend, g)
                    ' With a second plot line, entries 2 and 3 add its curve and its confidence
                    ' lines. The Plot argument 1, 2 or 3 selects Legend.TLab(Plot) as the title
                    ' label for each entry.
                    If P.NumPlotLinesDisplayed >= 2 Then
                        RenderLineLegendEntry(Task, 2, P.PD.NumGroups, P.PlotLines(2).PlotLine, P.PlotLines(1).PlotLine.Line, P.PlotLines(1).PlotLine.Line, P.Legend, g)
                        RenderLineLegendEntry(Task, 3, P.PD.NumGroups, P.PlotLines(2).CLLine, P.PlotLines(2).PlotLine.Line, P.PlotLines(1).PlotLine.Line, P.Legend, g)
                    End If

                    'extra lines
                Case 2
                    LegendLayout.DrawVerticalLabels(Task, P.NumLines, P.Legend, P.ExtraLines, P.Line, g)
                    'extra symbols
                Case 3
                    LegendLayout.DrawExtraSymbolEntries(Task, P.Legend, P.ExtraSymbols, g)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Draws one entry per label in Legend.GroupOrder. It skips hidden labels and groups above
    ''' pNumGroups, and draws nothing when ShowGroupsInLegend is False or ShowGroups is not 1.
    ''' </summary>
    Private Sub RenderGroupLabels(ByVal Task As Integer, ByVal pNumGroups As Integer, ByRef pLine As LineGroupsStructure, ByRef pSym As SymbolGroupsStructure, ByRef DataSym As TickmarkStructure, ByRef Legend As LegendType, ByRef g As Graphics)
        Dim i, Group, DefLine As Integer
        Dim UserLine As LineStructure
        Dim Sym As SymbolStructure
        Dim LnPerGr As Integer
        Dim LabelGr, LabelLn As Integer
        Dim Label As String
        If Legend.ShowGroupsInLegend = True Then
            ' The first and last labeled groups are found by scanning the larger of pNumGroups and
            ' ReportSettings.FlagAll slots in index order, not display order. With labels 2 and 3
            ' shown, LabelLn is 2 and LabelGr is 3, and those groups pass True as
            ' DrawLegendEntry's first and last flags.
            LnPerGr = MathHelper.Larger(pNumGroups, ReportSettings.FlagAll)
            'last group labeled
            LabelGr = 0
            For i = 1 To LnPerGr
                If Legend.GLab(i).Show <> 0 And Legend.GLab(i).ShowGroup = True Then
                    LabelGr = i
                End If
            Next
            'first line labeled
            LabelLn = 0
            For i = 1 To LnPerGr
                If Legend.GLab(i).Show <> 0 And Legend.GLab(i).ShowGroup = True Then
                    LabelLn = i
                    Exit For
                End If
            Next
            'draw the legend texts
            DefLine = 0
            For i = 1 To Legend.NumGLab
                Group = Legend.GroupOrder(i)
                DefLine = 0
                'code here to include group line with legend text
                If Legend.GLab(Group).Show <> 0 And Legend.GLab(Group).ShowGroup = True And Legend.ShowGroups = 1 And Group <= pNumGroups Then
                    UserLine = LineRenderer.GetLineFormat(Group, pLine)
                    ' Sym is assigned only when the symbol set has groups; with the empty set used
                    ' for tick marks it is left unassigned.
                    If pSym.NumGroups > 0 Then
                        Sym = LineRenderer.GetSymbolFromLineGroups(Group, pSym, pLine)
                    End If
                    ' Without a custom label the entry text is the group's line-format text.
                    If Legend.GLab(Group).CustomLabel = 0 Then
                        Label = UserLine.Text
                    Else
                        Label = Legend.GLab(Group).TxT.Text
                    End If
                    LegendLayout.DrawLegendEntry(0, Task, Group, DefLine, Label, Group = LabelLn, Group = LabelGr, Legend, UserLine, Sym, DataSym, g)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Draws the legend entries for one line set: ShowByGroups 0 gives a single entry and 1 gives
    ''' one entry per shown group. Nothing is drawn when the title label is hidden or cLine is
    ''' inactive.
    ''' </summary>
    Private Sub RenderLineLegendEntry(ByVal Task As Integer, ByVal Plot As Integer, ByVal pNumGroups As Integer, ByRef cLine As LineType, ByRef cLine1 As LineGroupsStructure, ByRef cLine2 As LineGroupsStructure, ByRef Legend As LegendType, ByRef g As Graphics)
        'label as cl in legend
        Dim DefLine As Integer
        Dim LineNum As Integer
        Dim UserLine As LineStructure
        Dim CLMidLineStr As String,
            CLMidLineSuffix As String,
            CLMidLineAddStr As String

        Dim i, LabelLine1, Line1, Group2, LabelLine2, Line2 As Integer
        Dim Label As String
        Dim T As String

        'draw the legend if it is to be displayed
        DefLine = 0
        LineNum = 0
        If Legend.TLab(Plot).Show <> 0 And cLine.Active <> 0 Then
            Select Case Legend.TLab(Plot).ShowByGroups
                Case 0
                    'default line
                    UserLine = LineRenderer.GetLineFormat(1, cLine.Line, cLine1, cLine2)
                    ' With more than one group, the single entry's fill is set to black instead of
                    ' keeping group 1's fill.
                    If pNumGroups > 1 Then
                        UserLine.Fill.Initialize(Color.Black)
                    End If
                    Label = Legend.TLab(Plot).TxT.Text
                    LegendLayout.DrawLegendEntry(1, Task, Plot, DefLine, Label, True, True, Legend, UserLine, g)
                Case 1
                    'label as cl legend
                    'last line labeled
                    LabelLine1 = 0
                    ' Unlike RenderGroupLabels, first and last are found in display order over the
                    ' first pNumGroups positions of GroupOrder. With GroupOrder 3, 1, 2 and all
                    ' labels shown, LabelLine2 is 3 and LabelLine1 is 2.
                    For i = 1 To pNumGroups
                        Line1 = Legend.GroupOrder(i)
                        If Legend.GLab(Line1).Show <> 0 And Legend.GLab(Line1).ShowGroup = True Then
                            LabelLine1 = Line1
                        End If
                    Next
                    'first line labeled
                    LabelLine2 = 0
                    For i = 1 To pNumGroups
                        Line2 = Legend.GroupOrder(i)
                        If Legend.GLab(Line2).Show <> 0 And Legend.GLab(Line2).ShowGroup = True Then
                            LabelLine2 = Line2
                            Exit For
                        End If
                    Next
                    DefLine = 0
                    For LineNum = 1 To Legend.NumGLab
                        Group2 = Legend.GroupOrder(LineNum)
                        If Legend.GLab(Group2).Show <> 0 And Legend.GLab(Group2).ShowGroup = True And Group2 <= pNumGroups Then
                            'draw the line
                            UserLine = LineRenderer.GetLineFormat(Group2, cLine.Line, cLine1, cLine2)
                            If Legend.GLab(Group2).CustomLabel = 0 Then
                                CLMidLineStr = cLine2.Group(Group2).Text
                            Else
                                CLMidLineStr = Legend.GLab(Group2).TxT.Text
                            End If
                            ' LabelOrder arranges the texts. With group text "A", combining text "
                            ' - " and title "CL", order 0 gives "A - CL", 1 gives "CL - A", 2
                            ' gives "A" and 3 gives "CL".
                            Select Case Legend.TLab(Plot).LabelOrder
                                Case 0
                                    CLMidLineSuffix = Legend.TLab(Plot).CombiningText
                                    CLMidLineAddStr = Legend.TLab(Plot).TxT.Text
                                    T = CLMidLineStr & CLMidLineSuffix & CLMidLineAddStr
                                Case 1
                                    CLMidLineSuffix = Legend.TLab(Plot).CombiningText
                                    CLMidLineAddStr = Legend.TLab(Plot).TxT.Text
                                    T = CLMidLineAddStr & CLMidLineSuffix & CLMidLineStr
                                Case 2
                                    T = CLMidLineStr
                                Case 3
                                    CLMidLineAddStr = Legend.TLab(Plot).TxT.Text
                                    T = CLMidLineAddStr
                            End Select
                            LegendLayout.DrawLegendEntry(1, Task, Plot, DefLine, T, Group2 = LabelLine2, Group2 = LabelLine1, Legend, UserLine, g)
                        End If
                    Next
            End Select
        End If
    End Sub

#End Region

#End Region
#Region "Extra Plots"

    ''' <summary>
    ''' A reference symbol is drawn when the product of its Active and Valid flags is nonzero and
    ''' its location lies in the plot area. Its location is transformed by each axis scale and
    ''' mapped to pixels, rounded with CInt, and drawn with the symbol format of the same index.
    ''' </summary>
    Private Sub RenderExtraSymbols(ByVal P As KMPlotType, ByRef g As Graphics)
        Dim i As Integer
        Dim XBreak1, YBreak1 As Double
        Dim PXVal, PYVal As Integer

        'add ref symbols
        For i = 1 To P.ExtraSymbols.NumRefs
            With P.ExtraSymbols.Ref(i)
                If .Active * .Valid Then
                    If LineRenderer.IsInPlotArea(CDbl(.LocationX), CDbl(.LocationY), P.Meta) = True Then
                        XBreak1 = AxisRangeCalculator.TransformValue(CDbl(.LocationX), P.Axis(2).Scale, P.Axis(2).LogBaseId)
                        YBreak1 = AxisRangeCalculator.TransformValue(CDbl(.LocationY), P.Axis(0).Scale, P.Axis(0).LogBaseId)
                        PXVal = CInt(AxisGeometry.ToPixel(XBreak1, XBreak1, P.Axis(2).Intercept, P.Axis(2).Slope))
                        PYVal = CInt(AxisGeometry.ToPixel(YBreak1, YBreak1, P.Axis(0).Intercept, P.Axis(0).Slope))
                        LineRenderer.DrawSymbol(P.ExtraSymbols.Group(i), PXVal, PYVal, g)
                    End If
                End If
            End With
        Next
    End Sub

#End Region
#Region "Test Axis"
    ''' <summary>
    ''' Passes axis 3's line and reference flags with ShowAxis(0) and ShowAxis(1), then axis 0's
    ''' with ShowAxis(3) and ShowAxis(2), to ChartAxisHelpers.DoubleLineAxisAdj.
    ''' </summary>
    Private Sub SyncAxisVisibility(ByRef P As KMPlotType)
        ChartAxisHelpers.DoubleLineAxisAdj(P.Axis(3).Line.Active, P.Axis(3).Ref.Active, P.Meta.ShowAxis(0), P.Meta.ShowAxis(1))
        ChartAxisHelpers.DoubleLineAxisAdj(P.Axis(0).Line.Active, P.Axis(0).Ref.Active, P.Meta.ShowAxis(3), P.Meta.ShowAxis(2))
    End Sub

#End Region
#End Region
End Module
End Namespace

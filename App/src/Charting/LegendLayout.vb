' Sizes and draws chart legends. ArrangeLegend sets the legend's orientation from its entry
' direction, then re-runs the column layout until the legend fits the given width or height. Each
' Draw*Legend routine works out the legend rectangle from Left, Top, Width and Height, fills it,
' frames it and lays out its sections at a fixed x origin of 3. It then passes the entries to a
' routine for that chart kind. The entry routines reset Legend.EntryId to 0 and draw sections in
' the order Legend.EntryOrder lists them.
Imports Charting.ChartStructures
Imports BarAreaPlots
Imports DoseResponsePlots

Namespace Charting
Partial Module LegendLayout

  ''' <summary>
  ''' Changes Legend in place and does nothing when ShowLegend is off. Automatic and Horizontal
  ''' directions both give a horizontal legend, and only Vertical gives a vertical one. A vertical
  ''' legend is laid out once against AreaWidth. A horizontal one is searched over column arguments
  ''' 0 to 10, checked against either the width or the height.
  ''' </summary>
  Public Sub ArrangeLegend(ByRef AreaWidth As Integer, ByRef AreaHeight As Integer, _
                            ByRef Legend As LegendType)
    ' Scratch state handed to every layout call in this routine.
    Dim LegendTemp As LegendTempType
    Dim Done As Boolean, i As Integer

    If Legend.ShowLegend Then
      Select Case Legend.EntryDirection
        Case eEntryDirection.Automatic, eEntryDirection.Horizontal
          Legend.Orientation = eOrientation.Horizontal
        Case eEntryDirection.Vertical
          Legend.Orientation = eOrientation.Vertical
      End Select

      Select Case Legend.Orientation
        Case eOrientation.Vertical
          ' A single pass with no fit loop, so the vertical legend's height is never compared with
          ' AreaHeight.
          LayoutLegendByEntries(0, AreaWidth, Legend, LegendTemp)

        Case eOrientation.Horizontal
          Done = False
          ' Done becomes True only when direction is Automatic, the position is a top, bottom or
          ' upper-right one, and Inside is Automatic_Inside. That case fits the legend to the
          ' width; every other horizontal case fits it to the height.
          If Legend.EntryDirection = eEntryDirection.Automatic Then
            Select Case Legend.Position
              Case ePosition.Top_Left_Legend, ePosition.Top_Center_Legend, _
                      ePosition.Top_Right_Legend, ePosition.Bottom_Left_Legend, _
                      ePosition.Bottom_Center_Legend, ePosition.Bottom_Right_Legend, _
                      ePosition.Upper_Right_A_Legend, ePosition.Upper_Right_B_Legend, _
                      ePosition.Upper_Right_C_Legend, ePosition.Upper_Right_D_Legend
                If Legend.Inside = eInside.Automatic_Inside Then
                  Done = True
                End If
            End Select
          End If

          If Done Then
            ' Tries 10 first and counts down, stopping at the first layout whose Width fits. For
            ' example, if 10 to 4 are too wide and 3 fits, the loop stops at 3. If none fits, the
            ' layout from argument 0 is left in place.
            For i = 10 To 0 Step -1
              LayoutLegendByColumns(i, Legend, LegendTemp)
              If Legend.Width <= AreaWidth Then
                Exit For
              End If
            Next i
          Else
            ' Counts up from 0 and keeps the first layout whose Height fits. If none fits, the
            ' legend keeps the layout from argument 10.
            For i = 0 To 10
              LayoutLegendByColumns(i, Legend, LegendTemp)
              If Legend.Height <= AreaHeight Then
                Exit For
              End If
            Next i
          End If

      End Select
    End If
  End Sub


  ''' <summary>
  ''' The fill is drawn before the frame, so the frame lands on top of it. Sections are laid out
  ''' before entries are drawn, and all of this is skipped when ShowLegend is off.
  ''' </summary>
  Public Sub DrawScatterLegend(ByRef ScatterPlot As ScatterPlotType, ByRef gr As Graphics)
    ' The same origin goes to both the section layout and the entry drawing.
    Const XOrigin As Integer = 3
    Dim LegendLeft As Integer = ScatterPlot.Legend.Left
    Dim LegendBot As Integer
    Dim LegendRight As Integer

    If ScatterPlot.Legend.ShowLegend Then
      ' Right and bottom edges come from the stored size. With Left 10 and Width 80, for example,
      ' the right edge is 90.
      LegendRight = ScatterPlot.Legend.Left + ScatterPlot.Legend.Width
      LegendBot = ScatterPlot.Legend.Top + ScatterPlot.Legend.Height

      If ScatterPlot.Legend.ShowFill Then _
          LineRenderer.FillLegendArea(ScatterPlot.Legend.Transparency, ScatterPlot.Legend.Fill, LegendLeft, LegendRight, ScatterPlot.Legend.Top, LegendBot, gr)

      If ScatterPlot.Legend.ShowFrame Then _
          LineRenderer.DrawLegendFrame(ScatterPlot.Legend.Frame, LegendLeft, LegendRight, ScatterPlot.Legend.Top, LegendBot, gr)

      LayoutLegendSections(XOrigin, ScatterPlot.Legend, gr)

      DrawScatterLegendEntries(XOrigin, ScatterPlot, gr)
    End If
  End Sub

  ''' <summary>
  ''' Uses the same fill, frame and section steps as DrawScatterLegend, but draws the entries
  ''' through RenderLegendEntries.
  ''' </summary>
  Public Sub DrawScatterLegendCompact(ByRef ScatterPlot As ScatterPlotType, ByRef gr As Graphics)
    Const XOrigin As Integer = 3
    Dim LegendLeft As Integer = ScatterPlot.Legend.Left
    Dim LegendBot As Integer
    Dim LegendRight As Integer

    If ScatterPlot.Legend.ShowLegend Then
      LegendRight = ScatterPlot.Legend.Left + ScatterPlot.Legend.Width
      LegendBot = ScatterPlot.Legend.Top + ScatterPlot.Legend.Height

      If ScatterPlot.Legend.ShowFill Then _
          LineRenderer.FillLegendArea(ScatterPlot.Legend.Transparency, ScatterPlot.Legend.Fill, LegendLeft, LegendRight, ScatterPlot.Legend.Top, LegendBot, gr)

      If ScatterPlot.Legend.ShowFrame Then _
          LineRenderer.DrawLegendFrame(ScatterPlot.Legend.Frame, LegendLeft, LegendRight, ScatterPlot.Legend.Top, LegendBot, gr)

      LayoutLegendSections(XOrigin, ScatterPlot.Legend, gr)

      RenderLegendEntries(XOrigin, ScatterPlot, gr)
    End If
  End Sub

  ''' <summary>
  ''' Uses the same fill, frame and section sequence, with the entries drawn by the DrawLegend
  ''' overload for this plot type.
  ''' </summary>
  Public Sub DrawBlandAltmanLegend(ByVal BAPlot As BAPlotType, ByRef gr As Graphics)
    Const XOrigin As Integer = 3
    Dim LegendLeft As Integer = BAPlot.Legend.Left
    Dim LegendBot As Integer
    Dim LegendRight As Integer

    If BAPlot.Legend.ShowLegend Then
      LegendRight = BAPlot.Legend.Left + BAPlot.Legend.Width
      LegendBot = BAPlot.Legend.Top + BAPlot.Legend.Height

      If BAPlot.Legend.ShowFill Then _
          LineRenderer.FillLegendArea(BAPlot.Legend.Transparency, BAPlot.Legend.Fill, LegendLeft, LegendRight, BAPlot.Legend.Top, LegendBot, gr)

      If BAPlot.Legend.ShowFrame Then _
          LineRenderer.DrawLegendFrame(BAPlot.Legend.Frame, LegendLeft, LegendRight, BAPlot.Legend.Top, LegendBot, gr)

      LayoutLegendSections(XOrigin, BAPlot.Legend, gr)

      DrawLegend(XOrigin, BAPlot, gr)
    End If
  End Sub


  ''' <summary>
  ''' Uses the same sequence as the Bland-Altman legend, with DrawLegend called for the
  ''' dose-response plot.
  ''' </summary>
  Public Sub DrawDoseResponseLegend(ByVal DRPlot As DRPlotType, ByRef gr As Graphics)
    Const XOrigin As Integer = 3
    Dim LegendLeft As Integer = DRPlot.Legend.Left
    Dim LegendBot As Integer
    Dim LegendRight As Integer

    If DRPlot.Legend.ShowLegend Then
      LegendRight = DRPlot.Legend.Left + DRPlot.Legend.Width
      LegendBot = DRPlot.Legend.Top + DRPlot.Legend.Height

      If DRPlot.Legend.ShowFill Then _
          LineRenderer.FillLegendArea(DRPlot.Legend.Transparency, DRPlot.Legend.Fill, LegendLeft, LegendRight, DRPlot.Legend.Top, LegendBot, gr)

      If DRPlot.Legend.ShowFrame Then _
          LineRenderer.DrawLegendFrame(DRPlot.Legend.Frame, LegendLeft, LegendRight, DRPlot.Legend.Top, LegendBot, gr)

      LayoutLegendSections(XOrigin, DRPlot.Legend, gr)

      DrawLegend(XOrigin, DRPlot, gr)
    End If
  End Sub

  ''' <summary>
  ''' Uses the same sequence, with the slices and extra entries drawn by DrawPieLegendEntries.
  ''' </summary>
  Public Sub DrawPieLegend(ByVal PieChart As PieChartType, ByRef gr As Graphics)
    Const XOrigin As Integer = 3
    Dim LegendLeft As Integer = PieChart.Legend.Left
    Dim LegendBot As Integer
    Dim LegendRight As Integer

    If PieChart.Legend.ShowLegend Then
      LegendRight = PieChart.Legend.Left + PieChart.Legend.Width
      LegendBot = PieChart.Legend.Top + PieChart.Legend.Height

      If PieChart.Legend.ShowFill Then _
          LineRenderer.FillLegendArea(PieChart.Legend.Transparency, PieChart.Legend.Fill, LegendLeft, LegendRight, PieChart.Legend.Top, LegendBot, gr)

      If PieChart.Legend.ShowFrame Then _
          LineRenderer.DrawLegendFrame(PieChart.Legend.Frame, LegendLeft, LegendRight, PieChart.Legend.Top, LegendBot, gr)

      LayoutLegendSections(XOrigin, PieChart.Legend, gr)

      DrawPieLegendEntries(XOrigin, PieChart, gr)
    End If
  End Sub

  ''' <summary>
  ''' Draws the pie legend's sections in the order Legend.EntryOrder lists them: 0 the slices
  ''' (BuildLegend, slices 1 to PD.N), 2 the extra lines and 3 the extra symbols, as in the
  ''' scatter legend; a pie has no fitted lines, so 1 draws nothing.
  ''' </summary>
  Public Sub DrawPieLegendEntries(ByVal XOrigin As Integer, ByRef PieChart As PieChartType, ByRef gr As Graphics)
    Dim i As Integer

    ' Reset before the sections run, so entry numbering starts fresh on each draw.
    PieChart.Legend.EntryId = 0
    ' The bound is inclusive, so NumEntryOrder is the last index rather than a count. Codes other
    ' than 0, 2 and 3 are skipped.
    For i = 0 To PieChart.Legend.NumEntryOrder
      Select Case PieChart.Legend.EntryOrder(i)
        Case 0
          BuildLegend(XOrigin, PieChart.PD.N, PieChart, PieChart.Legend, gr)
        Case 2
          DrawVerticalLabels(XOrigin, PieChart.NumLines, PieChart.Legend, PieChart.ExtraLines, PieChart.Line, gr)
        Case 3
          DrawExtraSymbolEntries(XOrigin, PieChart.Legend, PieChart.ExtraSymbols, gr)
      End Select
    Next i
  End Sub

  ''' <summary>
  ''' Uses the same sequence as the other legends, except for the frame call below.
  ''' </summary>
  Public Sub DrawRoseLegend(ByVal RoseChart As RosePlotType, ByRef gr As Graphics)
    Const XOrigin As Integer = 3
    Dim LegendLeft As Integer = RoseChart.Legend.Left
    Dim LegendBot As Integer
    Dim LegendRight As Integer

    If RoseChart.Legend.ShowLegend Then
      LegendRight = RoseChart.Legend.Left + RoseChart.Legend.Width
      LegendBot = RoseChart.Legend.Top + RoseChart.Legend.Height

      If RoseChart.Legend.ShowFill Then _
          LineRenderer.FillLegendArea(RoseChart.Legend.Transparency, RoseChart.Legend.Fill, LegendLeft, LegendRight, RoseChart.Legend.Top, LegendBot, gr)

      ' Unlike the other legends, the rose frame is also given the transparency of its first frame
      ' group.
      If RoseChart.Legend.ShowFrame Then _
          LineRenderer.DrawLegendFrame(RoseChart.Legend.Frame.Group(0).Transparency, RoseChart.Legend.Frame, LegendLeft, LegendRight, RoseChart.Legend.Top, LegendBot, gr)

      LayoutLegendSections(XOrigin, RoseChart.Legend, gr)

      ' Entries are drawn once for each of the plot's NumGroups groups, using the rose chart's
      ' symbols.
      DrawLegendEntries(RoseChart, XOrigin, RoseChart.PlotData.NumGroups, RoseChart.Symbols, RoseChart.Legend, gr)
    End If
  End Sub

  ''' <summary>
  ''' Walks Legend.EntryOrder through an inclusive bound and draws the observation, fitted-line,
  ''' extra-line and extra-symbol sections in the order listed. Values that match none of these four
  ''' are skipped.
  ''' </summary>
  Public Sub DrawScatterLegendEntries(ByVal XOrigin As Integer, _
                                      ByRef ScatterPlot As ScatterPlotType, _
                                      ByRef gr As Graphics)
    Dim i As Integer
    Dim LL() As LineType

    ' Reset so this scatter draw starts from the first entry id.
    ScatterPlot.Legend.EntryId = 0

    For i = 0 To ScatterPlot.Legend.NumEntryOrder
      Select Case ScatterPlot.Legend.EntryOrder(i)
        Case eScatterEntryOrder.Observations
          DrawGroupSymbolEntries(XOrigin, ScatterPlot.PlotData.NumGroups, _
            ScatterPlot.Symbols, ScatterPlot.Legend, gr)

        Case eScatterEntryOrder.Lines
          ' A fresh 18-slot array is built for each Lines section. Slot 0 is never set.
          ' CurveFit_No_Space fills slots 1 to 17, CurveFit_Space fills only 1 to 8, and any other
          ' flag leaves every slot at its default.
          ReDim LL(17)
          Select Case ScatterPlot.CurveFitFlag
            Case eCurveFitFlag.CurveFit_No_Space
              LL(1) = ScatterPlot.RegLine.Clone
              LL(2) = ScatterPlot.ResidLine.Clone
              LL(3) = ScatterPlot.ConfidenceIndividual.Clone
              LL(4) = ScatterPlot.CLMean.Clone
              LL(5) = ScatterPlot.Poly.Clone
              LL(6) = ScatterPlot.Loess.Clone
              LL(7) = ScatterPlot.MedSmooth.Clone
              LL(8) = ScatterPlot.Spline.Clone
              LL(9) = ScatterPlot.ConnLine.Clone
              LL(10) = ScatterPlot.MeanLineVert.Clone
              LL(11) = ScatterPlot.MeanLineHort.Clone
              LL(12) = ScatterPlot.LinRegXY.Clone
              LL(13) = ScatterPlot.OrthReg.Clone
              LL(14) = ScatterPlot.ConBand.Clone
              LL(15) = ScatterPlot.ProbEllipse.Clone
              LL(16) = ScatterPlot.RobRegM.Clone
              LL(17) = ScatterPlot.RobRegQ.Clone
            ' This mode uses a shorter, reordered list, so a given slot holds a different line
            ' than in the first case. For example, slot 4 is Loess here but CLMean there.
            ' DrawSymbolLabels receives only the array, so this order decides which line each
            ' label describes.
            Case eCurveFitFlag.CurveFit_Space
              LL(1) = ScatterPlot.RegLine.Clone
              LL(2) = ScatterPlot.ResidLine.Clone
              LL(3) = ScatterPlot.ConfidenceIndividual.Clone
              LL(4) = ScatterPlot.Loess.Clone
              LL(5) = ScatterPlot.Spline.Clone
              LL(6) = ScatterPlot.ConnLine.Clone
              LL(7) = ScatterPlot.MeanLineVert.Clone
              LL(8) = ScatterPlot.MeanLineHort.Clone
          End Select
          DrawSymbolLabels(XOrigin, ScatterPlot.PlotData.NumGroups, LL, _
              ScatterPlot.Symbols, ScatterPlot.Legend, gr)

        ' Extra lines are drawn for NumLines lines from the plot's ExtraLines and Line data.
        Case eScatterEntryOrder.ExtraLines
          DrawVerticalLabels(XOrigin, ScatterPlot.NumLines, _
              ScatterPlot.Legend, ScatterPlot.ExtraLines, ScatterPlot.Line, gr)

        ' Extra symbols are drawn straight from the plot's ExtraSymbols.
        Case eScatterEntryOrder.ExtraSymbols
          DrawExtraSymbolEntries(XOrigin, ScatterPlot.Legend, _
              ScatterPlot.ExtraSymbols, gr)

      End Select
    Next i
  End Sub


End Module
End Namespace

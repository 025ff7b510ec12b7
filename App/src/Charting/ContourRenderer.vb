' Renders a contour plot of scattered X/Y/Z rows into a metafile through a Graphics object, taking
' rows from d and writing layout and drawing state into e. Rows are first filtered against the
' current axis plot ranges into SymPts, and their extents become the data ranges of the linked
' axis pairs. Scales, label text and tick layout are settled next, then the contour slices, levels
' and lines, and an optional gradient grid with its legend labels. The legend, plot area and pixel
' mapping are laid out before each element is drawn in the order chosen through e.Order. The
' BackgroundWorker is polled for cancellation between stages, and the label text built early is
' cleared once the drawing scopes close.
Imports System.Drawing.Imaging
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ContourRenderer

''' <summary>
''' Axes 2 and 3 are the horizontal pair and axes 0 and 1 the vertical pair, matching the
''' HiHort/LoHort/HiVert/LoVert roles set below, while ZAxis carries the contour values. e is
''' updated in place throughout, and g is only read for CancellationPending.
''' </summary>
Friend Sub RenderContour( _
 ByRef d As ContourPlotInType, _
 ByRef e As ContourPlotType, _
 ByRef g As System.ComponentModel.BackgroundWorker _
 )

  '===============================================================================
  ' Purpose:  Create a contour plot of a matrix of data values.
  '===============================================================================

  '=========================== VARIABLES DEFINITION ==============================

  ' Define local variables
  Dim i As Integer ' a counter

  Dim GradientLabels() As Double
  Dim LabelStartVal, LabelEndVal As Double

  Dim xs, ys As Single
  Dim N As Integer
  Dim j As Integer
  Dim ContourLevels() As Double
  Dim datamin, datamax As Double
  Dim ax, ay, az As Double
  Dim fi As Integer
  Dim NumXData, NumYData, NumZData As Boolean
  ' Accepted points are stored from index 1 to N, and element 0 is left unused.
  Dim SymPts() As ChartStructures.PlotArrayType
  Dim MinCoarse, MaxCoarse As Double

  Dim SliceX() As Double
  Dim SliceY() As Double
  Dim SliceVals(,) As Double
  Dim GridX() As Double
  Dim GridY() As Double
  Dim vals(,) As Double ' to hold values to plot
  Dim ColorsMin, ColorsMax As Double
  Dim NumMXCoarse As Integer
  Dim inds() As Integer ' indices (of sorted values)
  Dim NumInds As Integer ' number of indices
  Dim lowery, uppery As Double
  Dim lowerz, upperz As Double
  Dim x1, x2, y1, y2 As Integer
  Dim MajMnrLabReference As Boolean

  Dim MinVal, MaxVal As Double


  '.........................................................................................
  '======================================== BEGIN ==========================================
  ' Create a picture plot.


  '=========================== VARIABLES INITIALIZATION ==============================


  ' Define the meta file
  e.Meta.SetOrientation(e.PlotData.Orientation)

  ' An existing metafile of that name is deleted before a new one is created
  If FileHelpers.TextLength(d.SPL.MetaFileName) <> 0 Then
    ' A previous file under the same name is removed first, and only when a name is actually
    ' given.
    FileHelpers.DeleteFile(d.SPL.MetaFileName)
  End If
  e.MFName = d.SPL.MetaFileName

  ' If the metafile cannot be created the routine returns at once, before any axis, label or
  ' layout state has been touched. The Using blocks dispose the Graphics and the metafile on every
  ' exit path, including the cancellation exits below.
  Using TheMeta As Metafile = AxisRangeCalculator.CreateMetafile(e.MFName)
    If IsNothing(TheMeta) Then
      Exit Sub
    End If

    Using gr As Graphics = Graphics.FromImage(TheMeta)

      'Set the necessary quality attributes.
      gr.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
      ' The rendering hint is kept as a numeric setting and cast to the System.Drawing enum here.
      gr.TextRenderingHint = CType(ReportSettings.CONST_TEXT_RENDERING_HINT, System.Drawing.Text.TextRenderingHint)

      ' Axis 2 is linked to axis 0 and axis 3 to axis 1, before either is initialized.
      AxisRangeCalculator.LinkAxes(e.Axis(2), e.Axis(0))
      AxisRangeCalculator.LinkAxes(e.Axis(3), e.Axis(1))

      ' Initialize the axes
      ChartAxisHelpers.InitAxis(2, e.Axis(2))
      ' Each axis is initialized with its own index, and ZAxis is given index 4.
      ChartAxisHelpers.InitAxis(3, e.Axis(3))
      ChartAxisHelpers.InitAxis(0, e.Axis(0))
      ChartAxisHelpers.InitAxis(1, e.Axis(1))
      ChartAxisHelpers.InitAxis(4, e.ZAxis)

      ' Define the Plot's Metafile here
      e.Meta.HiHort = 2
      ' The horizontal edge roles go to axes 2 and 3 and the vertical roles to axes 1 and 0. This
      ' is why the intercepts and slopes below are copied pairwise.
      e.Meta.LoHort = 3
      e.Meta.HiVert = 1
      e.Meta.LoVert = 0


      ' Initialize
      N = 0

      ' First clean up data ranges
      ReDim SymPts(d.SPL.NumRows)

      ' Determine max plot values
      MinCoarse = e.Axis(3).Ref.MinPlot
      ' X values are checked against axis 3's plot range and Y values against axis 0's, while Z
      ' values are checked against the ZAxis range.
      MaxCoarse = e.Axis(3).Ref.MaxPlot

      MinVal = e.Axis(0).Ref.MinPlot
      MaxVal = e.Axis(0).Ref.MaxPlot


      Dim zmin As Double = e.ZAxis.Ref.MinPlot
      Dim zmax As Double = e.ZAxis.Ref.MaxPlot

      ' These are opposite-extreme sentinels, so that the first accepted point replaces both the
      ' maximum and the minimum of each coordinate.
      datamax = -1.0E+308
      datamin = 1.0E+308

      lowery = 1.0E+308
      uppery = -1.0E+308

      lowerz = 1.0E+308
      upperz = -1.0E+308

      ' Find values to plot

      For i = 1 To d.SPL.NumRows
        ' X values
        ChartHelpers.ValidateAxisValue(d.XYZData(i).X, 1, MinCoarse, MaxCoarse, ax, NumXData)

        ' Y values
        ChartHelpers.ValidateAxisValue(d.XYZData(i).Y, 1, MinVal, MaxVal, ay, NumYData)

        ' Z values
        ChartHelpers.ValidateAxisValue(d.XYZData(i).Z, 1, zmin, zmax, az, NumZData)

        ' A row is kept only when both X and Y pass validation, and the Z flag is not consulted.
        ' For example, a row whose X falls outside MinCoarse..MaxCoarse is skipped, and N does not
        ' advance for it.
        If NumYData And NumXData Then
          N = N + 1
          ' SymPts was sized to NumRows, so N can never run past its upper bound.
          SymPts(N).X = ax
          SymPts(N).Y = ay
          SymPts(N).Z = az
          SymPts(N).Group = d.XYZData(i).Group
          ' Determine the largest x or y
          If ax > datamax Then datamax = ax
          If ax < datamin Then datamin = ax

          If ay > uppery Then uppery = ay
          If ay < lowery Then lowery = ay

          If az > upperz Then upperz = az
          If az < lowerz Then lowerz = az

        End If

      Next i

      'Clean up
      If N = 0 Then
        ' When no row was accepted, the extents fall back to a one-unit span from the last
        ' validated values. For example, ax = 5 gives an X range of 5..6. With zero rows, ax, ay
        ' and az keep their default of 0 and each range becomes 0..1.
        datamin = ax
        datamax = ax + 1
        lowery = ay
        uppery = ay + 1
        lowerz = az
        upperz = az + 1
      End If

      ' Both horizontal axes receive the same X extents, and the two vertical axes below receive
      ' the same Y extents.
      e.Axis(2).Ref.DataMax = datamax
      e.Axis(2).Ref.DataMin = datamin

      e.Axis(3).Ref.DataMax = datamax
      e.Axis(3).Ref.DataMin = datamin

      e.Axis(0).Ref.DataMax = uppery
      e.Axis(0).Ref.DataMin = lowery

      e.Axis(1).Ref.DataMax = uppery
      e.Axis(1).Ref.DataMin = lowery

      e.ZAxis.Ref.DataMin = lowerz
      e.ZAxis.Ref.DataMax = upperz

      ' Cancelling here skips everything after this point, including the label clearing at the end
      ' of the routine.
      If g.CancellationPending Then
        Exit Sub
      End If

      ' The array is trimmed so its upper bound equals the accepted count, which e.PlotData.N also
      ' carries into the grid computations.
      ReDim Preserve SymPts(N)

      ' Fine Tune Scaling Here
      UpdateAxisVisibility(e)
      e.PlotData.N = N

      ' Set the LogScale, if any
      e.PlotData.LogScale(e.PlotData.iX) = e.Axis(2).Scale

      e.PlotData.LogScale(e.PlotData.iY) = e.Axis(0).Scale

      ' Set up the breaks IF AUTO
      AxisRangeCalculator.SetAxisRange(e.Axis(2), e.Axis(3), datamin, datamax)
      AxisRangeCalculator.SetAxisRange(e.Axis(0), e.Axis(1), lowery, uppery)
      AxisRangeCalculator.SetAxisRange(e.ZAxis, e.ZAxis, lowerz, upperz)


      ' Format the labels
      ChartHelpers.BuildLabelText(e.Axis(2).Label, d.SPL)
      ChartHelpers.BuildLabelText(e.Axis(3).Label, d.SPL)

      ChartHelpers.BuildLabelText(e.Axis(0).Label, d.SPL)
      ChartHelpers.BuildLabelText(e.Axis(1).Label, d.SPL)

      ChartHelpers.BuildLabelText(e.Labs.Title1(2), d.SPL)
      ChartHelpers.BuildLabelText(e.Labs.Title2(2), d.SPL)

      ChartHelpers.BuildLabelText(e.Labs.Title1(3), d.SPL)
      ChartHelpers.BuildLabelText(e.Labs.Title2(3), d.SPL)

      ChartHelpers.BuildLabelText(e.Labs.Title1(0), d.SPL)
      ChartHelpers.BuildLabelText(e.Labs.Title2(0), d.SPL)
      ChartHelpers.BuildLabelText(e.Labs.Title1(1), d.SPL)
      ChartHelpers.BuildLabelText(e.Labs.Title2(1), d.SPL)

      ChartHelpers.BuildLabelText(e.GradientLegend.Title, d.SPL)    ' & Gradient Legend title

      For j = 1 To e.Labs.NumComments
        ChartHelpers.BuildLabelText(e.Labs.Comments(j), d.SPL)
      Next j

      ChartHelpers.BuildLabelText(e.Legend.Label, d.SPL)
      ChartHelpers.BuildLabelText(e.Legend.Label2, d.SPL)

      If g.CancellationPending Then
        Exit Sub
      End If

      ' First Set the scales for each axis
      ChartHelpers.ComputeAxisScale(e.Axis(0))
      ChartHelpers.ComputeAxisScale(e.Axis(1))
      ChartHelpers.ComputeAxisScale(e.Axis(2))
      ChartHelpers.ComputeAxisScale(e.Axis(3))
      ChartHelpers.ComputeAxisScale(e.ZAxis)


      ' The metafile's X range is taken from axis 2 and its Y range from axis 0.
      e.Meta.Max(e.Meta.iX) = e.Axis(2).Ref.Maximum
      e.Meta.Min(e.Meta.iX) = e.Axis(2).Ref.Minimum

      e.Meta.Max(e.Meta.iY) = e.Axis(0).Ref.Maximum
      e.Meta.Min(e.Meta.iY) = e.Axis(0).Ref.Minimum

      'Determine vertical and horizontal title parameters
      LineRenderer.LayoutTickLabels(e.Axis(0), gr, 0.0)
      LineRenderer.LayoutTickLabels(e.Axis(1), gr, 0.0)
      LineRenderer.LayoutTickLabels(e.Axis(3), gr, 0.0)
      LineRenderer.LayoutTickLabels(e.Axis(2), gr, 0.0)


      ' Compute the contour lines
      ComputeGridSlices(e.PlotData.N, SymPts, SliceX, SliceY, SliceVals, e)
      BuildZLevels(ContourLevels, e)
      TraceContourLines(SliceX, SliceY, SliceVals, ContourLevels, e)


      ' When the gradient is off, vals stays unassigned and LabelStartVal and LabelEndVal stay 0.
      ' Those values are still passed to DrawContourPlot later.
      If e.ShowGradientFill Then

        ' ComputeGridValues returns the grid in vals, together with the color range in ColorsMin
        ' and ColorsMax.
        ComputeGridValues(e.PlotData.N, SymPts, GridX, GridY, vals, e, ColorsMin, ColorsMax)

        ' MinToMax derives the label span from the color range through ComputeAxisRange, Actual
        ' uses the color range as it stands, and Custom uses the user's bounds. Any other value
        ' leaves both bounds at 0.
        Select Case e.GradientRangeType
          Case Is = _GradientRangeType.MinToMax
            PlotCalculations.ComputeAxisRange(ColorsMin, ColorsMax, LabelStartVal, LabelEndVal)

          Case Is = _GradientRangeType.Actual
            LabelStartVal = ColorsMin
            LabelEndVal = ColorsMax

          Case Is = _GradientRangeType.Custom
            LabelStartVal = e.GradientRangeCustomMin
            LabelEndVal = e.GradientRangeCustomMax
        End Select

        If e.GradientLegend.ShowLabels Then

          ' Evenly space the gradient labels.
          BuildLabelLevels(GradientLabels, e, LabelStartVal, LabelEndVal, NumMXCoarse)

          ' Both arrays are allocated to NumMXCoarse, so the labels occupy indices 1 to
          ' NumMXCoarse.
          e.GradientLegend.NumGradientLabels = NumMXCoarse
          ReDim e.GradientLegend.GradientLabels(NumMXCoarse)
          ReDim e.GradientLegend.GradientLabelValues(NumMXCoarse)
          ' The maximum label size is reset so that only this run's labels are measured.
          e.GradientLegend.LabelMaxLength = 0
          e.GradientLegend.LabelMaxHeight = 0
          ' The decimal count must be settled before BuildFormatStrings produces
          ' OutNumberFormatString.
          If e.GradientLegend.LabelFormat.DecimalsAuto Then
            Call LineRenderer.SetAutoDecimals(LabelStartVal, LabelEndVal, e.GradientLegend.LabelFormat)
          Else
            e.GradientLegend.LabelFormat.NumDecimals = e.GradientLegend.LabelFormat.NumCustomDecimals
          End If
          e.GradientLegend.LabelFormat.BuildFormatStrings()

          For i = 1 To NumMXCoarse

            e.GradientLegend.GradientLabels(i) = Format(GradientLabels(i), e.GradientLegend.LabelFormat.OutNumberFormatString)
            e.GradientLegend.GradientLabelValues(i) = GradientLabels(i)

            ' Label.Text is reused as a scratch value for measuring each label, and after the loop
            ' it holds the last label's text.
            e.GradientLegend.Label.Text = e.GradientLegend.GradientLabels(i)
            TextMeasurer.MeasureText(e.GradientLegend.Label, xs, ys, gr)

            ' LabelMaxLength and LabelMaxHeight end as the widest and tallest of all formatted
            ' labels.
            If xs > e.GradientLegend.LabelMaxLength Then e.GradientLegend.LabelMaxLength = xs
            If ys > e.GradientLegend.LabelMaxHeight Then e.GradientLegend.LabelMaxHeight = ys
          Next i
        End If ' If e.GradientLegend.ShowLabels then
      End If ' If e.ShowGradientFill then


      ' Contour legend values are formatted using the scaled Z range computed by ComputeAxisScale.
      Dim MinV As Double = e.ZAxis.Ref.Minimum
      Dim MaxV As Double = e.ZAxis.Ref.Maximum

      If e.LegendValueFormat.DecimalsAuto Then
        Call LineRenderer.SetAutoDecimals(MinV, MaxV, e.LegendValueFormat)
      Else
        e.LegendValueFormat.NumDecimals = e.LegendValueFormat.NumCustomDecimals
      End If
      e.LegendValueFormat.BuildFormatStrings()

      ' Each group from 1 to NumGroups takes its text from the matching ContourLevels entry, so
      ' BuildZLevels must fill at least that many levels.
      For i = 1 To e.PlotData.NumGroups

        e.ContourLines.Line.Group(i).Text = Format(ContourLevels(i), e.LegendValueFormat.OutNumberFormatString)

      Next i

      ' Format the extra lines
      AxisRangeCalculator.InitExtraLines(e.NumExtraLines, _
                          e.ExtraLines, _
                          e.ExtraLineAddEnds, _
                          e.GridLine1(0), _
                          e.GridLine2(0), _
                          e.GridLine1(1), _
                          e.GridLine2(1))

      ' The legend's visibility is updated for NumGroups entries before its sections are laid out.
      LegendLayout.UpdateLegendVisibility(e.PlotData.NumGroups, False, e.Legend)

      ' Legend section 1 is laid out and its entries drawn first. Entry is then reallocated
      ' without Preserve to NumEntries plus 10 slots, which discards the entries already there,
      ' before section 2 is drawn.
      LegendLayout.LayoutLegendSections(1, e.Legend, gr)
      DrawLegendEntries(1, e, gr)

      ReDim e.Legend.Entry(e.Legend.NumEntries + 10)

      DrawLegendEntries(2, e, gr)

      ' The arranged legend is fitted within the data width and height.
      LegendLayout.ArrangeLegend(e.PlotData.DataWidth, e.PlotData.DataHeight, e.Legend)

      If g.CancellationPending Then
        Exit Sub
      End If

      ' Arrange the plot area
      ArrangePlotArea(e, gr)

      ' Draw the background fill
      If e.PlotData.ShowBackgroundFill Then
        LineRenderer.FillLegendArea(e.PlotData.BackgroundTransparency, e.PlotData.BackgroundFill, 0, e.Meta.RightEdge, 0, e.Meta.Bottom, gr)
      End If

      ' Draw the background box
      If e.PlotData.ShowBackgroundFrame Then
        LineRenderer.DrawLegendFrame(e.PlotData.BackgroundFrame, 0, e.Meta.RightEdge, 0, e.Meta.Bottom, gr)
      End If


      ' Draw the interior fill
      x1 = e.Meta.AxisLoc(0) - e.Meta.iExtend(0)
      x2 = e.Meta.AxisLoc(1) + e.Meta.iExtend(1)
      y1 = e.Meta.AxisLoc(2) - e.Meta.iExtend(3)
      y2 = e.Meta.AxisLoc(3) + e.Meta.iExtend(2)
      If e.PlotData.ShowInteriorFill Then
        LineRenderer.FillLegendArea(e.PlotData.InteriorTransparency, e.PlotData.InteriorFill, x1, x2, y1, y2, gr)
      End If

      ' Determine the intercept and slope of the axis scales
      AxisGeometry.ComputeSlopeIntercept(e.Meta.Min(e.Meta.iY), _
         e.Meta.Max(e.Meta.iY), _
         e.Meta.AxisLoc(3), _
         e.Meta.AxisLoc(2), _
         e.Meta.Intercept(e.Meta.iY), _
         e.Meta.Slope(e.Meta.iY))

      AxisGeometry.ComputeSlopeIntercept(e.Meta.Min(e.Meta.iX), _
          e.Meta.Max(e.Meta.iX), _
          e.Meta.AxisLoc(0), _
          e.Meta.AxisLoc(1), _
          e.Meta.Intercept(e.Meta.iX), _
          e.Meta.Slope(e.Meta.iX))
      ' Both axes of each pair receive the same mapping, because each pair shares one data range.
      e.Axis(3).Intercept = e.Meta.Intercept(e.Meta.iX)
      e.Axis(3).Slope = e.Meta.Slope(e.Meta.iX)
      e.Axis(2).Intercept = e.Meta.Intercept(e.Meta.iX)
      e.Axis(2).Slope = e.Meta.Slope(e.Meta.iX)

      e.Axis(0).Intercept = e.Meta.Intercept(e.Meta.iY)
      e.Axis(0).Slope = e.Meta.Slope(e.Meta.iY)
      e.Axis(1).Intercept = e.Meta.Intercept(e.Meta.iY)
      e.Axis(1).Slope = e.Meta.Slope(e.Meta.iY)


      If g.CancellationPending Then
        Exit Sub
      End If

      ' Every axis is first drawn with part -1, before the ordered elements.
      LineRenderer.DrawAxisPart(-1, e.Axis(0), e.Meta, gr)
      LineRenderer.DrawAxisPart(-1, e.Axis(1), e.Meta, gr)
      LineRenderer.DrawAxisPart(-1, e.Axis(2), e.Meta, gr)
      LineRenderer.DrawAxisPart(-1, e.Axis(3), e.Meta, gr)


      ' GetPaintOrder fills inds, which translates each slot of e.Order into a _Plot_Order value.
      ' e.Order is read from index 0 to NumOrder inclusive.
      AxisRangeCalculator.GetPaintOrder(0, NumInds, inds)


      ' Draw each plot element in order
      For i = 0 To e.NumOrder
        ' Cancellation is checked before each element, so a partly drawn metafile can be left
        ' behind.
        If g.CancellationPending Then
          Exit Sub
        End If

        j = inds(e.Order(i))

        Select Case j

          Case Is = _Plot_Order.Legend

            If e.Legend.ShowLegend Then
              DrawLegend(e, gr)
            End If

          Case Is = _Plot_Order.Horizontal_Reference_Box
            If e.Axis(2).Ref.Active Then
              AxisGeometry.DrawTickLabels(e.Axis(2), gr)
            End If
            If e.Axis(3).Ref.Active Then
              AxisGeometry.DrawTickLabels(e.Axis(3), gr)
            End If

          Case Is = _Plot_Order.Horizontal_Reference_Line
            If e.Axis(2).Line.Active = 1 Then
              LineRenderer.DrawAxisPart(4, e.Axis(2), e.Meta, gr)
            End If
            If e.Axis(3).Line.Active = 1 Then
              LineRenderer.DrawAxisPart(4, e.Axis(3), e.Meta, gr)
            End If


          Case Is = _Plot_Order.Horizontal_Tick_Marks

            ' The flag becomes true when either the major or the minor tick marks of the axis are
            ' active.
            MajMnrLabReference = False

            If e.Axis(2).TickMajor.Active <> 0 Then
              MajMnrLabReference = True
            End If

            If e.Axis(2).TickMinor.Active <> 0 Then
              MajMnrLabReference = True
            End If

            If MajMnrLabReference Then
              LineRenderer.DrawAxisPart(6, e.Axis(2), e.Meta, gr)
            End If


            MajMnrLabReference = False

            If e.Axis(3).TickMajor.Active <> 0 Then
              MajMnrLabReference = True
            End If
            If e.Axis(3).TickMinor.Active <> 0 Then
              MajMnrLabReference = True
            End If

            LineRenderer.DrawAxisPart(6, e.Axis(3), e.Meta, gr)


          ' Axis 3's grid is considered only when axis 2 has no grid active, so at most one
          ' horizontal grid is drawn.
          Case Is = _Plot_Order.Horizontal_Grid_Lines
            MajMnrLabReference = False
            If e.Axis(2).GridMajor.Active <> 0 Then
              MajMnrLabReference = True
            End If
            If e.Axis(2).GridMinor.Active <> 0 Then
              MajMnrLabReference = True
            End If

            If MajMnrLabReference Then
              LineRenderer.DrawAxisPart(2, e.Axis(2), e.Meta, gr)
            End If

            If MajMnrLabReference = False Then
              If e.Axis(3).GridMajor.Active <> 0 Then
                MajMnrLabReference = True
              End If
              If e.Axis(3).GridMinor.Active <> 0 Then
                MajMnrLabReference = True
              End If

              If MajMnrLabReference Then
                LineRenderer.DrawAxisPart(2, e.Axis(3), e.Meta, gr)
              End If
            End If

            ' Extra lines are drawn with the horizontal flag 0 here and with 1 in the vertical
            ' grid case, using axes 0 and 2 both times.
            LineRenderer.DrawRotatedExtraLines(0, e.Meta, e.NumExtraLines, e.ExtraLines, e.ExtraLineAddEnds, e.Axis(0), e.Axis(2), gr)

          Case Is = _Plot_Order.Vertical_Reference_Box
            If e.Axis(0).Ref.Active Then
              AxisGeometry.DrawTickLabels(e.Axis(0), gr)
            End If

            If e.Axis(1).Ref.Active Then
              AxisGeometry.DrawTickLabels(e.Axis(1), gr)
            End If

          Case Is = _Plot_Order.Vertical_Reference_Line
            If e.Axis(0).Line.Active = 1 Then
              LineRenderer.DrawAxisPart(7, e.Axis(0), e.Meta, gr)
            End If
            If e.Axis(1).Line.Active = 1 Then
              LineRenderer.DrawAxisPart(7, e.Axis(1), e.Meta, gr)
            End If

          Case Is = _Plot_Order.Vertical_Tick_Marks

            MajMnrLabReference = False
            If e.Axis(0).TickMajor.Active <> 0 Then
              MajMnrLabReference = True
            End If
            If e.Axis(0).TickMinor.Active <> 0 Then
              MajMnrLabReference = True
            End If

            If MajMnrLabReference Then
              LineRenderer.DrawAxisPart(9, e.Axis(0), e.Meta, gr)
            End If

            MajMnrLabReference = False
            If e.Axis(1).TickMajor.Active <> 0 Then MajMnrLabReference = True
            If e.Axis(1).TickMinor.Active <> 0 Then MajMnrLabReference = True

            If MajMnrLabReference Then
              LineRenderer.DrawAxisPart(9, e.Axis(1), e.Meta, gr)
            End If

          Case Is = _Plot_Order.Vertical_Grid_Lines
            MajMnrLabReference = False
            If e.Axis(0).GridMajor.Active <> 0 Then
              MajMnrLabReference = True
            End If
            If e.Axis(0).GridMinor.Active <> 0 Then
              MajMnrLabReference = True
            End If

            If MajMnrLabReference Then
              LineRenderer.DrawAxisPart(3, e.Axis(0), e.Meta, gr)
            End If

            ' As with the horizontal grid, axis 1's grid is drawn only when axis 0 has no grid
            ' active.
            If MajMnrLabReference = False Then
              If e.Axis(1).GridMajor.Active <> 0 Then
                MajMnrLabReference = True
              End If
              If e.Axis(1).GridMinor.Active <> 0 Then
                MajMnrLabReference = True
              End If

              If MajMnrLabReference Then
                LineRenderer.DrawAxisPart(3, e.Axis(1), e.Meta, gr)
              End If
            End If

            LineRenderer.DrawRotatedExtraLines(1, e.Meta, e.NumExtraLines, e.ExtraLines, e.ExtraLineAddEnds, e.Axis(0), e.Axis(2), gr)

          Case Is = _Plot_Order.e1D_Lines
            If e.NumLines > 0 Then
              ' Lines are drawn against axes 0 and 2, which are the axes whose data ranges are
              ' copied into e.Meta.
              LineRenderer.DrawActiveLines(False, e.NumLines, e.Line, e.Meta, e.Axis(0), e.Axis(2), gr)
            End If


          Case Is = _Plot_Order.Extra_Symbols
            If e.ExtraSymbols.NumRefs > 0 Then
              DrawExtraSymbols(e, gr)
            End If

          ' Symbols, contour lines, value labels and the gradient fill all go through
          ' DrawContourPlot. The value of j tells it which of these four elements to draw in this
          ' slot.
          Case Is = _Plot_Order.Data_Symbols ' data symbol
            If e.ShowDataSymbol = 1 Then
              DrawContourPlot(vals, LabelStartVal, LabelEndVal, j, SymPts, e, gr, g)
            End If

          Case Is = _Plot_Order.Contour_Lines ' contour line
            If e.ContourLines.Active <> 0 Then
              DrawContourPlot(vals, LabelStartVal, LabelEndVal, j, SymPts, e, gr, g)
            End If

          Case Is = _Plot_Order.Contour_Value_Labels ' data value contours
            If e.ContourValLabs.Active <> _YesNo.No Then
              DrawContourPlot(vals, LabelStartVal, LabelEndVal, j, SymPts, e, gr, g)
            End If

          Case Is = _Plot_Order.Gradient_Fill ' color gradient
            If e.ShowGradientFill = 1 Then
              DrawContourPlot(vals, LabelStartVal, LabelEndVal, j, SymPts, e, gr, g)
            End If

          Case Is = _Plot_Order.Titles

            ' Horizontal titles are placed between AxisLoc(0) and AxisLoc(1) within the iPlot
            ' span, with 2 and 3 selecting the edge.
            ChartHelpers.PlaceTitle(e.Meta.AxisLoc(0), _
                                       e.Meta.AxisLoc(1), _
                                       e.Meta.iPlot(0), _
                                       e.Meta.iPlot(1), _
                                       e.Meta.Title1(2), _
                                       2, _
                                       e.Labs.Title1(2), gr)

            ChartHelpers.PlaceTitle(e.Meta.AxisLoc(0), _
                                       e.Meta.AxisLoc(1), _
                                       e.Meta.iPlot(0), _
                                       e.Meta.iPlot(1), _
                                       e.Meta.Title2(2), _
                                       2, _
                                       e.Labs.Title2(2), gr)


            ChartHelpers.PlaceTitle(e.Meta.AxisLoc(0), _
                                       e.Meta.AxisLoc(1), _
                                       e.Meta.iPlot(0), _
                                       e.Meta.iPlot(1), _
                                       e.Meta.Title1(3), _
                                       3, _
                                       e.Labs.Title1(3), gr)

            ChartHelpers.PlaceTitle(e.Meta.AxisLoc(0), _
                                       e.Meta.AxisLoc(1), _
                                       e.Meta.iPlot(0), _
                                       e.Meta.iPlot(1), _
                                       e.Meta.Title2(3), _
                                       3, _
                                       e.Labs.Title2(3), gr)


            ' Vertical titles are drawn along AxisLoc(2) to AxisLoc(3), with 0 and 1 selecting the
            ' edge.
            ChartHelpers.DrawTitle(e.Meta.Title1(0), _
                                   e.Meta.AxisLoc(2), _
                                   e.Meta.AxisLoc(3), _
                                   0, _
                                   e.Labs.Title1(0), gr)

            ChartHelpers.DrawTitle(e.Meta.Title2(0), _
                                   e.Meta.AxisLoc(2), _
                                   e.Meta.AxisLoc(3), _
                                   0, _
                                   e.Labs.Title2(0), gr)


            ChartHelpers.DrawTitle(e.Meta.Title1(1), _
                                   e.Meta.AxisLoc(2), _
                                   e.Meta.AxisLoc(3), _
                                   1, _
                                   e.Labs.Title1(1), gr)

            ChartHelpers.DrawTitle(e.Meta.Title2(1), _
                                   e.Meta.AxisLoc(2), _
                                   e.Meta.AxisLoc(3), _
                                   1, _
                                   e.Labs.Title2(1), gr)

          Case Is = _Plot_Order.Axis_Labels


            ' Horizontal axis labels use the axis span itself as both the placement range and the
            ' limit.
            ChartHelpers.PlaceTitle(e.Meta.AxisLoc(0), _
                                       e.Meta.AxisLoc(1), _
                                       e.Meta.AxisLoc(0), _
                                       e.Meta.AxisLoc(1), _
                                       e.Meta.AxisLabelLoc(2), _
                                       2, _
                                       e.Axis(2).Label, gr)


            ChartHelpers.PlaceTitle(e.Meta.AxisLoc(0), _
                                       e.Meta.AxisLoc(1), _
                                       e.Meta.AxisLoc(0), _
                                       e.Meta.AxisLoc(1), _
                                       e.Meta.AxisLabelLoc(3), _
                                       3, _
                                       e.Axis(3).Label, gr)

            ChartHelpers.DrawTitle(e.Meta.AxisLabelLoc(0), _
                                   e.Meta.AxisLoc(2), _
                                   e.Meta.AxisLoc(3), _
                                   0, _
                                   e.Axis(0).Label, gr)


            ChartHelpers.DrawTitle(e.Meta.AxisLabelLoc(1), _
                                   e.Meta.AxisLoc(2), _
                                   e.Meta.AxisLoc(3), _
                                   1, _
                                   e.Axis(1).Label, gr)

          Case Is = _Plot_Order.Extra_Comments
            ' Comments are positioned using axis 0 and axis 3.
            For fi = 1 To e.Labs.NumComments
              LineRenderer.DrawValueLabel(False, _
                                     e.Labs.Comments(fi), _
                                     e.Axis(0), _
                                     e.Axis(3), _
                                     e.Meta, gr)

            Next fi
        End Select
      Next i

    End Using

  End Using

  ' This clearing mirrors the BuildLabelText calls above. It runs only when drawing finished, or
  ' when the routine returned after the metafile had been created.
  ChartHelpers.ClearLabelText(e.Axis(2).Label)
  ChartHelpers.ClearLabelText(e.Axis(3).Label)
  ChartHelpers.ClearLabelText(e.Axis(0).Label)
  ChartHelpers.ClearLabelText(e.Axis(1).Label)
  ChartHelpers.ClearLabelText(e.Labs.Title1(2))
  ChartHelpers.ClearLabelText(e.Labs.Title2(2))
  ChartHelpers.ClearLabelText(e.Labs.Title1(3))
  ChartHelpers.ClearLabelText(e.Labs.Title2(3))
  ChartHelpers.ClearLabelText(e.Labs.Title1(0))
  ChartHelpers.ClearLabelText(e.Labs.Title2(0))
  ChartHelpers.ClearLabelText(e.Labs.Title1(1))
  ChartHelpers.ClearLabelText(e.Labs.Title2(1))
  ChartHelpers.ClearLabelText(e.GradientLegend.Title) ' & Gradient title

  For fi = 1 To e.Labs.NumComments
    ChartHelpers.ClearLabelText(e.Labs.Comments(fi))
  Next fi
  ChartHelpers.ClearLabelText(e.Legend.Label)
  ChartHelpers.ClearLabelText(e.Legend.Label2)

End Sub

End Module
End Namespace

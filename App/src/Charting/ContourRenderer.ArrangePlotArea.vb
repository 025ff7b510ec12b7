Imports System.Math


Namespace Charting
Partial Module ContourRenderer


  ''' <summary>
  ''' Lays out the figure around a data area of fixed size, DataWidth by DataHeight. The figure
  ''' grows to fit everything else rather than shrinking the data area. Index 0 is left, 1 right, 2
  ''' top and 3 bottom, for Margin, AxisLoc, AxisLineLoc and Axis. Top and left space is stacked
  ''' from the outer edge inward; bottom and right space is stacked outward from the data edges.
  ''' </summary>
  Friend Sub ArrangePlotArea(ByRef ContourPlot As ContourPlotType, ByRef g As Graphics)

    ' i is the running coordinate for the bottom and right passes. A separate counter is needed
    ' there so that AxisLoc(3) and AxisLoc(1) keep holding the data edges after space is added
    ' beyond them.
    Dim i, j, XAxisLabelHeight, XAxisTitleHeight, LegendHeight As Integer
    Dim YAxisLabelWidth, YAxisTitleWidth As Integer

    ' Snapshot of which axis lines are active, taken before any layout step.
    ContourPlot.Meta.iAxisActive(2) = ContourPlot.Axis(2).Line.Active
    ContourPlot.Meta.iAxisActive(3) = ContourPlot.Axis(3).Line.Active
    ContourPlot.Meta.iAxisActive(0) = ContourPlot.Axis(0).Line.Active
    ContourPlot.Meta.iAxisActive(1) = ContourPlot.Axis(1).Line.Active

    'Start at the top of the meta file
    'TOP AXIS
    ContourPlot.Meta.iPlot(2) = ContourPlot.PlotData.Margin(2)
    ContourPlot.Meta.AxisLoc(2) = ContourPlot.PlotData.Margin(2)

    'Add top axis titles
    AxisRangeCalculator.ReserveLabelSpace(ContourPlot.Meta.AxisLoc(2), _
    ContourPlot.Meta.Title1(2), g, ContourPlot.Labs.Title1(2))

    AxisRangeCalculator.ReserveLabelSpace(ContourPlot.Meta.AxisLoc(2), _
    ContourPlot.Meta.Title2(2), g, ContourPlot.Labs.Title2(2))

    'If the legend is top space for it
    If ContourPlot.Legend.ShowLegend <> 0 And _
    ContourPlot.Legend.Inside = 0 Then

      ' Codes 0 to 2 are along the top and 13 and 14 are shared with the left and right. Corner
      ' codes reserve space on two sides, and Legend.Top is set only here for them.
      Select Case ContourPlot.Legend.Position
        Case 0, 1, 2, 13, 14

          'Add Margin
          ContourPlot.Meta.AxisLoc(2) += ContourPlot.Legend.Margin(2)
          ContourPlot.Legend.Top = ContourPlot.Meta.AxisLoc(2)

          'Add Legend Height
          ContourPlot.Meta.AxisLoc(2) += _
          ContourPlot.Legend.Height + ContourPlot.Legend.Margin(3)
      End Select

    End If

    'Add top axis labels
    AxisRangeCalculator.ReserveLabelSpace(ContourPlot.Meta.AxisLoc(2), _
      ContourPlot.Meta.AxisLabelLoc(2), g, ContourPlot.Axis(2).Label)


    'Add spacing for the top Ref Line
    With ContourPlot.Axis(2)

      If .Ref.Active Then

        Dim RotationNdx As Integer = .Ref.Label.LayType

        If .Ref.Label.Rotation(RotationNdx) = 0 Then

          'Add Ref Label Height
          ContourPlot.Meta.AxisLoc(2) += .Ref.LabHeight
        Else

          Dim Rotation As Integer

          Rotation = 90 - Abs(.Ref.Label.Rotation(RotationNdx))

          ' Vertical extent of a tilted reference label. With a width of 40, a height of 12 and a
          ' rotation of 30, this is 40 * cos 60 + 6 * sin 60, about 25.2. A rotation of 90 or -90
          ' gives the full width.
          ContourPlot.Meta.AxisLoc(2) += .Ref.LabWidth * GeometryUtil.CosDegrees(Rotation) + _
          (.Ref.LabHeight / 2.0!) * GeometryUtil.SinDegrees(Rotation)

        End If

        'Add top and bottom margins
        ContourPlot.Meta.AxisLoc(2) += _
        .Ref.Label.MarginAbove(RotationNdx) + _
           .Ref.Label.MarginBelow(RotationNdx)

      End If

    End With

    'Calculate the amount of spacing
    'required for the axis due to ticks
    XAxisLabelHeight = GeometryUtil.GetTic(ContourPlot.Axis(2).TickMajor)
    XAxisTitleHeight = GeometryUtil.GetTic(ContourPlot.Axis(2).TickMinor)

    ContourPlot.Axis(2).DataTickLength = 0
    ContourPlot.Meta.AxisLoc(2) += _
    MathHelper.Larger(XAxisLabelHeight, XAxisTitleHeight, ContourPlot.Axis(2).DataTickLength)

    If ContourPlot.Axis(2).Line.Active Then
      ContourPlot.Meta.AxisLoc(2) += ContourPlot.Axis(2).Line.Group(0).Style.Width / 2
    End If

    ' The line centre is recorded after the outer half of the stroke has been added, so the stroke
    ' does not cover the tick space. The extension gap then sits between the line and the data
    ' area.
    ContourPlot.Meta.AxisLineLoc(2) = ContourPlot.Meta.AxisLoc(2)

    ' The top gap comes from iExtend(3) and the bottom gap from iExtend(2). The inside and outside
    ' legend shifts below use the same pairing, so change them together.
    ContourPlot.Meta.AxisLoc(2) += ContourPlot.Meta.iExtend(3)

    'Set legend upper bound
    i = ContourPlot.Legend.Label.LayType
    ' Meta.LegendTop is measured from the data top, after the extension, and is separate from
    ' Legend.Top.
    ContourPlot.Meta.LegendTop = ContourPlot.Meta.AxisLoc(2) + _
    ContourPlot.Legend.Label.MarginAbove(i) + ContourPlot.Legend.Label.MarginBelow(i)

    ContourPlot.Meta.LegendTop += ChartAxisHelpers.ComputeLabelSpacing(ContourPlot.Legend.Label.Font.Size)

    'BOTTOM AXIS
    ContourPlot.Meta.AxisLoc(3) = ContourPlot.Meta.AxisLoc(2) + ContourPlot.PlotData.DataHeight
    ' AxisLoc(3) is the data bottom edge. With a top stack of 53 and a DataHeight of 300 it is
    ' 353.
    i = ContourPlot.Meta.AxisLoc(3)

    'Add Axis Extension
    i += ContourPlot.Meta.iExtend(2)
    ' On the bottom the order is mirrored: the extension comes first, then the line centre, then
    ' the outer half stroke.
    ContourPlot.Meta.AxisLineLoc(3) = i

    If ContourPlot.Axis(3).Line.Active Then
      ' i is an Integer, so the sum is rounded half to even. A width of 3 adds 1.5, and both 10 +
      ' 1.5 and 11 + 1.5 become 12.
      i += ContourPlot.Axis(3).Line.Group(0).Style.Width / 2
    End If

    'Calculate the amount of spacing required for the axis due to ticks
    XAxisLabelHeight = GeometryUtil.GetTic(ContourPlot.Axis(3).TickMajor)
    XAxisTitleHeight = GeometryUtil.GetTic(ContourPlot.Axis(3).TickMinor)

    ContourPlot.Axis(3).DataTickLength = 0
    i += MathHelper.Larger(XAxisLabelHeight, XAxisTitleHeight, ContourPlot.Axis(3).DataTickLength)

    'Add bottom Ref Line 
    With ContourPlot.Axis(3)
      If .Ref.Active Then

        Dim RotationNdx As Integer = .Ref.Label.LayType

        If .Ref.Label.Rotation(RotationNdx) = 0 Then

          'Add Ref Label Height
          i += .Ref.LabHeight
        Else

          Dim Rotation As Integer

          Rotation = 90 - Abs(.Ref.Label.Rotation(RotationNdx))

          i += .Ref.LabWidth * GeometryUtil.CosDegrees(Rotation) + _
          (.Ref.LabHeight / 2.0!) * GeometryUtil.SinDegrees(Rotation)

        End If

        'Add top and bottom margins
        i += .Ref.Label.MarginAbove(RotationNdx) + _
           .Ref.Label.MarginBelow(RotationNdx)

      End If
    End With


    'Always add for the bottom axis labels
    AxisRangeCalculator.ReserveLabelSpace(i, ContourPlot.Meta.AxisLabelLoc(3), g, ContourPlot.Axis(3).Label)

    'If the legend is at the bottom space for it
    If ContourPlot.Legend.ShowLegend <> 0 And _
    ContourPlot.Legend.Inside = 0 Then

      Select Case ContourPlot.Legend.Position
        ' Bottom codes 3 to 5, plus corners 15 and 16, which also reserve space on a side.
        Case 3, 4, 5, 15, 16

          'Add margin above the legend
          i += ContourPlot.Legend.Margin(2)
          ContourPlot.Legend.Top = i

          'Add Legend height and the margin below it
          i += (ContourPlot.Legend.Height + ContourPlot.Legend.Margin(3))
      End Select

    End If

    'Add space for the titles
    AxisRangeCalculator.ReserveLabelSpace(i, ContourPlot.Meta.Title1(3), g, ContourPlot.Labs.Title1(3))
    AxisRangeCalculator.ReserveLabelSpace(i, ContourPlot.Meta.Title2(3), g, ContourPlot.Labs.Title2(3))

    ' i now holds the outer edge of the bottom titles. The outer margin is added only to Bottom.
    ContourPlot.Meta.iPlot(3) = i
    ContourPlot.Meta.Bottom = i + ContourPlot.PlotData.Margin(3)

    'LEFT AXIS
    ContourPlot.Meta.AxisLoc(0) = ContourPlot.PlotData.Margin(0)
    ' iPlot(0) is the outer edge of the left content, after the outer margin.
    ContourPlot.Meta.iPlot(0) = ContourPlot.Meta.AxisLoc(0)

    'Add the titles
    AxisRangeCalculator.ReserveLabelSpace(ContourPlot.Meta.AxisLoc(0), ContourPlot.Meta.Title1(0), _
    g, ContourPlot.Labs.Title1(0))

    AxisRangeCalculator.ReserveLabelSpace(ContourPlot.Meta.AxisLoc(0), ContourPlot.Meta.Title2(0), _
    g, ContourPlot.Labs.Title2(0))

    'Add the gradient legend if necessary
    If ContourPlot.GradientLegend.ShowGradientLegend And _
    ContourPlot.ShowGradientFill AndAlso _
    ContourPlot.GradientLegend.Location = 1 Then

      ' Left to right, the gradient legend is laid out as title (TitleLocation 1), labels
      ' (LabelLocation 1), bar, labels (LabelLocation 0), title (TitleLocation 0). On the left it
      ' is the outermost item after the titles. For example, a bar of 20 with margins of 5 each
      ' side, and labels after it 30 wide with margins of 2, take 64.
      If ContourPlot.GradientLegend.ShowTitle Then
        YAxisTitleWidth = _
        AxisRangeCalculator.CalcTextWidth(0, ContourPlot.GradientLegend.Title, g)
      End If

      If ContourPlot.GradientLegend.ShowLabels Then
        ' Label width is taken from the stored LabelMaxLength, rounded by CInt, not measured with
        ' g here.
        YAxisLabelWidth = CInt(ContourPlot.GradientLegend.LabelMaxLength)
      End If

      'Title and labels before the gradient bar
      If ContourPlot.GradientLegend.ShowTitle And _
          ContourPlot.GradientLegend.TitleLocation = 1 Then

        'Add the margin before the Title
        ContourPlot.Meta.AxisLoc(0) += _
          ContourPlot.GradientLegend.TitleLeftMargin

        'Add Metafile Title coordinates
        ContourPlot.GradientLegend.TitleLeft = ContourPlot.Meta.AxisLoc(0)

        'Move the bound to include the Title
        ContourPlot.Meta.AxisLoc(0) += (YAxisTitleWidth + ContourPlot.GradientLegend.TitleRightMargin)

      End If

      If ContourPlot.GradientLegend.ShowLabels And _
          ContourPlot.GradientLegend.LabelLocation = 1 Then

        'Add the margin before the labels
        ContourPlot.Meta.AxisLoc(0) += _
          ContourPlot.GradientLegend.LabelLeftMargin

        'Add Metafile Label coordinates
        ContourPlot.GradientLegend.LabelLeft = ContourPlot.Meta.AxisLoc(0)

        'Add Label Width
        ContourPlot.Meta.AxisLoc(0) += _
          (YAxisLabelWidth + ContourPlot.GradientLegend.LabelRightMargin)

      End If

      'Add the margin before the gradient bar
      ContourPlot.Meta.AxisLoc(0) += ContourPlot.GradientLegend.LeftMargin

      'set the left bound of the Gradient area
      ContourPlot.GradientLegend.Left = ContourPlot.Meta.AxisLoc(0)

      'add gradient swatch width 
      ContourPlot.Meta.AxisLoc(0) += _
      (ContourPlot.GradientLegend.Width + ContourPlot.GradientLegend.RightMargin)

      'Labels and title after the gradient bar
      If ContourPlot.GradientLegend.ShowLabels And _
          ContourPlot.GradientLegend.LabelLocation = 0 Then

        'Add the margin before the labels
        ContourPlot.Meta.AxisLoc(0) += _
          ContourPlot.GradientLegend.LabelLeftMargin

        'Add Metafile Label coordinates
        ContourPlot.GradientLegend.LabelLeft = ContourPlot.Meta.AxisLoc(0)

        'Add Label Width
        ContourPlot.Meta.AxisLoc(0) += _
          (YAxisLabelWidth + ContourPlot.GradientLegend.LabelRightMargin)

      End If

      If ContourPlot.GradientLegend.ShowTitle And _
          ContourPlot.GradientLegend.TitleLocation = 0 Then

        'Add the margin before the Title
        ContourPlot.Meta.AxisLoc(0) += _
          ContourPlot.GradientLegend.TitleLeftMargin

        'Add Metafile Title coordinates
        ContourPlot.GradientLegend.TitleLeft = ContourPlot.Meta.AxisLoc(0)

        'Move the bound to include the Title
        ContourPlot.Meta.AxisLoc(0) += (YAxisTitleWidth + ContourPlot.GradientLegend.TitleRightMargin)

      End If

    End If

    'Add the legend width to the left side of the left axis
    If ContourPlot.Legend.ShowLegend <> 0 And _
    ContourPlot.Legend.Inside = 0 Then

      Select Case ContourPlot.Legend.Position
        ' Left codes 6 to 8, plus corners 13 and 15. For corners Legend.Left comes only from here
        ' or from the right side pass.
        Case 6, 7, 8, 13, 15

          'Add margin to the left of the legend
          ContourPlot.Meta.AxisLoc(0) += ContourPlot.Legend.Margin(0)
          ContourPlot.Legend.Left = ContourPlot.Meta.AxisLoc(0)

          'Add Legend width to the left of the axis
          ContourPlot.Meta.AxisLoc(0) += ContourPlot.Legend.Width + ContourPlot.Legend.Margin(1)

      End Select

    End If

    'Add space for the left axis labels
    If Len(ContourPlot.Axis(0).Label.Text) > 0 And _
    ContourPlot.Axis(0).Label.Active Then

      Dim RotationNdx As Integer = ContourPlot.Axis(0).Label.LayType

      ' Rotation code 3 reserves the label's CalcText height as horizontal space and records
      ' AxisLabelLoc after the margin above. Other codes go through CalcTitleHorizantal.
      If ContourPlot.Axis(0).Label.Rotation(RotationNdx) = 3 Then

        'Calc the text size of the longest label
        Dim TLabHeight As Integer
        Dim TLabWidth As Integer

        TextMeasurer.MeasureText(ContourPlot.Axis(0).Label, TLabHeight, TLabWidth, g)

        'Add height to the left of the axis
        ContourPlot.Meta.AxisLoc(0) += ContourPlot.Axis(0).Label.MarginAbove(RotationNdx)
        ContourPlot.Meta.AxisLabelLoc(0) = ContourPlot.Meta.AxisLoc(0)

        ContourPlot.Meta.AxisLoc(0) += _
          (TLabHeight + ContourPlot.Axis(0).Label.MarginBelow(RotationNdx))

      Else
        AxisRangeCalculator.ReserveLabelSpace(ContourPlot.Meta.AxisLoc(0), _
         ContourPlot.Meta.AxisLabelLoc(0), g, ContourPlot.Axis(0).Label)

      End If
    End If

    'Add spacing for the left Ref Line
    With ContourPlot.Axis(0)

      If .Ref.Active Then

        Dim RotationNdx As Integer = .Ref.Label.LayType

        If .Ref.Label.Rotation(RotationNdx) = 90 Then

          'Add Ref Label Height
          ContourPlot.Meta.AxisLoc(0) += .Ref.LabHeight

        ElseIf .Ref.Label.Rotation(RotationNdx) = -90 Then

          'Add Ref Label Height
          ContourPlot.Meta.AxisLoc(0) += .Ref.LabHeight

        ElseIf .Ref.Label.Rotation(RotationNdx) = 0 Then

          'Add Ref Label Width
          ContourPlot.Meta.AxisLoc(0) += .Ref.LabWidth

        Else
          Dim Rotation As Integer

          Rotation = Abs(.Ref.Label.Rotation(RotationNdx))

          ' Horizontal extent of a tilted reference label. With a width of 40, a height of 12 and
          ' a rotation of 30, this is 40 * cos 30 + 6 * sin 30, about 37.6. Unlike the top and
          ' bottom axes, the angle is used without the 90 offset.
          ContourPlot.Meta.AxisLoc(0) += .Ref.LabWidth * GeometryUtil.CosDegrees(Rotation) + _
          (.Ref.LabHeight / 2.0!) * GeometryUtil.SinDegrees(Rotation)

        End If

        'Add top and bottom margins
        ContourPlot.Meta.AxisLoc(0) += _
        .Ref.Label.MarginAbove(RotationNdx) + _
           .Ref.Label.MarginBelow(RotationNdx)

      End If

    End With

    'Add space for ticks
    XAxisLabelHeight = GeometryUtil.GetTic(ContourPlot.Axis(0).TickMajor)
    XAxisTitleHeight = GeometryUtil.GetTic(ContourPlot.Axis(0).TickMinor)
    ContourPlot.Axis(0).DataTickLength = 0
    ContourPlot.Meta.AxisLoc(0) += MathHelper.Larger(XAxisLabelHeight, XAxisTitleHeight, _
    ContourPlot.Axis(0).DataTickLength)

    If ContourPlot.Axis(0).Line.Active Then
      ContourPlot.Meta.AxisLoc(0) += _
      ContourPlot.Axis(0).Line.Group(0).Style.Width / 2
    End If

    ' Left axis line centre. The extension to the data edge follows.
    ContourPlot.Meta.AxisLineLoc(0) = ContourPlot.Meta.AxisLoc(0)

    'Add Axis Extension
    ContourPlot.Meta.AxisLoc(0) += ContourPlot.Meta.iExtend(0)

    'RIGHT WALL
    ContourPlot.Meta.AxisLoc(1) = ContourPlot.Meta.AxisLoc(0) + ContourPlot.PlotData.DataWidth
    ' AxisLoc(1) is the data right edge, always DataWidth from the left data edge.
    i = ContourPlot.Meta.AxisLoc(1)

    i += ContourPlot.Meta.iExtend(1)
    ' The right line sits iExtend(1) beyond the data edge, matching the inside legend shift for
    ' position 10.
    ContourPlot.Meta.AxisLineLoc(1) = i

    'Calculate the amount of spacing required for the axis due to ticks
    XAxisLabelHeight = GeometryUtil.GetTic(ContourPlot.Axis(1).TickMajor)
    XAxisTitleHeight = GeometryUtil.GetTic(ContourPlot.Axis(1).TickMinor)

    ContourPlot.Axis(1).DataTickLength = 0
    i += MathHelper.Larger(XAxisLabelHeight, XAxisTitleHeight, ContourPlot.Axis(1).DataTickLength)

    If ContourPlot.Axis(1).Line.Active Then
      i += ContourPlot.Axis(1).Line.Group(0).Style.Width / 2
    End If

    'Add right Ref Line 
    With ContourPlot.Axis(1)
      If .Ref.Active Then

        Dim RotationNdx As Integer = .Ref.Label.LayType

        If .Ref.Label.Rotation(RotationNdx) = 90 Then

          'Add Ref Label Height
          i += .Ref.LabHeight
        ElseIf .Ref.Label.Rotation(RotationNdx) = -90 Then

          'Add Ref Label Height
          i += .Ref.LabHeight
        ElseIf .Ref.Label.Rotation(RotationNdx) = 0 Then

          'Add Ref Label Width
          i += .Ref.LabWidth
        Else
          Dim Rotation As Integer

          Rotation = Abs(.Ref.Label.Rotation(RotationNdx))

          i += .Ref.LabWidth * GeometryUtil.CosDegrees(Rotation) + _
          (.Ref.LabHeight / 2.0!) * GeometryUtil.SinDegrees(Rotation)

        End If

        'Add top and bottom margins
        i += .Ref.Label.MarginAbove(RotationNdx) + _
           .Ref.Label.MarginBelow(RotationNdx)

      End If
    End With


    'if there are right axis labels then get their width
    If Len(ContourPlot.Axis(1).Label.Text) > 0 And _
    ContourPlot.Axis(1).Label.Active Then

      Dim RotationNdx As Integer = ContourPlot.Axis(1).Label.LayType

      If ContourPlot.Axis(1).Label.Rotation(RotationNdx) = 3 Then

        'Calc the text size of the longest label
        Dim TLabHeight As Integer
        Dim TLabWidth As Integer

        TextMeasurer.MeasureText(ContourPlot.Axis(1).Label, TLabHeight, TLabWidth, g)

        'add to size of graph for the right axis label
        i += ContourPlot.Axis(1).Label.MarginAbove(RotationNdx)
        ContourPlot.Meta.AxisLabelLoc(1) = i
        i += (TLabHeight + ContourPlot.Axis(1).Label.MarginBelow(RotationNdx))

      Else
        'number of pixels needed for the right axis labels
        AxisRangeCalculator.ReserveLabelSpace(i, ContourPlot.Meta.AxisLabelLoc(1), _
        g, ContourPlot.Axis(1).Label)
      End If

    End If

    'Add the legend width to the right of the right axis
    If ContourPlot.Legend.ShowLegend <> 0 And _
    ContourPlot.Legend.Inside = 0 Then

      Select Case ContourPlot.Legend.Position
        ' Right codes 9 to 11, plus corners 14 and 16.
        Case 9, 10, 11, 14, 16

          'Add margin to the left of the legend
          i += ContourPlot.Legend.Margin(0)
          ContourPlot.Legend.Left = i

          'Add Legend width and the margin to its right
          i += ContourPlot.Legend.Width + ContourPlot.Legend.Margin(1)
      End Select

    End If


    'add the gradient legend if necessary
    If ContourPlot.GradientLegend.ShowGradientLegend And _
    ContourPlot.ShowGradientFill AndAlso _
    ContourPlot.GradientLegend.Location = 0 Then

      ' On the right the gradient legend sits beyond the series legend and inside the titles,
      ' mirroring the left side.
      If ContourPlot.GradientLegend.ShowTitle Then
        YAxisTitleWidth = _
        AxisRangeCalculator.CalcTextWidth(0, ContourPlot.GradientLegend.Title, g)
      End If

      If ContourPlot.GradientLegend.ShowLabels Then
        YAxisLabelWidth = CInt(ContourPlot.GradientLegend.LabelMaxLength)
      End If

      If ContourPlot.GradientLegend.ShowTitle And _
      ContourPlot.GradientLegend.TitleLocation = 1 Then

        'Add the Margin before the Title
        i += ContourPlot.GradientLegend.TitleLeftMargin

        'Add Metafile Title coordinates
        ContourPlot.GradientLegend.TitleLeft = i

        'Move the bound to include the Title 
        i += (YAxisTitleWidth + ContourPlot.GradientLegend.TitleRightMargin)

      End If

      If ContourPlot.GradientLegend.ShowLabels And _
      ContourPlot.GradientLegend.LabelLocation = 1 Then

        'Add the margin before the labels
        i += ContourPlot.GradientLegend.LabelLeftMargin

        'Add Metafile Label coordinates
        ContourPlot.GradientLegend.LabelLeft = i

        'Add Label Width
        i += (YAxisLabelWidth + ContourPlot.GradientLegend.LabelRightMargin)

      End If

      i += ContourPlot.GradientLegend.LeftMargin

      'set the left coordinate for the gradient legend
      ContourPlot.GradientLegend.Left = i
      i += (ContourPlot.GradientLegend.Width + ContourPlot.GradientLegend.RightMargin)

      If ContourPlot.GradientLegend.ShowLabels And _
      ContourPlot.GradientLegend.LabelLocation = 0 Then

        'Add the margin before the labels
        i += ContourPlot.GradientLegend.LabelLeftMargin

        'Add Metafile Label coordinates
        ContourPlot.GradientLegend.LabelLeft = i

        'Add Label Width
        i += (YAxisLabelWidth + ContourPlot.GradientLegend.LabelRightMargin)

      End If

      If ContourPlot.GradientLegend.ShowTitle And _
      ContourPlot.GradientLegend.TitleLocation = 0 Then

        'Add the Margin before the Title
        i += ContourPlot.GradientLegend.TitleLeftMargin

        'Add Metafile Title coordinates
        ContourPlot.GradientLegend.TitleLeft = i

        'Move the bound to include the Title 
        i += (YAxisTitleWidth + ContourPlot.GradientLegend.TitleRightMargin)

      End If


    End If


    'Add space for the titles
    AxisRangeCalculator.ReserveLabelSpace(i, ContourPlot.Meta.Title1(1), g, ContourPlot.Labs.Title1(1))
    AxisRangeCalculator.ReserveLabelSpace(i, ContourPlot.Meta.Title2(1), g, ContourPlot.Labs.Title2(1))

    'Center the legend on the data area
    If ContourPlot.Legend.ShowLegend <> 0 And _
    ContourPlot.Legend.Position = 12 Then

      ' Position 12 is centred on the data area whether or not Inside is set. If the legend is
      ' larger than the area it starts at the top edge. For example, an area of 300 and a legend
      ' of 100 give a Top of AxisLoc(2) + 100.
      LegendHeight = _
        Abs(ContourPlot.Meta.AxisLoc(3) - ContourPlot.Meta.AxisLoc(2))

      If LegendHeight > ContourPlot.Legend.Height Then

        ContourPlot.Legend.Top = CInt(ContourPlot.Meta.AxisLoc(2) + _
          (LegendHeight - ContourPlot.Legend.Height) / 2)
      Else
        ContourPlot.Legend.Top = ContourPlot.Meta.AxisLoc(2)

      End If

      ' LegendHeight is reused here for the horizontal span of the data area.
      LegendHeight = _
       Abs(ContourPlot.Meta.AxisLoc(0) - ContourPlot.Meta.AxisLoc(1))

      If LegendHeight > ContourPlot.Legend.Width Then

        ContourPlot.Legend.Left = CInt(ContourPlot.Meta.AxisLoc(0) + _
          (LegendHeight - ContourPlot.Legend.Width) / 2)
      Else
        ContourPlot.Legend.Left = ContourPlot.Meta.AxisLoc(0)

      End If
    End If

    'SET THE LEGEND POSITION PARALLEL TO THE SIDE OF THE FIGURE
    If ContourPlot.Legend.ShowLegend Then

      ' Inside placement puts the legend against the inner side of a data edge, using the matching
      ' margin. The other coordinate is set by the alignment step below.
      If ContourPlot.Legend.Inside = 1 Then

        'Move the legend inside the plot area
        Select Case ContourPlot.Legend.Position
          Case 9, 10, 11

            ContourPlot.Legend.Left = ContourPlot.Meta.AxisLoc(1) - _
            ContourPlot.Legend.Width - ContourPlot.Legend.Margin(1)

          Case 0, 1, 2

            ContourPlot.Legend.Top = _
            ContourPlot.Meta.AxisLoc(2) + ContourPlot.Legend.Margin(2)

          Case 6, 7, 8

            ContourPlot.Legend.Left = _
            ContourPlot.Meta.AxisLoc(0) + ContourPlot.Legend.Margin(0)

          Case 3, 4, 5

            ContourPlot.Legend.Top = _
            ContourPlot.Meta.AxisLoc(3) - ContourPlot.Legend.Height - ContourPlot.Legend.Margin(3)
        End Select
      End If

      ' Sets the coordinate along the edge: start, centre or end of the data span. Abs keeps the
      ' span positive whatever the order of the two edges.
      Select Case ContourPlot.Legend.Position
        Case 6, 9

          If ContourPlot.Legend.Inside = 0 Then
            ContourPlot.Legend.Top = ContourPlot.Meta.AxisLoc(2)
          Else

            ContourPlot.Legend.Top = ContourPlot.Meta.AxisLoc(2) + ContourPlot.Legend.Margin(2)
          End If

        Case 7

          LegendHeight = Abs(ContourPlot.Meta.AxisLoc(3) - ContourPlot.Meta.AxisLoc(2))

          If LegendHeight > ContourPlot.Legend.Height Then
            ContourPlot.Legend.Top = CInt(ContourPlot.Meta.AxisLoc(2) + _
            (LegendHeight - ContourPlot.Legend.Height) / 2)
          Else
            ContourPlot.Legend.Top = ContourPlot.Meta.AxisLoc(2)
          End If

        Case 10
          LegendHeight = Abs(ContourPlot.Meta.AxisLoc(3) - ContourPlot.Meta.AxisLoc(2))

          If LegendHeight > ContourPlot.Legend.Height Then
            ContourPlot.Legend.Top = CInt(ContourPlot.Meta.AxisLoc(2) + _
            (LegendHeight - ContourPlot.Legend.Height) / 2)
          Else
            ContourPlot.Legend.Top = ContourPlot.Meta.AxisLoc(2)
          End If

        Case 8, 11
          If ContourPlot.Legend.Inside = 0 Then

            LegendHeight = Abs(ContourPlot.Meta.AxisLoc(3) - ContourPlot.Meta.AxisLoc(2))
            If LegendHeight > ContourPlot.Legend.Height Then
              ' Aligns the legend's bottom with the data bottom when it fits.
              ContourPlot.Legend.Top = ContourPlot.Meta.AxisLoc(2) + (LegendHeight - _
              ContourPlot.Legend.Height)
            Else
              ContourPlot.Legend.Top = ContourPlot.Meta.AxisLoc(2)
            End If
          Else
            ContourPlot.Legend.Top = ContourPlot.Meta.AxisLoc(3) - ContourPlot.Legend.Height - ContourPlot.Legend.Margin(3)
          End If

        Case 0, 3

          'Set the left of the legend box on the left axis
          If ContourPlot.Legend.Inside = 0 Then
            ContourPlot.Legend.Left = ContourPlot.Meta.AxisLoc(0)
          Else
            ContourPlot.Legend.Left = ContourPlot.Meta.AxisLoc(0) + _
            ContourPlot.Legend.Margin(0)
          End If

        Case 1, 4
          LegendHeight = Abs(ContourPlot.Meta.AxisLoc(0) - ContourPlot.Meta.AxisLoc(1))

          If LegendHeight > ContourPlot.Legend.Width Then
            ContourPlot.Legend.Left = CInt(ContourPlot.Meta.AxisLoc(0) + _
            (LegendHeight - ContourPlot.Legend.Width) / 2)
          Else
            ContourPlot.Legend.Left = ContourPlot.Meta.AxisLoc(0)
          End If

        Case 2, 5

          If ContourPlot.Legend.Inside = 0 Then
            LegendHeight = Abs(ContourPlot.Meta.AxisLoc(0) - ContourPlot.Meta.AxisLoc(1))

            If LegendHeight > ContourPlot.Legend.Width Then
              ' Aligns the legend's right side with the data right edge when it fits.
              ContourPlot.Legend.Left = ContourPlot.Meta.AxisLoc(0) + _
              (LegendHeight - ContourPlot.Legend.Width)
            Else
              ContourPlot.Legend.Left = ContourPlot.Meta.AxisLoc(0)
            End If
          Else
            ContourPlot.Legend.Left = ContourPlot.Meta.AxisLoc(1) - _
            ContourPlot.Legend.Margin(1) - ContourPlot.Legend.Width
          End If

      End Select

      ' Inside legends are first placed from the data edges, then pushed outward by the extension
      ' gap so their margin is measured from the axis line. For example, AxisLoc(2) - iExtend(3)
      ' equals AxisLineLoc(2), so position 1 ends at AxisLineLoc(2) + Margin(2). Only positions 0
      ' to 5, 7 and 10 are shifted here.
      Select Case ContourPlot.Legend.Inside

        'SET THE LEGEND POSITION INSIDE THE FIGURE
        Case 1
          Select Case ContourPlot.Legend.Position
            Case 1
              ContourPlot.Legend.Top = ContourPlot.Legend.Top - _
                 ContourPlot.Meta.iExtend(3)

            Case 4
              ContourPlot.Legend.Top = ContourPlot.Legend.Top + _
                 ContourPlot.Meta.iExtend(2)

            Case 10
              ContourPlot.Legend.Left = ContourPlot.Legend.Left + _
                 ContourPlot.Meta.iExtend(1)

            Case 7
              ContourPlot.Legend.Left = ContourPlot.Legend.Left - _
                 ContourPlot.Meta.iExtend(0)

            Case 0
              ContourPlot.Legend.Left = ContourPlot.Legend.Left - _
                ContourPlot.Meta.iExtend(0)
              ContourPlot.Legend.Top = ContourPlot.Legend.Top - _
                 ContourPlot.Meta.iExtend(3)

            Case 2
              ContourPlot.Legend.Top = ContourPlot.Legend.Top - _
                 ContourPlot.Meta.iExtend(3)
              ContourPlot.Legend.Left = ContourPlot.Legend.Left + _
                 ContourPlot.Meta.iExtend(1)

            Case 3
              ContourPlot.Legend.Left = ContourPlot.Legend.Left - _
                 ContourPlot.Meta.iExtend(0)
              ContourPlot.Legend.Top = ContourPlot.Legend.Top + _
                 ContourPlot.Meta.iExtend(2)

            Case 5
              ContourPlot.Legend.Top = ContourPlot.Legend.Top + _
                 ContourPlot.Meta.iExtend(2)
              ContourPlot.Legend.Left = ContourPlot.Legend.Left + _
                 ContourPlot.Meta.iExtend(1)

          End Select
      End Select

      ' Outside legends aligned to an edge are shifted onto the axis lines: 0 and 3 start at
      ' AxisLineLoc(0), 2 and 5 end at AxisLineLoc(1), 6 and 9 start at AxisLineLoc(2), and 8 and
      ' 11 end at AxisLineLoc(3). Centred positions are not shifted.
      Select Case ContourPlot.Legend.Inside
        Case 0

          Select Case ContourPlot.Legend.Position
            Case 0, 3
              ContourPlot.Legend.Left = ContourPlot.Legend.Left - _
                 ContourPlot.Meta.iExtend(0)

            Case 2, 5
              ContourPlot.Legend.Left = ContourPlot.Legend.Left + _
                 ContourPlot.Meta.iExtend(1)

            Case 6, 9
              ContourPlot.Legend.Top = ContourPlot.Legend.Top - _
                 ContourPlot.Meta.iExtend(3)

            Case 8, 11
              ContourPlot.Legend.Top = ContourPlot.Legend.Top + _
                 ContourPlot.Meta.iExtend(2)

          End Select
      End Select

    End If


    'Adjust for rotated axis labels
    'Reset the vertical position based on the text height
    j = ContourPlot.Axis(0).Label.LayType

    ' For rotation code 3, HortAlign picks the vertical anchor: 0 at the data top, 1 at the data
    ' middle, 2 at the data bottom. In each case the label is centred on the anchor by half its
    ' height.
    If ContourPlot.Axis(0).Label.Rotation(j) = 3 Then

      Dim textwidth, textheight As Integer

      TextMeasurer.MeasureText(ContourPlot.Axis(0).Label, textwidth, textheight, g)

      'Align the label vertically
      Select Case ContourPlot.Axis(0).Label.HortAlign(j)
        Case 0
          ContourPlot.Axis(0).Label.VertPosition(j) = _
            CInt(ContourPlot.Meta.AxisLoc(2) - _
              textheight / 2)
        Case 1
          ContourPlot.Axis(0).Label.VertPosition(j) = _
            CInt((ContourPlot.Meta.AxisLoc(2) + _
             ContourPlot.Meta.AxisLoc(3)) / 2 - _
             textheight / 2)
        Case 2
          ContourPlot.Axis(0).Label.VertPosition(j) = _
            CInt(ContourPlot.Meta.AxisLoc(3) - _
             textheight / 2)

      End Select

    End If

    j = ContourPlot.Axis(1).Label.LayType

    If ContourPlot.Axis(1).Label.Rotation(j) = 3 Then

      Dim textwidth, textheight As Integer

      TextMeasurer.MeasureText(ContourPlot.Axis(1).Label, textwidth, textheight, g)

      'Align the label vertically
      Select Case ContourPlot.Axis(1).Label.HortAlign(j)
        Case 0
          ContourPlot.Axis(1).Label.VertPosition(j) = _
            CInt(ContourPlot.Meta.AxisLoc(2) - _
              textheight / 2)
        Case 1
          ContourPlot.Axis(1).Label.VertPosition(j) = _
            CInt((ContourPlot.Meta.AxisLoc(2) + _
             ContourPlot.Meta.AxisLoc(3)) / 2 - _
             textheight / 2)
        Case 2
          ContourPlot.Axis(1).Label.VertPosition(j) = _
            CInt(ContourPlot.Meta.AxisLoc(3) - _
             textheight / 2)

      End Select

    End If

    'Get the achieved right edge
    ContourPlot.Meta.RightEdge = i + ContourPlot.PlotData.Margin(1)
    ' iPlot(1) is the outer edge of the right content. RightEdge adds the outer margin and is the
    ' full figure width.
    ContourPlot.Meta.iPlot(1) = i

    'Shift the legend the requested amount
    ContourPlot.Legend.Top = ContourPlot.Legend.Top - ContourPlot.Legend.ShiftV
    ' The manual shifts come last, so they apply to every position. ShiftV is subtracted, so a
    ' positive value moves the legend up; ShiftH is added, so a positive value moves it right.
    ContourPlot.Legend.Left = ContourPlot.Legend.Left + ContourPlot.Legend.ShiftH

    'Save the exact axis locations
    'Based on the crossing line coordinate
    ContourPlot.Meta.AxisExactLoc(0) = _
    AxisGeometry.AxisLineLoc(ContourPlot.Axis(0).CrossesAxis, _
         ContourPlot.Axis(0).ScaleOpposite, _
         ContourPlot.Axis(0).LogBaseIdOpposite, _
         ContourPlot.Meta.AxisLineLoc(0), _
         ContourPlot.Meta.AxisLineLoc(1), _
         ContourPlot.Meta.Intercept(ContourPlot.Meta.iX), _
         ContourPlot.Meta.Slope(ContourPlot.Meta.iX))

    ' Each vertical axis is passed its own line and the opposite line together with the iX
    ' transform, since its position is a horizontal coordinate. Meta.Intercept and Meta.Slope are
    ' read as they stand, and this method does not update them.
    ContourPlot.Meta.AxisExactLoc(1) = _
    AxisGeometry.AxisLineLoc(ContourPlot.Axis(1).CrossesAxis, _
         ContourPlot.Axis(1).ScaleOpposite, _
         ContourPlot.Axis(1).LogBaseIdOpposite, _
         ContourPlot.Meta.AxisLineLoc(1), _
         ContourPlot.Meta.AxisLineLoc(0), _
         ContourPlot.Meta.Intercept(ContourPlot.Meta.iX), _
         ContourPlot.Meta.Slope(ContourPlot.Meta.iX))

    ' Horizontal axes use the iY transform, since their position is a vertical coordinate.
    ContourPlot.Meta.AxisExactLoc(2) = _
    AxisGeometry.AxisLineLoc(ContourPlot.Axis(2).CrossesAxis, _
         ContourPlot.Axis(2).ScaleOpposite, _
         ContourPlot.Axis(2).LogBaseIdOpposite, _
         ContourPlot.Meta.AxisLineLoc(2), _
         ContourPlot.Meta.AxisLineLoc(3), _
         ContourPlot.Meta.Intercept(ContourPlot.Meta.iY), _
         ContourPlot.Meta.Slope(ContourPlot.Meta.iY))

    ContourPlot.Meta.AxisExactLoc(3) = _
    AxisGeometry.AxisLineLoc(ContourPlot.Axis(3).CrossesAxis, _
         ContourPlot.Axis(3).ScaleOpposite, _
         ContourPlot.Axis(3).LogBaseIdOpposite, _
         ContourPlot.Meta.AxisLineLoc(3), _
         ContourPlot.Meta.AxisLineLoc(2), _
         ContourPlot.Meta.Intercept(ContourPlot.Meta.iY), _
         ContourPlot.Meta.Slope(ContourPlot.Meta.iY))

  End Sub

End Module
End Namespace

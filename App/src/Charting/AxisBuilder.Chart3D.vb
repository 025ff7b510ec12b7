Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports Nevron.GraphicsCore

Namespace Charting
Partial Module AxisBuilder
    ''' <summary>How a chart title runs: across the top or bottom, or up the side.</summary>
    Public Enum LabelPosition2
        Horizontal
        Vertical
    End Enum

    ''' <summary>
    ''' Readies a cleared chart control for a new drawing: one chart and one legend at its right, as a new
    ''' control has.
    ''' </summary>
    Public Sub PrepareChartControl(ByVal numRows As Integer, ByRef image As NChartControl)
        image.Charts.Add(New NChart())
        image.Legends.Add(New NLegend With {.DockMode = PanelDockMode.Right})
    End Sub

    ''' <summary>
    ''' A title of the chart from a text line: hidden when the line is inactive, else its text in its style,
    ''' docked at the top (across) or at the left (up the side, turned a quarter).
    ''' </summary>
    Public Sub AddTitleLabel(ByVal position As LabelPosition2, ByVal textLine As ChartStructures.TextLineStructure, ByRef label As NLabel, ByRef image As NChartControl)
        label = New NLabel(If(textLine.Text, ""))
        label.Visible = textLine.Active <> 0
        ApplyTextStyle(textLine, label.TextStyle)
        If position = LabelPosition2.Vertical Then
            label.DockMode = PanelDockMode.Left
            label.TextStyle.Orientation = 90
        Else
            label.DockMode = PanelDockMode.Top
        End If
        image.Labels.Add(label)
    End Sub

    ''' <summary>The shaded strip of an axis from a strip setting: replaces the axis's strips; none when not shown.</summary>
    Public Sub ApplyFillStrip(ByVal index As Integer, ByVal strip As WallSettings, ByRef strips As NScaleStripStyleCollection)
        strips.Clear()
        If strip.ShowWall <> BRAVATRO.Enums._YesNo.Yes Then Exit Sub
        Dim fill As NFillStyle = Nothing
        Dim border As NStrokeStyle = Nothing
        SetColorFill(strip.WallFill.Fill.SolidColor, strip.WallFill.Transparency, fill)
        If strip.WallStyleSet.Group IsNot Nothing Then ApplyStrokeStyle(strip.WallStyleSet.Group(strip.WallStyleSet.Grp), border)
        strips.Add(New NScaleStripStyle(fill, border, True, 0, 1, 1, 2))
    End Sub

    ''' <summary>The legend of a 3-D chart: shown when its settings are active, with their entries and layout.</summary>
    Public Sub AddLegend3D(ByVal legendSettings As ChartStructures.LegendType, ByRef chart As NChart, ByRef titles() As NLabel, ByRef legend As NLegend, ByRef image As NChartControl)
        legend.Visible = legendSettings.Active <> 0
        If legend.Visible Then ConfigureLegend(legendSettings.NumEntries, legendSettings, legend)
    End Sub

    ''' <summary>A 3-D scatter series: its points placed by their X, Y and Z values, named in the legend.</summary>
    Public Sub ConfigureSeries(ByVal symbol As ChartStructures.SymbolStructure, ByVal plot As ScatterPlotModels.ScatterPlot3DType, ByRef series As NPointSeries, ByRef chart As NChart)
        series.UseXValues = True
        series.UseZValues = True
        series.DataLabelStyle.Visible = False
        series.Legend.Mode = SeriesLegendMode.Series
    End Sub

    Partial Structure WallSettings
        ''' <summary>A wall (or axis strip) shown or not, filled with the color, with a thin black border.</summary>
        Friend Sub Make(ByVal show As BRAVATRO.Enums._YesNo, ByVal color As Color)
            NumLayers = 1
            ShowWall = show
            WallStyleSet.Initialize(BRAVATRO.Enums._ObjectNumType.One, BRAVATRO.Enums._LineDirection.Horizontal, 1, Color.Black)
            WallFill.Fill.Initialize(color)
            WallFill.Transparency = 0
            WallWidth = 1
        End Sub

        ''' <summary>The text LoadFromString reads: layers, shown, border, fill and width, by ListDelimiter.</summary>
        Friend Function ToSerializedString() As String
            Dim d As String = ReportSettings.ListDelimiter
            Return NumLayers.ToString & d & CInt(ShowWall).ToString & d & WallStyleSet.Serialize() & d & WallFill.Serialize() & d & WallWidth.ToString
        End Function
    End Structure

    Partial Structure DataLimits3DType
        ''' <summary>Limits that hold nothing: every count and bound 0, not custom.</summary>
        Friend Sub InitValuesFromAnotherObject()
            Version = 0 : Custom = 0
            NumGroups = 0 : NumSubGroups = 0 : NumPointsPerGroup = 0
            XMin = 0 : XMax = 0 : YMin = 0 : YMax = 0 : ZMin = 0 : ZMax = 0
            XIntsOnly = 0 : YIntsOnly = 0 : ZIntsOnly = 0
        End Sub
    End Structure
End Module
End Namespace

// Stand-in for the 3-D chart library (Nevron.Chart): series, data points, styles of data labels and
// markers, legends, and the tools that a control's controller holds.
using System;
using System.Collections.Generic;
using System.Drawing;
using Nevron.GraphicsCore;

namespace Nevron.Chart
{
    /// <summary>Values of a series.</summary>
    public class NDataSeriesDouble : List<double>
    {
        /// <summary>How empty (NaN) values are shown.</summary>
        public NEmptyDataPoints EmptyDataPoints { get; } = new NEmptyDataPoints();
        /// <summary>Adds a value (Nothing or DBNull as an empty point) and gives its index.</summary>
        public int Add(object value) { base.Add(value == null || value is DBNull ? double.NaN : Convert.ToDouble(value)); return Count - 1; }
        public new int Add(double value) { base.Add(value); return Count - 1; }
    }
    public class NEmptyDataPoints { public EmptyDataPointsValueMode ValueMode { get; set; } }
    public class NDataSeriesString : List<string> { public new int Add(string value) { base.Add(value); return Count - 1; } }
    public class NDataSeriesObject : List<object> { public new int Add(object value) { base.Add(value); return Count - 1; } }

    public class NDataLabelStyle
    {
        public NDataLabelStyle() { }
        public NDataLabelStyle(bool visible) { Visible = visible; }
        public bool Visible { get; set; }
        public string Format { get; set; } = "<value>";
        public NTextStyle TextStyle { get; set; } = new NTextStyle();
        public NStrokeStyle ArrowStrokeStyle { get; set; } = new NStrokeStyle();
        public ContentAlignment ContentAlignment { get; set; }
        public int VertAlign { get; set; }
    }
    public class NMarkerStyle
    {
        public bool Visible { get; set; }
        public PointShape PointShape { get; set; }
        public NLength Width { get; set; } = new NLength(5);
        public NLength Height { get; set; } = new NLength(5);
        public NLength Depth { get; set; } = new NLength(5);
        public NFillStyle FillStyle { get; set; } = new NColorFillStyle(Color.Black);
        public NStrokeStyle BorderStyle { get; set; } = new NStrokeStyle();
    }

    /// <summary>One value of a series with its label and styles.</summary>
    public class NDataPoint
    {
        public NDataPoint() { }
        public NDataPoint(double value) { Value = value; }
        public NDataPoint(double value, string label) : this(value) { Label = label; }
        public NDataPoint(double value, string label, NFillStyle fillStyle) : this(value, label) { FillStyle = fillStyle; }
        public NDataPoint(double value, string label, NFillStyle fillStyle, NStrokeStyle strokeStyle) : this(value, label, fillStyle) { StrokeStyle = strokeStyle; }
        public NDataPoint(double x, double y) { XValue = x; Value = y; }
        public double Value { get; set; }
        public double XValue { get; set; }
        public string Label { get; set; }
        public NFillStyle FillStyle { get; set; }
        public NStrokeStyle StrokeStyle { get; set; }
        public NDataLabelStyle DataLabelStyle { get; set; }
        public NMarkerStyle MarkerStyle { get; set; }
    }

    public class NSeriesLegend
    {
        public SeriesLegendMode Mode { get; set; } = SeriesLegendMode.Series;
        public string Format { get; set; } = "<label>";
        public NTextStyle TextStyle { get; set; } = new NTextStyle();
    }

    /// <summary>A series: values, labels and per-point styles.</summary>
    public class NSeriesBase
    {
        public string Name { get; set; } = "";
        public bool Visible { get; set; } = true;
        public object Tag { get; set; }
        public NSeriesLegend Legend { get; set; } = new NSeriesLegend();
        public NDataLabelStyle DataLabelStyle { get; set; } = new NDataLabelStyle();
        public NDataSeriesDouble Values { get; } = new NDataSeriesDouble();
        public NDataSeriesString Labels { get; } = new NDataSeriesString();
        public NDataSeriesObject FillStyles { get; } = new NDataSeriesObject();
        public NDataSeriesObject BorderStyles { get; } = new NDataSeriesObject();
        public NDataSeriesObject DataLabelStyles { get; } = new NDataSeriesObject();
        public NDataSeriesObject MarkerStyles { get; } = new NDataSeriesObject();
        /// <summary>Fill of the series (none set: the control picks a colour per series).</summary>
        public NFillStyle FillStyle { get; set; }
        public NStrokeStyle BorderStyle { get; set; } = new NStrokeStyle();
        public bool InflateMargins { get; set; }
        /// <summary>Adds a point: its value, label and styles.</summary>
        public virtual void AddDataPoint(NDataPoint point)
        {
            Values.Add(point.Value); Labels.Add(point.Label); FillStyles.Add(point.FillStyle); BorderStyles.Add(point.StrokeStyle); DataLabelStyles.Add(point.DataLabelStyle); MarkerStyles.Add(point.MarkerStyle);
        }
    }
    public class NSeries : NSeriesBase
    {
        public NMarkerStyle Marker { get; set; } = new NMarkerStyle();
        /// <summary>Indexes of the chart axes the series is drawn against.</summary>
        public int[] HorizontalAxes { get; set; } = { 1 };
        public MultiLineMode MultiLineMode { get; set; }
        public MultiBarMode MultiBarMode { get; set; }
        public EmptyDataPointsValueMode EmptyDataPointsValueMode { get; set; }
    }
    public class NXYScatterSeries : NSeries
    {
        public NDataSeriesDouble XValues { get; } = new NDataSeriesDouble();
        public bool UseXValues { get; set; }
        public override void AddDataPoint(NDataPoint point) { base.AddDataPoint(point); XValues.Add(point.XValue); }
    }
    public class NXYZScatterSeries : NXYScatterSeries
    {
        public NDataSeriesDouble ZValues { get; } = new NDataSeriesDouble();
        public bool UseZValues { get; set; }
    }
    public class NLineSeries : NXYZScatterSeries
    {
        public LineSegmentShape LineSegmentShape { get; set; }
        public NLength DepthPercent { get; set; } = new NLength(50);
        public NStrokeStyle LineStyle { get; set; } = new NStrokeStyle();
        public NLength LineSize { get; set; } = new NLength(1);
    }
    public class NBarSeries : NXYZScatterSeries
    {
        public BarShape BarShape { get; set; }
        public float WidthPercent { get; set; } = 70;
        public float DepthPercent { get; set; } = 50;
        public SeriesOriginMode OriginMode { get; set; }
        public double Origin { get; set; }
        public bool HasBottomEdge { get; set; } = true;
    }
    public class NPointSeries : NXYZScatterSeries
    {
        public PointShape PointShape { get; set; }
        public NLength Size { get; set; } = new NLength(5);
        public NLength Width { get; set; } = new NLength(5);
        public NLength Height { get; set; } = new NLength(5);
        public NLength Depth { get; set; } = new NLength(5);
    }
    public class NMeshSurfaceSeries : NSeries
    {
        public NMeshSurfaceData Data { get; } = new NMeshSurfaceData();
        public SurfaceFrameMode FrameMode { get; set; }
        public SurfaceFillMode FillMode { get; set; }
        public NStrokeStyle FrameStrokeStyle { get; set; } = new NStrokeStyle();
        public ShadingMode ShadingMode { get; set; }
    }
    /// <summary>Grid of x, y, z values of a mesh surface.</summary>
    public class NMeshSurfaceData
    {
        double[,,] v = new double[0, 0, 3];
        public void SetGridSize(int sizeX, int sizeZ) => v = new double[sizeX, sizeZ, 3];
        public void SetValue(int x, int z, double y, double xValue, double zValue) { v[x, z, 0] = xValue; v[x, z, 1] = y; v[x, z, 2] = zValue; }
        public double GetValue(int x, int z) => v[x, z, 1];
    }

    public class NSeriesCollection : NList<NSeriesBase>
    {
        /// <summary>Adds a new series of the type and returns it.</summary>
        public NSeriesBase Add(SeriesType type)
        {
            NSeriesBase s = type == SeriesType.Bar ? new NBarSeries() : type == SeriesType.Line ? new NLineSeries() : type == SeriesType.MeshSurface ? new NMeshSurfaceSeries() : type == SeriesType.Point ? (NSeriesBase)new NPointSeries() : new NSeries();
            base.Add(s); return s;
        }
    }

    // ---- legends
    public class NLegendItemCellData
    {
        public NLegendItemCellData() { }
        public NLegendItemCellData(string text, LegendMarkShape shape, NFillStyle fill, NStrokeStyle border) { Text = text; MarkShape = shape; MarkFillStyle = fill; MarkBorderStyle = border; }
        public string Text { get; set; } = "";
        public LegendMarkShape MarkShape { get; set; } = LegendMarkShape.Rectangle;
        public NFillStyle MarkFillStyle { get; set; } = new NColorFillStyle(Color.Black);
        public NStrokeStyle MarkBorderStyle { get; set; } = new NStrokeStyle();
        public NStrokeStyle MarkLineStyle { get; set; } = new NStrokeStyle();
        public NTextStyle TextStyle { get; set; } = new NTextStyle();
    }
    public class NLegendData
    {
        public LegendExpandMode ExpandMode { get; set; }
        public int RowCount { get; set; }
        public int ColCount { get; set; }
        public NSizeL MarkSize { get; set; } = new NSizeL(8, 8);
        public NList<NLegendItemCellData> Items { get; } = new NList<NLegendItemCellData>();
        public NMarginsL CellMargins { get; set; } = new NMarginsL();
        public NLength MarkYOffset { get; set; } = new NLength(0);
        public NLength TextOffset { get; set; } = new NLength(2);
    }
    public class NLegendHeaderFooter
    {
        public string Text { get; set; } = "";
        public NTextStyle TextStyle { get; set; } = new NTextStyle();
        public NSizeL Inflate { get; set; } = new NSizeL();
    }
    public class NLegend : NContentPanel
    {
        public LegendMode Mode { get; set; }
        public NLegendData Data { get; } = new NLegendData();
        public NLegendHeaderFooter Header { get; } = new NLegendHeaderFooter();
        public NLegendHeaderFooter Footer { get; } = new NLegendHeaderFooter();
        public NFillStyle FillStyle { get; set; } = new NColorFillStyle(Color.White);
        public NStrokeStyle HorizontalBorderStyle { get; set; } = new NStrokeStyle();
        public NStrokeStyle VerticalBorderStyle { get; set; } = new NStrokeStyle();
        public NStrokeStyle OuterTopBorderStyle { get; set; } = new NStrokeStyle();
        public NStrokeStyle OuterBottomBorderStyle { get; set; } = new NStrokeStyle();
        public NStrokeStyle OuterLeftBorderStyle { get; set; } = new NStrokeStyle();
        public NStrokeStyle OuterRightBorderStyle { get; set; } = new NStrokeStyle();
        public VisibilityMode VisibilityMode { get; set; }
        public void Reset() { Data.Items.Clear(); Header.Text = ""; Footer.Text = ""; }
    }
}

namespace Nevron.Chart.Windows
{
    /// <summary>A mouse tool of the control (selecting, rotating); kept, not run.</summary>
    public abstract class NTool { public bool Enabled { get; set; } = true; }
    public class NSelectorTool : NTool { }
    public class NTrackballTool : NTool { }
    public class NToolCollection : Nevron.Chart.NList<NTool> { }
    public class NController { public NToolCollection Tools { get; } = new NToolCollection(); public object Selection { get; set; } }
}

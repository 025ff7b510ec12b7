// Stand-in for the 3-D chart library (Nevron.Chart): charts, axes, series, legends and labels as plain
// objects that keep what the program sets; the control (NChartControl) draws a flat picture of them.
using System;
using System.Collections.Generic;
using System.Drawing;
using Nevron.GraphicsCore;

namespace Nevron.Chart
{
    /// <summary>A list the program adds to and indexes; Add gives the new item's index.</summary>
    public class NList<T> : System.Collections.ObjectModel.Collection<T>
    {
        public new int Add(T item) { base.Add(item); return Count - 1; }
    }

    /// <summary>Something placed on the control: chart, legend or label.</summary>
    public class NPanel
    {
        public PanelDockMode DockMode { get; set; }
        public NPointL Location { get; set; } = new NPointL();
        public NSizeL Size { get; set; } = new NSizeL();
        public NMarginsL Margins { get; set; } = new NMarginsL();
        public NMarginsL Padding { get; set; } = new NMarginsL();
        public ContentAlignment ContentAlignment { get; set; } = ContentAlignment.MiddleCenter;
        public ContentAlignment FitAlignment { get; set; } = ContentAlignment.MiddleCenter;
        public BoundsMode BoundsMode { get; set; }
        public bool Visible { get; set; } = true;
        public string Name { get; set; }
        public object Tag { get; set; }
    }
    public class NContentPanel : NPanel
    {
        /// <summary>The measured area of the content (set when the document lays out).</summary>
        public RectangleF ContentArea { get; internal set; }
    }

    /// <summary>A text on the control.</summary>
    public class NLabel : NContentPanel
    {
        public NLabel() { }
        public NLabel(string text) { Text = text; }
        public string Text { get; set; } = "";
        public NTextStyle TextStyle { get; set; } = new NTextStyle();
    }

    public class NChartWall
    {
        public bool Visible { get; set; } = true;
        public NFillStyle FillStyle { get; set; } = new NColorFillStyle(Color.White);
        public NStrokeStyle BorderStyle { get; set; } = new NStrokeStyle();
        public float Width { get; set; } = 1;
        public WallVisibilityMode VisibilityMode { get; set; }
    }

    public class NLightModel
    {
        public PredefinedLightModel PredefinedLightModel { get; set; }
        public ShadingMode ShadingMode { get; set; }
        public Color GlobalAmbientLight { get; set; } = Color.Gray;
        public void SetPredefinedLightModel(PredefinedLightModel model) => PredefinedLightModel = model;
    }
    public class NProjection
    {
        public float Elevation { get; set; }
        public float Rotation { get; set; }
        public float Zoom { get; set; } = 100;
        public float PerspectiveAngle { get; set; }
        public float ViewerRotation { get; set; }
        PredefinedProjection predefined;
        public void SetPredefinedProjection(PredefinedProjection projection) => predefined = projection;
    }

    /// <summary>A chart: its axes, series, walls, light and projection.</summary>
    public class NChart : NPanel
    {
        public NChart()
        {
            Axes = new NAxisCollection(this); Series = new NSeriesCollection();
            for (int i = 0; i < 5; i++) Axes.Add(new NAxis { Orientation = i == 1 || i == 3 ? AxisOrientation.Horizontal : i == 4 ? AxisOrientation.Depth : AxisOrientation.Vertical });
            for (int i = 0; i < 6; i++) walls.Add(new NChartWall());
        }
        readonly List<NChartWall> walls = new List<NChartWall>();
        public NAxisCollection Axes { get; }
        public NAxis Axis(StandardAxis axis) => Axes[(int)axis];
        public NSeriesCollection Series { get; }
        public NChartWall Wall(ChartWallType wall) => walls[(int)wall];
        public bool Enable3D { get; set; }
        public float Width { get; set; } = 50;
        public float Height { get; set; } = 50;
        public float Depth { get; set; } = 50;
        public NLightModel LightModel { get; set; } = new NLightModel();
        public NProjection Projection { get; set; } = new NProjection();
        public NChartLabelLayoutSettings LabelLayout { get; set; } = new NChartLabelLayoutSettings();
        public NFillStyle BackgroundFillStyle { get; set; } = new NColorFillStyle(Color.White);
    }
    public class NChartLabelLayoutSettings { public bool EnableLabelAdjustment { get; set; } public int MaxLayoutItems { get; set; } = 100; }

    // ---- axes and scales
    public class NAxisCollection : NList<NAxis>
    {
        readonly NChart chart;
        internal NAxisCollection(NChart chart) { this.chart = chart; }
        public NAxis this[StandardAxis axis] => this[(int)axis];
    }
    public class NAxis
    {
        public bool Visible { get; set; } = true;
        public AxisOrientation Orientation { get; set; }
        NScaleConfigurator scale;
        public NAxis() { ScaleConfigurator = new NLinearScaleConfigurator(); }
        public NScaleConfigurator ScaleConfigurator { get => scale; set { scale = value; if (value != null) value.axis = this; } }
        public NAxisView View { get; set; }
        public AxisClipMode ClipMode { get; set; }
        public NAxisAnchor Anchor { get; set; }
        public NList<NAxisConstLine> ConstLines { get; } = new NList<NAxisConstLine>();
    }
    public class NAxisConstLine
    {
        public double Value { get; set; }
        public ConstLineMode Mode { get; set; }
        public NStrokeStyle StrokeStyle { get; set; } = new NStrokeStyle();
        public NFillStyle FillStyle { get; set; } = new NColorFillStyle();
        public bool Visible { get; set; } = true;
        public string Text { get; set; } = "";
        public NTextStyle TextStyle { get; set; } = new NTextStyle();
        public double FromValue { get; set; }
        public double ToValue { get; set; }
    }
    public class NRange1DD { public NRange1DD() { } public NRange1DD(double begin, double end) { Begin = begin; End = end; } public double Begin { get; set; } public double End { get; set; } }
    public class NAxisView { }
    public class NRangeAxisView : NAxisView
    {
        public NRangeAxisView(NRange1DD range) : this(range, true, true) { }
        public NRangeAxisView(NRange1DD range, bool clipBegin, bool clipEnd) { Range = range; }
        public NRange1DD Range { get; set; }
    }
    public abstract class NAxisAnchor { }
    public class NDockAxisAnchor : NAxisAnchor
    {
        public NDockAxisAnchor(AxisDockZone zone, bool allowDockZoneChange) { this.zone = zone; }
        public NDockAxisAnchor(AxisDockZone zone, bool allowDockZoneChange, float beginPercent, float endPercent) : this(zone, allowDockZoneChange) { }
        readonly AxisDockZone zone;
    }
    /// <summary>Places an axis where it crosses other axes.</summary>
    public class NCrossAxisAnchor : NAxisAnchor
    {
        public NCrossAxisAnchor() { }
        public NCrossAxisAnchor(AxisOrientation orientation) { this.orientation = orientation; }
        readonly AxisOrientation orientation;
    }
    public abstract class NAxisCrossing { }
    /// <summary>Crossing at the near, centre or far end of another axis, moved by an offset.</summary>
    public class NModelAxisCrossing : NAxisCrossing { public NModelAxisCrossing(NAxis axis, HorzAlign alignment, NLength offset) { this.axis = axis; this.alignment = alignment; this.offset = offset; } readonly NAxis axis; readonly HorzAlign alignment; readonly NLength offset; }
    /// <summary>Crossing at a value of another axis.</summary>
    public class NValueAxisCrossing : NAxisCrossing { public NValueAxisCrossing(NAxis axis, double value) { this.axis = axis; this.value = value; } readonly NAxis axis; readonly double value; }

    public class NScaleTickStyle { public bool Visible { get; set; } = true; public NLength Length { get; set; } = new NLength(5); public NStrokeStyle LineStyle { get; set; } = new NStrokeStyle(); }
    public class NScaleGridStyle
    {
        public NStrokeStyle LineStyle { get; set; } = new NStrokeStyle(Color.LightGray);
        readonly Dictionary<ChartWallType, bool> walls = new Dictionary<ChartWallType, bool>();
        public void SetShowAtWall(ChartWallType wall, bool show) => walls[wall] = show;
    }
    public class NScaleTitleStyle
    {
        public string Text { get; set; } = "";
        public NTextStyle TextStyle { get; set; } = new NTextStyle();
        public ContentAlignment ContentAlignment { get; set; }
        public HorzAlign RulerAlignment { get; set; }
        public NLength RulerOffset { get; set; } = new NLength(0);
        public NLength Offset { get; set; } = new NLength(0);
        public NScaleLabelAngle Angle { get; set; } = new NScaleLabelAngle();
    }
    public class NScaleLabelAngle { public NScaleLabelAngle() { } public NScaleLabelAngle(float angle) { this.angle = angle; } readonly float angle; }
    public class NScaleLabelStyle { public NTextStyle TextStyle { get; set; } = new NTextStyle(); public NScaleLabelAngle Angle { get; set; } = new NScaleLabelAngle(); public NLength Offset { get; set; } = new NLength(0); public bool Visible { get; set; } = true; public string Format { get; set; } }
    public class NScaleRulerStyle { public NStrokeStyle BorderStyle { get; set; } = new NStrokeStyle(); public NFillStyle FillStyle { get; set; } = new NColorFillStyle(); public bool Visible { get; set; } = true; }
    public class NScaleStripStyle { public NScaleStripStyle() { } public NScaleStripStyle(NFillStyle fill, NStrokeStyle border, bool visible, double from, double to, int length, int interval) { FillStyle = fill; } public NFillStyle FillStyle { get; set; } = new NColorFillStyle(); }
    public class NScaleStripStyleCollection : NList<NScaleStripStyle> { }

    /// <summary>How an axis scale is laid out and drawn.</summary>
    public abstract class NScaleConfigurator
    {
        public NScaleRulerStyle RulerStyle { get; set; } = new NScaleRulerStyle();
        public NScaleTitleStyle Title { get; set; } = new NScaleTitleStyle();
        public NScaleLabelStyle LabelStyle { get; set; } = new NScaleLabelStyle();
        public NScaleTickStyle OuterMajorTickStyle { get; set; } = new NScaleTickStyle();
        public NScaleTickStyle InnerMajorTickStyle { get; set; } = new NScaleTickStyle();
        public NScaleTickStyle OuterMinorTickStyle { get; set; } = new NScaleTickStyle();
        public NScaleTickStyle InnerMinorTickStyle { get; set; } = new NScaleTickStyle();
        public NScaleGridStyle MajorGridStyle { get; set; } = new NScaleGridStyle();
        public NScaleGridStyle MinorGridStyle { get; set; } = new NScaleGridStyle();
        public NScaleStripStyleCollection StripStyles { get; } = new NScaleStripStyleCollection();
        internal NAxis axis;
        /// <summary>Start and end of the value range of the axis this scale is on.</summary>
        public double Minimum => (axis?.View as NRangeAxisView)?.Range?.Begin ?? 0;
        public double Maximum => (axis?.View as NRangeAxisView)?.Range?.End ?? 0;
    }
    public class NStandardScaleConfigurator : NScaleConfigurator
    {
    }
    public class NLinearScaleConfigurator : NStandardScaleConfigurator { }
    public class NLogarithmicScaleConfigurator : NStandardScaleConfigurator { public double LogarithmBase { get; set; } = 10; }
    public class NOrdinalScaleConfigurator : NStandardScaleConfigurator
    {
        public bool AutoLabels { get; set; } = true;
        public NList<string> Labels { get; } = new NList<string>();
    }
}

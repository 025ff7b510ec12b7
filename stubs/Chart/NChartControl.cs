// Stand-in for the 3-D chart library's WinForms control (Nevron.Chart.WinForm.NChartControl): holds charts,
// legends and labels, draws a flat picture of them (labels, each chart's series as bars, lines or points
// over its value range, legends) on screen, and ImageExporter.SaveToFile writes that picture to a file.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;
using Nevron.Chart.Windows;
using Nevron.GraphicsCore;

namespace Nevron.Chart.WinForm
{
    public class NChartCollection : NList<NChart> { }
    public class NLegendCollection : NList<NLegend> { }
    public class NLabelCollection : NList<NLabel>
    {
    }
    public class NPanelCollection : NList<NPanel> { }

    public interface INMouseService { Cursor DefaultCursor { get; set; } }

    /// <summary>Fill and frame behind the whole control.</summary>
    public class NBackgroundStyle
    {
        public NFillStyle FillStyle { get; set; } = new NColorFillStyle(Color.White);
        public NFrameStyle FrameStyle { get; set; } = new NStandardFrameStyle();
    }

    /// <summary>Lays out the control's panels: after RecalcLayout each label and legend knows its ContentArea.</summary>
    public class NDocument
    {
        readonly NChartControl owner;
        internal NDocument(NChartControl owner) { this.owner = owner; }
        public NPanel RootPanel { get; } = new NPanel();
        public void Calculate() { }
        public void RecalcLayout(object context)
        {
            using (var bmp = new Bitmap(1, 1)) using (var g = Graphics.FromImage(bmp))
            {
                float width = Math.Max(1, owner.Width);
                foreach (var l in owner.Labels) using (var f = l.TextStyle.FontStyle.ToFont()) { var s = g.MeasureString(l.Text ?? "", f, (int)width); l.ContentArea = new RectangleF(0, 0, s.Width, s.Height); }
                using (var f = new Font(FontFamily.GenericSansSerif, 8f))
                    foreach (var lg in owner.Legends)
                    {
                        float w = 0, h = 0;
                        foreach (var it in lg.Data.Items) { var s = g.MeasureString(it.Text ?? "", f); w = Math.Max(w, s.Width + 16); h += s.Height + 2; }
                        lg.ContentArea = new RectangleF(0, 0, w, h);
                    }
            }
        }
    }

    /// <summary>Services of the view (mouse cursor).</summary>
    public class NChartView
    {
        readonly MouseService mouse;
        internal NChartView(Control owner) { mouse = new MouseService(owner); }
        public object GetServiceOfType(Type type) => type == typeof(INMouseService) ? mouse : null;
        public object Context { get; } = new object();
        class MouseService : INMouseService
        {
            readonly Control owner;
            public MouseService(Control owner) { this.owner = owner; }
            public Cursor DefaultCursor { get => owner.Cursor; set => owner.Cursor = value ?? Cursors.Default; }
        }
    }

    /// <summary>Writes the control's picture to a file.</summary>
    public class NImageExporter
    {
        readonly NChartControl owner;
        internal NImageExporter(NChartControl owner) { this.owner = owner; }
        public void SaveToFile(string fileName, NSize size, NResolution resolution, INImageFormat format)
        {
            int w = size.Width > 0 ? size.Width : Math.Max(1, owner.Width), h = size.Height > 0 ? size.Height : Math.Max(1, owner.Height);
            using (var bmp = new Bitmap(w, h))
            {
                if (resolution.DpiX > 0 && resolution.DpiY > 0) bmp.SetResolution(resolution.DpiX, resolution.DpiY);
                using (var g = Graphics.FromImage(bmp)) owner.Render(g, new Rectangle(0, 0, w, h));
                bmp.Save(fileName, format?.Format ?? System.Drawing.Imaging.ImageFormat.Png);
            }
        }
    }

    public class NChartControl : Control
    {
        public NChartControl()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
            Charts.Add(new NChart()); Legends.Add(new NLegend { DockMode = PanelDockMode.Right });
            View = new NChartView(this); ImageExporter = new NImageExporter(this); Document = new NDocument(this);
        }
        public NChartCollection Charts { get; } = new NChartCollection();
        public NLegendCollection Legends { get; } = new NLegendCollection();
        public NLabelCollection Labels { get; } = new NLabelCollection();
        public NPanelCollection Panels { get; } = new NPanelCollection();
        public NController Controller { get; } = new NController();
        public NChartView View { get; }
        public NImageExporter ImageExporter { get; }
        public NBackgroundStyle BackgroundStyle { get; set; } = new NBackgroundStyle();
        public NDocument Document { get; }
        /// <summary>Takes out all charts, legends, labels and panels.</summary>
        public void Clear() { Charts.Clear(); Legends.Clear(); Labels.Clear(); Panels.Clear(); Invalidate(); }

        protected override void OnPaint(PaintEventArgs e) => Render(e.Graphics, ClientRectangle);

        static readonly Color[] Palette = { Color.SteelBlue, Color.IndianRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple, Color.Peru, Color.CadetBlue, Color.OliveDrab };
        static Color ColorOf(NFillStyle f, int i) { var c = f?.GetPrimaryColor() ?? Color.Empty; return c.IsEmpty || c == Color.White ? Palette[i % Palette.Length] : c; }

        /// <summary>Draws labels on top/bottom, legends on the right and each chart in the rest.</summary>
        internal void Render(Graphics g, Rectangle area)
        {
            g.SmoothingMode = SmoothingMode.AntiAlias;
            using (var b = new SolidBrush(BackgroundStyle?.FillStyle?.GetPrimaryColor() is Color c && !c.IsEmpty ? c : Color.White)) g.FillRectangle(b, area);
            var rest = area;
            foreach (var l in Labels.Where(x => x.Visible && !string.IsNullOrEmpty(x.Text)))
                using (var f = l.TextStyle.FontStyle.ToFont())
                {
                    int h = (int)g.MeasureString(l.Text, f, rest.Width).Height + 2;
                    var r = l.DockMode == PanelDockMode.Bottom ? new Rectangle(rest.Left, rest.Bottom - h, rest.Width, h) : new Rectangle(rest.Left, rest.Top, rest.Width, h);
                    using (var tb = new SolidBrush(l.TextStyle.FillStyle.GetPrimaryColor())) g.DrawString(l.Text, f, tb, r, new StringFormat { Alignment = StringAlignment.Center });
                    rest = l.DockMode == PanelDockMode.Bottom ? new Rectangle(rest.Left, rest.Top, rest.Width, rest.Height - h) : new Rectangle(rest.Left, rest.Top + h, rest.Width, rest.Height - h);
                }
            var legends = Legends.Where(x => x.Visible && x.VisibilityMode != VisibilityMode.Hidden && x.Data.Items.Count > 0).ToList();
            if (legends.Count > 0)
            {
                int lw = Math.Min(rest.Width / 3, 160); var lr = new Rectangle(rest.Right - lw, rest.Top, lw, rest.Height);
                rest.Width -= lw; int y = lr.Top + 4;
                using (var f = new Font(FontFamily.GenericSansSerif, 8f))
                    foreach (var lg in legends)
                    {
                        if (!string.IsNullOrEmpty(lg.Header.Text)) { g.DrawString(lg.Header.Text, f, Brushes.Black, lr.Left + 4, y); y += f.Height + 2; }
                        int i = 0;
                        foreach (var it in lg.Data.Items)
                        {
                            using (var mb = new SolidBrush(ColorOf(it.MarkFillStyle, i++))) if (it.MarkShape == LegendMarkShape.Ellipse) g.FillEllipse(mb, lr.Left + 4, y + 2, 8, 8); else if (it.MarkShape != LegendMarkShape.None) g.FillRectangle(mb, lr.Left + 4, y + 2, 8, 8);
                            g.DrawString(it.Text ?? "", f, Brushes.Black, lr.Left + 16, y); y += f.Height + 2;
                        }
                        if (!string.IsNullOrEmpty(lg.Footer.Text)) { g.DrawString(lg.Footer.Text, f, Brushes.Black, lr.Left + 4, y); y += f.Height + 2; }
                    }
            }
            var charts = Charts.Where(x => x.Visible).ToList();
            for (int k = 0; k < charts.Count; k++)
            {
                var r = new Rectangle(rest.Left, rest.Top + k * rest.Height / charts.Count, rest.Width, rest.Height / charts.Count);
                r.Inflate(-30, -20); if (r.Width > 4 && r.Height > 4) RenderChart(g, charts[k], r);
            }
        }

        static void RenderChart(Graphics g, NChart chart, Rectangle r)
        {
            var series = chart.Series.Where(s => s.Visible).ToList();
            double ymin = double.MaxValue, ymax = double.MinValue, xmin = double.MaxValue, xmax = double.MinValue; int n = 1;
            foreach (var s in series)
            {
                n = Math.Max(n, s.Values.Count);
                foreach (var v in s.Values.Where(v => !double.IsNaN(v))) { ymin = Math.Min(ymin, v); ymax = Math.Max(ymax, v); }
                if (s is NXYScatterSeries xy && xy.UseXValues) foreach (var v in xy.XValues.Where(v => !double.IsNaN(v))) { xmin = Math.Min(xmin, v); xmax = Math.Max(xmax, v); }
            }
            var yr = (chart.Axis(StandardAxis.PrimaryY).View as NRangeAxisView)?.Range; if (yr != null) { ymin = yr.Begin; ymax = yr.End; }
            var xr = (chart.Axis(StandardAxis.PrimaryX).View as NRangeAxisView)?.Range; if (xr != null) { xmin = xr.Begin; xmax = xr.End; }
            if (ymin > ymax) { ymin = 0; ymax = 1; }
            if (series.Any(s => s is NBarSeries)) { ymin = Math.Min(ymin, 0); }
            if (ymax - ymin < 1e-12) ymax = ymin + 1;
            bool useX = xmin <= xmax && xmax - xmin > 1e-12;
            g.DrawRectangle(Pens.Gray, r);
            float Y(double v) => (float)(r.Bottom - (v - ymin) / (ymax - ymin) * r.Height);
            float X(int i, double xv) => useX && !double.IsNaN(xv) ? (float)(r.Left + (xv - xmin) / (xmax - xmin) * r.Width) : r.Left + (i + 0.5f) * r.Width / n;
            using (var f = new Font(FontFamily.GenericSansSerif, 7f))
            {
                g.DrawString(ymax.ToString("G4"), f, Brushes.Black, r.Left - 28, r.Top - 5); g.DrawString(ymin.ToString("G4"), f, Brushes.Black, r.Left - 28, r.Bottom - 5);
                var bars = series.OfType<NBarSeries>().ToList();
                for (int si = 0; si < series.Count; si++)
                {
                    var s = series[si]; var xs = (s as NXYScatterSeries)?.XValues;
                    using (var brush = new SolidBrush(ColorOf(s.FillStyle, si))) using (var pen = new Pen(brush.Color, 2))
                    {
                        PointF? last = null;
                        for (int i = 0; i < s.Values.Count; i++)
                        {
                            double v = s.Values[i]; if (double.IsNaN(v)) { last = null; continue; }
                            float x = X(i, xs != null && i < xs.Count && (s as NXYScatterSeries).UseXValues ? xs[i] : double.NaN), y = Y(v);
                            Color pc = i < s.FillStyles.Count && s.FillStyles[i] is NFillStyle pf ? ColorOf(pf, si) : brush.Color;
                            using (var pb = new SolidBrush(pc))
                            {
                                if (s is NBarSeries)
                                {
                                    float bw = r.Width / (float)n * 0.7f / Math.Max(1, bars.Count), bx = x - r.Width / (float)n * 0.35f + bars.IndexOf((NBarSeries)s) * bw, y0 = Y(Math.Max(ymin, 0));
                                    g.FillRectangle(pb, bx, Math.Min(y, y0), bw, Math.Abs(y0 - y));
                                }
                                else if (s is NLineSeries) { if (last.HasValue) g.DrawLine(pen, last.Value, new PointF(x, y)); }
                                else g.FillEllipse(pb, x - 3, y - 3, 6, 6);
                            }
                            last = new PointF(x, y);
                            if (i < s.Labels.Count && !string.IsNullOrEmpty(s.Labels[i]) && !(s is NLineSeries)) g.DrawString(s.Labels[i], f, Brushes.Black, x - 10, r.Bottom + 2);
                        }
                    }
                }
            }
        }
    }
}

// Stand-in for the 3-D chart library's graphics namespace (Nevron.GraphicsCore): lengths, sizes, styles
// and image formats, as plain values the chart stand-in keeps.
using System;
using System.Drawing;

namespace Nevron.GraphicsCore
{
    /// <summary>A length with its unit.</summary>
    public class NLength
    {
        public NLength() { }
        public NLength(float value) : this(value, NGraphicsUnit.Point) { }
        public NLength(float value, NGraphicsUnit unit) { Value = value; MeasurementUnit = unit; }
        public NLength(float value, NRelativeUnit unit) { Value = value; RelativeUnit = unit; IsRelative = true; }
        public float Value { get; set; }
        internal NGraphicsUnit MeasurementUnit = NGraphicsUnit.Point;
        internal NRelativeUnit RelativeUnit;
        internal bool IsRelative;
        /// <summary>In pixels of a drawing whose parent is parentPixels long.</summary>
        internal float Pixels(float parentPixels) => IsRelative ? Value * parentPixels / 100f : MeasurementUnit == NGraphicsUnit.Point ? Value * 96f / 72f : Value;
        public static implicit operator NLength(float value) => new NLength(value);
    }
    public class NSizeL
    {
        public NSizeL() : this(0f, 0f) { }
        public NSizeL(float width, float height) : this(new NLength(width), new NLength(height)) { }
        public NSizeL(NLength width, NLength height) { Width = width; Height = height; }
        public NLength Width { get; set; }
        public NLength Height { get; set; }
    }
    public class NPointL
    {
        public NPointL() : this(0f, 0f) { }
        public NPointL(float x, float y) : this(new NLength(x), new NLength(y)) { }
        public NPointL(NLength x, NLength y) { X = x; Y = y; }
        public NLength X { get; set; }
        public NLength Y { get; set; }
    }
    public class NMarginsL
    {
        public NMarginsL() : this(0f, 0f, 0f, 0f) { }
        public NMarginsL(float left, float top, float right, float bottom) : this(new NLength(left), new NLength(top), new NLength(right), new NLength(bottom)) { }
        public NMarginsL(NLength left, NLength top, NLength right, NLength bottom) { Left = left; Top = top; Right = right; Bottom = bottom; }
        public NLength Left { get; set; }
        public NLength Top { get; set; }
        public NLength Right { get; set; }
        public NLength Bottom { get; set; }
    }
    public struct NSize { public NSize(int width, int height) { Width = width; Height = height; } public int Width; public int Height; }
    public struct NResolution { public NResolution(float dpiX, float dpiY) { DpiX = dpiX; DpiY = dpiY; } public float DpiX; public float DpiY; }

    public interface INImageFormat { System.Drawing.Imaging.ImageFormat Format { get; } }
    public class NPngImageFormat : INImageFormat { public System.Drawing.Imaging.ImageFormat Format => System.Drawing.Imaging.ImageFormat.Png; }

    public enum LinePattern { Solid, Dash, Dot, DashDot, DashDotDot }

    public class NStrokeStyle
    {
        public NStrokeStyle() { }
        public NStrokeStyle(Color color) { Color = color; }
        public NStrokeStyle(float width, Color color) { Width = new NLength(width); Color = color; }
        public NStrokeStyle(NLength width, Color color) { Width = width; Color = color; }
        public Color Color { get; set; } = Color.Black;
        public NLength Width { get; set; } = new NLength(1);
        public LinePattern Pattern { get; set; }
        public float Factor { get; set; } = 1;
        public bool Visible { get; set; } = true;
    }

    /// <summary>How an area is filled; a colour fill unless said otherwise.</summary>
    public class NFillStyle
    {
        internal virtual Color GetPrimaryColor() => Color.Empty;
        public int Transparency { get; set; }
    }
    public class NColorFillStyle : NFillStyle
    {
        public NColorFillStyle() { }
        public NColorFillStyle(Color color) { Color = color; }
        public Color Color { get; set; } = Color.White;
        internal override Color GetPrimaryColor() => Color;
    }

    public class NFontStyle
    {
        public NFontStyle() { }
        public NFontStyle(string name, float size) { Name = name; EmSize = new NLength(size); }
        public NFontStyle(string name, float size, FontStyle style) : this(name, size) { Style = style; }
        public string Name { get; set; } = "Arial";
        internal NLength EmSize = new NLength(9);
        public FontStyle Style { get; set; }
        internal Font ToFont() { try { return new Font(Name, Math.Max(1f, EmSize.Value), Style); } catch (ArgumentException) { return new Font(FontFamily.GenericSansSerif, Math.Max(1f, EmSize.Value), Style); } }
    }
    public class NTextStyle
    {
        public NTextStyle() { }
        public NTextStyle(NFontStyle font, Color color) { FontStyle = font; FillStyle = new NColorFillStyle(color); }
        public NFontStyle FontStyle { get; set; } = new NFontStyle();
        public NFillStyle FillStyle { get; set; } = new NColorFillStyle(Color.Black);
        public NStrokeStyle BorderStyle { get; set; } = new NStrokeStyle();
        public NStringFormatStyle StringFormatStyle { get; set; } = new NStringFormatStyle();
        public float Orientation { get; set; }
        public NBackplaneStyle BackplaneStyle { get; set; } = new NBackplaneStyle();
    }
    public class NStringFormatStyle
    {
        public Nevron.HorzAlign HorzAlign { get; set; } = Nevron.HorzAlign.Center;
        public Nevron.VertAlign VertAlign { get; set; } = Nevron.VertAlign.Center;
    }
    public class NFrameStyle { public bool Visible { get; set; } = true; }
    public class NStandardFrameStyle : NFrameStyle
    {
        public Color Color { get; set; } = Color.Black;
        public NLength Width { get; set; } = new NLength(1);
        public NStrokeStyle BorderStyle { get; set; } = new NStrokeStyle();
    }
    /// <summary>Area behind a text.</summary>
    public class NBackplaneStyle
    {
        public bool Visible { get; set; }
        public NFillStyle FillStyle { get; set; } = new NColorFillStyle(Color.White);
        public NStandardFrameStyle StandardFrameStyle { get; set; } = new NStandardFrameStyle();
        public int Shape { get; set; }
    }
}

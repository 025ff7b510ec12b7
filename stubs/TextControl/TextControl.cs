// Stand-in for the document control library (TXTextControl, TXTextControl.Windows.Forms): TextControl on a
// RichTextBox: text and selection formatting, tables (kept as tab-separated rows in the text), document
// targets, headers/footers with page-number fields, page size and margins, pages, and saving the document.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace TXTextControl
{
    public enum HorizontalAlignment { Left, Right, Center, Justify }
    public enum VerticalAlignment { Top, Center, Bottom }
    public enum FontUnderlineStyle { None, Single, Double }
    [Flags] public enum HeaderFooterType { Header = 1, Footer = 2, FirstPageHeader = 4, FirstPageFooter = 8 }
    public enum NumberFormat { ArabicNumbers, RomanNumbers, CapitalLetters, Letters }
    public enum TabType { LeftTab, RightTab, CenterTab, DecimalTab }
    public enum TableAddPosition { Before, After }
    public enum ViewMode { Normal, PageView, Draft, SimpleControl }
    public enum StreamType { RichTextFormat = 1, PlainText = 2, HTMLFormat = 4, InternalFormat = 8, AdobePDF = 16 }

    /// <summary>Page size in hundredths of an inch.</summary>
    public class PageSize
    {
        public PageSize() { }
        public PageSize(float width, float height) { Width = width; Height = height; }
        public float Width { get; set; } = 850;
        public float Height { get; set; } = 1100;
    }
    /// <summary>Page margins in hundredths of an inch.</summary>
    public class PageMargins
    {
        public PageMargins() { }
        public PageMargins(float left, float top, float right, float bottom) { Left = left; Top = top; Right = right; Bottom = bottom; }
        public float Left { get; set; } = 100;
        public float Top { get; set; } = 100;
        public float Right { get; set; } = 100;
        public float Bottom { get; set; } = 100;
    }

    /// <summary>A character position in the text.</summary>
    public class InputPosition
    {
        public InputPosition(int textPosition) { TextPosition = textPosition; }
        public InputPosition(int page, int line, int column) { Page = page; Line = line; Column = column; }
        public int TextPosition { get; }
        public int Page { get; internal set; } = 1;
        public int Line { get; internal set; } = 1;
        public int Column { get; internal set; }
    }

    public class ParagraphFormat
    {
        readonly RichTextBox box; readonly int? start, length;
        internal ParagraphFormat(RichTextBox box, int? start = null, int? length = null) { this.box = box; this.start = start; this.length = length; }
        void On(Action a) { if (start == null) { a(); return; } int s = box.SelectionStart, l = box.SelectionLength; box.Select(start.Value, length.Value); a(); box.Select(s, l); }
        public HorizontalAlignment Alignment
        {
            get => box.SelectionAlignment == System.Windows.Forms.HorizontalAlignment.Center ? HorizontalAlignment.Center : box.SelectionAlignment == System.Windows.Forms.HorizontalAlignment.Right ? HorizontalAlignment.Right : HorizontalAlignment.Left;
            set => On(() => box.SelectionAlignment = value == HorizontalAlignment.Center ? System.Windows.Forms.HorizontalAlignment.Center : value == HorizontalAlignment.Right ? System.Windows.Forms.HorizontalAlignment.Right : System.Windows.Forms.HorizontalAlignment.Left);
        }
        /// <summary>Left indent in twips.</summary>
        public int[] TabPositions { get => Array.ConvertAll(box.SelectionTabs ?? new int[0], t => t * 15); set => On(() => box.SelectionTabs = Array.ConvertAll(value ?? new int[0], t => t / 15)); }
        public TabType[] TabTypes { get; set; } = new TabType[0];
        public int LineSpacing { get; set; } = 100;
    }

    /// <summary>The selected text (or the caret) and its formatting.</summary>
    public class Selection
    {
        readonly RichTextBox box;
        internal Selection(RichTextBox box) { this.box = box; }
        /// <summary>Replaces the selected text; the caret goes after it.</summary>
        public string Text { get => box.SelectedText; set { box.SelectedText = value ?? ""; } }
        public int Start { get => box.SelectionStart; set => box.SelectionStart = Math.Max(0, Math.Min(box.TextLength, value)); }
        public int Length { get => box.SelectionLength; set => box.SelectionLength = Math.Max(0, value); }
        Font Current => box.SelectionFont ?? box.Font;
        void Style(FontStyle flag, bool on) { var f = Current; box.SelectionFont = new Font(f, on ? f.Style | flag : f.Style & ~flag); }
        public bool Bold { get => Current.Bold; set => Style(FontStyle.Bold, value); }
        public bool Italic { get => Current.Italic; set => Style(FontStyle.Italic, value); }
        public FontUnderlineStyle Underline { get => Current.Underline ? FontUnderlineStyle.Single : FontUnderlineStyle.None; set => Style(FontStyle.Underline, value != FontUnderlineStyle.None); }
        public string FontName { get => Current.Name; set { try { box.SelectionFont = new Font(value, Current.Size, Current.Style); } catch (ArgumentException) { } } }
        /// <summary>Font size in twips (points times 20).</summary>
        public int FontSize { get => (int)Math.Round(Current.SizeInPoints * 20); set { if (value > 0) box.SelectionFont = new Font(Current.FontFamily, value / 20f, Current.Style); } }
        public Color ForeColor { get => box.SelectionColor; set => box.SelectionColor = value; }
        public ParagraphFormat ParagraphFormat { get => new ParagraphFormat(box); set { if (value != null) { var p = new ParagraphFormat(box); p.Alignment = value.Alignment; } } }
    }

    /// <summary>A named place in the document (a bookmark).</summary>
    public class DocumentTarget
    {
        public DocumentTarget(string targetName) { TargetName = targetName; }
        public string TargetName { get; set; }
        string name;
        /// <summary>The name shown for the target; the target name until one is given.</summary>
        public string Name { get => name ?? TargetName; set => name = value; }
        public int Start { get; internal set; }
    }
    public class DocumentTargetCollection
    {
        readonly TextControl owner; readonly List<DocumentTarget> items = new List<DocumentTarget>();
        internal DocumentTargetCollection(TextControl owner) { this.owner = owner; }
        /// <summary>Places the target at the input position.</summary>
        public bool Add(DocumentTarget target) { target.Start = owner.InputPosition.TextPosition; items.Add(target); return true; }
        public void Remove(DocumentTarget target) => items.Remove(target);
        public void Clear() => items.Clear();
        public int Count => items.Count;
        public DocumentTarget this[int index] => items[index];
    }

    /// <summary>A page-number field of a header or footer.</summary>
    public class PageNumberField
    {
        public PageNumberField() { }
        public PageNumberField(int startNumber, NumberFormat format) { StartNumber = startNumber; NumberFormat = format; }
        public NumberFormat NumberFormat { get; set; }
        public int StartNumber { get; set; } = 1;
        public string Text(int page) { int n = StartNumber + page - 1; return NumberFormat == NumberFormat.Letters ? ((char)('a' + (n - 1) % 26)).ToString() : NumberFormat == NumberFormat.CapitalLetters ? ((char)('A' + (n - 1) % 26)).ToString() : n.ToString(); }
    }
    public class PageNumberFieldCollection : List<PageNumberField> { public new bool Add(PageNumberField field) { base.Add(field); return true; } }

    public class Paragraph
    {
        internal Paragraph(RichTextBox box, int start, int length) { Start = start; Length = length; Format = new ParagraphFormat(box, start, length); }
        public int Start { get; }
        public int Length { get; }
        public ParagraphFormat Format { get; }
    }
    /// <summary>Paragraphs of a text part, numbered from 1.</summary>
    public class ParagraphCollection
    {
        readonly RichTextBox box;
        internal ParagraphCollection(RichTextBox box) { this.box = box; }
        public int Count => Math.Max(1, box.Lines.Length);
        public Paragraph GetItem(int number)
        {
            int line = Math.Max(0, Math.Min(Count - 1, number - 1)), start = box.GetFirstCharIndexFromLine(line);
            if (start < 0) start = box.TextLength;
            int len = line < box.Lines.Length ? box.Lines[line].Length : 0;
            return new Paragraph(box, start, len);
        }
    }

    /// <summary>A header or footer: its own text with selection and page-number fields.</summary>
    public class HeaderFooter
    {
        internal readonly RichTextBox box = new RichTextBox();
        internal HeaderFooter(HeaderFooterType type) { Type = type; Selection = new Selection(box); Paragraphs = new ParagraphCollection(box); }
        public HeaderFooterType Type { get; }
        public Selection Selection { get; }
        public ParagraphCollection Paragraphs { get; }
        public PageNumberFieldCollection PageNumberFields { get; } = new PageNumberFieldCollection();
        public string Text => box.Text;
    }
    public class HeaderFooterCollection
    {
        readonly Dictionary<HeaderFooterType, HeaderFooter> items = new Dictionary<HeaderFooterType, HeaderFooter>();
        /// <summary>Adds a header or footer for each type flag set.</summary>
        public bool Add(HeaderFooterType types)
        {
            foreach (HeaderFooterType t in Enum.GetValues(typeof(HeaderFooterType))) if ((types & t) != 0 && !items.ContainsKey(t)) items[t] = new HeaderFooter(t);
            return true;
        }
        public HeaderFooter GetItem(HeaderFooterType type) => items.TryGetValue(type, out var h) ? h : null;
        public void Remove(HeaderFooterType type) => items.Remove(type);
        public int Count => items.Count;
    }

    /// <summary>A line of the shown text and its bounds (in twips).</summary>
    public class Line
    {
        internal Line(int number, int start, int length, Rectangle textBounds) { Number = number; Start = start; Length = length; TextBounds = textBounds; }
        public int Number { get; }
        public int Start { get; }
        public int Length { get; }
        public Rectangle TextBounds { get; }
    }
    public class LineCollection
    {
        readonly RichTextBox box;
        internal LineCollection(RichTextBox box) { this.box = box; }
        public int Count => Math.Max(1, box.Lines.Length);
        /// <summary>Line by number, from 1.</summary>
        public Line GetItem(int number)
        {
            int i = Math.Max(0, Math.Min(Count - 1, number - 1)), start = Math.Max(0, box.GetFirstCharIndexFromLine(i));
            string text = i < box.Lines.Length ? box.Lines[i] : "";
            Size sz; using (var g = box.CreateGraphics()) sz = Size.Ceiling(g.MeasureString(text.Length == 0 ? " " : text, box.Font));
            var p = box.GetPositionFromCharIndex(start);
            return new Line(i + 1, start, text.Length, new Rectangle(p.X * 15, p.Y * 15, text.Length == 0 ? 0 : sz.Width * 15, sz.Height * 15));
        }
        /// <summary>The line that holds a character position.</summary>
        public Line GetItem() => GetItem(box.GetLineFromCharIndex(box.SelectionStart) + 1);
    }

    /// <summary>A page of the document: where it starts in the text and how long it is.</summary>
    public class Page
    {
        internal Page(int number, int start, int length) { Number = number; Start = start; Length = length; }
        public int Number { get; }
        public int Start { get; }
        public int Length { get; }
    }
    public class PageCollection
    {
        readonly List<Page> pages;
        internal PageCollection(List<Page> pages) { this.pages = pages; }
        public int Count => pages.Count;
        /// <summary>Page by number, from 1.</summary>
        public Page Item(int number) => pages[Math.Max(0, Math.Min(pages.Count - 1, number - 1))];
    }

    /// <summary>An image for the text (made by the program, not yet placed).</summary>
    public class Image { }
}

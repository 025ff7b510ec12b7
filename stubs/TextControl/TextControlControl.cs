// Stand-in for the document control library (TXTextControl.TextControl): the control itself, a RichTextBox
// with the document's page size and margins, selection, input position, tables, targets, headers and
// footers, pages and saving.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace TXTextControl
{
    public class TextControl : Control
    {
        internal readonly RichTextBox box = new RichTextBox { Dock = DockStyle.Fill, BorderStyle = BorderStyle.None, HideSelection = false, WordWrap = false, AcceptsTab = true };
        public TextControl()
        {
            Controls.Add(box);
            Selection = new Selection(box); Tables = new TableCollection(this); DocumentTargets = new DocumentTargetCollection(this);
            Lines = new LineCollection(box); Paragraphs = new ParagraphCollection(box);
            box.TextChanged += (s, e) => OnTextChanged(e);
        }

        public override string Text { get => box.Text; set { box.Text = value ?? ""; Tables.Clear(); } }
        public int TextLength => box.TextLength;
        public Selection Selection { get; }
        public TableCollection Tables { get; }
        public DocumentTargetCollection DocumentTargets { get; }
        public HeaderFooterCollection HeadersAndFooters { get; } = new HeaderFooterCollection();
        public new LineCollection Lines { get; }
        public ParagraphCollection Paragraphs { get; }
        public PageSize PageSize { get; set; } = new PageSize();
        public PageMargins PageMargins { get; set; } = new PageMargins();
        public bool Landscape { get; set; }
        public ViewMode ViewMode { get; set; } = ViewMode.PageView;
        public bool AllowUndo { get; set; } = true;
        public bool EditMode { get; set; } = true;
        /// <summary>Zoom in percent (kept within what the rich text box can show).</summary>
        public int ZoomFactor { get => (int)Math.Round(box.ZoomFactor * 100); set { if (value > 0) box.ZoomFactor = Math.Max(1 / 64f + 0.001f, Math.Min(64f, value / 100f)); } }

        /// <summary>The caret position; the page of a position follows from lines per page.</summary>
        public InputPosition InputPosition
        {
            get { int p = box.SelectionStart; return new InputPosition(p) { Page = PageOf(p), Line = box.GetLineFromCharIndex(p) + 1, Column = p - Math.Max(0, box.GetFirstCharIndexOfCurrentLine()) }; }
            set { if (value != null) box.Select(Math.Max(0, Math.Min(box.TextLength, value.TextPosition)), 0); }
        }
        public void Select(int start, int length) => box.Select(Math.Max(0, start), Math.Max(0, length));
        public new void Select() => box.Select();
        public void SelectAll() => box.SelectAll();
        public void Clear() { box.Clear(); Tables.Clear(); DocumentTargets.Clear(); }
        public void Undo() { if (AllowUndo) box.Undo(); }
        public void Redo() { if (AllowUndo) box.Redo(); }
        public void Cut() => box.Cut();
        public void Copy() => box.Copy();
        public void Paste() => box.Paste();
        public bool CanUndo => AllowUndo && box.CanUndo;

        // ---- pages: the usable page height (hundredths of an inch) over the line height
        int LinesPerPage
        {
            get
            {
                float h = (Landscape ? PageSize.Width : PageSize.Height) - PageMargins.Top - PageMargins.Bottom;
                float line = box.Font.GetHeight(96f) / 96f * 100f;
                return Math.Max(1, (int)(h / Math.Max(1f, line)));
            }
        }
        int PageOf(int position) => box.GetLineFromCharIndex(position) / LinesPerPage + 1;
        public int Pages => Math.Max(1, (Math.Max(1, box.Lines.Length) - 1) / LinesPerPage + 1);
        public PageCollection GetPages()
        {
            var list = new List<Page>(); int lpp = LinesPerPage, n = Math.Max(1, box.Lines.Length);
            for (int first = 0, page = 1; first < n; first += lpp, page++)
            {
                int s = Math.Max(0, box.GetFirstCharIndexFromLine(first)), next = first + lpp < n ? box.GetFirstCharIndexFromLine(first + lpp) : box.TextLength;
                list.Add(new Page(page, s, Math.Max(0, next - s)));
            }
            return new PageCollection(list);
        }

        /// <summary>Replaces length characters at position with text, keeping the caret and the other tables in place.</summary>
        internal void ReplaceRange(int position, int length, string text, Table table)
        {
            int caret = box.SelectionStart;
            box.Select(position, length); box.SelectedText = text;
            int delta = text.Length - length;
            Tables.Shift(position + length, delta, table);
            box.Select(caret > position ? Math.Max(position, caret + delta) : caret, 0);
        }
        /// <summary>Length of the table's text as it stands in the box (before a re-render).</summary>
        internal int TextLengthOf(Table t) { int end = t.start; foreach (var row in t.cells) { end = box.Text.IndexOf('\n', end); if (end < 0) return box.TextLength - t.start; end++; } return end - t.start; }

        /// <summary>Writes the document: rich text, plain text, or HTML (the text in a page).</summary>
        public void Save(string fileName, StreamType type)
        {
            if (type == StreamType.PlainText) box.SaveFile(fileName, RichTextBoxStreamType.PlainText);
            else if (type == StreamType.HTMLFormat) System.IO.File.WriteAllText(fileName, "<html><body><pre>" + System.Net.WebUtility.HtmlEncode(box.Text) + "</pre></body></html>");
            else box.SaveFile(fileName, RichTextBoxStreamType.RichText);
        }
        public void Load(string fileName, StreamType type)
        {
            Tables.Clear();
            if (type == StreamType.PlainText) box.LoadFile(fileName, RichTextBoxStreamType.PlainText); else box.LoadFile(fileName, RichTextBoxStreamType.RichText);
        }
    }
}

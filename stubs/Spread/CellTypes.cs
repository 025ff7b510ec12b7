// Stand-in for the grid control library's cell types (FarPoint.Win.Spread.CellType): the cell types, the
// header renderers and GeneralEditor, the text box in which a cell is edited.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace FarPoint.Win.Spread.CellType
{
    /// <summary>How a cell shows and takes its value.</summary>
    public interface ICellType
    {
        string Format(object value);
        object Parse(string text);
    }

    public class BaseCellType : ICellType, ICloneable
    {
        public virtual string Format(object value) => SheetView.FormatText(value);
        public virtual object Parse(string text) => SheetView.ParseText(text);
        public object Clone() => MemberwiseClone();
        public object Tag { get; set; }
    }
    public enum EditorValue { Item, Index, ItemData }
    public class TextCellType : BaseCellType
    {
        public override object Parse(string text) => string.IsNullOrEmpty(text) ? null : text;
        public bool Multiline { get; set; }
        public bool WordWrap { get; set; }
        public int MaxLength { get; set; } = 255;
        public bool ReadOnly { get; set; }
    }
    public class ButtonCellType : BaseCellType
    {
        public string Text { get; set; }
        public Image Picture { get; set; }
        public ButtonTextAlign TextAlign { get; set; }
        public int ShadowSize { get; set; } = 1;
        public TextOrientation TextOrientation { get; set; }
    }
    public class ComboBoxCellType : BaseCellType
    {
        public string[] Items { get; set; } = new string[0];
        /// <summary>What the cell keeps when an item is picked: its text, its index or its ItemData.</summary>
        public EditorValue EditorValue { get; set; }
        public override object Parse(string text)
        {
            int i = Array.IndexOf(Items ?? new string[0], text);
            if (EditorValue == EditorValue.Index) return i >= 0 ? (object)i : null;
            return base.Parse(text);
        }
    }
    public class CheckBoxCellType : BaseCellType
    {
        public string TextTrue { get; set; }
        public string TextFalse { get; set; }
        /// <summary>Pictures for the states (unchecked, checked, indeterminate, ... as the caller numbers them).</summary>
        public Image[] Picture { get; } = new Image[6];
        public ButtonTextAlign TextAlign { get; set; }
        public FocusRectangle FocusRectangle { get; set; }
        public override string Format(object value) => value is bool b ? (b ? TextTrue ?? "" : TextFalse ?? "") : base.Format(value);
        public override object Parse(string text) => bool.TryParse(text, out var b) ? (object)b : null;
    }

    /// <summary>The text box in which a cell is edited (Cut, Copy, Paste and Undo come from the text box).</summary>
    public class GeneralEditor : TextBox { }

    /// <summary>Draws a column header cell.</summary>
    public class EnhancedColumnHeaderRenderer : FpButton
    {
        public Color ActiveBackgroundColor { get; set; } = SystemColors.ControlLight;
        public Color NormalBackgroundColor { get; set; } = SystemColors.Control;
        public Color NormalGridLineColor { get; set; } = SystemColors.ControlDark;
        public Color SelectedActiveBackgroundColor { get; set; } = SystemColors.Highlight;
        public Color SelectedBackgroundColor { get; set; } = SystemColors.ControlLight;
        public Color SelectedGridLineColor { get; set; } = SystemColors.ControlDark;
        public double TextRotationAngle { get; set; }
    }
    /// <summary>Draws a row header cell.</summary>
    public class EnhancedRowHeaderRenderer : EnhancedColumnHeaderRenderer { }
}

namespace FarPoint.Win.Spread
{
    /// <summary>Draws the frame around the active cell.</summary>
    public class EnhancedFocusIndicatorRenderer { public EnhancedFocusIndicatorRenderer() { } public EnhancedFocusIndicatorRenderer(int thickness) { Thickness = thickness; } public int Thickness { get; set; } = 2; }
    public class SolidFocusIndicatorRenderer
    {
        public SolidFocusIndicatorRenderer(Color color, int thickness) { Color = color; Thickness = thickness; }
        public Color Color { get; set; }
        public int Thickness { get; set; }
    }

    /// <summary>How a sheet is printed.</summary>
    public class PrintInfo
    {
        public PrintHeader ShowColumnHeader { get; set; } = PrintHeader.Show;
        public PrintHeader ShowRowHeader { get; set; } = PrintHeader.Show;
        public PrintType PrintType { get; set; }
        public PrintPageOrder PageOrder { get; set; }
        public PrintOrientation Orientation { get; set; }
        public Centering Centering { get; set; }
        public bool ShowGrid { get; set; } = true;
        public bool ShowBorder { get; set; } = true;
        public bool ShowColor { get; set; } = true;
        public bool ShowShadows { get; set; }
        public bool ShowPrintDialog { get; set; }
        public bool Preview { get; set; }
        public bool UseMax { get; set; } = true;
        public string Header { get; set; } = "";
        public string Footer { get; set; } = "";
        public int ZoomFactor { get; set; } = 1;
        public int RowStart { get; set; }
        public int RowEnd { get; set; }
        public int ColStart { get; set; }
        public int ColEnd { get; set; }
        public int PageStart { get; set; }
        public int PageEnd { get; set; }
        public bool BestFitCols { get; set; }
        public bool BestFitRows { get; set; }
        public bool UseSmartPrint { get; set; }
        public int SmartPrintPagesTall { get; set; } = 1;
        public int SmartPrintPagesWide { get; set; } = 1;
        public int HeaderHeight { get; set; }
        public int FooterHeight { get; set; }
        public PrintMargin Margin { get; set; } = new PrintMargin();
    }
    public class PrintMargin { public int Top { get; set; } public int Bottom { get; set; } public int Left { get; set; } public int Right { get; set; } }
}

namespace FarPoint.Win
{
    /// <summary>A flat button with text and picture.</summary>
    public class FpButton : Control
    {
        public Image Picture { get; set; }
        public ButtonTextAlign TextAlign { get; set; }
        public bool WordWrap { get; set; }
        protected override void OnPaint(PaintEventArgs e)
        {
            ButtonRenderer.DrawButton(e.Graphics, ClientRectangle, Text, Font, Focused, System.Windows.Forms.VisualStyles.PushButtonState.Normal);
            if (Picture != null) e.Graphics.DrawImage(Picture, 2, (Height - Picture.Height) / 2);
        }
    }
    /// <summary>A drop-down list as the editor of a combo-box cell.</summary>
    public class FpCombo : ComboBox { }
    /// <summary>A check box as the editor of a check-box cell.</summary>
    public class FpCheckBox : CheckBox { }
}

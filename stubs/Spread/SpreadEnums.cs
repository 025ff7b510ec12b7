// Stand-in for the grid control library (FarPoint.Win.Spread): the position, alignment and policy enums
// that the program names.
namespace FarPoint.Win.Spread
{
    public enum HorizontalPosition { Nearest, Left, Center, Right }
    public enum VerticalPosition { Nearest, Top, Center, Bottom }
    public enum CellHorizontalAlignment { General, Left, Center, Right }
    public enum CellVerticalAlignment { General, Top, Center, Bottom }
    public enum SplitBoxPolicy { Always, AsNeeded, Never }
    public enum ScrollBarPolicy { Always, AsNeeded, Never }
    public enum ScrollBarTrackPolicy { Off, Vertical, Horizontal, Both }
    public enum ScrollTipPolicy { Off, Vertical, Horizontal, Both }
    public enum InputMapMode { WhenFocused, WhenAncestorOfFocused }
    public enum HeaderAutoText { Blank, Numbers, Letters }
    [System.Flags] public enum ClipboardOptions { NoHeaders = 0, AllHeaders = 3 }
    public enum ClipboardPasteOptions { All, Values, Formatting, Formulas }
    [System.Flags] public enum SelectionBlockOptions { None = 0, Cells = 1, Rows = 2, Columns = 4, Sheet = 8 }
    // The numbers are those the program writes as numbers (ExportHelpers.ParseConditions: 8 and 9 are its open limits).
    public enum ComparisonOperator { None = 0, EqualTo = 4, NotEqualTo = 5, GreaterThan = 6, LessThan = 7, GreaterThanOrEqualTo = 8, LessThanOrEqualTo = 9 }
    public enum PrintHeader { Show, Hide }
    public enum PrintType { All, CellRange, CurrentPage, PageRange }
    public enum PrintPageOrder { Auto, DownThenOver, OverThenDown }
    public enum PrintOrientation { Auto, Portrait, Landscape }
    public enum HitTestType { None, Viewport, RowHeader, ColumnHeader, Corner }
    public enum Centering { None, Horizontal, Vertical, Both }
    public enum BorderCollapse { Separate, Collapse, Enhanced }
    public enum OperationMode { Normal, ReadOnly, RowMode, SingleSelect, MultiSelect, ExtendedSelect }

}
namespace FarPoint.Win
{
    public enum TextOrientation { TextHorizontal, TextVertical, TextTopDown, TextBottomUp, TextRotateCustom }
    public enum ButtonTextAlign { TextBottomPictureTop, TextTopPictureBottom, TextLeftPictureRight, TextRightPictureLeft }
    public enum FocusRectangle { None, Text, Picture, TextAndPicture, Button }
}

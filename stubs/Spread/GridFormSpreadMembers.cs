// Stand-in members the data window calls: the grid control's edit-mode events (EditModeOn when a
// cell's editor opens, EditModeOff when it closes, committed or cancelled) and the sheet's
// preferred row height with the merged-cells flag.
using System;

namespace FarPoint.Win.Spread
{
    public partial class FpSpread
    {
        public event EventHandler EditModeOn;
        public event EventHandler EditModeOff;
        void OnEditModeOn() => EditModeOn?.Invoke(this, EventArgs.Empty);
        void OnEditModeOff() => EditModeOff?.Invoke(this, EventArgs.Empty);
    }

    public partial class SheetView
    {
        public float GetPreferredRowHeight(int row, bool ignoreMerged) => GetPreferredRowHeight(row);
    }
}

Namespace Charting
Partial Module ButtonFactory
    Partial Public Structure LayoutState
        ' The cursor of the layout: Position is the top and Adjustment the left of the next control,
        ' DefaultSpacing the step between lines and columns; Counters holds one entry per pushed
        ' level, Index the current one. Mode is the kind of the last element placed (UpdateState),
        ' Dirty marks an input placed after a label, Highlight is set between BeginGroup and
        ' EndGroup, IsComplete between BeginRow and EndRow.
        Public Position As Integer
        Public Adjustment As Integer
        Public DefaultSpacing As Integer
        Public Counters() As Counter
        Public Index As Integer
        Public Mode As ButtonMode
        Public Dirty As Boolean
        Public Highlight As Boolean
        Public IsComplete As Boolean
    End Structure
End Module
End Namespace

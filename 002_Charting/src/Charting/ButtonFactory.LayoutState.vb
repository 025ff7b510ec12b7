Namespace Charting
Partial Module ButtonFactory
    Partial Public Structure LayoutState
        ' The layout cursor fields as modUIEnums.vb declares them (Position the top and Adjustment
        ' the left of the next control, DefaultSpacing the step, Counters one entry per pushed
        ' level and Index the current one, Mode the kind last placed, Dirty, Highlight between
        ' BeginGroup and EndGroup, IsComplete between BeginRow and EndRow). This file holds them
        ' while modUIEnums.vb is out of the build, so that the panel's ProcessState has its type;
        ' it goes when modUIEnums.vb comes in.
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

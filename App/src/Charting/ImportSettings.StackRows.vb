Namespace Charting
Partial Module ImportSettings

    ''' <summary>How the stack-data window stacks: all of each column in turn, or row by row across the columns.</summary>
    Enum StackRows
        ByColumns = 1
        ByRows = 2
    End Enum

    ''' <summary>Where the stacked value stands in the result block: after the labels, or first (the window's combo order).</summary>
    Enum LabelDeterminesOrder
        NumBeforeReplicate = 0
        NumAfterReplicate = 1
    End Enum

End Module
End Namespace

Namespace Charting
Partial Module ValueModule
    ''' <summary>The focus frame a panel's spreadsheet shows on its active cell: the spread's standard (enhanced) indicator.</summary>
    Public ReadOnly DefaultFocusRenderer As New FarPoint.Win.Spread.EnhancedFocusIndicatorRenderer
End Module
End Namespace

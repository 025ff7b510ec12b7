Namespace Charting
Partial Module ButtonFactory
    ''' <summary>
    ''' One level of a panel layout: LayoutState.Push adds one, the row builders count the rows
    ''' placed in it, and the panel reads its tab state from it.
    ''' </summary>
    Public Structure Counter
        Public Adjustment As Integer
        Public DefaultSpacing As Integer
        Public ProgramLine As Integer
        Public InRowBlock As Boolean
        Public UseCount As Integer
        Public Offset As Integer
        Public Active As Boolean
        Public TabSolved As Boolean
    End Structure
End Module
End Namespace

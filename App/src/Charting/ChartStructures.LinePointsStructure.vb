Namespace Charting
Partial Module ChartStructures
    ''' <summary>End points of a line (X1,Y1)-(X2,Y2) and the box (BX1,BY1)-(BX2,BY2) that the line drawing fills or frames.</summary>
    Public Structure LinePointsStructure
        Public X1 As Single
        Public Y1 As Single
        Public X2 As Single
        Public Y2 As Single
        Public BX1 As Single
        Public BY1 As Single
        Public BX2 As Single
        Public BY2 As Single
    End Structure
End Module
End Namespace

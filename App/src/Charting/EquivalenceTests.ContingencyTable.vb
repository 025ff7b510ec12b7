Namespace Charting
Partial Module EquivalenceTests

    ''' <summary>
    ''' A 2 x 2 table: the counts (CountA, CountB in row 1, CountC, CountD in row 2), the cells
    ''' taken from them, the margins and their shares of the total, the proportions within each row
    ''' and column (-1.7E+308 for an empty one), and the limits of the first cell of each row, of
    ''' the effect both ways and of the odds ratio.
    ''' </summary>
    Public Structure ContingencyTable
        Public CountA As Double
        Public CountB As Double
        Public CountC As Double
        Public CountD As Double
        Public CellA As Double
        Public CellB As Double
        Public CellC As Double
        Public CellD As Double
        Public Row1Total As Double
        Public Row2Total As Double
        Public Col1Total As Double
        Public Col2Total As Double
        Public GrandTotal As Double
        Public Row1Prop As Double
        Public Row2Prop As Double
        Public Col1Prop As Double
        Public Col2Prop As Double
        Public RowPropA As Double
        Public RowPropB As Double
        Public RowPropC As Double
        Public RowPropD As Double
        Public ColPropA As Double
        Public ColPropB As Double
        Public ColPropC As Double
        Public ColPropD As Double
        Public LimitsRowA As ConLimType
        Public LimitsRowD As ConLimType
        Public EffectLimits As ConLimType
        Public ReverseEffectLimits As ConLimType
        Public OddsRatioLimits1 As ConLimType
        Public OddsRatioLimits2 As ConLimType
    End Structure

End Module
End Namespace

Namespace Charting
Partial Module EquivalenceTests

    ''' <summary>
    ''' A 2 x 2 table as ContingencyTable, with the diagonal and off-diagonal totals, the method
    ''' of the proportion limits (LimitMethod) and of the effect (EffectMethod), the limits of every
    ''' cell by row and by column, of the first row and of the diagonals, and a third odds-ratio
    ''' interval.
    ''' </summary>
    Public Structure ExtendedContingencyTable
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
        Public DiagonalTotal As Double
        Public OffDiagonalTotal As Double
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
        Public LimitMethod As Integer
        Public EffectMethod As Integer
        Public LimitValueSum As Double
        Public LimitsRowA As ConLimType
        Public LimitsRowB As ConLimType
        Public LimitsRowC As ConLimType
        Public LimitsRowD As ConLimType
        Public LimitsColA As ConLimType
        Public LimitsColB As ConLimType
        Public LimitsColC As ConLimType
        Public LimitsColD As ConLimType
        Public LimitsRow1 As ConLimType
        Public LimitsDiagonal As ConLimType
        Public LimitsOffDiagonal As ConLimType
        Public EffectLimits As ConLimType
        Public ReverseEffectLimits As ConLimType
        Public OddsRatioLimits1 As ConLimType
        Public OddsRatioLimits2 As ConLimType
        Public OddsRatioLimits3 As ConLimType
    End Structure

End Module
End Namespace

Namespace Charting
Partial Module Tolerances
    ''' <summary>One cell of the color panel's palette: its Kind (1 a saved color, 2 a recently used one).</summary>
    Public Structure PaletteCell
        Public Kind As Integer
    End Structure

    ''' <summary>A rank of the color panel's chart scale; Selected is nonzero when it is chosen.</summary>
    Public Structure PaletteRank
        Public Selected As Integer
    End Structure

    ''' <summary>
    ''' The cells of the color panel: Items(1) to Items(Count), their colors in PaletteSlots by the same
    ''' index; SwatchCount swatches of which ActiveSwatchCount are in use; Ranks1(0) to Ranks1(330).
    ''' </summary>
    Public Class PaletteCellTable
        Public Count As Integer
        Public Items(0) As PaletteCell
        Public SwatchCount As Integer
        Public ActiveSwatchCount As Integer
        Public Ranks1(330) As PaletteRank
    End Class

    Public Cells As New PaletteCellTable
End Module
End Namespace

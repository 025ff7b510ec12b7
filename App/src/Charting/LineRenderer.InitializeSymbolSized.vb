Imports System.Drawing

Namespace Charting
Partial Module LineRenderer

    ''' <summary>InitializeSymbol at pcntSize percent of the symbol's size.</summary>
    Friend Sub InitializeSymbol(ByRef symbol As ChartStructures.SymbolStructure, ByVal shape As BRAVATRO.Enums._SymbolShapes, ByVal pcntSize As Integer, ByVal color As Color)
        InitializeSymbol(symbol, shape, color)
        symbol.PcntSize = pcntSize
    End Sub

End Module
End Namespace

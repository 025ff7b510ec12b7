Imports Charting

Namespace BRAVATRO
''' <summary>The symbol shape dialog: the symbol whose shape is edited.</summary>
Public Class ShapeFrm
    Inherits ChartFormatDialog
    Friend Symbol As ChartStructures.SymbolStructure
    Friend ValueCount As Integer
End Class
End Namespace

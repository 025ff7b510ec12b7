Namespace Charting
Partial Module ReportSettings
    ''' <summary>The "change all" choices last made for the lines, the 3-D lines and the fills of a chart.</summary>
    Friend DefaultLineSettings As LineRenderer.LineChangeAllStructure
    Friend DefaultLine3DSettings As LineRenderer.LineChangeAllStructure
    Friend FillChangeAll As LineRenderer.FillChangeAllStructure
    ''' <summary>The font that new plots give their axis titles and legend.</summary>
    Public PlotFontDefaults As ChartStructures.FontType
End Module

Partial Module Tolerances
    ''' <summary>The "change all" choices last made for the symbols and the 3-D symbols of a chart.</summary>
    Friend SymbolChangeAll As LineRenderer.SymbolChangeAllStructure
    Friend Symbol3DChangeAll As LineRenderer.SymbolChangeAllStructure
End Module
End Namespace

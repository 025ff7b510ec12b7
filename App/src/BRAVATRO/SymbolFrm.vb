Imports Charting

Namespace BRAVATRO
''' <summary>
''' The symbol dialog: one symbol to edit (cSymbol), or the symbols of a chart's groups with the change-all
''' choice (_symbolSettings, _fillGroups, _changeAllSettings).
''' </summary>
Public Class SymbolFrm
    Inherits ChartFormatDialog
    Friend cSymbol As ChartStructures.SymbolStructure
    Friend cGraphicsInit As Integer
    Friend _symbolSettings As ChartStructures.SymbolStructure
    Friend _fillGroups As ChartStructures.FillGroupsStructure
    Friend _changeAllSettings As LineRenderer.SymbolChangeAllStructure
    Friend _symbolIndex As Integer
    Friend _formType As Integer
    Friend _groupName As String
    Friend _groupsAvailable As Boolean
    Friend _loadingFlag As Boolean
    Friend _previewMode As Boolean
End Class
End Namespace

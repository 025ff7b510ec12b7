Namespace Charting
''' <summary>The 3-D scatter plot: its input (the rows with X, Y and Z) and its settings.</summary>
Module ScatterPlotModels

    ''' <summary>The input of a 3-D scatter plot: the settings SPL and the rows XYZData(1 To SPL.NumRows).</summary>
    Public Structure ScatterPlot3DInType
        Public SPL As ChartStructures.SpInParmsType
        Public XYZData() As ChartStructures.PlotArrayType
    End Structure

    ''' <summary>
    ''' The settings of a 3-D scatter plot: the groups' symbols, the lines and bars from each point to the
    ''' planes (index by plane), the residual lines, the regression surface's lines and fill and the mean
    ''' planes across each axis.
    ''' </summary>
    Public Structure ScatterPlot3DType
        Public PD As ChartStructures.PlotDataType
        Public Symbols As ChartStructures.SymbolGroupsStructure
        Public DataLine() As ChartStructures.LineType
        Public DataBar() As ChartStructures.BarType
        Public ResidLine As ChartStructures.LineType
        Public RegLine As ChartStructures.LineType
        Public RegFill As ChartStructures.FillGroupsStructure
        Public MeanPlaneXLine As ChartStructures.LineType
        Public MeanPlaneYLine As ChartStructures.LineType
        Public MeanPlaneZLine As ChartStructures.LineType
        Public MeanPlaneXFill As ChartStructures.FillGroupsStructure
        Public MeanPlaneYFill As ChartStructures.FillGroupsStructure
        Public MeanPlaneZFill As ChartStructures.FillGroupsStructure
    End Structure

End Module

Partial Module ChartStructures
    ''' <summary>
    ''' The fitted surface of one group of a 3-D scatter plot (Count points): Coefficients(1 To NumTerms) of 1, X, Z, XZ,
    ''' X² and Z², and the mean plane's position on each axis (SearchValueX/Y/Z, SearchIndex).
    ''' </summary>
    Public Structure MeanPlaneGroup
        Public Count As Integer
        Public NumTerms As Integer
        Public Coefficients() As Double
        Public SearchIndex As Integer
        Public SearchValueX As Double
        Public SearchValueY As Double
        Public SearchValueZ As Double
    End Structure
End Module
End Namespace

Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule

    ''' <summary>
    ''' Error-bar settings of a box-plot chart and, per group (1 to NumGroupsActive), the centre
    ''' (mean or median), standard deviation, standard error and the low and high ends of the bar.
    ''' Multiplier, CILevel and the percentile bounds are kept as the text the user typed.
    ''' </summary>
    <Serializable()>
    Structure ErrorBarStructure
        Implements ICloneable

        ''' <summary>The record version that Serialize writes.</summary>
        Const CurrentVersion As Integer = 1

        Dim FileVersion As Integer
        Dim Active As Integer
        Dim LineDirection As Integer
        Dim Multiplier As String
        Dim ErrorBarType As Integer
        Dim ErrorBarTypeMedian As Integer
        Dim CenterType As Integer
        Dim CILevel As String
        Dim PercentileLow As String
        Dim PercentileHigh As String
        Dim PercentWidth As Integer
        Dim CrossbarPercentWidth As Integer
        Dim ShowBorder As Integer
        Dim ShowCrossBar As Integer
        Dim ShowErrorBar As Integer
        Dim ShowFill As Integer
        Dim ShowLine As Integer
        Dim ShowSymbol As Integer
        Dim ShowRawSymbol As Integer
        Dim JitterRawData As Integer
        Dim RawDataPercentJitter As Integer
        Dim LineSource As _ParentCustom
        Dim Border As LineType
        Dim Fill As FillGroupsStructure
        Dim Line As LineType
        Dim Sym As SymbolGroupsStructure
        Dim RawSym As SymbolGroupsStructure
        Dim Mean() As Double
        Dim SD() As Double
        Dim SE() As Double
        Dim ErrLow() As Double
        Dim ErrHigh() As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As ErrorBarStructure = DirectCast(MemberwiseClone(), ErrorBarStructure)
            Copy.Border = CType(Border.Clone, LineType)
            Copy.Fill = CType(Fill.Clone, FillGroupsStructure)
            Copy.Line = CType(Line.Clone, LineType)
            Copy.Sym = CType(Sym.Clone, SymbolGroupsStructure)
            Copy.RawSym = CType(RawSym.Clone, SymbolGroupsStructure)
            If Mean IsNot Nothing Then Copy.Mean = CType(Mean.Clone, Double())
            If SD IsNot Nothing Then Copy.SD = CType(SD.Clone, Double())
            If SE IsNot Nothing Then Copy.SE = CType(SE.Clone, Double())
            If ErrLow IsNot Nothing Then Copy.ErrLow = CType(ErrLow.Clone, Double())
            If ErrHigh IsNot Nothing Then Copy.ErrHigh = CType(ErrHigh.Clone, Double())
            Return Copy
        End Function

    End Structure

    ''' <summary>Density-trace settings of a box-plot chart (the stored part; the trace itself is computed when drawn).</summary>
    <Serializable()>
    Structure DensityParmsStructure
        Implements ICloneable

        Dim Version As Integer
        Dim Active As Integer
        Dim NumCalcPoints As Integer
        Dim IntWidthMethod As Integer
        Dim IntWidthPctRange As Integer
        Dim SmoothMethod As Integer
        Dim Shape As Integer
        Dim PercentWidth As Integer
        Dim ShowDensity As Integer
        Dim ShowFill As Integer
        Dim ShowBorder As Integer
        Dim Border As LineType
        Dim Fill As FillGroupsStructure

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As DensityParmsStructure = DirectCast(MemberwiseClone(), DensityParmsStructure)
            Copy.Border = CType(Border.Clone, LineType)
            Copy.Fill = CType(Fill.Clone, FillGroupsStructure)
            Return Copy
        End Function

    End Structure

    ''' <summary>
    ''' One band of a percentile plot: drawn when Active = 1, from the LowerBoundary to the
    ''' UpperBoundary percentile, as Shape, PercentWidth wide, filled with FillGroups; LowerQ and
    ''' UpperQ hold the band's ends per group.
    ''' </summary>
    <Serializable()>
    Structure PTileSegmentStructure
        Implements ICloneable

        Dim Active As Integer
        Dim PercentWidth As Integer
        Dim LowerBoundary As Integer
        Dim UpperBoundary As Integer
        Dim Shape As _PtileSegType
        Dim FillGroups As FillGroupsStructure
        Dim LowerQ() As Double
        Dim UpperQ() As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As PTileSegmentStructure = DirectCast(MemberwiseClone(), PTileSegmentStructure)
            Copy.FillGroups = CType(FillGroups.Clone, FillGroupsStructure)
            If LowerQ IsNot Nothing Then Copy.LowerQ = CType(LowerQ.Clone, Double())
            If UpperQ IsNot Nothing Then Copy.UpperQ = CType(UpperQ.Clone, Double())
            Return Copy
        End Function

    End Structure

End Module
End Namespace

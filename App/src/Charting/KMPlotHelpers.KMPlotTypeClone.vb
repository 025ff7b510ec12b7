' Makes a deep copy of a KMPlotType plot record for the ICloneable contract. Arrays of element
' structures are rebuilt at the same bounds, and each element is copied through its own Clone.
' Integer arrays are duplicated with Array.Clone. Single nested structures go through their own
' Clone methods. Numbers, flags, strings and the remaining fields are assigned directly. Array
' fields that are Nothing in the source are left unassigned, so they stay Nothing in the copy.
Imports System.Drawing.Imaging

Namespace Charting
    Partial Module KMPlotHelpers

        ''' <summary>
        ''' The main classes to be saved for plot objects
        ''' </summary>
        ''' <remarks></remarks>
        Partial Friend Structure KMPlotType
            Implements ICloneable

            ''' <summary>
            ''' Returns the copy boxed as Object, so callers must CType the result back to
            ''' KMPlotType before using its fields.
            ''' </summary>
            Friend Function Clone() As Object Implements ICloneable.Clone
                ' A local structure starts with every field at its default value, so an array
                ' skipped by a Nothing check below stays Nothing instead of becoming an empty
                ' array.
                Dim copy As KMPlotType
                copy.Version = Version
                If Axis IsNot Nothing Then
                    ' ReDim takes the upper bound, not the length, so the copy gets the same size.
                    ' For example, a three-element Axis has upper bound 2, and ReDim copy.Axis(2)
                    ' makes indexes 0 to 2. An empty array has upper bound -1, which gives a
                    ' zero-length copy, and the loop then never runs.
                    Dim upper As Integer = Axis.GetUpperBound(0)
                    ReDim copy.Axis(upper)
                    For index As Integer = 0 To upper
                        ' Cloning each element, rather than copying the array reference, gives the
                        ' copy its own element values. CType unboxes the Object that Clone
                        ' returns.
                        copy.Axis(index) = CType(Axis(index).Clone(), ChartStructures.AxisParmsType)
                    Next
                End If
                ' Single nested members like Ex are copied through their own Clone
                ' implementations, so how deep the copy goes depends on those methods.
                copy.Ex = CType(Ex.Clone(), ChartStructures.DataLimitsType)
                If GridLine1 IsNot Nothing Then
                    Dim upper As Integer = GridLine1.GetUpperBound(0)
                    ReDim copy.GridLine1(upper)
                    For index As Integer = 0 To upper
                        ' GridLine1 and GridLine2 hold the same element type and are copied with
                        ' the same per-element pattern.
                        copy.GridLine1(index) = CType(GridLine1(index).Clone(), ChartStructures.Line1Type)
                    Next
                End If
                If GridLine2 IsNot Nothing Then
                    Dim upper As Integer = GridLine2.GetUpperBound(0)
                    ReDim copy.GridLine2(upper)
                    For index As Integer = 0 To upper
                        copy.GridLine2(index) = CType(GridLine2(index).Clone(), ChartStructures.Line1Type)
                    Next
                End If
                If Line IsNot Nothing Then
                    Dim upper As Integer = Line.GetUpperBound(0)
                    ReDim copy.Line(upper)
                    For index As Integer = 0 To upper
                        copy.Line(index) = CType(Line(index).Clone(), ChartStructures.ActiveLineStructure)
                    Next
                End If
                copy.Labs = CType(Labs.Clone(), ChartStructures.TitlesStructure)
                copy.Legend = CType(Legend.Clone(), ChartStructures.LegendType)
                copy.Meta = CType(Meta.Clone(), ChartStructures.MetaType)
                ' Plain assignment is enough for value fields and strings, because strings are
                ' immutable.
                copy.MF = MF
                copy.MFName = MFName
                copy.NumItems = NumItems
                copy.NumLines = NumLines
                copy.NumOrder = NumOrder
                copy.NumGroupLines = NumGroupLines
                copy.NumSymRefs = NumSymRefs
                If Order IsNot Nothing Then
                    ' Array.Clone makes a shallow copy. For Integer elements this already gives
                    ' fully independent values, so no per-element loop is needed.
                    copy.Order = CType(Order.Clone(), Integer())
                End If
                If SubOrderIndexes IsNot Nothing Then
                    copy.SubOrderIndexes = CType(SubOrderIndexes.Clone(), Integer())
                End If
                If SubOrder IsNot Nothing Then
                    copy.SubOrder = CType(SubOrder.Clone(), Integer())
                End If
                ' The plot data is copied through KMPlotDataType's own Clone.
                copy.PD = CType(PD.Clone(), KMPlotDataType)
                ' NumExtraLines is copied as a separate value. Nothing here checks that it matches
                ' the length of ExtraLines.
                copy.NumExtraLines = NumExtraLines
                If ExtraLines IsNot Nothing Then
                    Dim upper As Integer = ExtraLines.GetUpperBound(0)
                    ReDim copy.ExtraLines(upper)
                    For index As Integer = 0 To upper
                        copy.ExtraLines(index) = CType(ExtraLines(index).Clone(), ChartStructures.ExtraLineStructure)
                    Next
                End If
                If ExtraLineAddEnds IsNot Nothing Then
                    Dim upper As Integer = ExtraLineAddEnds.GetUpperBound(0)
                    ReDim copy.ExtraLineAddEnds(upper)
                    For index As Integer = 0 To upper
                        copy.ExtraLineAddEnds(index) = CType(ExtraLineAddEnds(index).Clone(), ChartStructures.LineAddEndsType)
                    Next
                End If
                ' ExtraSymbols, DataSymbols and CensorSymbols are all SymbolGroupsStructure
                ' values, and each is cloned separately.
                copy.ExtraSymbols = CType(ExtraSymbols.Clone(), ChartStructures.SymbolGroupsStructure)
                If PlotLines IsNot Nothing Then
                    Dim upper As Integer = PlotLines.GetUpperBound(0)
                    ReDim copy.PlotLines(upper)
                    For index As Integer = 0 To upper
                        copy.PlotLines(index) = CType(PlotLines(index).Clone(), ChartStructures.LinePlotLineType)
                    Next
                End If
                copy.DataSymbols = CType(DataSymbols.Clone(), ChartStructures.SymbolGroupsStructure)
                copy.CensorSymbols = CType(CensorSymbols.Clone(), ChartStructures.SymbolGroupsStructure)
                copy.DataSymShift = DataSymShift
                copy.CensorSymShift = CensorSymShift
                copy.LegendLineSymSource = LegendLineSymSource
                ' The censor tickmark, the reference-value lines and their labels each get their
                ' own Clone call.
                copy.CensorTick = CType(CensorTick.Clone(), ChartStructures.TickmarkStructure)
                copy.XRefValsLine = CType(XRefValsLine.Clone(), ChartStructures.Line1Type)
                copy.YRefValsLine = CType(YRefValsLine.Clone(), ChartStructures.Line1Type)
                copy.XRefValsLabs = CType(XRefValsLabs.Clone(), ChartStructures.RefValsStructure)
                copy.YRefValsLabs = CType(YRefValsLabs.Clone(), ChartStructures.RefValsStructure)
                copy.RefLineSingle = CType(RefLineSingle.Clone(), ChartStructures.Line1Type)
                copy.PlotType = PlotType
                copy.DataType = DataType
                copy.NumPlotLinesDisplayed = NumPlotLinesDisplayed
                copy.MaxDataIndex = MaxDataIndex
                copy.NumOrderDisplayed = NumOrderDisplayed
                copy.HasDataSyms = HasDataSyms
                copy.SmallDataSyms = SmallDataSyms
                copy.DataSymIndex = DataSymIndex
                copy.HasCensorSyms = HasCensorSyms
                copy.HasRefLines = HasRefLines
                copy.DataBounds = CType(DataBounds.Clone(), ChartStructures.DataLimitsType)
                copy.YNumFormat = YNumFormat
                copy.XNumFormat = XNumFormat
                copy.HasMainLineFill = HasMainLineFill
                copy.HasMainCI = HasMainCI
                copy.HasFitCI = HasFitCI
                copy.HasLegend = HasLegend
                copy.HasRefLineSingle = HasRefLineSingle
                copy.RefLineSingleValue = RefLineSingleValue
                copy.RefLineSingleTitle = RefLineSingleTitle
                copy.Has1Group = Has1Group
                copy.HasT2 = HasT2
                copy.RescaleExData = RescaleExData
                ' XDisplayIndexes is copied by plain assignment, without the Clone call used for
                ' Order and SubOrder.
                copy.XDisplayIndexes = XDisplayIndexes
                Return copy
            End Function
        End Structure

    End Module
End Namespace

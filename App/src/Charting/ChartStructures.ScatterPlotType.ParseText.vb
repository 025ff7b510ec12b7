' Rebuilds a scatter-plot structure's settings from one delimited text record, with one reader for
' the primary layout and one for the secondary. Each reader splits the record into a string array
' through LineParser.ParseFields, using a key from ReportSettings. A running index then walks the
' fields in a fixed order and hands each one to the matching member's own parser, so field order
' is the format itself. Both readers reset arrays and sub-objects first. On a short record or an
' out-of-range list count they call ApplyPlotSubType and return, keeping whatever was read up to
' that point.
Imports BRAVATRO.Enums

Namespace Charting
Partial Friend Module ChartStructures

    Partial Public Structure ScatterPlotType : Implements ICloneable

        ''' <summary>
        ''' Reads the primary layout. This layout differs from the secondary one in two ways: it has
        ''' four data-label fields after the axes, and it ends with the Line45 group.
        ''' </summary>
        Friend Sub ParseTextPrimary(ByVal text As String)
            ' DIVX starts as a one-element array. ParseFields fills it and returns a count.
            ' Reading begins at index 1, so element 0 is never consumed as a field here.
            Dim DIVX() As String = {StringTable2.GetText(2624)}
            Dim NRead As Int32 = LineParser.ParseFields(text, ReportSettings.PrimaryParseKey, DIVX)
            ' A count of ten or fewer leaves every member as it was. Only ApplyPlotSubType runs,
            ' using the PlotSubType already held.
            If NRead <= 10 Then
                'only initial values in array, stop reading
                ApplyPlotSubType(CInt(PlotSubType))
                Return
            End If
            ' Every read below increments i before using it, so the first field read is DIVX(1),
            ' and i always points at the last field consumed.
            Dim i As Int32 = 0


            ' The reset happens only after the count check. ReDim without Preserve gives new
            ' default-filled arrays: four elements (0 to 3) for bars, lines and ticks, and two for
            ' each grid line. A record that stops part-way therefore leaves these arrays at their
            ' defaults rather than at values from an earlier load.
            ChartHelpers.InitializeAxes(3, Axis)
            ReDim GridLine1(1), GridLine2(1)
            Legend.Initialize()
            Labs.InitializeVariables()
            PlotData.Initialize()
            ReDim DataBar(3), DataLine(3), DataTick(3)
            Meta.Initialize()

            i += 1 : Version = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : NumItems = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : NumLines = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : NumPaintListBoxOrder = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : NumSyms = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : NumSymRefs = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : NoIntercept = CInt(ColorConversion.ToDouble2(DIVX(i)))
            ' The axes are stored in the order 2, 3, 0, 1, so an axis's array index is not its
            ' position in the record.
            i += 1 : Axis(2).ParseFromString(DIVX(i))
            i += 1 : Axis(3).ParseFromString(DIVX(i))
            i += 1 : Axis(0).ParseFromString(DIVX(i))
            i += 1 : Axis(1).ParseFromString(DIVX(i))
            i += 1 : DataLabel.ParseFromString(DIVX(i))
            i += 1 : DataLabelPosition = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : DataLabelOverrideColor = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : DataLabelOverrideSize = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : BorderBoxHort.ParseFields(DIVX(i))
            i += 1 : BorderBoxVert.ParseFields(DIVX(i))
            i += 1 : BorderDotHort.Parse(DIVX(i))
            i += 1 : BorderDotVert.Parse(DIVX(i))
            i += 1 : BorderDTraceHort.LoadFromString(DIVX(i))
            i += 1 : BorderDTraceVert.LoadFromString(DIVX(i))
            i += 1 : BorderHistoHort.LoadFromString(DIVX(i))
            i += 1 : BorderHistoVert.LoadFromString(DIVX(i))
            ' Each border order takes four consecutive fields, eight fields for both directions.
            ReDim BorderOrderHort(3)
            For Idx As Int32 = 0 To 3
                i += 1 : BorderOrderHort(Idx) = CInt(ColorConversion.ToDouble2(DIVX(i)))
            Next
            ReDim BorderOrderVert(3)
            For Idx As Int32 = 0 To 3
                i += 1 : BorderOrderVert(Idx) = CInt(ColorConversion.ToDouble2(DIVX(i)))
            Next
            i += 1 : DataBar(0).ParseFields(DIVX(i))
            i += 1 : DataBar(1).ParseFields(DIVX(i))
            i += 1 : DataBar(2).ParseFields(DIVX(i))
            i += 1 : DataBar(3).ParseFields(DIVX(i))
            i += 1 : DataTick(0).ParseTickmark(DIVX(i))
            i += 1 : DataTick(1).ParseTickmark(DIVX(i))
            i += 1 : DataTick(2).ParseTickmark(DIVX(i))
            i += 1 : DataTick(3).ParseTickmark(DIVX(i))
            ' NumLines may be at most the number of fields left after i. For example, with an
            ' upper bound of 100 and i at 50, a value of 50 passes and reads fields 51 to 100. A
            ' value of -1 makes Line an empty array and the loop runs zero times.
            If NumLines < -1 OrElse NumLines > DIVX.GetUpperBound(0) - i Then
                ApplyPlotSubType(CInt(PlotSubType))
                Return
            End If
            ' Line is filled from index 1, so element 0 is allocated but stays at its default
            ' value.
            ReDim Line(NumLines)
            For Idx As Int32 = 1 To NumLines
                i += 1 : Line(Idx).ParseFromString(DIVX(i))
            Next
            i += 1 : GridLine1(0).Parse(DIVX(i))
            i += 1 : GridLine1(1).Parse(DIVX(i))
            i += 1 : GridLine2(0).Parse(DIVX(i))
            i += 1 : GridLine2(1).Parse(DIVX(i))
            i += 1 : Labs.ParseFourTitles(DIVX(i))
            ' Legend was reset with no arguments during the reset above. Here it is set up again
            ' from its own field.
            i += 1 : Legend.Initialize(3, DIVX(i), 17)
            i += 1 : Meta.Parse(DIVX(i))
            ' This list reads NumPaintListBoxOrder + 1 fields (indices 0 to N), so the test uses
            ' >= instead of >. For example, with an upper bound of 100 and i at 70, N = 29 passes
            ' and reads fields 71 to 100.
            If NumPaintListBoxOrder < -1 OrElse NumPaintListBoxOrder >= DIVX.GetUpperBound(0) - i Then
                ApplyPlotSubType(CInt(PlotSubType))
                Return
            End If
            ReDim PaintListBoxOrder(NumPaintListBoxOrder)
            For Idx As Int32 = 0 To NumPaintListBoxOrder
                i += 1 : PaintListBoxOrder(Idx) = CInt(ColorConversion.ToDouble2(DIVX(i)))
            Next
            ' From here on, field positions depend on both NumLines and NumPaintListBoxOrder,
            ' because each variable-length list shifts every field after it.
            i += 1 : PlotData.ParseText(DIVX(i))
            i += 1 : ConfidenceIndividual.Parse(DIVX(i))
            i += 1 : CLMean.Parse(DIVX(i))
            i += 1 : ConBand.Parse(DIVX(i))
            i += 1 : ConnLine.Parse(DIVX(i))
            i += 1 : DataLine(0).Parse(DIVX(i))
            i += 1 : DataLine(1).Parse(DIVX(i))
            i += 1 : DataLine(2).Parse(DIVX(i))
            i += 1 : DataLine(3).Parse(DIVX(i))
            i += 1 : RegLine.Parse(DIVX(i))
            i += 1 : LinRegXY.Parse(DIVX(i))
            i += 1 : Loess.Parse(DIVX(i))
            i += 1 : MeanLineHort.Parse(DIVX(i))
            i += 1 : MeanLineVert.Parse(DIVX(i))
            i += 1 : MedSmooth.Parse(DIVX(i))
            i += 1 : OrthReg.Parse(DIVX(i))
            i += 1 : Poly.Parse(DIVX(i))
            i += 1 : ProbEllipse.Parse(DIVX(i))
            i += 1 : ResidLine.Parse(DIVX(i))
            i += 1 : RobRegM.Parse(DIVX(i))
            i += 1 : RobRegQ.Parse(DIVX(i))
            i += 1 : Spline.Parse(DIVX(i))
            ' The fill settings follow the line and curve settings, one field per fill.
            i += 1 : CLIndFill.ParseText(DIVX(i))
            i += 1 : CLMeanFill.ParseText(DIVX(i))
            i += 1 : ConBandFill.ParseText(DIVX(i))
            i += 1 : ProbEllipseFill.ParseText(DIVX(i))
            i += 1 : RegFill.ParseText(DIVX(i))
            i += 1 : PolyFill.ParseText(DIVX(i))
            i += 1 : LoessFill.ParseText(DIVX(i))
            i += 1 : SplineFill.ParseText(DIVX(i))
            i += 1 : MedSmoothFill.ParseText(DIVX(i))
            i += 1 : ConnFill.ParseText(DIVX(i))
            i += 1 : SunFlower.Deserialize(DIVX(i))
            i += 1 : Symbols.Deserialize(DIVX(i))
            i += 1 : ExtraSymbols.Deserialize(DIVX(i))
            ' The two factors are kept as Double with no CInt rounding, unlike the other numeric
            ' fields.
            i += 1 : Xfactor = ColorConversion.ToDouble2(DIVX(i))
            i += 1 : Yfactor = ColorConversion.ToDouble2(DIVX(i))
            i += 1 : DataLimits.Parse(DIVX(i))
            ' The Line45 group and its three integer settings appear only in the primary layout.
            i += 1 : Line45.Parse(DIVX(i))
            i += 1 : Line45Fill.ParseText(DIVX(i))
            i += 1 : Line45FillActive = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : Line45FillDirection = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : Line45FillTransparency = CInt(ColorConversion.ToDouble2(DIVX(i)))

        End Sub
        ''' <summary>
        ''' Reads the secondary layout using SecondaryParseKey. It follows the same early-exit rules
        ''' and reset steps as ParseTextPrimary.
        ''' </summary>
        Friend Sub ParseTextSecondary(ByVal text As String)
            Dim DIVX() As String = {StringTable2.GetText(2624)}
            Dim NRead As Int32 = LineParser.ParseFields(text, ReportSettings.SecondaryParseKey, DIVX)
            ' As in the primary reader, ten or fewer fields count as an empty record, and only
            ' ApplyPlotSubType runs.
            If NRead <= 10 Then
                'only initial values in array, stop reading
                ApplyPlotSubType(CInt(PlotSubType))
                Return
            End If
            Dim i As Int32 = 0


            ChartHelpers.InitializeAxes(3, Axis)
            ReDim GridLine1(1), GridLine2(1)
            Legend.Initialize()
            Labs.InitializeVariables()
            PlotData.Initialize()
            ReDim DataBar(3), DataLine(3), DataTick(3)
            Meta.Initialize()

            i += 1 : Version = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : NumItems = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : NumLines = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : NumPaintListBoxOrder = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : NumSyms = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : NumSymRefs = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : NoIntercept = CInt(ColorConversion.ToDouble2(DIVX(i)))
            i += 1 : Axis(2).ParseFromString(DIVX(i))
            i += 1 : Axis(3).ParseFromString(DIVX(i))
            i += 1 : Axis(0).ParseFromString(DIVX(i))
            i += 1 : Axis(1).ParseFromString(DIVX(i))
            ' The secondary layout has no data-label fields, so the borders come straight after
            ' the axes. Every later fixed field sits four positions earlier than in the primary
            ' layout.
            i += 1 : BorderBoxHort.ParseFields(DIVX(i))
            i += 1 : BorderBoxVert.ParseFields(DIVX(i))
            i += 1 : BorderDotHort.Parse(DIVX(i))
            i += 1 : BorderDotVert.Parse(DIVX(i))
            i += 1 : BorderDTraceHort.LoadFromString(DIVX(i))
            i += 1 : BorderDTraceVert.LoadFromString(DIVX(i))
            i += 1 : BorderHistoHort.LoadFromString(DIVX(i))
            i += 1 : BorderHistoVert.LoadFromString(DIVX(i))
            ReDim BorderOrderHort(3)
            For Idx As Int32 = 0 To 3
                i += 1 : BorderOrderHort(Idx) = CInt(ColorConversion.ToDouble2(DIVX(i)))
            Next
            ReDim BorderOrderVert(3)
            For Idx As Int32 = 0 To 3
                i += 1 : BorderOrderVert(Idx) = CInt(ColorConversion.ToDouble2(DIVX(i)))
            Next
            i += 1 : DataBar(0).ParseFields(DIVX(i))
            i += 1 : DataBar(1).ParseFields(DIVX(i))
            i += 1 : DataBar(2).ParseFields(DIVX(i))
            i += 1 : DataBar(3).ParseFields(DIVX(i))
            i += 1 : DataTick(0).ParseTickmark(DIVX(i))
            i += 1 : DataTick(1).ParseTickmark(DIVX(i))
            i += 1 : DataTick(2).ParseTickmark(DIVX(i))
            i += 1 : DataTick(3).ParseTickmark(DIVX(i))
            ' This is the same remaining-field bound on NumLines as in the primary reader. It is
            ' checked against this record's own upper bound.
            If NumLines < -1 OrElse NumLines > DIVX.GetUpperBound(0) - i Then
                ApplyPlotSubType(CInt(PlotSubType))
                Return
            End If
            ReDim Line(NumLines)
            For Idx As Int32 = 1 To NumLines
                i += 1 : Line(Idx).ParseFromString(DIVX(i))
            Next
            i += 1 : GridLine1(0).Parse(DIVX(i))
            i += 1 : GridLine1(1).Parse(DIVX(i))
            i += 1 : GridLine2(0).Parse(DIVX(i))
            i += 1 : GridLine2(1).Parse(DIVX(i))
            i += 1 : Labs.ParseFourTitles(DIVX(i))
            i += 1 : Legend.Initialize(3, DIVX(i), 17)
            i += 1 : Meta.Parse(DIVX(i))
            ' NumPaintListBoxOrder + 1 entries are read here, so the value must be strictly below
            ' the count of fields left.
            If NumPaintListBoxOrder < -1 OrElse NumPaintListBoxOrder >= DIVX.GetUpperBound(0) - i Then
                ApplyPlotSubType(CInt(PlotSubType))
                Return
            End If
            ReDim PaintListBoxOrder(NumPaintListBoxOrder)
            For Idx As Int32 = 0 To NumPaintListBoxOrder
                i += 1 : PaintListBoxOrder(Idx) = CInt(ColorConversion.ToDouble2(DIVX(i)))
            Next
            i += 1 : PlotData.ParseText(DIVX(i))
            i += 1 : ConfidenceIndividual.Parse(DIVX(i))
            i += 1 : CLMean.Parse(DIVX(i))
            i += 1 : ConBand.Parse(DIVX(i))
            i += 1 : ConnLine.Parse(DIVX(i))
            i += 1 : DataLine(0).Parse(DIVX(i))
            i += 1 : DataLine(1).Parse(DIVX(i))
            i += 1 : DataLine(2).Parse(DIVX(i))
            i += 1 : DataLine(3).Parse(DIVX(i))
            i += 1 : RegLine.Parse(DIVX(i))
            i += 1 : LinRegXY.Parse(DIVX(i))
            i += 1 : Loess.Parse(DIVX(i))
            i += 1 : MeanLineHort.Parse(DIVX(i))
            i += 1 : MeanLineVert.Parse(DIVX(i))
            i += 1 : MedSmooth.Parse(DIVX(i))
            i += 1 : OrthReg.Parse(DIVX(i))
            i += 1 : Poly.Parse(DIVX(i))
            i += 1 : ProbEllipse.Parse(DIVX(i))
            i += 1 : ResidLine.Parse(DIVX(i))
            i += 1 : RobRegM.Parse(DIVX(i))
            i += 1 : RobRegQ.Parse(DIVX(i))
            i += 1 : Spline.Parse(DIVX(i))
            i += 1 : CLIndFill.ParseText(DIVX(i))
            i += 1 : CLMeanFill.ParseText(DIVX(i))
            i += 1 : ConBandFill.ParseText(DIVX(i))
            i += 1 : ProbEllipseFill.ParseText(DIVX(i))
            i += 1 : RegFill.ParseText(DIVX(i))
            i += 1 : PolyFill.ParseText(DIVX(i))
            i += 1 : LoessFill.ParseText(DIVX(i))
            i += 1 : SplineFill.ParseText(DIVX(i))
            i += 1 : MedSmoothFill.ParseText(DIVX(i))
            i += 1 : ConnFill.ParseText(DIVX(i))
            i += 1 : SunFlower.Deserialize(DIVX(i))
            i += 1 : Symbols.Deserialize(DIVX(i))
            i += 1 : ExtraSymbols.Deserialize(DIVX(i))
            i += 1 : Xfactor = ColorConversion.ToDouble2(DIVX(i))
            i += 1 : Yfactor = ColorConversion.ToDouble2(DIVX(i))
            ' DataLimits is the last field of the secondary layout, so Line45 and its fill
            ' settings are not touched by this reader.
            i += 1 : DataLimits.Parse(DIVX(i))

        End Sub
    End Structure

End Module
End Namespace

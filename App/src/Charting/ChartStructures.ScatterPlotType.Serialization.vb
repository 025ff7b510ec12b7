Namespace Charting
Partial Module ChartStructures
Partial Public Structure ScatterPlotType
    Implements ICloneable
    '------------------------------------------------------------------------------------------------------------------------------
    Public Version As Integer
    ''' <summary>
    ''' In the text record the four axes are stored in the order 2, 3, 0, 1, not by index, and both
    ''' methods must keep that order.
    ''' </summary>
    Public Axis() As AxisParmsType   '0-3
    '
    Public BorderBoxHort As BorderBoxPlotType
    Public BorderBoxVert As BorderBoxPlotType
    Public BorderDotHort As BorderDotPlotType
    Public BorderDotVert As BorderDotPlotType
    Public BorderDTraceHort As BorderDTraceType
    Public BorderDTraceVert As BorderDTraceType
    Public BorderHistoHort As BorderHistoType
    Public BorderHistoVert As BorderHistoType
    ''' <summary>
    ''' Always four entries after a full Deserialize. Serialize writes indexes 0 to 3 without
    ''' checking the length.
    ''' </summary>
    Public BorderOrderHort() As Integer
    Public BorderOrderVert() As Integer
    Public ConfidenceIndividual As LineType        'individual control limits line
    Public CLIndFill As FillGroupsStructure
    '
    Public CLMean As LineType       'mean control limits line
    Public CLMeanFill As FillGroupsStructure
    '
    Public ConBand As LineType      'confidence band line
    Public ConBandFill As FillGroupsStructure
    '
    Public ConnLine As LineType     'connection line used in scatterplot connections
    Public ConnFill As FillGroupsStructure
    '
    Public DataBar() As BarType  '4 sets
    Public DataLine() As LineType   'data series lines 0-3
    Public DataTick() As TickmarkStructure
    Public DataLimits As DataLimitsType
    '
    Public ExtraSymbols As SymbolGroupsStructure
    Public GridLine1() As Line1Type   '0-1
    Public GridLine2() As Line1Type   '0-1
    '
    Public Line() As ActiveLineStructure
    Public Line45 As Line1Type
    Public Line45Fill As FillStructure
    Public Line45FillActive As Integer
    Public Line45FillTransparency As Integer
    Public Line45FillDirection As Integer
    Public LinRegXY As LineType
    Public Labs As TitlesStructure
    Public Legend As LegendType
    Public Loess As LineType
    Public LoessFill As FillGroupsStructure
    '
    Public MeanLineHort As LineType
    Public MeanLineVert As LineType
    Public MedSmooth As LineType
    Public MedSmoothFill As FillGroupsStructure
    Public Meta As MetaType
    Public NoIntercept As Integer
    ''' <summary>
    ''' NumItems, NumSyms, NumSymRefs and NoIntercept are only read and written back here. Nothing
    ''' in this file uses their values.
    ''' </summary>
    Public NumItems As Integer
    ''' <summary>
    ''' Upper bound of Line. Deserialize sizes Line to NumLines + 1 slots and fills only 1 to
    ''' NumLines, so slot 0 is never read or written by this file.
    ''' </summary>
    Public NumLines As Integer
    ''' <summary>
    ''' Inclusive upper bound of PaintListBoxOrder. Unlike NumLines, slot 0 is used, so the section
    ''' holds NumPaintListBoxOrder + 1 fields.
    ''' </summary>
    Public NumPaintListBoxOrder As Integer
    Public NumSyms As Integer
    Public NumSymRefs As Integer
    '
    Public OrthReg As LineType
    '
    Public PaintListBoxOrder() As Integer
    Public PlotData As PlotDataType
    Public Poly As LineType
    Public PolyFill As FillGroupsStructure
    Public ProbEllipse As LineType
    Public ProbEllipseFill As FillGroupsStructure
    '
    Public RegLine As LineType
    Public RegFill As FillGroupsStructure
    Public ResidLine As LineType
    Public RobRegM As LineType
    Public RobRegQ As LineType
    '
    Public Spline As LineType
    Public SplineFill As FillGroupsStructure
    Public SunFlower As SunFlowerStructure
    Public Symbols As SymbolGroupsStructure
    '
    'Data Label controls
    Public DataLabel As TextLineStructure
    Public DataLabelPosition As Integer
    Public DataLabelOverrideColor As Integer
    Public DataLabelOverrideSize As Integer
    '
    Public YErrBar As ScatErrorBarStructure
    Public XErrBar As ScatErrorBarStructure
    Public RawDataSymbols As SymbolGroupsStructure
    Public Xfactor As Double
    Public Yfactor As Double
    ''' <summary>
    ''' Never written by Serialize or read from the record. Deserialize only passes it to
    ''' ApplyPlotSubType2 when the input is too short.
    ''' </summary>
    Public PlotSubType As BRAVATRO.Enums._PlotSubType

    ''' <summary>
    ''' Restores every field from text produced by Serialize, advancing one field per value in the
    ''' order Serialize wrote them.
    ''' </summary>
    Friend Sub Deserialize(ByVal d As String)
        ' e starts as a one-element array and is handed to ParseFields, which fills it. The
        ' returned count, not e's length, decides which path runs.
        Dim e() As String = New String() {ResourceStrings.GetString(2624)}
        Dim f As Integer
        Dim i As Integer
        Dim j As Integer
        Dim m As Integer
        '
        f = LineParser.ParseFields(d, Tolerances.Separator, e)
        ' With 10 or fewer fields the record is treated as unusable. ApplyPlotSubType2 runs and
        ' every other field keeps its current value. None of the arrays below are resized on this
        ' path.
        If f <= 10 Then
            Call ApplyPlotSubType2(PlotSubType)
            Exit Sub
        End If

        ' m is incremented before each read, so the first field consumed is e(1) and e(0) is never
        ' read.
        m = 0
        ' Arrays are sized and the nested structures reset before any field is read. The per-index
        ' parse calls below assume these slots exist, and the resets ensure no leftovers from
        ' earlier contents survive.
        ChartHelpers.ResizeArray(3, Axis)
        ReDim GridLine1(1)
        ReDim GridLine2(1)
        Legend.SetDefaults()
        Labs.SetDefaults()
        PlotData.SetDefaults()
        ReDim DataBar(3)
        ReDim DataLine(3)
        ReDim DataTick(3)
        Meta.SetDefaults()
        '
        m += 1  'Version
        Version = ColorConversion.ToDouble2(e(m))
        '
        m += 1  'NumItems
        NumItems = ColorConversion.ToDouble2(e(m))
        '
        m += 1  'NumLines
        NumLines = ColorConversion.ToDouble2(e(m))
        '
        m += 1  'NumPaintListBoxOrder
        NumPaintListBoxOrder = ColorConversion.ToDouble2(e(m))
        '
        m += 1  'NumSyms
        NumSyms = ColorConversion.ToDouble2(e(m))
        '
        m += 1  'NumSymRefs
        NumSymRefs = ColorConversion.ToDouble2(e(m))
        '
        m += 1  'NoIntercept
        NoIntercept = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        ' Axis 2 comes first, matching the 2, 3, 0, 1 order that Serialize writes.
        Axis(2).ParseFromString(e(m))
        '
        m += 1
        Axis(3).ParseFromString(e(m))
        '
        m += 1
        Axis(0).ParseFromString(e(m))
        '
        m += 1
        Axis(1).ParseFromString(e(m))
        '
        m += 1
        DataLabel.ParseFromString(e(m))
        '
        m += 1
        DataLabelPosition = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        DataLabelOverrideColor = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        DataLabelOverrideSize = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        BorderBoxHort.ParseFields(e(m))
        '
        m += 1
        BorderBoxVert.ParseFields(e(m))
        '
        m += 1
        BorderDotHort.Parse(e(m))
        '
        m += 1
        BorderDotVert.Parse(e(m))
        '
        m += 1
        BorderDTraceHort.LoadFromString(e(m))
        '
        m += 1
        BorderDTraceVert.LoadFromString(e(m))
        '
        m += 1
        BorderHistoHort.LoadFromString(e(m))
        '
        m += 1
        BorderHistoVert.LoadFromString(e(m))
        '
        ReDim BorderOrderHort(3)
        For i = 0 To 3
            m += 1
            BorderOrderHort(i) = ColorConversion.ToDouble2(e(m))
        Next i

        ReDim BorderOrderVert(3)
        For i = 0 To 3
            m += 1
            BorderOrderVert(i) = ColorConversion.ToDouble2(e(m))
        Next i

        '
        m += 1
        DataBar(0).ParseFields(e(m))
        '
        m += 1
        DataBar(1).ParseFields(e(m))
        '
        m += 1
        DataBar(2).ParseFields(e(m))
        '
        m += 1
        DataBar(3).ParseFields(e(m))
        '
        m += 1
        DataTick(0).ParseTickmark(e(m))
        '
        m += 1
        DataTick(1).ParseTickmark(e(m))
        '
        m += 1
        DataTick(2).ParseTickmark(e(m))
        '
        m += 1
        DataTick(3).ParseTickmark(e(m))
        '
        ReDim Line(NumLines)
        For i = 1 To NumLines
            m += 1
            Line(i).ParseFromString(e(m))
        Next i
        '
        m += 1
        GridLine1(0).Parse(e(m))
        '
        m += 1
        GridLine1(1).Parse(e(m))
        '
        m += 1
        GridLine2(0).Parse(e(m))
        '
        m += 1
        GridLine2(1).Parse(e(m))
        '
        m += 1
        Labs.ParseFourTitles(e(m))
        '
        m += 1
        ' The literal arguments go to Legend.Initialize unchanged. Only the middle argument comes
        ' from the record.
        Legend.Initialize(3, e(m), 17)
        '
        m += 1
        Meta.Parse(e(m))
        '
        ReDim PaintListBoxOrder(NumPaintListBoxOrder)
        For j = 0 To NumPaintListBoxOrder
            m += 1
            PaintListBoxOrder(j) = ColorConversion.ToDouble2(e(m))
        Next j
        '
        m += 1
        PlotData.Parse(e(m))
        '
        m += 1
        ConfidenceIndividual.Parse(e(m))
        '
        m += 1
        CLMean.Parse(e(m))
        '
        m += 1
        ConBand.Parse(e(m))
        '
        m += 1
        ConnLine.Parse(e(m))
        '
        m += 1
        DataLine(0).Parse(e(m))
        m += 1
        DataLine(1).Parse(e(m))
        m += 1
        DataLine(2).Parse(e(m))
        m += 1
        DataLine(3).Parse(e(m))
        '
        m += 1
        RegLine.Parse(e(m))
        '
        m += 1
        LinRegXY.Parse(e(m))
        '
        m += 1
        Loess.Parse(e(m))
        '
        m += 1
        MeanLineHort.Parse(e(m))
        '
        m += 1
        MeanLineVert.Parse(e(m))
        '
        m += 1
        MedSmooth.Parse(e(m))
        '
        m += 1
        OrthReg.Parse(e(m))
        '
        m += 1
        Poly.Parse(e(m))
        '
        m += 1
        ProbEllipse.Parse(e(m))
        '
        m += 1
        ResidLine.Parse(e(m))
        '
        m += 1
        RobRegM.Parse(e(m))
        '
        m += 1
        RobRegQ.Parse(e(m))
        '
        m += 1
        Spline.Parse(e(m))
        '
        m += 1
        ' The ten fill groups follow the line styles in a fixed order of their own, which differs
        ' from the order the lines themselves were read.
        CLIndFill.ParseText(e(m))
        '
        m += 1
        CLMeanFill.ParseText(e(m))
        '
        m += 1
        ConBandFill.ParseText(e(m))
        '
        m += 1
        ProbEllipseFill.ParseText(e(m))
        '
        m += 1
        RegFill.ParseText(e(m))
        '
        m += 1
        PolyFill.ParseText(e(m))
        '
        m += 1
        LoessFill.ParseText(e(m))
        '
        m += 1
        SplineFill.ParseText(e(m))
        '
        m += 1
        MedSmoothFill.ParseText(e(m))
        '
        m += 1
        ConnFill.ParseText(e(m))
        '
        m += 1
        SunFlower.Deserialize(e(m))
        '
        m += 1
        Symbols.Deserialize(e(m))
        '
        m += 1
        ExtraSymbols.Deserialize(e(m))
        '
        '
        m += 1
        ' Past the two variable sections, field positions shift with both counts. In total the
        ' reads end at e(120 + NumLines + NumPaintListBoxOrder + 1). Example: NumLines = 2 and
        ' NumPaintListBoxOrder = 3 give a last field at e(126).
        Xfactor = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        Yfactor = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        DataLimits.Parse(e(m))
        '
        m += 1
        Line45.Parse(e(m))
        '
        m += 1
        Line45Fill.Parse(e(m))
        '
        m += 1
        ' The three Line45 fill integers are read as Active, Direction, Transparency, which is not
        ' their declaration order. Serialize uses the same read order.
        Line45FillActive = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        Line45FillDirection = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        Line45FillTransparency = ColorConversion.ToDouble2(e(m))
        '
        '======= YERRBAR START ==============================================================
        m += 1
        YErrBar.Version = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        YErrBar.Active = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        YErrBar.ShowErrorBars = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        YErrBar.CenterType = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        YErrBar.RawDataLoc = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        YErrBar.ErrorBarType = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        YErrBar.ErrorBarTypeMedian = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        YErrBar.Multiplier = e(m)
        '
        m += 1
        YErrBar.CILevel = e(m)
        '
        m += 1
        YErrBar.PercentileLow = e(m)
        '
        m += 1
        YErrBar.PercentileHigh = e(m)
        '
        m += 1
        ' The error-bar line style is a nested record inside the group, sitting between the
        ' percentile fields and Direction.
        YErrBar.Line.Parse(e(m))
        '
        m += 1
        YErrBar.Direction = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        YErrBar.ShowCrossBars = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        YErrBar.CrossbarPercentWidth = ColorConversion.ToDouble2(e(m))
        '
        '=========== XERRBAR START =========================================================
        m += 1
        XErrBar.Version = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        XErrBar.Active = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        XErrBar.ShowErrorBars = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        XErrBar.CenterType = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        XErrBar.RawDataLoc = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        XErrBar.ErrorBarType = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        XErrBar.ErrorBarTypeMedian = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        XErrBar.Multiplier = e(m)
        '
        m += 1
        XErrBar.CILevel = e(m)
        '
        m += 1
        XErrBar.PercentileLow = e(m)
        '
        m += 1
        XErrBar.PercentileHigh = e(m)
        '
        m += 1
        XErrBar.Line.Parse(e(m))
        '
        m += 1
        XErrBar.Direction = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        XErrBar.ShowCrossBars = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        XErrBar.CrossbarPercentWidth = ColorConversion.ToDouble2(e(m))
        '
        m += 1
        ' RawDataSymbols is the final field. Any extra trailing fields are ignored because nothing
        ' reads past it.
        RawDataSymbols.Deserialize(e(m))
        '
    End Sub

    ''' <summary>
    ''' Builds the record that Deserialize reads, using the same field order. Axis,
    ''' BorderOrderHort/Vert, DataBar, DataTick, Line, GridLine1/2, DataLine and PaintListBoxOrder
    ''' must already be allocated, as a full Deserialize leaves them.
    ''' </summary>
    Friend Function Serialize() As String
        Dim e As String
        Dim f As String
        Dim i As Integer

        i = 0
        e = Tolerances.Separator
        ' Version is written with no leading separator, and every later piece is prefixed by e.
        ' The result therefore starts with a value, not a separator.
        f = Version.ToString
        f = f & e & NumItems.ToString
        f = f & e & NumLines.ToString
        f = f & e & NumPaintListBoxOrder.ToString
        f = f & e & NumSyms.ToString
        f = f & e & NumSymRefs.ToString
        f = f & e & NoIntercept.ToString
        ' Same 2, 3, 0, 1 axis order that Deserialize expects.
        f = f & e & Axis(2).Serialize()
        f = f & e & Axis(3).Serialize()
        f = f & e & Axis(0).Serialize()
        f = f & e & Axis(1).Serialize()
        f = f & e & DataLabel.SerializeToString()
        f = f & e & DataLabelPosition.ToString
        f = f & e & DataLabelOverrideColor.ToString
        f = f & e & DataLabelOverrideSize.ToString
        f = f & e & BorderBoxHort.Serialize()
        f = f & e & BorderBoxVert.Serialize()
        f = f & e & BorderDotHort.Serialize()
        f = f & e & BorderDotVert.Serialize()
        f = f & e & BorderDTraceHort.Serialize()
        f = f & e & BorderDTraceVert.Serialize()
        f = f & e & BorderHistoHort.Serialize()
        f = f & e & BorderHistoVert.Serialize()
        For i = 0 To 3
            f = f & e & BorderOrderHort(i).ToString
        Next i
        For i = 0 To 3
            f = f & e & BorderOrderVert(i).ToString
        Next i
        f = f & e & DataBar(0).Serialize()
        f = f & e & DataBar(1).Serialize()
        f = f & e & DataBar(2).Serialize()
        f = f & e & DataBar(3).Serialize()
        f = f & e & DataTick(0).SerializeTickmark()
        f = f & e & DataTick(1).SerializeTickmark()
        f = f & e & DataTick(2).SerializeTickmark()
        f = f & e & DataTick(3).SerializeTickmark()
        ' Writes slots 1 to NumLines only, so Line needs at least NumLines + 1 slots and slot 0 is
        ' dropped.
        For i = 1 To NumLines
            f = f & e & Line(i).Serialize()
        Next i
        f = f & e & GridLine1(0).Serialize()
        f = f & e & GridLine1(1).Serialize()
        f = f & e & GridLine2(0).Serialize()
        f = f & e & GridLine2(1).Serialize()
        f = f & e & Labs.Serialize()
        f = f & e & Legend.Serialize()
        f = f & e & Meta.Serialize()
        ' Inclusive of index 0, writing NumPaintListBoxOrder + 1 values to match Deserialize's
        ' loop.
        For i = 0 To NumPaintListBoxOrder
            f = f & e & PaintListBoxOrder(i).ToString
        Next i

        f = f & e & PlotData.Serialize()
        '
        f = f & e & ConfidenceIndividual.Serialize()
        f = f & e & CLMean.Serialize()
        f = f & e & ConBand.Serialize()
        f = f & e & ConnLine.Serialize()
        f = f & e & DataLine(0).Serialize()
        f = f & e & DataLine(1).Serialize()
        f = f & e & DataLine(2).Serialize()
        f = f & e & DataLine(3).Serialize()
        f = f & e & RegLine.Serialize()
        f = f & e & LinRegXY.Serialize()
        f = f & e & Loess.Serialize()
        f = f & e & MeanLineHort.Serialize()
        f = f & e & MeanLineVert.Serialize()
        f = f & e & MedSmooth.Serialize()

        f = f & e & OrthReg.Serialize()
        f = f & e & Poly.Serialize()
        f = f & e & ProbEllipse.Serialize()
        f = f & e & ResidLine.Serialize()
        f = f & e & RobRegM.Serialize()
        f = f & e & RobRegQ.Serialize()
        f = f & e & Spline.Serialize()
        f = f & e & CLIndFill.Serialize()
        f = f & e & CLMeanFill.Serialize()
        f = f & e & ConBandFill.Serialize()
        f = f & e & ProbEllipseFill.Serialize()
        f = f & e & RegFill.Serialize()
        f = f & e & PolyFill.Serialize()
        f = f & e & LoessFill.Serialize()
        f = f & e & SplineFill.Serialize()
        f = f & e & MedSmoothFill.Serialize()
        f = f & e & ConnFill.Serialize()

        f = f & e & SunFlower.Serialize()
        f = f & e & Symbols.Serialize()
        f = f & e & ExtraSymbols.Serialize()
        f = f & e & Xfactor.ToString
        f = f & e & Yfactor.ToString
        '
        f = f & e & DataLimits.Serialize()
        f = f & e & Line45.Serialize()
        f = f & e & Line45Fill.Serialize()
        ' Written in the same Active, Direction, Transparency order that Deserialize reads.
        f = f & e & Line45FillActive.ToString
        f = f & e & Line45FillDirection.ToString
        f = f & e & Line45FillTransparency.ToString
        ' No e here, because ErrBarFields already begins its output with the separator. Y is
        ' written before X, matching Deserialize.
        f = f & ErrBarFields(YErrBar, e)
        f = f & ErrBarFields(XErrBar, e)
        ' Last field of the record, matching the final read in Deserialize.
        f = f & e & RawDataSymbols.Serialize()
        '
        Return f
    End Function

    ''' <summary>
    ''' Writes one error-bar group in the field order Deserialize reads it, each field prefixed by e.
    ''' </summary>
    Private Shared Function ErrBarFields(ByVal b As ScatErrorBarStructure, ByVal e As String) As String
        ' Produces exactly 15 separator-prefixed fields, the count Deserialize consumes per
        ' error-bar group.
        Return e & b.Version.ToString & e & b.Active.ToString & e & b.ShowErrorBars.ToString &
            e & b.CenterType.ToString & e & b.RawDataLoc.ToString & e & b.ErrorBarType.ToString &
            e & b.ErrorBarTypeMedian.ToString & e & b.Multiplier & e & b.CILevel &
            e & b.PercentileLow & e & b.PercentileHigh & e & b.Line.Serialize() &
            e & b.Direction.ToString & e & b.ShowCrossBars.ToString & e & b.CrossbarPercentWidth.ToString
    End Function

End Structure
End Module
End Namespace

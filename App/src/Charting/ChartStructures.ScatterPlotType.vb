' Holds the full set of settings for a scatter plot in ScatterPlotType and gives it a deep copy
' through ICloneable. It also declares two slimmer structures, BAPlotType and DRPlotType, that
' gather the same kinds of axis, legend, symbol and line settings for other plot kinds.
' ScatterPlotType.Clone builds a fresh structure and fills it field by field. Scalars and the
' string are assigned directly, nested settings and arrays of them go through each element's own
' Clone, and Integer arrays are copied with Array.Clone. Arrays that are Nothing stay Nothing in
' the copy. BAPlotType and DRPlotType define no Clone, so copying one by assignment leaves both
' copies sharing the same arrays.
Imports System
Namespace Charting
Partial Module ChartStructures

    Partial Structure ScatterPlotType
        Implements ICloneable 'DeepCopy

        ''' <summary>
        ''' Clone copies this field and each of the other Integer, Double and String fields declared
        ''' here directly, one to one.
        ''' </summary>
        Public Version As Integer
        Public PlotSubType As Integer
        Public NumItems As Integer
        Public NumLines As Integer
        Public NumSyms As Integer
        Public NumSymRefs As Integer
        Public NoIntercept As Integer
        Public Xfactor As Double
        Public Yfactor As Double
        Public NumPaintListBoxOrder As Integer
        ''' <summary>
        ''' Integer arrays such as this one, BorderOrderHort, BorderOrderVert and GroupCount are
        ''' copied with Array.Clone, which gives the copy its own storage because Integer elements
        ''' hold no references.
        ''' </summary>
        Public PaintListBoxOrder() As Integer
        ''' <summary>
        ''' Arrays of settings, such as Axis, DataBar, DataLine, DataTick, GridLine1, GridLine2,
        ''' Line, ExtraLines and ExtraLineAddEnds, are cloned element by element so that each
        ''' element's own Clone runs. Array.Clone alone would copy the elements bitwise and leave
        ''' any arrays or objects inside them shared.
        ''' </summary>
        Public Axis() As AxisParmsType
        Public BorderBoxHort As BorderBoxPlotType
        Public BorderBoxVert As BorderBoxPlotType
        Public BorderDotHort As BorderDotPlotType
        Public BorderDotVert As BorderDotPlotType
        Public BorderDTraceHort As BorderDTraceType
        Public BorderDTraceVert As BorderDTraceType
        Public BorderHistoHort As BorderHistoType
        Public BorderHistoVert As BorderHistoType
        Public BorderOrderHort() As Integer
        Public BorderOrderVert() As Integer
        Public ConfidenceIndividual As LineType
        Public CLIndFill As FillGroupsStructure
        Public CLMean As LineType
        Public CLMeanFill As FillGroupsStructure
        Public ConBand As LineType
        Public ConBandFill As FillGroupsStructure
        Public ConnLine As LineType
        Public ConnFill As FillGroupsStructure
        Public DataBar() As BarType
        Public DataLine() As LineType
        Public DataTick() As TickmarkStructure
        Public DataLimits As DataLimitsType
        Public DataLabel As TextLineStructure
        Public DataLabelPosition As Integer
        Public DataLabelOverrideColor As Integer
        Public DataLabelOverrideSize As Integer
        Public ExtraSymbols As SymbolGroupsStructure
        Public GridLine1() As Line1Type
        Public GridLine2() As Line1Type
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
        Public MeanLineHort As LineType
        Public MeanLineVert As LineType
        Public MedSmooth As LineType
        Public MedSmoothFill As FillGroupsStructure
        Public Meta As MetaType
        Public OrthReg As LineType
        Public PlotData As PlotDataType
        Public Poly As LineType
        Public PolyFill As FillGroupsStructure
        Public ProbEllipse As LineType
        Public ProbEllipseFill As FillGroupsStructure
        Public RegLine As LineType
        Public RegFill As FillGroupsStructure
        Public ResidLine As LineType
        Public RobRegM As LineType
        Public RobRegQ As LineType
        Public Spline As LineType
        Public SplineFill As FillGroupsStructure
        Public SunFlower As SunFlowerStructure
        Public Symbols As SymbolGroupsStructure
        Public RawDataSymbols As SymbolGroupsStructure
        Public XErrBar As ScatErrorBarStructure
        Public YErrBar As ScatErrorBarStructure
        Public ExtraLines() As ExtraLineStructure
        Public ExtraLineAddEnds() As LineAddEndsType
        ''' <summary>
        ''' Metafile is a reference type, so Clone hands the same Metafile object to the copy, and
        ''' disposing or drawing into it through one structure affects the other.
        ''' </summary>
        Public Metafile As System.Drawing.Imaging.Metafile
        ''' <summary>
        ''' Strings are immutable, so assigning the same reference in Clone is enough to keep the
        ''' two copies apart.
        ''' </summary>
        Public MFName As String
        Public NumExtraLines As Integer
        Public CurveFitFlag As Integer
        Public Alpha_In As Double
        Public AlphaFlag As Integer
        Public InputNoIntercept As Integer
        Public NoIntFlag As Integer
        Public GroupCount() As Integer

        ''' <summary>
        ''' Declared Friend, yet any caller can reach it through the ICloneable interface. It
        ''' returns the copy boxed as Object, so callers convert it back with CType to
        ''' ScatterPlotType.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            ' Snew starts as a default structure with every array field Nothing, and an array
            ' whose source is Nothing is simply never assigned below.
            Dim Snew As New ScatterPlotType
            Snew.Version = Version
            Dim kk, m, j, k, mk, i, j1, k1, ik, lk, ii, ii1, ik1, jj1, nn, kk1, jj2, nn1, mm1, ll, uu, uu1, kk2, ll1, jj As Integer
            ' A source array that is Nothing is left Nothing in the copy rather than turned into
            ' an empty array, so code that tests Is Nothing sees the same state in both.
            If Not Axis Is Nothing Then
                ' GetUpperBound returns the last index, so ReDim with it reproduces the same
                ' length. For example, three elements give uu = 2 and the loop copies indexes 0 to
                ' 2. An empty array gives -1, ReDim makes a zero-length array, and the loop runs
                ' zero times.
                uu = Axis.GetUpperBound(0)
                ReDim Snew.Axis(uu)
                For i = 0 To uu
                    Snew.Axis(i) = CType(Axis(i).Clone(), AxisParmsType)
                Next i
            End If
            ' Nested settings go through their own Clone rather than plain assignment. For a
            ' structure, assignment would share any arrays inside it, and for a class it would
            ' share the object itself.
            Snew.BorderBoxHort = CType(BorderBoxHort.Clone(), BorderBoxPlotType)
            Snew.BorderBoxVert = CType(BorderBoxVert.Clone(), BorderBoxPlotType)
            Snew.BorderDotHort = CType(BorderDotHort.Clone(), BorderDotPlotType)
            Snew.BorderDotVert = CType(BorderDotVert.Clone(), BorderDotPlotType)
            Snew.BorderDTraceHort = CType(BorderDTraceHort.Clone(), BorderDTraceType)
            Snew.BorderDTraceVert = CType(BorderDTraceVert.Clone(), BorderDTraceType)
            Snew.BorderHistoHort = CType(BorderHistoHort.Clone(), BorderHistoType)
            Snew.BorderHistoVert = CType(BorderHistoVert.Clone(), BorderHistoType)
            ' Both border-order arrays are checked for Nothing first because calling Clone on a
            ' null array reference throws a NullReferenceException.
            If Not BorderOrderHort Is Nothing Then Snew.BorderOrderHort = CType(BorderOrderHort.Clone(), Integer())
            If Not BorderOrderVert Is Nothing Then Snew.BorderOrderVert = CType(BorderOrderVert.Clone(), Integer())
            Snew.ConfidenceIndividual = CType(ConfidenceIndividual.Clone(), LineType)
            Snew.CLIndFill = CType(CLIndFill.Clone(), FillGroupsStructure)
            Snew.CLMean = CType(CLMean.Clone(), LineType)
            Snew.CLMeanFill = CType(CLMeanFill.Clone(), FillGroupsStructure)
            Snew.ConBand = CType(ConBand.Clone(), LineType)
            Snew.ConBandFill = CType(ConBandFill.Clone(), FillGroupsStructure)
            Snew.ConnLine = CType(ConnLine.Clone(), LineType)
            Snew.ConnFill = CType(ConnFill.Clone(), FillGroupsStructure)
            If Not DataBar Is Nothing Then
                k = DataBar.GetUpperBound(0)
                ReDim Snew.DataBar(k)
                For j = 0 To k
                    Snew.DataBar(j) = CType(DataBar(j).Clone(), BarType)
                Next j
            End If
            If Not DataLine Is Nothing Then
                mk = DataLine.GetUpperBound(0)
                ReDim Snew.DataLine(mk)
                For k1 = 0 To mk
                    Snew.DataLine(k1) = CType(DataLine(k1).Clone(), LineType)
                Next
            End If
            If Not DataTick Is Nothing Then
                kk1 = DataTick.GetUpperBound(0)
                ReDim Snew.DataTick(kk1)
                For jj1 = 0 To kk1
                    Snew.DataTick(jj1) = CType(DataTick(jj1).Clone(), TickmarkStructure)
                Next
            End If
            Snew.DataLimits = CType(DataLimits.Clone(), DataLimitsType)
            Snew.ExtraSymbols = CType(ExtraSymbols.Clone(), SymbolGroupsStructure)
            ' ExtraLines is sized from its own upper bound, not from NumExtraLines, so the copy
            ' keeps the array's full length whatever the count field holds.
            If Not ExtraLines Is Nothing Then
                jj2 = ExtraLines.GetUpperBound(0)
                ReDim Snew.ExtraLines(jj2)
                For mm1 = 0 To jj2
                    Snew.ExtraLines(mm1) = CType(ExtraLines(mm1).Clone(), ExtraLineStructure)
                Next
            End If
            If Not ExtraLineAddEnds Is Nothing Then
                uu1 = ExtraLineAddEnds.GetUpperBound(0)
                ReDim Snew.ExtraLineAddEnds(uu1)
                For kk2 = 0 To uu1
                    Snew.ExtraLineAddEnds(kk2) = CType(ExtraLineAddEnds(kk2).Clone(), LineAddEndsType)
                Next
            End If
            ' GridLine1 and GridLine2 reuse the counter i1, but each For statement resets it, so
            ' the two blocks do not affect each other.
            If Not GridLine1 Is Nothing Then
                nn = GridLine1.GetUpperBound(0)
                ReDim Snew.GridLine1(nn)
                For i1 = 0 To nn
                    Snew.GridLine1(i1) = CType(GridLine1(i1).Clone(), Line1Type)
                Next i1
            End If
            If Not GridLine2 Is Nothing Then
                ll = GridLine2.GetUpperBound(0)
                ReDim Snew.GridLine2(ll)
                For i1 = 0 To ll
                    Snew.GridLine2(i1) = CType(GridLine2(i1).Clone(), Line1Type)
                Next i1
            End If
            ' Line is sized from its own upper bound, independently of NumLines.
            If Not Line Is Nothing Then
                ll1 = Line.GetUpperBound(0)
                ReDim Snew.Line(ll1)
                For jj = 0 To ll1
                    Snew.Line(jj) = CType(Line(jj).Clone(), ActiveLineStructure)
                Next
            End If
            Snew.Line45 = CType(Line45.Clone(), Line1Type)
            Snew.Line45Fill = CType(Line45Fill.Clone(), FillStructure)
            Snew.Line45FillActive = Line45FillActive
            Snew.Line45FillTransparency = Line45FillTransparency
            Snew.Line45FillDirection = Line45FillDirection
            Snew.LinRegXY = CType(LinRegXY.Clone(), LineType)
            Snew.Labs = CType(Labs.Clone(), TitlesStructure)
            Snew.Legend = CType(Legend.Clone(), LegendType)
            Snew.Loess = CType(Loess.Clone(), LineType)
            Snew.LoessFill = CType(LoessFill.Clone(), FillGroupsStructure)
            Snew.MeanLineHort = CType(MeanLineHort.Clone(), LineType)
            Snew.MeanLineVert = CType(MeanLineVert.Clone(), LineType)
            Snew.MedSmooth = CType(MedSmooth.Clone(), LineType)
            Snew.MedSmoothFill = CType(MedSmoothFill.Clone(), FillGroupsStructure)
            Snew.Meta = CType(Meta.Clone(), MetaType)
            Snew.Metafile = Metafile
            Snew.MFName = MFName
            ' Count fields are copied as they stand, and Clone never checks them against the
            ' lengths of the arrays they describe.
            Snew.NumExtraLines = NumExtraLines
            Snew.NoIntercept = NoIntercept
            Snew.NumItems = NumItems
            Snew.NumLines = NumLines
            Snew.NumPaintListBoxOrder = NumPaintListBoxOrder
            Snew.NumSyms = NumSyms
            Snew.NumSymRefs = NumSymRefs
            Snew.OrthReg = CType(OrthReg.Clone(), LineType)
            ' PaintListBoxOrder is copied apart from NumPaintListBoxOrder, which was assigned
            ' separately a few steps earlier.
            If Not PaintListBoxOrder Is Nothing Then Snew.PaintListBoxOrder = CType(PaintListBoxOrder.Clone(), Integer())
            Snew.PlotData = CType(PlotData.Clone(), PlotDataType)
            Snew.Poly = CType(Poly.Clone(), LineType)
            Snew.PolyFill = CType(PolyFill.Clone(), FillGroupsStructure)
            Snew.ProbEllipse = CType(ProbEllipse.Clone(), LineType)
            Snew.ProbEllipseFill = CType(ProbEllipseFill.Clone(), FillGroupsStructure)
            Snew.RegLine = CType(RegLine.Clone(), LineType)
            Snew.RegFill = CType(RegFill.Clone(), FillGroupsStructure)
            Snew.ResidLine = CType(ResidLine.Clone(), LineType)
            Snew.RobRegM = CType(RobRegM.Clone(), LineType)
            Snew.RobRegQ = CType(RobRegQ.Clone(), LineType)
            Snew.Spline = CType(Spline.Clone(), LineType)
            Snew.SplineFill = CType(SplineFill.Clone(), FillGroupsStructure)
            Snew.SunFlower = CType(SunFlower.Clone(), SunFlowerStructure)
            Snew.Symbols = CType(Symbols.Clone(), SymbolGroupsStructure)
            Snew.DataLabel = CType(DataLabel.Clone(), TextLineStructure)
            Snew.DataLabelPosition = DataLabelPosition
            Snew.DataLabelOverrideColor = DataLabelOverrideColor
            Snew.DataLabelOverrideSize = DataLabelOverrideSize
            Snew.YErrBar = CType(YErrBar.Clone(), ScatErrorBarStructure)
            Snew.XErrBar = CType(XErrBar.Clone(), ScatErrorBarStructure)
            Snew.RawDataSymbols = CType(RawDataSymbols.Clone(), SymbolGroupsStructure)
            Snew.CurveFitFlag = CurveFitFlag
            Snew.Xfactor = Xfactor
            Snew.Yfactor = Yfactor
            Snew.Alpha_In = Alpha_In
            Snew.AlphaFlag = AlphaFlag
            Snew.InputNoIntercept = InputNoIntercept
            Snew.NoIntFlag = NoIntFlag
            Snew.PlotSubType = PlotSubType
            If Not GroupCount Is Nothing Then Snew.GroupCount = CType(GroupCount.Clone(), Integer())
            ' Returning Snew boxes it, so the Object the caller receives is a separate copy of the
            ' structure value.
            Return (Snew)
        End Function


    End Structure


End Module
End Namespace

Namespace Charting
Partial Module BarAreaPlots
    ''' <summary>
    ''' A Bland-Altman (difference) plot: the scatter plot parts it draws, plus the difference line,
    ''' its confidence lines and the upper and lower limit lines with theirs.
    ''' </summary>
    Public Structure BAPlotType
        ''' <summary>
        ''' Axis, DataBar, DataTick, DataLine, Line and ExtraLines are arrays. Assigning one
        ''' BAPlotType to another therefore copies only the array references, and both values then
        ''' read and write the same elements.
        ''' </summary>
        Public Axis() As ChartStructures.AxisParmsType
        Public Meta As ChartStructures.MetaType
        Public Legend As ChartStructures.LegendType
        ''' <summary>
        ''' PD holds the same PlotDataType that ScatterPlotType keeps in PlotData.
        ''' </summary>
        Public PD As ChartStructures.PlotDataType
        Public Symbols As ChartStructures.SymbolGroupsStructure
        Public ExtraSymbols As ChartStructures.SymbolGroupsStructure
        ''' <summary>
        ''' Sun has the type that ScatterPlotType keeps in SunFlower.
        ''' </summary>
        Public Sun As ChartStructures.SunFlowerStructure
        Public DataBar() As ChartStructures.BarType
        Public DataTick() As ChartStructures.TickmarkStructure
        Public DataLine() As ChartStructures.LineType
        ''' <summary>
        ''' NumLines is a separate count, and nothing in this structure ties it to the length of
        ''' Line.
        ''' </summary>
        Public NumLines As Integer
        Public Line() As ChartStructures.ActiveLineStructure
        Public ExtraLines() As ChartStructures.ExtraLineStructure
        Public CurveFitFlag As Integer
        Public RegLine As ChartStructures.LineType
        Public ResidLine As ChartStructures.LineType
        Public LinRegXY As ChartStructures.LineType
        Public OrthReg As ChartStructures.LineType
        Public RobRegM As ChartStructures.LineType
        Public RobRegQ As ChartStructures.LineType
        Public Spline As ChartStructures.LineType
        Public Loess As ChartStructures.LineType
        Public Poly As ChartStructures.LineType
        Public MedSmooth As ChartStructures.LineType
        Public ProbEllipse As ChartStructures.LineType
        Public ConnLine As ChartStructures.LineType
        Public ConBand As ChartStructures.LineType
        Public CLMean As ChartStructures.LineType
        ''' <summary>
        ''' CLInd has the type that ScatterPlotType keeps in ConfidenceIndividual.
        ''' </summary>
        Public CLInd As ChartStructures.LineType
        Public MeanLineHort As ChartStructures.LineType
        Public MeanLineVert As ChartStructures.LineType
        ''' <summary>
        ''' These last six lines are the fields with no counterpart in ScatterPlotType. Like the
        ''' fitted lines above, each is a single LineType with no fill group beside it.
        ''' </summary>
        Public DiffLine As ChartStructures.LineType
        Public DiffCILine As ChartStructures.LineType
        Public UpperLine As ChartStructures.LineType
        Public UpperCILine As ChartStructures.LineType
        Public LowerLine As ChartStructures.LineType
        Public LowerCILine As ChartStructures.LineType
    End Structure
End Module

Partial Module DoseResponsePlots
    ''' <summary>A dose-response plot: the scatter plot parts it draws, plus the Deming regression lines.</summary>
    Public Structure DRPlotType
        ''' <summary>
        ''' As in BAPlotType, the array fields here are shared when the structure is assigned,
        ''' because no Clone is defined for it.
        ''' </summary>
        Public Axis() As ChartStructures.AxisParmsType
        Public Meta As ChartStructures.MetaType
        Public Legend As ChartStructures.LegendType
        Public PD As ChartStructures.PlotDataType
        Public Symbols As ChartStructures.SymbolGroupsStructure
        Public ExtraSymbols As ChartStructures.SymbolGroupsStructure
        ''' <summary>
        ''' Compared with BAPlotType, this structure has no sunflower, data bar, data tick, data
        ''' line, CurveFitFlag or ResidLine fields. NumLines is again kept apart from the length of
        ''' Line.
        ''' </summary>
        Public NumLines As Integer
        Public Line() As ChartStructures.ActiveLineStructure
        Public ExtraLines() As ChartStructures.ExtraLineStructure
        Public RegLine As ChartStructures.LineType
        Public LinRegXY As ChartStructures.LineType
        Public OrthReg As ChartStructures.LineType
        Public RobRegM As ChartStructures.LineType
        Public RobRegQ As ChartStructures.LineType
        Public Spline As ChartStructures.LineType
        Public Loess As ChartStructures.LineType
        Public Poly As ChartStructures.LineType
        Public MedSmooth As ChartStructures.LineType
        Public ProbEllipse As ChartStructures.LineType
        Public ConnLine As ChartStructures.LineType
        Public ConBand As ChartStructures.LineType
        Public CLMean As ChartStructures.LineType
        Public CLInd As ChartStructures.LineType
        Public MeanLineHort As ChartStructures.LineType
        Public MeanLineVert As ChartStructures.LineType
        ''' <summary>
        ''' The three Deming lines are the only fields here with no counterpart in ScatterPlotType,
        ''' and like the others each is a single LineType.
        ''' </summary>
        Public DemingRegLine As ChartStructures.LineType
        Public DemingResidLine As ChartStructures.LineType
        Public DemingCLMeanLine As ChartStructures.LineType
    End Structure
End Module
End Namespace

' Holds value-type records for scatter plot input and settings, each with a Clone that builds a
' fresh structure and gives every non-Nothing array a new array, so a copy does not share array
' storage with its source. ScatterPlotType gains two methods that flatten its settings into one
' delimited string: a standard form, and an extended form that adds data label, Line45 and error
' bar fields. SunFlowerStructure has a Serialize and Deserialize pair whose field order must stay
' in step. All delimiters are read from ReportSettings at call time, so the output layout follows
' those settings.
Namespace Charting
Partial Module ChartStructures


    ''' <summary>
    ''' Pairs the input parameters in SPL with the data arrays in XYData. A plain assignment of this
    ''' structure copies only the array reference, so two copies would share XYData; Clone is the
    ''' way to get an independent one.
    ''' </summary>
    <Serializable()> _
    Public Structure ScatterPlotInType
        Implements ICloneable

        Public Version As Integer
        Public InString As String                   'Template or input string.
        Public SPL As SpInParmsType
        ''' <summary>
        ''' XYData may be Nothing, and Clone then leaves the copy's array Nothing as well.
        ''' </summary>
        Public XYData() As PlotArrayType

        ''' <summary>
        ''' Copies Version and InString directly and sends SPL through SpInParmsType.Clone, so its
        ''' arrays are new too. The result is boxed as Object, so callers cast it back to
        ''' ScatterPlotInType.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim i, N As Integer
            Dim RVal As New ScatterPlotInType

            RVal.Version = Version
            RVal.InString = InString
            RVal.SPL = SPL.Clone

            If XYData IsNot Nothing Then
                ' GetUpperBound gives the last index, so ReDim sizes the copy to the same length.
                ' A zero-length source gives -1, which ReDim turns into an empty array, and the
                ' loop then does nothing.
                N = XYData.GetUpperBound(0)
                ReDim RVal.XYData(N)
                For i = 0 To N
                    ' Each element goes through its own Clone instead of a plain assignment.
                    RVal.XYData(i) = XYData(i).Clone
                Next i
            End If

            Return RVal
        End Function

    End Structure

    Partial Structure ScatterPlotType

        ''' <summary>
        ''' Flattens the plot into one string: version and counts come first, then every setting in
        ''' a fixed sequence, each preceded by PlotDelimiter. The counts come early because they fix
        ''' how many Line and PaintListBoxOrder entries appear later. The order of these lines is
        ''' the format itself: moving, adding or dropping one shifts every later field.
        ''' </summary>
        Friend Function ToPlotString() As String
            Dim i As Integer
            Dim Delim As String
            Dim RVal As String

            ' The top level uses PlotDelimiter, while nested records such as SunFlowerStructure
            ' join their own parts with ItemDelimiter. This keeps the two levels apart when those
            ' settings differ.
            Delim = ReportSettings.PlotDelimiter
            ' Version starts the string with no leading delimiter, and every later item is written
            ' as a delimiter followed by its value. N items therefore yield N-1 delimiters.
            RVal = Version.ToString
            RVal = RVal & Delim & NumItems.ToString
            RVal = RVal & Delim & NumLines.ToString
            RVal = RVal & Delim & NumPaintListBoxOrder.ToString
            RVal = RVal & Delim & NumSyms.ToString
            RVal = RVal & Delim & NumSymRefs.ToString
            RVal = RVal & Delim & NoIntercept.ToString
            ' Axes are written in the order 2, 3, 0, 1, not in index order, and this sequence is
            ' part of the layout.
            RVal = RVal & Delim & Axis(2).Serialize
            RVal = RVal & Delim & Axis(3).Serialize
            RVal = RVal & Delim & Axis(0).Serialize
            RVal = RVal & Delim & Axis(1).Serialize
            RVal = RVal & Delim & BorderBoxHort.Serialize
            RVal = RVal & Delim & BorderBoxVert.Serialize
            RVal = RVal & Delim & BorderDotHort.Serialize
            RVal = RVal & Delim & BorderDotVert.Serialize
            RVal = RVal & Delim & BorderDTraceHort.Serialize
            RVal = RVal & Delim & BorderDTraceVert.Serialize
            RVal = RVal & Delim & BorderHistoHort.Serialize
            RVal = RVal & Delim & BorderHistoVert.Serialize
            ' BorderOrderHort and BorderOrderVert each contribute exactly four entries, indices 0
            ' to 3, whatever the counts say.
            For i = 0 To 3
                RVal = RVal & Delim & BorderOrderHort(i).ToString
            Next i
            For i = 0 To 3
                RVal = RVal & Delim & BorderOrderVert(i).ToString
            Next i
            RVal = RVal & Delim & DataBar(0).Serialize
            RVal = RVal & Delim & DataBar(1).Serialize
            RVal = RVal & Delim & DataBar(2).Serialize
            RVal = RVal & Delim & DataBar(3).Serialize
            RVal = RVal & Delim & DataTick(0).Serialize
            RVal = RVal & Delim & DataTick(1).Serialize
            RVal = RVal & Delim & DataTick(2).Serialize
            RVal = RVal & Delim & DataTick(3).Serialize
            ' Line is written from index 1 up to NumLines, so index 0 is never written. With
            ' NumLines = 3, three Line fields appear; with 0, none do. NumLines, written near the
            ' start, tells how many Line fields follow here.
            For i = 1 To NumLines
                RVal = RVal & Delim & Line(i).Serialize
            Next i
            RVal = RVal & Delim & GridLine1(0).Serialize
            RVal = RVal & Delim & GridLine1(1).Serialize
            RVal = RVal & Delim & GridLine2(0).Serialize
            RVal = RVal & Delim & GridLine2(1).Serialize
            RVal = RVal & Delim & Labs.Serialize

            RVal = RVal & Delim & Legend.Serialize
            RVal = RVal & Delim & Meta.Serialize
            ' The loop includes its upper bound, so NumPaintListBoxOrder = 4 writes five entries
            ' (0 to 4). The count written earlier is one less than the number of entries that
            ' follow.
            For i = 0 To NumPaintListBoxOrder
                RVal = RVal & Delim & PaintListBoxOrder(i).ToString
            Next i
            RVal = RVal & Delim & PlotData.Serialize
            RVal = RVal & Delim & ConfidenceIndividual.Serialize
            RVal = RVal & Delim & CLMean.Serialize
            RVal = RVal & Delim & ConBand.Serialize
            RVal = RVal & Delim & ConnLine.Serialize
            RVal = RVal & Delim & DataLine(0).Serialize
            RVal = RVal & Delim & DataLine(1).Serialize
            RVal = RVal & Delim & DataLine(2).Serialize
            RVal = RVal & Delim & DataLine(3).Serialize
            RVal = RVal & Delim & RegLine.Serialize
            RVal = RVal & Delim & LinRegXY.Serialize
            RVal = RVal & Delim & Loess.Serialize
            RVal = RVal & Delim & MeanLineHort.Serialize
            RVal = RVal & Delim & MeanLineVert.Serialize
            RVal = RVal & Delim & MedSmooth.Serialize
            RVal = RVal & Delim & OrthReg.Serialize
            RVal = RVal & Delim & Poly.Serialize
            RVal = RVal & Delim & ProbEllipse.Serialize
            RVal = RVal & Delim & ResidLine.Serialize
            RVal = RVal & Delim & RobRegM.Serialize
            RVal = RVal & Delim & RobRegQ.Serialize
            RVal = RVal & Delim & Spline.Serialize
            RVal = RVal & Delim & CLIndFill.Serialize
            RVal = RVal & Delim & CLMeanFill.Serialize
            RVal = RVal & Delim & ConBandFill.Serialize
            RVal = RVal & Delim & ProbEllipseFill.Serialize
            RVal = RVal & Delim & RegFill.Serialize
            RVal = RVal & Delim & PolyFill.Serialize
            RVal = RVal & Delim & LoessFill.Serialize
            RVal = RVal & Delim & SplineFill.Serialize
            RVal = RVal & Delim & MedSmoothFill.Serialize
            RVal = RVal & Delim & ConnFill.Serialize
            RVal = RVal & Delim & SunFlower.Serialize
            RVal = RVal & Delim & Symbols.Serialize
            RVal = RVal & Delim & ExtraSymbols.Serialize
            RVal = RVal & Delim & Xfactor.ToString
            RVal = RVal & Delim & Yfactor.ToString
            ' DataLimits closes the standard string.
            RVal = RVal & Delim & DataLimits.Serialize

            Return RVal
        End Function

        ''' <summary>
        ''' Follows the same scheme as ToPlotString but uses ExtendedPlotDelimiter and adds fields:
        ''' data label settings right after the axes, Line45 settings, both error bar records
        ''' spelled out field by field, and RawDataSymbols at the end. Because the data label fields
        ''' are inserted early, this string is not the standard string with a tail appended; shared
        ''' fields sit at different positions.
        ''' </summary>
        Friend Function ToExtendedPlotString() As String
            Dim i As Integer
            Dim Delim As String
            Dim RVal As String

            Delim = ReportSettings.ExtendedPlotDelimiter
            RVal = Version.ToString
            RVal = RVal & Delim & NumItems.ToString
            RVal = RVal & Delim & NumLines.ToString
            RVal = RVal & Delim & NumPaintListBoxOrder.ToString
            RVal = RVal & Delim & NumSyms.ToString
            RVal = RVal & Delim & NumSymRefs.ToString
            RVal = RVal & Delim & NoIntercept.ToString
            RVal = RVal & Delim & Axis(2).Serialize
            RVal = RVal & Delim & Axis(3).Serialize
            RVal = RVal & Delim & Axis(0).Serialize
            RVal = RVal & Delim & Axis(1).Serialize
            ' These four data label fields sit between the axes and the border records. From here
            ' on, every field position differs from ToPlotString's.
            RVal = RVal & Delim & DataLabel.Serialize
            RVal = RVal & Delim & DataLabelPosition.ToString
            RVal = RVal & Delim & DataLabelOverrideColor.ToString
            RVal = RVal & Delim & DataLabelOverrideSize.ToString
            RVal = RVal & Delim & BorderBoxHort.Serialize
            RVal = RVal & Delim & BorderBoxVert.Serialize
            RVal = RVal & Delim & BorderDotHort.Serialize
            RVal = RVal & Delim & BorderDotVert.Serialize
            RVal = RVal & Delim & BorderDTraceHort.Serialize
            RVal = RVal & Delim & BorderDTraceVert.Serialize
            RVal = RVal & Delim & BorderHistoHort.Serialize
            RVal = RVal & Delim & BorderHistoVert.Serialize
            For i = 0 To 3
                RVal = RVal & Delim & BorderOrderHort(i).ToString
            Next i
            For i = 0 To 3
                RVal = RVal & Delim & BorderOrderVert(i).ToString
            Next i
            RVal = RVal & Delim & DataBar(0).Serialize
            RVal = RVal & Delim & DataBar(1).Serialize
            RVal = RVal & Delim & DataBar(2).Serialize
            RVal = RVal & Delim & DataBar(3).Serialize
            RVal = RVal & Delim & DataTick(0).Serialize
            RVal = RVal & Delim & DataTick(1).Serialize
            RVal = RVal & Delim & DataTick(2).Serialize
            RVal = RVal & Delim & DataTick(3).Serialize
            ' The same rule applies as in ToPlotString: NumLines entries, starting at index 1.
            For i = 1 To NumLines
                RVal = RVal & Delim & Line(i).Serialize
            Next i
            RVal = RVal & Delim & GridLine1(0).Serialize
            RVal = RVal & Delim & GridLine1(1).Serialize
            RVal = RVal & Delim & GridLine2(0).Serialize
            RVal = RVal & Delim & GridLine2(1).Serialize
            RVal = RVal & Delim & Labs.Serialize

            RVal = RVal & Delim & Legend.Serialize
            RVal = RVal & Delim & Meta.Serialize
            ' Writes NumPaintListBoxOrder + 1 entries, as in ToPlotString.
            For i = 0 To NumPaintListBoxOrder
                RVal = RVal & Delim & PaintListBoxOrder(i).ToString
            Next i
            RVal = RVal & Delim & PlotData.Serialize
            RVal = RVal & Delim & ConfidenceIndividual.Serialize
            RVal = RVal & Delim & CLMean.Serialize
            RVal = RVal & Delim & ConBand.Serialize
            RVal = RVal & Delim & ConnLine.Serialize
            RVal = RVal & Delim & DataLine(0).Serialize
            RVal = RVal & Delim & DataLine(1).Serialize
            RVal = RVal & Delim & DataLine(2).Serialize
            RVal = RVal & Delim & DataLine(3).Serialize
            RVal = RVal & Delim & RegLine.Serialize
            RVal = RVal & Delim & LinRegXY.Serialize
            RVal = RVal & Delim & Loess.Serialize
            RVal = RVal & Delim & MeanLineHort.Serialize
            RVal = RVal & Delim & MeanLineVert.Serialize
            RVal = RVal & Delim & MedSmooth.Serialize
            RVal = RVal & Delim & OrthReg.Serialize
            RVal = RVal & Delim & Poly.Serialize
            RVal = RVal & Delim & ProbEllipse.Serialize
            RVal = RVal & Delim & ResidLine.Serialize
            RVal = RVal & Delim & RobRegM.Serialize
            RVal = RVal & Delim & RobRegQ.Serialize
            RVal = RVal & Delim & Spline.Serialize
            RVal = RVal & Delim & CLIndFill.Serialize
            RVal = RVal & Delim & CLMeanFill.Serialize
            RVal = RVal & Delim & ConBandFill.Serialize
            RVal = RVal & Delim & ProbEllipseFill.Serialize
            RVal = RVal & Delim & RegFill.Serialize

            RVal = RVal & Delim & PolyFill.Serialize
            RVal = RVal & Delim & LoessFill.Serialize
            RVal = RVal & Delim & SplineFill.Serialize
            RVal = RVal & Delim & MedSmoothFill.Serialize
            RVal = RVal & Delim & ConnFill.Serialize
            RVal = RVal & Delim & SunFlower.Serialize
            RVal = RVal & Delim & Symbols.Serialize
            RVal = RVal & Delim & ExtraSymbols.Serialize
            RVal = RVal & Delim & Xfactor.ToString
            RVal = RVal & Delim & Yfactor.ToString
            RVal = RVal & Delim & DataLimits.Serialize

            ' The Line45 group is the line record, its fill record, then three scalar fill
            ' settings.
            RVal = RVal & Delim & Line45.Serialize
            RVal = RVal & Delim & Line45Fill.Serialize
            RVal = RVal & Delim & Line45FillActive.ToString
            RVal = RVal & Delim & Line45FillDirection.ToString
            RVal = RVal & Delim & Line45FillTransparency.ToString

            ' The Y error bar record is flattened here field by field, because
            ' ScatErrorBarStructure itself offers only Clone. Its Version leads, as in the other
            ' records.
            RVal = RVal & Delim & YErrBar.Version.ToString
            RVal = RVal & Delim & YErrBar.Active.ToString
            RVal = RVal & Delim & YErrBar.ShowErrorBars.ToString
            RVal = RVal & Delim & YErrBar.CenterType.ToString
            RVal = RVal & Delim & YErrBar.RawDataLoc.ToString
            RVal = RVal & Delim & YErrBar.ErrorBarType.ToString
            RVal = RVal & Delim & YErrBar.ErrorBarTypeMedian.ToString
            ' Multiplier, CILevel and the two percentile bounds are strings and are written as
            ' stored, with no conversion. A Nothing string concatenates as empty text, so its
            ' delimiter is still written and later positions do not shift.
            RVal = RVal & Delim & YErrBar.Multiplier
            RVal = RVal & Delim & YErrBar.CILevel
            RVal = RVal & Delim & YErrBar.PercentileLow
            RVal = RVal & Delim & YErrBar.PercentileHigh
            ' Line is written before Direction, ShowCrossBars and CrossbarPercentWidth, which
            ' differs from the declaration order in ScatErrorBarStructure. The written order is
            ' what defines the layout.
            RVal = RVal & Delim & YErrBar.Line.Serialize
            RVal = RVal & Delim & YErrBar.Direction.ToString
            RVal = RVal & Delim & YErrBar.ShowCrossBars.ToString
            RVal = RVal & Delim & YErrBar.CrossbarPercentWidth.ToString

            ' The X error bar record is written in exactly the same sequence as the Y record
            ' above, so the two blocks have equal length.
            RVal = RVal & Delim & XErrBar.Version.ToString
            RVal = RVal & Delim & XErrBar.Active.ToString
            RVal = RVal & Delim & XErrBar.ShowErrorBars.ToString
            RVal = RVal & Delim & XErrBar.CenterType.ToString
            RVal = RVal & Delim & XErrBar.RawDataLoc.ToString
            RVal = RVal & Delim & XErrBar.ErrorBarType.ToString
            RVal = RVal & Delim & XErrBar.ErrorBarTypeMedian.ToString
            RVal = RVal & Delim & XErrBar.Multiplier
            RVal = RVal & Delim & XErrBar.CILevel
            RVal = RVal & Delim & XErrBar.PercentileLow
            RVal = RVal & Delim & XErrBar.PercentileHigh
            RVal = RVal & Delim & XErrBar.Line.Serialize
            RVal = RVal & Delim & XErrBar.Direction.ToString
            RVal = RVal & Delim & XErrBar.ShowCrossBars.ToString
            RVal = RVal & Delim & XErrBar.CrossbarPercentWidth.ToString

            ' RawDataSymbols is the last field of the extended form.
            RVal = RVal & Delim & RawDataSymbols.Serialize

            Return RVal
        End Function

    End Structure

    ''' <summary>
    ''' Parameter block for a scatter plot run, holding curve fit, agreement and Deming settings,
    ''' grouping arrays, row and factor counts, label and scale options, and input types. Many of
    ''' the integers act as flags or codes, as their notes describe.
    ''' </summary>
    <Serializable()> _
    Public Structure SpInParmsType
        Implements ICloneable

        Public Agr As TestResultTypes.AgreementType
        Public Alpha As Double
        Public CF As CurveFit.CFitType
        ''' <summary>
        ''' CG is the only array here whose elements are cloned one by one; the other arrays are
        ''' copied with Array.Clone.
        ''' </summary>
        Public CG() As CurveFit.CFGroupType
        Public CurveFitFlag As Integer          'Tell CurveFit which type of fit a template will use.
        Public DataLabelVar As Integer          'Column variable to use as data label.
        Public Deming As DemingModel.DemingRegType
        Public DontChangeModel As Integer       'When True, Don't change model variables
        Public PPP As ProbPlotConverter.ProbPlotParmsType
        Public EditInteractive As Integer
        Public Formtype As BRAVATRO.Enums._FormType
        Public GraphicsInitType As Integer
        Public GroupName() As String            'Text describing the variable/variables used to create groups.
        ''' <summary>
        ''' GroupName, GroupVars, Grp1Name to Grp4Name and NumLevels may be Nothing, and Clone
        ''' leaves them Nothing in the copy.
        ''' </summary>
        Public GroupVars() As Integer           '  used in multiple group procedures
        Public Grp1Name() As String
        Public Grp2Name() As String
        Public Grp3Name() As String
        Public Grp4Name() As String
        Public IndPlots As Integer
        Public Labels As LabelSubstitutesType
        Public LegendFactorNo As Integer        'if 1 then factor name used. if 0 then just A,B...
        Public MaxGroupVars As Integer
        Public MaxRows As Integer               'Maximum number of rows used in this report
        Public MetaFileName As String           'Holds the output plot meta file name
        Public NoInt As Integer                 'No intercept model
        Public NumFactors As Integer            'Number of factors in this data base
        Public NumGroups As Integer
        Public NumGroupVars As Integer          'Number of variables used to create groups (Given)
        Public NumRows As Integer               'Number of rows used in this report
        Public NumGrp1s As Integer              ' Number of level groups for 1st variable
        Public NumGrp2s As Integer              '   "      "      "      "    " 2nd     "
        Public NumGrp3s As Integer              '   "      "      "      "    " 3rd     "
        Public NumGrp4s As Integer              '   "      "      "      "    " 4th     "
        Public NumLevels() As Integer           'Number of levels for each factor
        Public Overlay As Integer               '0=Not overlayed 1=overlayed
        Public OutMsg As String                 'Holds warning or error mesages.
        Public PlotSubType As Integer           'Sub plot type.
        Public RadiusVar As Integer             'The radius variable
        Public ShowAlpha As Integer             'Tell template when to print alpha-level in reports
        Public ShowNoInt As Integer             'Tell template when to allow changing between intercept and no intercept models
        Public ShowRadiusPct As Integer         'Tell template whether or not to display the "Radius Percent Code" box.
        Public ValueLabels As Integer           '0=Print using variable label. 1=Use value label.
        Public VariableLabels As Integer        '0=No 1=Yes
        Public XGridValues As String            'An array of string values delineated with spaces.
        Public XUseScale As Integer             '0=Null 1=Normal 2=Natural Log 3=Log Base 10 4=Exp
        Public XAxisScale As Integer            '0=Null 1=Normal 2=Natural Log 3=Log Base 10 4=Exp
        Public YAxisScale As Integer            '0=Null 1=Normal 2=Natural Log 3=Log Base 10 4=Exp
        Public YUseScale As Integer             '0=Null 1=Normal 2=Natural Log 3=Log Base 10 4=Exp
        Public ZMin As Double                   'Min and Max values acceptable for the z data.
        Public ZMax As Double
        Public ProcDataInputType As Integer     'Input Types can be:  0=Raw Datasheet, 1=Parameters
        Public YErrorInputType As Integer       'Input Types can be:  0=Raw Datasheet, 1=Parameters
        Public XErrorInputType As Integer       'Input Types can be:  0=Raw Datasheet, 1=Parameters

        ''' <summary>
        ''' Copies scalars and strings directly, sends nested records through their own Clone, and
        ''' gives every non-Nothing array a new array in the copy. Strings are immutable in .NET, so
        ''' copying their references is enough. The result comes back boxed as Object.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim i, N As Integer
            Dim RVal As New SpInParmsType

            RVal.Agr = Agr.Clone
            RVal.Alpha = Alpha
            RVal.CF = CF.Clone
            ' Array.Clone would copy each CG element's fields as they stand. Instead, each element
            ' is cloned individually through CFGroupType's own Clone.
            If CG IsNot Nothing Then
                N = CG.GetUpperBound(0)
                ReDim RVal.CG(N)
                For i = 0 To N
                    RVal.CG(i) = CG(i).Clone
                Next i
            End If

            RVal.CurveFitFlag = CurveFitFlag
            RVal.DataLabelVar = DataLabelVar
            RVal.Deming = Deming.Clone
            RVal.PPP = PPP.Clone
            RVal.DontChangeModel = DontChangeModel
            RVal.EditInteractive = EditInteractive
            RVal.Formtype = Formtype
            RVal.GraphicsInitType = GraphicsInitType
            ' Array.Clone returns a new array of the same length holding the same elements, and
            ' for String and Integer arrays nothing mutable is left shared. It returns Object, so
            ' assigning it to a typed array relies on implicit conversion.
            If GroupName IsNot Nothing Then RVal.GroupName = GroupName.Clone
            If GroupVars IsNot Nothing Then RVal.GroupVars = GroupVars.Clone
            If Grp1Name IsNot Nothing Then RVal.Grp1Name = Grp1Name.Clone
            If Grp2Name IsNot Nothing Then RVal.Grp2Name = Grp2Name.Clone
            If Grp3Name IsNot Nothing Then RVal.Grp3Name = Grp3Name.Clone
            If Grp4Name IsNot Nothing Then RVal.Grp4Name = Grp4Name.Clone
            RVal.IndPlots = IndPlots
            RVal.LegendFactorNo = LegendFactorNo
            RVal.Labels = Labels.Clone
            RVal.MaxGroupVars = MaxGroupVars
            RVal.MaxRows = MaxRows
            RVal.MetaFileName = MetaFileName
            RVal.NoInt = NoInt
            RVal.NumFactors = NumFactors
            RVal.NumGroups = NumGroups
            RVal.NumGroupVars = NumGroupVars
            RVal.NumRows = NumRows
            RVal.NumGrp1s = NumGrp1s
            RVal.NumGrp2s = NumGrp2s
            RVal.NumGrp3s = NumGrp3s
            RVal.NumGrp4s = NumGrp4s
            If NumLevels IsNot Nothing Then RVal.NumLevels = NumLevels.Clone
            RVal.Overlay = Overlay
            RVal.OutMsg = OutMsg
            RVal.PlotSubType = PlotSubType
            RVal.RadiusVar = RadiusVar
            RVal.ShowAlpha = ShowAlpha
            RVal.ShowNoInt = ShowNoInt
            RVal.ShowRadiusPct = ShowRadiusPct
            RVal.ValueLabels = ValueLabels
            RVal.VariableLabels = VariableLabels
            RVal.XGridValues = XGridValues
            RVal.XUseScale = XUseScale
            RVal.XAxisScale = XAxisScale
            RVal.YAxisScale = YAxisScale
            RVal.YUseScale = YUseScale
            RVal.ZMin = ZMin
            RVal.ZMax = ZMax
            RVal.ProcDataInputType = ProcDataInputType
            RVal.YErrorInputType = YErrorInputType
            RVal.XErrorInputType = XErrorInputType

            Return RVal
        End Function

    End Structure

    ''' <summary>
    ''' Settings for one set of error bars. ToExtendedPlotString writes one of these for Y and one
    ''' for X.
    ''' </summary>
    <Serializable()> _
    Public Structure ScatErrorBarStructure
        Implements ICloneable

        Public Version As Integer
        Public Active As Integer
        Public ShowErrorBars As Integer
        Public CenterType As Integer
        Public RawDataLoc As Integer
        Public ErrorBarType As Integer
        Public ErrorBarTypeMedian As Integer
        ''' <summary>
        ''' Multiplier, CILevel, PercentileLow and PercentileHigh are held as text. Clone copies
        ''' them as string references, and the extended plot string writes them verbatim.
        ''' </summary>
        Public Multiplier As String
        Public CILevel As String
        Public PercentileLow As String
        Public PercentileHigh As String
        Public ShowCrossBars As Integer
        Public CrossbarPercentWidth As Integer
        Public Direction As Integer
        Public Line As LineType

        ''' <summary>
        ''' Every field is copied directly except Line, which goes through its own Clone. The
        ''' assignment order matches the order in which the extended plot string writes these
        ''' fields.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim RVal As New ScatErrorBarStructure

            RVal.Version = Version
            RVal.Active = Active
            RVal.ShowErrorBars = ShowErrorBars
            RVal.CenterType = CenterType
            RVal.RawDataLoc = RawDataLoc
            RVal.ErrorBarType = ErrorBarType
            RVal.ErrorBarTypeMedian = ErrorBarTypeMedian
            RVal.Multiplier = Multiplier
            RVal.CILevel = CILevel
            RVal.PercentileLow = PercentileLow
            RVal.PercentileHigh = PercentileHigh
            RVal.Line = Line.Clone
            RVal.Direction = Direction
            RVal.ShowCrossBars = ShowCrossBars
            RVal.CrossbarPercentWidth = CrossbarPercentWidth

            Return RVal
        End Function

    End Structure

    ''' <summary>
    ''' Sunflower settings: an Active flag, petal line styling, line ends, MaxPetals and bin counts
    ''' for X, Y and Z. Serialize and Deserialize define its stored form as eight items in one
    ''' shared order.
    ''' </summary>
    <Serializable()> _
    Public Structure SunFlowerStructure
        Implements ICloneable

        Public Version As Integer
        Public Active As Integer
        Public Line As LineGroupsStructure              'Individual petal outline
        Public LineAddEnds As LineAddEndsType           'Defines how to add ends to line
        Public MaxPetals As Integer
        Public NumXBins As Integer
        Public NumYBins As Integer
        Public NumZBins As Integer

        ''' <summary>
        ''' Copies scalars directly and sends Line and LineAddEnds through their own Clone.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim RVal As New SunFlowerStructure

            RVal.Version = Version
            RVal.Active = Active
            RVal.Line = Line.Clone
            RVal.LineAddEnds = LineAddEnds.Clone
            RVal.MaxPetals = MaxPetals
            RVal.NumXBins = NumXBins
            RVal.NumYBins = NumYBins
            RVal.NumZBins = NumZBins

            Return RVal
        End Function


        ''' <summary>
        ''' Fills this structure in place from one ItemDelimiter-joined string. With more than
        ''' ParmCount parsed fields, it reads eight values from Fields(1) to Fields(8) in
        ''' Serialize's order; otherwise it loads fixed defaults. As a Sub on a structure, it
        ''' changes the variable it is called on, so calling it on a copy, such as a value returned
        ''' by a property, leaves the source unchanged.
        ''' </summary>
        Friend Sub Deserialize(ByVal InputString As String)
            ' ParmCount is a threshold, not the item count: six or fewer parsed fields select the
            ' defaults, and seven or more select the read branch.
            Const ParmCount As Integer = 6

            Dim NumFields As Integer
            Dim Index As Integer
            ' Fields starts with one element, and ParseFields reports the parsed count in
            ' NumFields. Fields(0) is set before parsing but never read as a value afterwards,
            ' since reading starts at index 1.
            Dim Fields(0) As String

            Fields(0) = StringTable2.GetText(2624)

            NumFields = LineParser.ParseFields(InputString, ReportSettings.ItemDelimiter, Fields)

            ' Reads go to Fields(1) through Fields(8), matching the eight items Serialize writes.
            ' When NumFields is six or less, the defaults below replace the values instead.
            If NumFields <= ParmCount Then
                Version = 0                       'The version no of this structure
                Active = 0                        '0=No, 1=Yes
                MaxPetals = 40
                NumXBins = 10
                NumYBins = 10
                NumZBins = 90
                ' The default petal line comes from InitGroups with One, Diagonal, 1 and Navy.
                Line.InitGroups(BRAVATRO.Enums._ObjectNumType.One, _
                                BRAVATRO.Enums._LineDirection.Diagonal, _
                                1, _
                                Color.Navy)
                ' Only LineAddEnds.Active is reset in the default branch, so its other fields keep
                ' whatever they held before.
                LineAddEnds.Active = 0
            Else
                ' Index is incremented before each read, so the first value comes from Fields(1).
                ' These steps must stay in the same order as Serialize's writes.
                Index = 0
                Index = Index + 1
                Version = CInt(ColorConversion.ToDouble2(Fields(Index)))
                Index = Index + 1
                Active = CInt(ColorConversion.ToDouble2(Fields(Index)))
                Index = Index + 1
                ' Line and LineAddEnds each consume one whole field, parsed by their own readers,
                ' which pair with the Serialize calls in Serialize below.
                Line.Parse(Fields(Index))
                Index = Index + 1
                LineAddEnds.Deserialize(Fields(Index))
                Index = Index + 1
                MaxPetals = CInt(ColorConversion.ToDouble2(Fields(Index)))
                Index = Index + 1
                NumXBins = CInt(ColorConversion.ToDouble2(Fields(Index)))
                Index = Index + 1
                NumYBins = CInt(ColorConversion.ToDouble2(Fields(Index)))
                Index = Index + 1
                NumZBins = CInt(ColorConversion.ToDouble2(Fields(Index)))

            End If
        End Sub

        ''' <summary>
        ''' Writes the eight items Deserialize reads: Version first with no leading delimiter, then
        ''' each later item prefixed by ItemDelimiter. A field added here must be read at the same
        ''' position in Deserialize, and ParmCount there decides how many parsed fields count as a
        ''' full record.
        ''' </summary>
        Friend Function Serialize() As String
            Dim RVal, Delim As String

            RVal = Version.ToString
            Delim = ReportSettings.ItemDelimiter
            RVal = RVal & Delim & Active.ToString
            RVal = RVal & Delim & Line.Serialize
            RVal = RVal & Delim & LineAddEnds.Serialize
            RVal = RVal & Delim & MaxPetals.ToString
            RVal = RVal & Delim & NumXBins.ToString
            RVal = RVal & Delim & NumYBins.ToString
            ' NumZBins is the eighth and last item, read back from Fields(8).
            RVal = RVal & Delim & NumZBins.ToString

            Return RVal
        End Function

    End Structure


End Module
End Namespace

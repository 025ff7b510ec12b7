' Defines serializable settings structures for dendrogram and bar/mean displays, each with a Clone
' that deep-copies nested chart structures and arrays. Alongside them are private box plot
' helpers: one builds the error-bar legend text, three widen a Y data range to fit outliers, error
' bars and means, and one remaps plot values onto a computed axis. Each range helper starts from
' the sentinels -1.7E+308 and 1.7E+308 and scans every group cell through B.BD.iGroup. It only
' moves the caller's Max and Min outward, so calling several in turn on the same pair yields a
' range that covers all of them. RescalePlotData takes such a Min and Max, asks the axis helpers
' for a scale, and moves Y values linearly onto it.
Option Strict Off
Option Explicit On

Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule
    Partial Structure DendroDataStructure
        Implements ICloneable
    End Structure
    ''' <summary>
    ''' Dendrogram display settings; the Integer Show and Active fields act as on/off flags in the
    ''' same way as those in BarStructure.
    ''' </summary>
    <Serializable()> Structure DendroParmsStructure
        Implements ICloneable
        Dim Version As Integer
        Dim Active As Integer 'Display dendrogram chart
        Dim DistanceDirection As Integer 'distance between rows (1 = across, 0 = down)
        Dim ClusterFill As ChartStructures.FillGroupsStructure
        Dim ClusterLine As ChartStructures.LineType
        Dim NonClusterLine As ChartStructures.LineGroupsStructure
        Dim NonClusterLineAddEnds As ChartStructures.LineAddEndsType
        Dim NonClusterFill As ChartStructures.FillStructure
        Dim NonClusterTransparency As Integer
        Dim LineDirection As Integer 'Display horizontal line direction
        Dim LineSource As _ParentCustom 'Line length
        Dim ShowClusterFill As Integer 'Display cluster section
        Dim ShowClusterLine As Integer
        Dim ShowNonClusterLine As Integer 'Display non-cluster section
        Dim ShowNonClusterFill As Integer
        ''' <summary>
        ''' Builds a field-by-field copy. Nested chart structures go through their own Clone so the
        ''' copy shares no reference-typed parts with the source, while Integer and enum fields such
        ''' as LineSource are plain assignments.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As DendroParmsStructure
            Copy.Version = Version
            Copy.Active = Active
            Copy.DistanceDirection = DistanceDirection
            Copy.ClusterFill = ClusterFill.Clone
            Copy.ClusterLine = ClusterLine.Clone
            Copy.NonClusterLine = NonClusterLine.Clone
            Copy.NonClusterLineAddEnds = NonClusterLineAddEnds.Clone
            Copy.NonClusterFill = NonClusterFill.Clone
            Copy.NonClusterTransparency = NonClusterTransparency
            Copy.LineDirection = LineDirection
            Copy.LineSource = LineSource
            Copy.ShowClusterFill = ShowClusterFill
            Copy.ShowClusterLine = ShowClusterLine
            Copy.ShowNonClusterLine = ShowNonClusterLine
            Copy.ShowNonClusterFill = ShowNonClusterFill
            Return Copy
        End Function
    End Structure
    'variables to handle boxes
    <Serializable()> Structure BarStructure
        Implements ICloneable
        ''' <summary>
        ''' Bar or mean-dot display settings together with the per-group statistics arrays and
        ''' ranges used while drawing.
        ''' </summary>
        Dim Version As Integer
        Dim Active As Integer 'Yes, No, Variance
        Dim ConnectBetweenMeans As ChartStructures.LineType 'line between means
        Dim ConnectWithinMeans As ChartStructures.LineType
        Dim PercentWidth As Integer
        Dim ShowBarChart As Integer
        Dim ShowBorder As Integer
        Dim ShowConnectBetweenMeans As Integer
        Dim ShowConnectWithinMeans As Integer
        Dim BarOrDot As _BarOrDot
        Dim ShowFill As Integer
        Dim ShowLine As Integer
        Dim ShowSymbol As Integer 'mean symbol
        Dim Border As ChartStructures.LineType
        Dim FillGroups As ChartStructures.FillGroupsStructure
        Dim Line As ChartStructures.LineType
        Dim Stack As Integer
        Dim SymGroups As ChartStructures.SymbolGroupsStructure
        ''' <summary>
        ''' The Mean, Y, SD and SE arrays can be Nothing, which is why Clone tests each one before
        ''' copying it.
        ''' </summary>
        Dim Mean As Double()
        Dim Y As Double()
        Dim SD As Double()
        Dim SE As Double()
        Dim N As Integer
        Dim NumGroups As Integer
        Dim NumGroupsActive As Integer ' added 2/15/11 for Repeated Measures
        Dim YMin As Double
        Dim YMax As Double
        Dim XMin As Double
        Dim XMax As Double 'used to detect changes in ProcForm variables
        ''' <summary>
        ''' Deep copy in the same style as DendroParmsStructure.Clone, with the extra step of
        ''' duplicating the four statistics arrays.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As BarStructure
            Copy.Version = Version
            Copy.Active = Active
            Copy.ConnectBetweenMeans = ConnectBetweenMeans.Clone
            Copy.ConnectWithinMeans = ConnectWithinMeans.Clone
            Copy.PercentWidth = PercentWidth
            Copy.ShowBarChart = ShowBarChart
            Copy.ShowBorder = ShowBorder
            Copy.ShowConnectBetweenMeans = ShowConnectBetweenMeans
            Copy.ShowConnectWithinMeans = ShowConnectWithinMeans
            Copy.BarOrDot = BarOrDot
            Copy.ShowFill = ShowFill
            Copy.ShowLine = ShowLine
            Copy.ShowSymbol = ShowSymbol
            Copy.Border = Border.Clone
            Copy.FillGroups = FillGroups.Clone
            Copy.Line = Line.Clone
            Copy.Stack = Stack
            Copy.SymGroups = SymGroups.Clone
            ' Array.Clone returns a new array, so later edits to the copy's values leave this
            ' instance untouched. A Nothing array is skipped, and the copy's field keeps its
            ' default of Nothing.
            If Mean IsNot Nothing Then Copy.Mean = Mean.Clone
            If Y IsNot Nothing Then Copy.Y = Y.Clone
            If SD IsNot Nothing Then Copy.SD = SD.Clone
            If SE IsNot Nothing Then Copy.SE = SE.Clone
            Copy.N = N
            Copy.NumGroups = NumGroups
            Copy.NumGroupsActive = NumGroupsActive
            Copy.YMin = YMin
            Copy.YMax = YMax
            Copy.XMin = XMin
            Copy.XMax = XMax
            Return Copy
        End Function
    End Structure
    ''' <summary>
    ''' Fills the MidY, YErr and T1 fields of Lab with legend text describing the centre marker and
    ''' the error bars. Summary input builds the text from what the user already typed into
    ''' Lab.YErr. Raw input builds it from the centre type and the error bar type chosen in EBar.
    ''' </summary>
    Private Sub BuildErrorBarLabel(ByVal ProcDataInputType As _ProcDataInputType, ByVal ErrorType As _UserErrorInputType, ByVal EBar As ErrorBarStructure, ByVal GraphInit As _GraphicsInitType, ByRef Lab As ChartStructures.LabelSubstitutesType)
        Dim YErrDir As String, LineType As _ErrorBarType, ErrYStr As String
        ' Direction wording is only prefixed for delta input and for SD and SE bars. CI, range and
        ' percentile bars pick their own direction-specific texts further down.
        Select Case GetErrorBarDirection(EBar)
            Case _EBarDirection.Both : YErrDir = StringTable2.GetText(532051)
            Case _EBarDirection.Up : YErrDir = StringTable2.GetText(532058)
            Case _EBarDirection.Down : YErrDir = StringTable2.GetText(1741)
        End Select
        ' ErrYStr holds the error text without the leading prefix that YErr may carry, and it is
        ' what T1 is built from at the end.
        ErrYStr = ""
        'If graphics are being initialized for Panel (second call to DrawError) then do not change Lab.YErr
        If ProcDataInputType = _ProcDataInputType.Summary Then
            ' Summary input has no computed centre, so no mean or median wording appears.
            Lab.MidY = ""
            If EBar.ShowLine = 1 Then
                Select Case ErrorType
                    Case _UserErrorInputType.None
                        Lab.YErr = "" 'mark as having no data
                    Case _UserErrorInputType.Delta 'or delta type
                        ' Leaving here skips the T1 update at the end as well, so both YErr and T1
                        ' keep whatever they held before this call.
                        If GraphInit = _GraphicsInitType.PanelFrmNoData Then Exit Sub
                        ' An empty YErr stays empty, so no direction word appears without a value
                        ' after it.
                        If Lab.YErr <> "" Then Lab.YErr = YErrDir + Lab.YErr
                        ErrYStr = Lab.YErr
                    Case _UserErrorInputType.Bounds  'bounds
                        If GraphInit = _GraphicsInitType.PanelFrmNoData Then Exit Sub
                        ' LabWrk receives the columns of the bounds text split on the separator
                        ' text; indexes 1 and 2 are read as the lower and upper bound.
                        Dim p1 As Integer, LabWrk(0) As String
                        Dim Str1 As String = Lab.YErr
                        p1 = LineParser.GetColumnCount(Str1, StringTable2.GetText(532065), LabWrk)
                        ' Str1 is used as the label only when both bounds are present, with the
                        ' separator swapped for the default code text.
                        Str1 = Replace(Str1, StringTable2.GetText(532065), ValueModule.DefaultCode + StringTable2.GetText(50052))
                        ' Preserve keeps any parsed columns and guarantees indexes 1 and 2 exist,
                        ' so a text with a single bound or none can be tested without an index
                        ' error.
                        ReDim Preserve LabWrk(2)
                        Select Case GetErrorBarDirection(EBar)
                            Case _EBarDirection.Both
                                ' With both directions, whichever bounds exist are shown: both as
                                ' the reformatted string, or a single one with its own leading
                                ' word. If neither exists, ErrYStr stays empty and YErr is cleared
                                ' below.
                                If LabWrk(1) <> "" And LabWrk(2) <> "" Then
                                    ErrYStr = Str1
                                ElseIf LabWrk(1) <> "" Then
                                    ErrYStr = StringTable2.GetText(532068) & LabWrk(1)
                                ElseIf LabWrk(2) <> "" Then
                                    ErrYStr = StringTable2.GetText(532085) & LabWrk(2)
                                End If
                            Case _EBarDirection.Up
                                ' An upward-only bar shows just the upper bound (column 2); a
                                ' missing one gives no label.
                                ErrYStr = If(LabWrk(2) <> "", StringTable2.GetText(532085) & LabWrk(2), "")
                            Case _EBarDirection.Down
                                ErrYStr = If(LabWrk(1) <> "", StringTable2.GetText(532068) & LabWrk(1), "")
                        End Select
                        If ErrYStr <> "" Then
                            ' The bound text is wrapped in the opening and closing texts. YErr is
                            ' replaced only if it held user text, so an empty entry stays marked
                            ' as having no data.
                            ErrYStr = StringTable2.GetText(49368) & ErrYStr & StringTable2.GetText(36886)
                            If Lab.YErr <> "" Then Lab.YErr = StringTable2.GetText(532102) & ErrYStr
                        Else
                            Lab.YErr = ""
                        End If
                End Select
            Else
                Lab.YErr = ""
            End If

        Else
            ' CenterType 0 labels the centre as the mean and takes the bar type from ErrorBarType.
            ' CenterType 1 labels it as the median, where only range (0) or percentiles (1) are
            ' offered.
            Select Case EBar.CenterType
                Case 0
                    Lab.MidY = StringTable2.GetText(532129)
                    LineType = EBar.ErrorBarType
                Case 1
                    Lab.MidY = StringTable2.GetText(532140)
                    Select Case EBar.ErrorBarTypeMedian
                        Case 0
                            LineType = _ErrorBarType.Range
                        Case 1
                            LineType = _ErrorBarType.Percentiles
                    End Select
            End Select
            ' If nothing about the centre marker is drawn, the centre wording is dropped from the
            ' legend.
            If EBar.ShowBorder = 0 And EBar.ShowFill = 0 And EBar.ShowSymbol = 0 And EBar.ShowLine = 0 Then Lab.MidY = ""
            If EBar.ShowLine = 1 Then
                Select Case LineType
                    Case _ErrorBarType.SD
                        ' A multiplier other than 1 is written before the SD text. For example,
                        ' Multiplier 2 gives the direction text, then 2 followed by the multiplier
                        ' text, then the SD text; Multiplier 1 omits the number.
                        Lab.YErr = YErrDir + If(EBar.Multiplier <> 1, EBar.Multiplier & StringTable2.GetText(181313), "") & StringTable2.GetText(400239)
                        ErrYStr = Lab.YErr
                    Case _ErrorBarType.SE
                        Lab.YErr = YErrDir + If(EBar.Multiplier <> 1, EBar.Multiplier & StringTable2.GetText(181313), "") & StringTable2.GetText(532155)
                        ErrYStr = Lab.YErr
                    Case _ErrorBarType.CI
                        Select Case GetErrorBarDirection(EBar)
                            Case _EBarDirection.Both
                                ' The confidence level is inserted as a number between the fixed
                                ' texts, and each direction has its own wording.
                                Lab.YErr = StringTable2.GetText(50052) & EBar.CILevel & StringTable2.GetText(532160)
                            Case _EBarDirection.Up
                                Lab.YErr = StringTable2.GetText(532169) & EBar.CILevel & StringTable2.GetText(532184)
                            Case _EBarDirection.Down
                                Lab.YErr = StringTable2.GetText(532207) & EBar.CILevel & StringTable2.GetText(532184)
                        End Select
                        ' ErrYStr is taken before the prefix is added, so T1 holds the bare CI
                        ' wording while YErr carries the prefixed form. Range and percentile bars
                        ' follow the same order.
                        ErrYStr = Lab.YErr
                        Lab.YErr = StringTable2.GetText(532222) & Lab.YErr
                    Case _ErrorBarType.Range
                        Select Case GetErrorBarDirection(EBar)
                            Case _EBarDirection.Both
                                Lab.YErr = StringTable2.GetText(532233)
                            Case _EBarDirection.Up
                                Lab.YErr = StringTable2.GetText(532256)
                            Case _EBarDirection.Down
                                Lab.YErr = StringTable2.GetText(532293)
                        End Select
                        ErrYStr = Lab.YErr
                        Lab.YErr = StringTable2.GetText(532222) & Lab.YErr
                    Case _ErrorBarType.Percentiles
                        Select Case GetErrorBarDirection(EBar)
                            Case _EBarDirection.Both
                                ' Both directions show low and high percentiles, while a one-sided
                                ' bar shows only the percentile on its own side.
                                Lab.YErr = StringTable2.GetText(50052) & EBar.PercentileLow & StringTable2.GetText(532330) & EBar.PercentileHigh & StringTable2.GetText(532343)
                            Case _EBarDirection.Up
                                Lab.YErr = StringTable2.GetText(50052) & EBar.PercentileHigh & StringTable2.GetText(532343)
                            Case _EBarDirection.Down
                                Lab.YErr = StringTable2.GetText(50052) & EBar.PercentileLow & StringTable2.GetText(532343)
                        End Select
                        ErrYStr = Lab.YErr
                        Lab.YErr = StringTable2.GetText(532222) & Lab.YErr
                End Select
            Else
                Lab.YErr = ""
            End If
        End If
        ' T1 is rebuilt only when graphics are not being set up for the no-data panel case; it
        ' stays empty whenever YErr ended up empty.
        If GraphInit <> _GraphicsInitType.PanelFrmNoData Then
            Lab.T1 = ""
            If Lab.YErr <> "" Then Lab.T1 = StringTable2.GetText(532370) & ErrYStr
        End If
    End Sub
    ''' <summary>
    ''' Widens Max and Min so whisker ends and any shown outliers of every box fit on the axis. iUse
    ''' maps each observation position to its box, and PX(iPX(i)) is that observation's value. The
    ''' early exits assume these values rise with i, so scanning down from N meets the largest
    ''' values first and scanning up from 1 meets the smallest.
    ''' </summary>
    Private Sub ExtendRangeForOutliers(ByRef Max As Double, ByRef Min As Double, ByRef B As BoxPlotStructure, ByRef FNSum As ChartStructures.FiveNumberSummaryType(), ByRef iUse As Integer(), ByRef PX As Double(), ByRef iPX As Integer())
        Dim i As Integer, PMax As Double, PMin As Double, bOut As Boolean, iBox As Integer
        Dim bI1 As Integer, bI2 As Integer, bI3 As Integer
        Select Case B.PlotType
            Case BarChartRenderer.PlotKind.bptBox, BarChartRenderer.PlotKind.bptBoxOutliers
                'added B.Box.ShowBoxPlot check below 7/9/10
                If B.PlotType = BarChartRenderer.PlotKind.bptBoxOutliers AndAlso B.Box.ShowBoxPlot = 0 Then Exit Sub
                ' Sentinels ensure that the first adjacent value seen replaces them. If there are
                ' no group cells, they are never beaten and Max and Min stay as they were.
                PMax = -1.7E+308
                PMin = 1.7E+308
                For bI2 = 1 To B.BD.NumGrp1s 'Group 1 factor - X
                    For bI3 = 1 To B.BD.NumGrp2s 'Group 2 factor - times line
                        iBox = B.BD.iGroup(bI2, bI3)
                        If FNSum(iBox).UpperAdjacent > PMax Then PMax = FNSum(iBox).UpperAdjacent
                        If FNSum(iBox).LowerAdjacent < PMin Then PMin = FNSum(iBox).LowerAdjacent
                        'check for large outliers
                        bOut = False
                        ' Severe outliers are values above UpperSevere. The first value of this
                        ' box at or below UpperSevere ends the scan, and any value beyond it marks
                        ' that severe outliers exist.
                        If B.Box.Side(0).ShowSevereOutliers = 1 Then
                            For i = B.Box.N To 1 Step -1 'find severe outliers above upper severe
                                If iUse(i) = iBox Then
                                    If PX(iPX(i)) <= FNSum(iBox).UpperSevere Then
                                        Exit For
                                    Else
                                        bOut = True
                                        If PX(iPX(i)) > PMax Then PMax = PX(iPX(i))
                                    End If
                                End If
                            Next i
                        End If
                        ' Mild outliers are scanned only when no severe one was found, because a
                        ' severe outlier already lies above every mild one.
                        If bOut = False Then
                            If B.Box.Side(0).ShowMildOutliers = 1 Then
                                For i = B.Box.N To 1 Step -1 'find mild outliers above upper severe and below upper adjacent
                                    ' Values above UpperSevere are skipped here because they are
                                    ' severe, not mild. The scan stops at the first value inside
                                    ' the upper adjacent limit.
                                    If iUse(i) = iBox AndAlso PX(iPX(i)) <= FNSum(iBox).UpperSevere Then
                                        If PX(iPX(i)) <= FNSum(iBox).UpperAdjacent Then
                                            Exit For
                                        Else
                                            If PX(iPX(i)) > PMax Then PMax = PX(iPX(i))
                                        End If
                                    End If
                                Next i
                            End If
                        End If
                        ' With a single section, the lower-tail outlier flags are read from
                        ' Side(1); otherwise both tails use Side(0).
                        bI1 = If(B.Box.NumSections = 1, 1, 0) 'if one section, then top
                        bOut = False
                        ' Mirror of the upper scan: it ascends from the smallest value, and the
                        ' first value of this box at or above LowerSevere ends it.
                        If B.Box.Side(bI1).ShowSevereOutliers = 1 Then
                            For i = 1 To B.Box.N 'find severe outliers below lower severe
                                If iUse(i) = iBox Then
                                    If PX(iPX(i)) >= FNSum(iBox).LowerSevere Then
                                        Exit For
                                    Else
                                        bOut = True
                                        If PX(iPX(i)) < PMin Then PMin = PX(iPX(i))
                                    End If
                                End If
                            Next i
                        End If
                        If bOut = False Then
                            If B.Box.Side(bI1).ShowMildOutliers = 1 Then
                                For i = 1 To B.Box.N 'find mild outliers below lower severe and above lower adjacent
                                    If iUse(i) = iBox AndAlso PX(iPX(i)) >= FNSum(iBox).LowerSevere Then
                                        If PX(iPX(i)) >= FNSum(iBox).LowerAdjacent Then
                                            Exit For
                                        Else
                                            If PX(iPX(i)) < PMin Then PMin = PX(iPX(i))
                                        End If
                                    End If
                                Next i
                            End If
                        End If

                    Next bI3
                Next bI2
                ' The caller's range is only widened, never narrowed, so outliers already covered
                ' by Max and Min change nothing.
                If PMax > Max Then Max = PMax
                If PMin < Min Then Min = PMin
            Case Else
                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' Widens Max and Min to cover each group's upper and lower error-bar ends, and for raw data
    ''' with raw symbols shown, the raw values too.
    ''' </summary>
    Private Sub ExtendRangeForErrorBars(ByRef Max As Double, ByRef Min As Double, ByRef B As BoxPlotStructure, ByRef PY As Double(), ByRef iUse As Integer())
        Dim PMax As Double, PMin As Double, bI1 As Integer, bI2 As Integer, iBox As Integer
        Select Case B.PlotType
            Case BarChartRenderer.PlotKind.bptBar, BarChartRenderer.PlotKind.bptBoxOutliers
                'added B.ErrBar.ShowErrorBar check below 7/9/10
                If B.PlotType = BarChartRenderer.PlotKind.bptBoxOutliers AndAlso B.ErrBar.ShowErrorBar = 0 Then Exit Sub
                PMax = -1.7E+308
                PMin = 1.7E+308
                ' ShowRawSymbol And a Boolean works bitwise with Option Strict Off, where True is
                ' -1. For example, ShowRawSymbol 1 with non-summary input gives 1 And -1 = 1, so
                ' the test passes; summary input gives 1 And 0 = 0.
                If (B.ErrBar.ShowRawSymbol And B.ProcDataInputType <> _ProcDataInputType.Summary) <> 0 Then
                    ' PY at iUse(1) and iUse(PD.N) are taken as the lowest and highest raw values,
                    ' so raw points start the range before error bars extend it.
                    PMin = PY(iUse(1))
                    PMax = PY(iUse(B.PD.N))
                End If
                For bI1 = 1 To B.BD.NumGrp1s 'Group 1 factor - X
                    For bI2 = 1 To B.BD.NumGrp2s 'Group 2 factor - times line
                        iBox = B.BD.iGroup(bI1, bI2)
                        If B.ErrBar.ErrHigh(iBox) > PMax Then PMax = B.ErrBar.ErrHigh(iBox)
                        If B.ErrBar.ErrLow(iBox) < PMin Then PMin = B.ErrBar.ErrLow(iBox)
                    Next bI2
                Next bI1
                If PMax > Max Then Max = PMax
                If PMin < Min Then Min = PMin
            Case Else
                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' Widens Max and Min for bar plots by each group's mean and error-bar ends, so bars and their
    ''' bars of error both fit. Other plot types leave the range untouched.
    ''' </summary>
    Private Sub ExtendRangeForMeans(ByRef Max As Double, ByRef Min As Double, ByRef B As BoxPlotStructure, ByRef PX As Double(), ByRef PY As Double(), ByRef PErrY As Double(), ByRef iPY As Integer())
        Dim PMax As Double, PMin As Double, bI1 As Integer, bI2 As Integer, iBox As Integer
        Select Case B.PlotType
            Case BarChartRenderer.PlotKind.bptBar
                PMax = -1.7E+308
                PMin = 1.7E+308
                For bI1 = 1 To B.BD.NumGrp1s 'Group 1 factor - X
                    For bI2 = 1 To B.BD.NumGrp2s 'Group 2 factor - times line
                        iBox = B.BD.iGroup(bI1, bI2)
                        If B.ErrBar.Mean(iBox) > PMax Then PMax = B.ErrBar.Mean(iBox)
                        If B.ErrBar.Mean(iBox) < PMin Then PMin = B.ErrBar.Mean(iBox)
                        If B.ErrBar.ErrHigh(iBox) > PMax Then PMax = B.ErrBar.ErrHigh(iBox)
                        If B.ErrBar.ErrLow(iBox) < PMin Then PMin = B.ErrBar.ErrLow(iBox)
                    Next bI2
                Next bI1
                If PMax > Max Then Max = PMax
                If PMin < Min Then Min = PMin
            Case Else
                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' Maps plot values from the nice data range onto the axis range that the axis helpers compute
    ''' for Min and Max. A is only read through a clone, so the caller's axis settings are not
    ''' changed.
    ''' </summary>
    Private Sub RescalePlotData(ByVal NumX As Integer, ByVal Min As Double, ByVal Max As Double, ByRef A As ChartStructures.AxisParmsType, ByRef PDA As ChartStructures.PlotArrayType(), ByVal ProcDataInputType As _ProcDataInputType)
        Dim Ax As ChartStructures.AxisParmsType, NiceMin As Double, AxisMax As Double, NiceMax As Double, WrkD As Double, Factor As Double
        Dim I As Integer
        ' Working on a clone means setting the data limits and the computed range writes only to
        ' Ax.
        Ax = A.Clone
        Ax.Ref.DataMax = Max
        Ax.Ref.DataMin = Min
        ' Ax is passed as both source and target, so the range is set in place on the clone before
        ' the scale is computed.
        AxisRangeCalculator.SetAxisRange(Ax, Ax, Min, Max)
        ChartHelpers.ComputeAxisScale(Ax)
        With Ax.Ref
            WrkD = .Minimum
            NiceMin = .DataMinNice
            AxisMax = .Maximum
            NiceMax = .DataMaxNice
        End With
        ' Linear map from the nice range onto the axis range. For example, with NiceMin 0, NiceMax
        ' 50, axis minimum 0 and maximum 100, Factor is 2 and a Y of 10 becomes 20.
        Factor = (AxisMax - WrkD) / (NiceMax - NiceMin)
        For I = 1 To NumX
            With PDA(I)
                ' -1.7E+308 marks a missing value, and it is left as it is so it stays
                ' recognisable after the mapping.
                If .Y <> -1.7E+308 Then
                    .Y = (.Y - NiceMin) * Factor + WrkD
                End If
                ' User deltas and bounds are moved only for summary input. Bounds take the same
                ' mapping as Y, and deltas, being widths, are only scaled by Factor.
                If ProcDataInputType = _ProcDataInputType.Summary Then
                    If .ErrY.UserDelta <> -1.7E+308 Then .ErrY.UserDelta = .ErrY.UserDelta * Factor
                    ' With NiceMin 10, Factor 2 and an axis minimum of 0, a lower bound of 15
                    ' becomes 10, while a delta of 5 becomes 10 through scaling alone.
                    If .ErrY.UserLowerBound <> -1.7E+308 Then .ErrY.UserLowerBound = (.ErrY.UserLowerBound - NiceMin) * Factor + WrkD
                    If .ErrY.UserUpperBound <> -1.7E+308 Then .ErrY.UserUpperBound = (.ErrY.UserUpperBound - NiceMin) * Factor + WrkD
                End If
            End With
        Next I
    End Sub
End Module
End Namespace

' Builds line-plot data and draws the shaded areas of a line chart. AddDataPoint appends points to
' a line, and ComputeGroupLimits merges the x, y and CL limits of every group in a line.
' PlotLinesByGroup and PlotGroupsByLine chart one group at a time: they set the other groups'
' point counts to zero, call ShowKMPlotDialog for each group, and restore the counts afterwards.
' ShowKMPlotDialog may open a modal editor before it calls CreateKMPlot. DrawShadedPlotLines and
' ShadeConfidenceBands filter each line's points into compact arrays and pass them to
' LineRenderer. All arrays here are 1-based, and element 0 is left unused.
Option Strict Off
Option Explicit On
Imports BRAVATRO.Enums

Namespace Charting
Partial Module KMPlotHelpers
    ''' <summary>
    ''' For each line from 1 to numLines, keeps only points whose Censor is zero or less and whose X
    ''' and Y both differ from -1.7E+308. The kept points are passed as one shaded polygon, in their
    ''' stored order, to LineRenderer.ClipPolygonToAxis.
    ''' </summary>
    Private Sub DrawShadedPlotLines(ByRef lineData() As ChartStructures.LinePlotDataType, ByVal numLines As Integer, ByRef plotLine As _
        ChartStructures.LinePlotLineType, ByRef basePlotLine As ChartStructures.LinePlotLineType, ByRef meta As ChartStructures.MetaType, ByRef gr _
         As System.Drawing.Graphics)
        Dim fillFormat As ChartStructures.FillFormatStructure
        Dim numPoints As Integer
        Dim xValues() As Double
        Dim yValues() As Double
        Dim lineIndex As Integer
        Dim pointIndex As Integer
        Try

            For lineIndex = 1 To numLines
                ' Sized to NumDataPoints so that every point can fit at indexes 1..N, even though
                ' some may be skipped; index 0 is never filled.
                ReDim xValues(lineData(lineIndex).NumDataPoints)
                ReDim yValues(lineData(lineIndex).NumDataPoints)
                numPoints = 0
                For pointIndex = 1 To lineData(lineIndex).NumDataPoints
                    With lineData(lineIndex).XYData(pointIndex)
                        ' Censored points (Censor > 0) are left out, so the shading follows only
                        ' the uncensored points.
                        If .Censor <= 0 Then
                            ' A point is dropped if either coordinate equals -1.7E+308, so a value
                            ' at that bound in X alone is enough to exclude it.
                            If (.X <> (-1.7E+308)) And (.Y <> (-1.7E+308)) Then
                                numPoints = numPoints + 1
                                xValues(numPoints) = .X
                                yValues(numPoints) = .Y
                            End If
                        End If
                    End With
                Next pointIndex
                ' A line with no qualifying points draws nothing and does not call GetFillFormat.
                If numPoints > 0 Then
                    ' Trimming to numPoints makes each array's upper bound equal the point count.
                    ' For example, 10 stored points with 3 skipped leave arrays with bounds of 7.
                    ReDim Preserve xValues(numPoints)
                    ReDim Preserve yValues(numPoints)
                    ' The fill format is chosen by the line's position, using the line's shade
                    ' settings and the line styles of this plot line and of the base plot line.
                    fillFormat = LineRenderer.GetFillFormat(lineIndex, plotLine.PlotLineShade, plotLine.PlotLine.Line, basePlotLine.PlotLine.Line)
                    LineRenderer.ClipPolygonToAxis(plotLine.PlotLineShade.FillDirection, numPoints, xValues, yValues, fillFormat, meta, gr)
                End If
            Next lineIndex

            ' Shrinks the work arrays to a single element once all lines are drawn.
            ReDim xValues(0)
            ReDim yValues(0)

        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds two point lists for each line, one from the Upper values and one from the Lower
    ''' values, and passes both to LineRenderer.DrawBand. The band's fill format comes from the CL
    ''' shade, the CL line and the main line styles.
    ''' </summary>
    Private Sub ShadeConfidenceBands(ByRef lineData() As ChartStructures.LinePlotDataType, ByVal numLines As Integer, ByRef plotLine As _
        ChartStructures.LinePlotLineType, ByRef basePlotLine As ChartStructures.LinePlotLineType, ByRef meta As ChartStructures.MetaType, ByRef gr _
         As System.Drawing.Graphics)
        Dim fillFormat As ChartStructures.FillFormatStructure
        Dim numLower As Integer
        Dim numUpper As Integer
        Dim lowerX() As Double
        Dim upperX() As Double
        Dim lowerY As Double()
        Dim upperY() As Double
        Dim lineIndex As Integer
        Dim pointIndex As Integer
        Try

            For lineIndex = 1 To numLines
                ' All four arrays are sized to the full point count because either list may keep
                ' every point.
                ReDim upperX(lineData(lineIndex).NumDataPoints)
                ReDim lowerX(lineData(lineIndex).NumDataPoints)
                ReDim upperY(lineData(lineIndex).NumDataPoints)
                ReDim lowerY(lineData(lineIndex).NumDataPoints)
                numUpper = 0
                numLower = 0
                For pointIndex = 1 To lineData(lineIndex).NumDataPoints
                    With lineData(lineIndex).XYData(pointIndex)
                        ' As in DrawShadedPlotLines, censored points are skipped, and so is any
                        ' point whose X equals -1.7E+308, whatever its bounds hold.
                        If .Censor <= 0 Then
                            If .X <> (-1.7E+308) Then
                                ' Upper and Lower are tested separately, so the two lists can
                                ' differ in length. Example: 5 points, where 4 have an Upper and 3
                                ' have a Lower, give numUpper = 4 and numLower = 3.
                                If .Upper <> (-1.7E+308) Then
                                    numUpper = numUpper + 1
                                    upperX(numUpper) = .X
                                    upperY(numUpper) = .Upper
                                End If
                                If .Lower <> (-1.7E+308) Then
                                    numLower = numLower + 1
                                    lowerX(numLower) = .X
                                    lowerY(numLower) = .Lower
                                End If
                            End If
                        End If
                    End With
                Next pointIndex
                If (numUpper Or (numLower > 0)) Then
                    ' Each pair of arrays is trimmed to its own count. A list with no points keeps
                    ' only its unused element 0.
                    ReDim Preserve upperX(numUpper)
                    ReDim Preserve upperY(numUpper)
                    ReDim Preserve lowerX(numLower)
                    ReDim Preserve lowerY(numLower)
                    ' This GetFillFormat call passes both the CL line and the main plot line, as
                    ' well as the base line.
                    fillFormat = LineRenderer.GetFillFormat(lineIndex, plotLine.CLShade, plotLine.CLLine.Line, plotLine.PlotLine.Line, basePlotLine.PlotLine.Line)
                    LineRenderer.DrawBand(numUpper, numLower, upperX, upperY, lowerX, lowerY, fillFormat, meta, gr)
                End If
            Next lineIndex

            ' Frees the band arrays down to one element each after every line has been handled.
            ReDim upperX(0)
            ReDim lowerX(0)
            ReDim upperY(0)
            ReDim lowerY(0)

        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Gives every group of a line the same limits. The first pass folds each group's Min and Max
    ''' for X, Y and CL into running values for the line. The second pass writes those running
    ''' values back into every group of that line.
    ''' </summary>
    Private Sub ComputeGroupLimits(ByRef lineData() As ChartStructures.LinePlotLineDataType)
        Dim lineIndex As Integer
        ' Starts at 1, so element 0 of lineData is never touched. Each line is handled on its own,
        ' and limits are never shared across lines.
        For lineIndex = 1 To lineData.GetUpperBound(0)
            Dim xMin As Double
            Dim xMax As Double
            Dim yMin As Double
            Dim yMax As Double
            Dim clMin As Double
            Dim clMax As Double
            ' Min values start at 1.7E+308 and Max values at -1.7E+308. A line with zero groups
            ' keeps these starting values, but they are written to no group.
            xMin = 1.7E+308
            xMax = -1.7E+308
            yMin = 1.7E+308
            yMax = -1.7E+308
            clMin = 1.7E+308
            clMax = -1.7E+308
            Dim groupIndex As Integer
            ' Both Min and Max of each group are passed, so the line's range covers the full span
            ' of every group.
            For groupIndex = 1 To lineData(lineIndex).NumGroups
                MathHelper.UpdateMinMax(lineData(lineIndex).Groups(groupIndex).XMinMax.Min, xMin, xMax)
                MathHelper.UpdateMinMax(lineData(lineIndex).Groups(groupIndex).XMinMax.Max, xMin, xMax)
                MathHelper.UpdateMinMax(lineData(lineIndex).Groups(groupIndex).YMinMax.Min, yMin, yMax)
                MathHelper.UpdateMinMax(lineData(lineIndex).Groups(groupIndex).YMinMax.Max, yMin, yMax)
                MathHelper.UpdateMinMax(lineData(lineIndex).Groups(groupIndex).CLMinMax.Min, clMin, clMax)
                MathHelper.UpdateMinMax(lineData(lineIndex).Groups(groupIndex).CLMinMax.Max, clMin, clMax)
            Next groupIndex

            ' Runs only after the first loop has seen every group, so each group receives the
            ' merged values rather than a partial result.
            For groupIndex = 1 To lineData(lineIndex).NumGroups
                lineData(lineIndex).Groups(groupIndex).XMinMax.Min = xMin
                lineData(lineIndex).Groups(groupIndex).XMinMax.Max = xMax
                lineData(lineIndex).Groups(groupIndex).YMinMax.Min = yMin
                lineData(lineIndex).Groups(groupIndex).YMinMax.Max = yMax
                lineData(lineIndex).Groups(groupIndex).CLMinMax.Min = clMin
                lineData(lineIndex).Groups(groupIndex).CLMinMax.Max = clMax
            Next groupIndex
        Next lineIndex
    End Sub

    ''' <summary>
    ''' Adds a note to the panel and, when numPlots &gt; 0, registers a new metafile name, fills the
    ''' input parameters, optionally shows the plot form modally, and then calls CreateKMPlot. When
    ''' numPlots is 0, only the note is written.
    ''' </summary>
    Private Sub ShowKMPlotDialog(ByRef plotKind As PlotKind, ByRef indPlots As Integer, ByRef numPlots As Integer, ByRef lineData() As _
        ChartStructures.LinePlotLineDataType, ByRef labels As ChartStructures.LabelSubstitutesType, ByRef numMetaFiles As Integer, ByRef metaFileNames() As String, ByRef editIndex As _
        Integer, ByRef inStringIndex As Integer, ByRef variables() As PlotData.VariableInfo, ByRef panel As BRAVATRO.PanelFrm, ByVal notes As String)
        Dim parms As ChartStructures.SpInParmsType
        ' A blank or whitespace-only note is replaced by a default built from string-table text
        ' around the title label labels.T.
        If Trim(notes) = "" Then notes = StringTable2.GetText(535043) & labels.T & StringTable2.GetText(358477)
        RichTextHelper.AppendNote(panel.RichTextBox_Notes, notes)
        If numPlots > 0 Then
            parms.Labels = labels.Clone
            parms.IndPlots = indPlots

            ' metaFileNames grows by one for each plot, so the new name sits at index
            ' numMetaFiles. Example: with 2 names already listed, the count becomes 3 and the name
            ' is stored at index 3.
            numMetaFiles = numMetaFiles + 1
            ReDim Preserve metaFileNames(numMetaFiles)
            metaFileNames(numMetaFiles) = FileHelpers.MakeMetaFileName(StringTable2.GetText(531980), StringTable2.GetText(531842))
            parms.MetaFileName = metaFileNames(numMetaFiles)
            ' The edit flag is read from element 0 of the variable at editIndex. Any nonzero value
            ' asks for the interactive form.
            parms.EditInteractive = variables(editIndex).Values(0)

            parms.Formtype = _FormType.KMPlotFrm
            parms.GraphicsInitType = 2
            ' The form is shown only when editing is requested and the report is not in batch
            ' mode. Otherwise the plot is built directly.
            If (parms.EditInteractive <> 0) And (Not ReportSettings.BatchMode) Then
                AppContext.ChartFormFactory.KMPlotForm.KMPlot.PlotType = plotKind
                With AppContext.ChartFormFactory.KMPlotForm
                    ' The form is handed the results of Clone rather than the local parms and
                    ' lineData references.
                    .KMInParms.SpInParms = parms.Clone
                    .KMInParms.InString = variables(inStringIndex).Values(0)
                    .KMInParms.LineData = lineData.Clone
                    Dim result As System.Windows.Forms.DialogResult = AppContext.ChartFormFactory.KMPlotForm.ShowDialog
                    ' The edited input string is copied back into the variable only when the form
                    ' was not cancelled. A cancelled edit leaves the earlier string in place.
                    If Not AppContext.ChartFormFactory.KMPlotForm.Cancelled Then variables(inStringIndex).Values(0) = .KMInParms.InString
                    AppContext.ChartFormFactory.KMPlotForm.Dispose()
                End With
            End If
            ' Runs whether or not the form was shown, and uses whatever input string the variable
            ' now holds.
            CreateKMPlot(plotKind, parms, lineData, variables(inStringIndex).Values(0))
        End If
    End Sub

    '	*************************************************************************
    '	ADD DATA POINT TO PLOT LINE
    '	*************************************************************************
    Friend Sub AddDataPoint(ByVal x As Double, ByVal y As Double, ByVal lower As Double, ByVal upper As Double, ByVal censor As Integer, ByRef plotLineData _
        As ChartStructures.LinePlotDataType)
        ' When the line is empty, XYData is redimensioned to a single element and all limits are
        ' reset. Any earlier points stored in the array are dropped, and the line starts afresh.
        If plotLineData.NumDataPoints = 0 Then
            '	Add one
            ReDim Preserve plotLineData.XYData(0)
            ' Min starts at 1.7E+308 and Max at -1.7E+308 for X, Y and CL, so the first point
            ' added sets the running range.
            plotLineData.XMinMax.Min = (1.7E+308)
            plotLineData.XMinMax.Max = -(1.7E+308)
            plotLineData.YMinMax.Min = (1.7E+308)
            plotLineData.YMinMax.Max = -(1.7E+308)
            plotLineData.CLMinMax.Min = (1.7E+308)
            plotLineData.CLMinMax.Max = -(1.7E+308)
        End If
        ' Points are stored from index 1 up. The count is raised before the store, so it always
        ' equals the index of the last point.
        plotLineData.NumDataPoints = plotLineData.NumDataPoints + 1
        ' Grows the array with 30 spare slots. Example: the first point finds bound 0 and count 1,
        ' so the array grows to 31. The 32nd point then grows it to 62.
        If plotLineData.NumDataPoints > plotLineData.XYData.GetUpperBound(0) Then ReDim Preserve plotLineData.XYData(plotLineData.NumDataPoints + 30)
        plotLineData.XYData(plotLineData.NumDataPoints).X = x
        plotLineData.XYData(plotLineData.NumDataPoints).Y = y
        plotLineData.XYData(plotLineData.NumDataPoints).Lower = lower
        plotLineData.XYData(plotLineData.NumDataPoints).Upper = upper
        plotLineData.XYData(plotLineData.NumDataPoints).Censor = censor
        ' Limits are updated for every point, censored ones included. Lower and Upper both feed
        ' the single CL range.
        MathHelper.UpdateMinMax(x, plotLineData.XMinMax.Min, plotLineData.XMinMax.Max)
        MathHelper.UpdateMinMax(y, plotLineData.YMinMax.Min, plotLineData.YMinMax.Max)
        MathHelper.UpdateMinMax(lower, plotLineData.CLMinMax.Min, plotLineData.CLMinMax.Max)
        MathHelper.UpdateMinMax(upper, plotLineData.CLMinMax.Min, plotLineData.CLMinMax.Max)
    End Sub

    ''' <summary>
    ''' Makes one chart per group, labelled from groupLabels. For each group, only that group's
    ''' points stay visible on every line. The point counts are saved first and restored at the end.
    ''' </summary>
    Friend Sub PlotLinesByGroup(ByRef plotKind As PlotKind, ByRef numPlots As Integer, ByRef numGroups As Integer, ByRef lineData() As _
        ChartStructures.LinePlotLineDataType, ByRef labels As ChartStructures.LabelSubstitutesType, ByRef inStringIndex As Integer, ByRef editIndex As _
        Integer, ByRef numMetaFiles As Integer, ByRef metaFileNames() As String, ByRef variables() As PlotData.VariableInfo, ByRef panel As BRAVATRO.PanelFrm, ByVal groupLabels() _
        As String, Optional ByVal subTitle As String = "")

        Dim notes As String
        Dim savedCounts(,) As Integer
        Dim numLines As Integer
        Dim lineIndex As Integer
        Dim otherGroup As Integer
        Dim storeGroup As Integer
        Dim storeLine As Integer
        Dim groupIndex As Integer
        Dim restoreGroup As Integer
        Dim restoreLine As Integer

        ' Because lines are 1-based, the upper bound equals the number of lines. An array holding
        ' only element 0, or none, returns at once.
        numLines = lineData.GetUpperBound(0)
        If numLines < 1 Then Exit Sub

        ' Merges limits first so every group of a line carries the same range before the groups
        ' are charted one by one.
        ComputeGroupLimits(lineData)

        ' Counts are stored as (group, line) and are read back in the same order during the loop
        ' and the restore.
        ReDim savedCounts(numGroups, numLines)
        For storeGroup = 1 To numGroups
            For storeLine = 1 To numLines
                savedCounts(storeGroup, storeLine) = lineData(storeLine).Groups(storeGroup).NumDataPoints
            Next storeLine
        Next storeGroup

        For groupIndex = 1 To numGroups
            ' The note names the group by its number, and a case-insensitive text substitution is
            ' then applied to it.
            notes = StringTable2.GetText(535043) & labels.T & StringTable2.GetText(535062) & CStr(groupIndex)
            notes = FormatHelpers.ReplaceIgnoreCase(notes, StringTable2.GetText(535095), StringTable2.GetText(131526))
            ' The group label comes from the groupLabels argument, indexed 1..numGroups.
            labels.Z = groupLabels(groupIndex)
            labels.T2 = subTitle
            ' The subtitle is extended with the G and Z labels only when both are non-empty.
            ' Otherwise it stays as subTitle.
            If (labels.G <> "") And (labels.Z <> "") Then labels.T2 = labels.T2 & StringTable2.GetText(271949) & labels.G & StringTable2.GetText(519221) & labels.Z
            ' Trim removes any leading or trailing spaces left by the concatenation.
            labels.T2 = Trim(labels.T2)
            For lineIndex = 1 To numLines
                With lineData(lineIndex).Groups(groupIndex)
                    ' The current group's saved count is restored first, because an earlier pass
                    ' of the loop set it to zero.
                    .NumDataPoints = savedCounts(groupIndex, lineIndex)
                    For otherGroup = 1 To numGroups
                        ' Other groups' counts are set to zero while their point arrays are left
                        ' intact, so the saved counts can bring them back after the loop.
                        If otherGroup <> groupIndex Then lineData(lineIndex).Groups(otherGroup).NumDataPoints = 0
                    Next otherGroup
                End With
            Next lineIndex

            ' The literal 1 is passed for the ByRef indPlots, so the called method works on a
            ' temporary copy.
            ShowKMPlotDialog(plotKind, 1, numPlots, lineData, labels, numMetaFiles, metaFileNames, editIndex, inStringIndex, variables, panel, notes)
        Next groupIndex

        ' Restores every saved count after the last group, so lineData leaves with the same counts
        ' it arrived with.
        For restoreGroup = 1 To numGroups
            For restoreLine = 1 To numLines
                With lineData(restoreLine).Groups(restoreGroup)
                    .NumDataPoints = savedCounts(restoreGroup, restoreLine)
                End With
            Next restoreLine
        Next restoreGroup

    End Sub

    ''' <summary>
    ''' Follows the same save, isolate and restore steps as PlotLinesByGroup. The only difference is
    ''' that each group's label is taken from the first line's group entry instead of from a
    ''' separate array.
    ''' </summary>
    Friend Sub PlotGroupsByLine(ByRef plotKind As PlotKind, ByRef numPlots As Integer, ByRef numGroups As Integer, ByRef lineData() As _
        ChartStructures.LinePlotLineDataType, ByRef labels As ChartStructures.LabelSubstitutesType, ByRef inStringIndex As Integer, ByRef editIndex As _
        Integer, ByRef numMetaFiles As Integer, ByRef metaFileNames() As String, ByRef variables() As PlotData.VariableInfo, ByRef panel As BRAVATRO.PanelFrm, Optional _
        ByVal subTitle As String = "")

        Dim notes As String
        Dim savedCounts(,) As Integer
        Dim numLines As Integer
        Dim groupIndex As Integer
        Dim lineIndex As Integer
        Dim otherGroup As Integer
        Dim storeGroup As Integer
        Dim storeLine As Integer
        Dim restoreGroup As Integer
        Dim restoreLine As Integer

        ' An array with no lines beyond element 0 returns before any limits are merged.
        numLines = lineData.GetUpperBound(0)
        If numLines < 1 Then Exit Sub

        ' Merges limits before any group's points are hidden by the count changes below.
        ComputeGroupLimits(lineData)

        ReDim savedCounts(numGroups, numLines)
        For storeGroup = 1 To numGroups
            For storeLine = 1 To numLines
                savedCounts(storeGroup, storeLine) = lineData(storeLine).Groups(storeGroup).NumDataPoints
            Next storeLine
        Next storeGroup

        For groupIndex = 1 To numGroups
            notes = StringTable2.GetText(535043) & labels.T & StringTable2.GetText(535062) & CStr(groupIndex)
            notes = FormatHelpers.ReplaceIgnoreCase(notes, StringTable2.GetText(535095), StringTable2.GetText(131526))
            labels.Z = lineData(1).Groups(groupIndex).Label
            labels.T2 = subTitle
            If (labels.G <> "") And (labels.Z <> "") Then labels.T2 = labels.T2 & StringTable2.GetText(271949) & labels.G & StringTable2.GetText(519221) & labels.Z
            labels.T2 = Trim(labels.T2)
            For lineIndex = 1 To numLines
                With lineData(lineIndex).Groups(groupIndex)
                    .NumDataPoints = savedCounts(groupIndex, lineIndex)
                    For otherGroup = 1 To numGroups
                        If otherGroup <> groupIndex Then lineData(lineIndex).Groups(otherGroup).NumDataPoints = 0
                    Next otherGroup
                End With
            Next lineIndex

            ' Called once per group. Each call can add a metafile name and a note.
            ShowKMPlotDialog(plotKind, 1, numPlots, lineData, labels, numMetaFiles, metaFileNames, editIndex, inStringIndex, variables, panel, notes)
        Next groupIndex

        ' Puts back the original counts for every group and line once all groups are charted.
        For restoreGroup = 1 To numGroups
            For restoreLine = 1 To numLines
                With lineData(restoreLine).Groups(restoreGroup)
                    .NumDataPoints = savedCounts(restoreGroup, restoreLine)
                End With
            Next restoreLine
        Next restoreGroup

    End Sub

    <System.Serializable()>
    Partial Friend Structure KMPlotType
        Implements ICloneable
        ''' <summary>
        ''' Fields declared with Dim inside a Structure are Public.
        ''' </summary>
        Dim Version As Integer
        ''' <summary>
        ''' Array fields such as Axis hold Nothing until they are sized with ReDim.
        ''' </summary>
        Dim Axis() As ChartStructures.AxisParmsType
        Dim Ex As ChartStructures.DataLimitsType
        Dim GridLine1() As ChartStructures.Line1Type
        Dim GridLine2() As ChartStructures.Line1Type
        Dim Line() As ChartStructures.ActiveLineStructure
        Dim Labs As ChartStructures.TitlesStructure
        Dim Legend As ChartStructures.LegendType
        Dim Meta As ChartStructures.MetaType
        Dim MF As System.Drawing.Imaging.Metafile
        Dim MFName As String
        Dim NumItems As Integer
        Dim NumLines As Integer
        Dim NumOrder As Integer
        Dim NumGroupLines As Integer
        Dim NumSymRefs As Integer
        Dim Order() As Integer
        Dim SubOrderIndexes() As Integer
        Dim SubOrder() As Integer
        Dim PD As KMPlotDataType
        Dim NumExtraLines As Integer
        Dim ExtraLines() As ChartStructures.ExtraLineStructure
        Dim ExtraLineAddEnds() As ChartStructures.LineAddEndsType
        Dim ExtraSymbols As ChartStructures.SymbolGroupsStructure
        Dim PlotLines() As ChartStructures.LinePlotLineType
        Dim DataSymbols As ChartStructures.SymbolGroupsStructure
        Dim CensorSymbols As ChartStructures.SymbolGroupsStructure
        Dim DataSymShift As Integer
        Dim CensorSymShift As Integer
        Dim LegendLineSymSource As LegendSymbolSource
        Dim CensorTick As ChartStructures.TickmarkStructure
        Dim XRefValsLine As ChartStructures.Line1Type
        Dim YRefValsLine As ChartStructures.Line1Type
        Dim XRefValsLabs As ChartStructures.RefValsStructure
        Dim YRefValsLabs As ChartStructures.RefValsStructure
        Dim RefLineSingle As ChartStructures.Line1Type
        Dim PlotType As PlotKind
        Dim DataType As DataKind
        Dim NumPlotLinesDisplayed As Integer
        Dim MaxDataIndex As Integer
        Dim NumOrderDisplayed As Integer
        Dim HasDataSyms As Boolean
        Dim SmallDataSyms As Boolean
        Dim DataSymIndex As Integer
        Dim HasCensorSyms As Boolean
        Dim HasRefLines As Boolean
        Dim DataBounds As ChartStructures.DataLimitsType
        Dim YNumFormat As _NumFormatCategory
        Dim XNumFormat As _NumFormatCategory
        Dim HasMainLineFill As Boolean
        Dim HasMainCI As Boolean
        Dim HasFitCI As Boolean
        Dim HasLegend As Boolean
        Dim HasRefLineSingle As Boolean
        Dim RefLineSingleValue As Double
        Dim RefLineSingleTitle As String
        Dim Has1Group As Boolean
        Dim HasT2 As Boolean
        Dim RescaleExData As Boolean
        Dim XDisplayIndexes As Boolean
    End Structure

End Module
End Namespace

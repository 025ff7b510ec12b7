' Builds a contour plot from parallel 1-based x, y and z arrays, optionally lets the user edit it
' in the contour form, then renders it through CreateContourPlot. EditContourPlot packs the points
' into a PlotArrayType array and adds one metafile name to the caller's list. It fills an
' SpInParmsType with the labels, row count and metafile name. The option string in
' variables(variableIndex).Options(0) goes to the form and, if the dialog is not cancelled, the
' edited string is written back before rendering. ContourPlotType holds the contour plot settings,
' and its Clone copies nested arrays element by element.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ContourRenderer
    Public Sub EditContourPlot(ByRef plotSubType As _ContourSubType, ByRef count As Integer, ByRef xValues() As Double, ByRef yValues() As Double, ByRef zValues() As Double, ByRef labels As LabelSubstitutesType, ByRef metaFileCount As Integer, ByRef metaFileNames() As String, ByRef editIndex As Integer, ByRef variableIndex As Integer, ByRef variables() As PlotData.VariableInfo, ByRef report As Object)
        Dim spParms As SpInParmsType
        Dim plotPoints() As PlotArrayType, pointIndex As Integer
        ' The notes box is read from the report by late-bound property name, a note is appended,
        ' and the box is assigned back through the same property.
        Dim notes As RichTextBox = CallByName(report, StringTable2.GetText(43706), CallType.Get)
        RichTextHelper.AppendNote(notes, StringTable2.GetText(533110))
        CallByName(report, StringTable2.GetText(43706), CallType.Let, notes)

        ' With a count of zero or less the note is still appended, but no metafile name is added
        ' and nothing is plotted.
        If count > 0 Then
            'Build in data for wireframe
            spParms.Labels = labels.Clone
            spParms.NumRows = count

            ' GroupName is sized from NumGroups, which this method never sets.
            ReDim spParms.GroupName(spParms.NumGroups)
            ' Point arrays are 1-based with index 0 unused, so each input array needs at least
            ' count + 1 elements; for count 3, plotPoints spans 0 to 3 and entries 1 to 3 are
            ' filled.
            ReDim plotPoints(count)
            For pointIndex = 1 To count
                With plotPoints(pointIndex)
                    .X = xValues(pointIndex)
                    .Y = yValues(pointIndex)
                    .Z = zValues(pointIndex)
                End With
            Next
            ' The count is raised before the array is grown, so names stay 1-based; a count of 2
            ' becomes 3, the array becomes 0 to 3 with earlier names preserved, and the new name
            ' lands at index 3.
            metaFileCount = metaFileCount + 1
            ReDim Preserve metaFileNames(metaFileCount)
            metaFileNames(metaFileCount) = FileHelpers.MakeMetaFileName(StringTable2.GetText(533149), StringTable2.GetText(531842))
            spParms.MetaFileName = metaFileNames(metaFileCount)
            ' The interactive flag comes from the first option of the variable at editIndex, which
            ' may differ from the variable whose option string is edited and plotted.
            spParms.EditInteractive = variables(editIndex).Options(0)
            spParms.Formtype = _FormType.ContourPlotFrm

            ' The dialog is skipped in batch mode or when the flag is zero, and the plot is then
            ' built from the stored option string unchanged.
            If spParms.EditInteractive <> 0 And Not ReportSettings.BatchMode Then
                AppContext.ChartFormFactory.ContourPlotForm().ContourPlot.PlotSubType = plotSubType
                With AppContext.ChartFormFactory.ContourPlotForm()
                    ' The form receives clones of the parameters and points, so its edits do not
                    ' reach spParms or plotPoints used in the rendering call below.
                    .ContourInput.SPL = spParms.Clone()
                    .ContourInput.SPL.GraphicsInitType = 2
                    .ContourInput.InString = variables(variableIndex).Options(0)
                    .ContourInput.XYZData = plotPoints.Clone
                    AppContext.ChartFormFactory.ContourPlotForm().ShowDialog()
                    ' Only a confirmed dialog replaces the stored option string, so a cancel
                    ' leaves the previous settings for both rendering and later calls.
                    If Not AppContext.ChartFormFactory.ContourPlotForm().Cancelled Then variables(variableIndex).Options(0) = .ContourInput.InString
                End With
                Call AppContext.ChartFormFactory.ContourPlotForm().Dispose()
            End If

            ' Rendering runs whether or not the dialog was shown, using the option string as it
            ' stands after the optional edit.
            CreateContourPlot(plotSubType,
                              spParms,
                              plotPoints,
                              variables(variableIndex).Options(0))

        End If

    End Sub

    <Serializable()> Partial Public Structure ContourPlotType
        Implements System.ICloneable
        Dim Version As Integer '  RESERVED FOR LATER USE
        Dim Axis() As AxisParmsType '1=X, 2=Y
        Dim DataLimits As ContourDataLimitsType
        Dim GridLine1() As Line1Type '  0 = MAJOR X, 1 = MINOR X, 2 = MAJOR Y, 3 = MINOR Y Gridlines
        Dim GridLine2() As Line1Type '  0 = MAJOR X, 1 = MINOR X, 2 = MAJOR Y, 3 = MINOR Y Gridlines
        Dim Line() As ActiveLineStructure
        Dim Labs As TitlesStructure
        Dim Legend As LegendType
        Dim LegendValueFormat As NumberFormatStructure
        Dim Meta As MetaType

        ''' <summary>
        ''' Clone assigns this Metafile by reference, so a copy and its source share the same image
        ''' object.
        ''' </summary>
        Dim MetaFile As System.Drawing.Imaging.Metafile '  Meta File Specification
        Dim MFName As String '  Name of Meta File
        Dim NumItems As Integer '  Number of Statistics to be Output
        Dim NumLines As Integer '  Number of active lines on x-y screen
        Dim NumOrder As Integer ' #observations on file connection
        Dim NumSyms As Integer '  Number of symbol cycles used
        Dim NumSymRefs As Integer

        Dim Order() As Integer ' Optional data ordering for difficult files
        Dim PlotData As ContourPlotDataType

        Dim NumExtraLines As Integer
        Dim ExtraLines() As ExtraLineStructure
        Dim ExtraLineAddEnds() As LineAddEndsType

        Dim ExtraSymbols As SymbolGroupsStructure

        Dim ZAxis As AxisParmsType '  Vertical Z-Axis is always a linear axis.
        Dim ContourLines As LineType '  Line Characteristics for the Contour Lines
        Dim ObsPerGridPt As Integer
        Dim SmoothFactor As Double

        Dim ShowDataSymbol As Integer
        Dim DataSymbol As SymbolStructure

        Dim CustomContourVals As String
        Dim ContourValLabs As RefValsStructure

        Dim ShowGradientFill As Integer
        Dim GradientFill As GradientStructure
        Dim GradientTransparency As Integer

        Dim GradientResolution As Integer
        Dim GradientRangeType As Integer
        Dim GradientRangeCustomMin As Double
        Dim GradientRangeCustomMax As Double
        Dim GradientLegend As GradientLegendStructure
        Dim ContourSettings As ContourPlotList

        Dim PlotSubType As _ContourSubType
        ''' <summary>
        ''' Each array that is Nothing stays Nothing in the copy, and every other array is rebuilt
        ''' with the same upper bound, with each element cloned so that the copy's elements are
        ''' separate from the source's. Nested structures are copied through their own Clone, while
        ''' scalars, strings and the metafile are assigned directly.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone

            Dim copy As New ContourPlotType
            ' Version is set before the With block; everything else is copied through the With on
            ' copy.
            copy.Version = Version
            With copy

                Dim axisIndex, grid1Index, axisUpper, lineIndex As Integer
                If Not Axis Is Nothing Then
                    axisUpper = Axis.GetUpperBound(0)
                    ' ReDim with the source's upper bound gives a zero-based array of the same
                    ' length; for an Axis running 0 to 2 the copy gets three freshly cloned
                    ' entries.
                    ReDim .Axis(axisUpper)
                    For axisIndex = 0 To axisUpper
                        .Axis(axisIndex) = Axis(axisIndex).Clone()
                    Next
                End If
                .DataLimits = DataLimits.Clone()

                Dim grid1Upper As Integer
                If Not GridLine1 Is Nothing Then
                    grid1Upper = GridLine1.GetUpperBound(0)
                    ReDim .GridLine1(grid1Upper)
                    For grid1Index = 0 To grid1Upper
                        .GridLine1(grid1Index) = GridLine1(grid1Index).Clone()
                    Next
                End If
                Dim grid2Upper, grid2Index As Integer
                If Not GridLine2 Is Nothing Then
                    grid2Upper = GridLine2.GetUpperBound(0)
                    ReDim .GridLine2(grid2Upper)
                    For grid2Index = 0 To grid2Upper
                        .GridLine2(grid2Index) = GridLine2(grid2Index).Clone()
                    Next
                End If
                Dim lineUpper As Integer
                If Not Line Is Nothing Then
                    lineUpper = Line.GetUpperBound(0)
                    ReDim .Line(lineUpper)
                    For lineIndex = 0 To lineUpper
                        .Line(lineIndex) = Line(lineIndex).Clone()
                    Next
                End If
                .Labs = Labs.Clone()
                .Legend = Legend.Clone()
                .LegendValueFormat = LegendValueFormat.Clone()
                .Meta = Meta.Clone()
                .MetaFile = MetaFile
                .MFName = MFName
                .NumItems = NumItems
                .NumLines = NumLines
                .NumOrder = NumOrder
                .NumSyms = NumSyms
                .NumSymRefs = NumSymRefs
                If Not Order Is Nothing Then
                    ' Array.Clone returns Object, so the result is cast back to Integer(); a
                    ' shallow copy is enough because the elements are plain integers.
                    .Order = CType(Order.Clone, Integer())
                End If
                .PlotData = PlotData.Clone()
                ' NumExtraLines is copied as a plain value and is not checked against the length
                ' of ExtraLines.
                .NumExtraLines = NumExtraLines
                Dim extraUpper, extraIndex As Integer
                If Not ExtraLines Is Nothing Then
                    extraUpper = ExtraLines.GetUpperBound(0)
                    ReDim .ExtraLines(extraUpper)
                    For extraIndex = 0 To extraUpper
                        .ExtraLines(extraIndex) = ExtraLines(extraIndex).Clone()
                    Next
                End If
                Dim addEndsUpper, addEndsIndex As Integer
                If Not ExtraLineAddEnds Is Nothing Then
                    addEndsUpper = ExtraLineAddEnds.GetUpperBound(0)
                    ReDim .ExtraLineAddEnds(addEndsUpper)
                    For addEndsIndex = 0 To addEndsUpper
                        .ExtraLineAddEnds(addEndsIndex) = ExtraLineAddEnds(addEndsIndex).Clone()
                    Next
                End If
                .ExtraSymbols = ExtraSymbols.Clone()
                .ZAxis = ZAxis.Clone()
                .ContourLines = ContourLines.Clone()
                .ObsPerGridPt = ObsPerGridPt
                .SmoothFactor = SmoothFactor
                .ShowDataSymbol = ShowDataSymbol
                .DataSymbol = DataSymbol.Clone()
                .CustomContourVals = CustomContourVals
                .ContourValLabs = ContourValLabs.Clone()
                .ShowGradientFill = ShowGradientFill
                .GradientFill = GradientFill.Clone()
                .GradientTransparency = GradientTransparency
                .GradientResolution = GradientResolution
                .GradientRangeType = GradientRangeType
                .GradientRangeCustomMin = GradientRangeCustomMin
                .GradientRangeCustomMax = GradientRangeCustomMax
                .GradientLegend = GradientLegend.Clone()
                .ContourSettings = ContourSettings.Clone()
                .PlotSubType = PlotSubType

            End With
            Return copy

        End Function
    End Structure


End Module
End Namespace

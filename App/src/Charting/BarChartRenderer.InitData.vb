' Builds a box-plot input structure for bar charts: it fills the SPL group counts, name arrays and
' axis labels and the XYData points, then can show the bar-chart dialog and finish the graphics.
' The Init routines cover three input shapes: one value per group, a grid of values over two
' factors, and per-row observations that carry group indices. Every array here is 1-based: ReDim
' to a count leaves index 0 unused, and the caller's arrays are read from index 1. Each point
' records Grp1 as its x position, Grp2 as its series within that x, and Group as a flattened cell
' number. ConfigurePlotAndShowDialog reads the SPL and XYData that an Init routine filled.
Namespace Charting
Partial Module BarChartRenderer
    ''' <summary>
    ''' Makes one bar per group. Grp1, Group and X all equal the group index and Grp2 is fixed at 1,
    ''' so NumRows equals NumGroups. values and groupNames are read up to index numGroups, so each
    ''' needs at least numGroups + 1 elements. For example, numGroups = 3 gives XYData(1..3) with X
    ''' = 1, 2, 3.
    ''' </summary>
    Friend Sub InitSingleFactorData(ByVal numGroups As Integer, ByVal values As Double(), ByVal groupNames() As String, ByVal xLabel As String, ByVal yLabel As String, ByVal title As String, ByVal title2 As String, ByRef plotIn As BoxPlotModule.BoxPlotInStructure)

        ' ReDim to numGroups gives indices 0..numGroups, and slot 0 keeps its default value.
        ReDim plotIn.XYData(numGroups)
        plotIn.SPL.NumGroups = numGroups
        plotIn.SPL.NumGrp1s = plotIn.SPL.NumGroups
        plotIn.SPL.NumGrp2s = 1
        plotIn.SPL.NumRows = plotIn.SPL.NumGroups
        ReDim plotIn.SPL.GroupName(plotIn.SPL.NumGroups)
        ReDim plotIn.SPL.Grp1Name(plotIn.SPL.NumGrp1s)
        ReDim plotIn.SPL.Grp2Name(plotIn.SPL.NumGrp2s)

        For Grp1 As Integer = 1 To plotIn.SPL.NumGroups
            plotIn.SPL.GroupName(Grp1) = groupNames(Grp1)
            plotIn.SPL.Grp1Name(Grp1) = groupNames(Grp1)
            With plotIn.XYData(Grp1)
                .Grp1 = Grp1
                .Grp2 = 1
                .Group = Grp1
                .Y = values(Grp1)
                .X = Grp1
            End With
        Next Grp1
        plotIn.SPL.Labels.X = xLabel
        plotIn.SPL.Labels.Y = yLabel
        ' The group label reuses the x label because the grouping factor and the x axis are the
        ' same factor here.
        plotIn.SPL.Labels.G = plotIn.SPL.Labels.X
        plotIn.SPL.Labels.T = title
        plotIn.SPL.Labels.T2 = title2

    End Sub
    ''' <summary>
    ''' Lays out a full numGrp1s by numGrp2s grid with one value per cell. Grp1 is the outer loop,
    ''' so C numbers the cells row by row. For example, with numGrp1s = 2 and numGrp2s = 3, cell
    ''' (2,1) gets C = 4. X is Grp1, so the three Grp2 bars for Grp1 = 2 share x position 2.
    ''' </summary>
    Friend Sub InitTwoFactorData(ByVal numGrp1s As Integer, ByVal numGrp2s As Integer, ByVal values As Double(,), ByVal grp1Names() As String, ByVal grp2Names() As String, ByVal xLabel As String, ByVal yLabel As String, ByVal groupLabel As String, ByVal title As String, ByVal title2 As String, ByRef plotIn As BoxPlotModule.BoxPlotInStructure)

        With plotIn.SPL
            .NumGroups = numGrp1s * numGrp2s
            .NumGrp1s = numGrp1s
            .NumGrp2s = numGrp2s
            .NumRows = .NumGroups
            ReDim .GroupName(.NumGroups)
            ReDim .Grp1Name(.NumGrp1s)
            ReDim .Grp2Name(.NumGrp2s)
        End With
        Dim C As Integer = 0
        ReDim plotIn.XYData(numGrp1s * numGrp2s)
        For Grp1 As Integer = 1 To numGrp1s
            plotIn.SPL.Grp1Name(Grp1) = grp1Names(Grp1)
            For Grp2 As Integer = 1 To numGrp2s
                C = C + 1
                ' GroupName is indexed by the flattened C but holds the Grp2 name, so the Grp2
                ' names repeat once per Grp1. Grp2Name is rewritten with the same values on each
                ' outer pass.
                plotIn.SPL.GroupName(C) = grp2Names(Grp2)
                plotIn.SPL.Grp2Name(Grp2) = grp2Names(Grp2)
                With plotIn.XYData(C)
                    .Grp1 = Grp1
                    .Grp2 = Grp2
                    .Group = C
                    .Y = values(Grp1, Grp2)
                    .X = Grp1
                End With
            Next Grp2
        Next Grp1

        plotIn.SPL.Labels.X = xLabel
        plotIn.SPL.Labels.Y = yLabel
        plotIn.SPL.Labels.G = groupLabel
        plotIn.SPL.Labels.T = title
        plotIn.SPL.Labels.T2 = title2

    End Sub
    ''' <summary>
    ''' Builds the same grid as InitTwoFactorData, but the second title goes into Labels.T3.
    ''' Labels.T2 is not set here, so it keeps whatever value plotIn already held.
    ''' </summary>
    Friend Sub InitTwoFactorDataWithT3Label(ByVal numGrp1s As Integer, ByVal numGrp2s As Integer, ByVal values As Double(,), ByVal grp1Names() As String, ByVal grp2Names() As String, ByVal xLabel As String, ByVal yLabel As String, ByVal groupLabel As String, ByVal title As String, ByVal title3 As String, ByRef plotIn As BoxPlotModule.BoxPlotInStructure)

        With plotIn.SPL
            .NumGroups = numGrp1s * numGrp2s
            .NumGrp1s = numGrp1s
            .NumGrp2s = numGrp2s
            .NumRows = .NumGroups
            ReDim .GroupName(.NumGroups)
            ReDim .Grp1Name(.NumGrp1s)
            ReDim .Grp2Name(.NumGrp2s)
        End With
        Dim C As Integer = 0
        ReDim plotIn.XYData(numGrp1s * numGrp2s)
        For Grp1 As Integer = 1 To numGrp1s
            plotIn.SPL.Grp1Name(Grp1) = grp1Names(Grp1)
            For Grp2 As Integer = 1 To numGrp2s
                C = C + 1
                plotIn.SPL.GroupName(C) = grp2Names(Grp2)
                plotIn.SPL.Grp2Name(Grp2) = grp2Names(Grp2)
                With plotIn.XYData(C)
                    .Grp1 = Grp1
                    .Grp2 = Grp2
                    .Group = C
                    .Y = values(Grp1, Grp2)
                    .X = Grp1
                End With
            Next Grp2
        Next Grp1

        plotIn.SPL.Labels.X = xLabel
        plotIn.SPL.Labels.Y = yLabel
        plotIn.SPL.Labels.G = groupLabel
        plotIn.SPL.Labels.T = title
        plotIn.SPL.Labels.T3 = title3

    End Sub

    ''' <summary>
    ''' Takes one value per observation row, with the row's group read from groups(C). Several rows
    ''' can share a group, so NumRows can differ from NumGroups. Each groups entry is used as-is for
    ''' Grp1, Group and X. Labels.T2 is not set here.
    ''' </summary>
    Friend Sub InitGroupedData(ByVal numRows As Integer, ByVal numGroups As Integer, ByVal values() As Double, ByVal groups() As Integer, ByVal groupNames() As String, ByVal xLabel As String, ByVal yLabel As String, ByVal title As String, ByRef plotIn As BoxPlotModule.BoxPlotInStructure)

        plotIn.SPL.NumGroups = numGroups
        plotIn.SPL.NumGrp1s = plotIn.SPL.NumGroups
        plotIn.SPL.NumGrp2s = 1
        plotIn.SPL.NumRows = numRows
        ReDim plotIn.SPL.GroupName(plotIn.SPL.NumGroups)
        ReDim plotIn.SPL.Grp1Name(plotIn.SPL.NumGrp1s)
        ReDim plotIn.SPL.Grp2Name(plotIn.SPL.NumGrp2s)

        For C = 1 To plotIn.SPL.NumGroups
            plotIn.SPL.GroupName(C) = groupNames(C)
            plotIn.SPL.Grp1Name(C) = groupNames(C)
        Next

        ' XYData is sized by row count, not group count, because every observation becomes its own
        ' point.
        ReDim plotIn.XYData(numRows)
        For C = 1 To numRows
            With plotIn.XYData(C)
                .Grp1 = groups(C)
                .Grp2 = 1
                .Group = .Grp1
                .Y = values(C)
                .X = .Grp1
            End With
        Next C
        plotIn.SPL.Labels.X = xLabel
        plotIn.SPL.Labels.Y = yLabel
        plotIn.SPL.Labels.T = title
        plotIn.SPL.Labels.G = plotIn.SPL.Labels.X

    End Sub
    ''' <summary>
    ''' Takes one row per observation, and each row gives its own Grp1 and Grp2 indices. Group uses
    ''' the same row-major numbering as C in InitTwoFactorData.
    ''' </summary>
    Friend Sub InitFullFactorialData(ByVal numRows As Integer, ByVal numGrp1s As Integer, ByVal numGrp2s As Integer, ByVal values() As Double, ByVal grp1s() As Integer, ByVal grp2s() As Integer, ByVal grp1Names() As String, ByVal grp2Names() As String, ByVal xLabel As String, ByVal yLabel As String, ByVal groupLabel As String, ByVal title As String, ByVal title2 As String, ByRef plotIn As BoxPlotModule.BoxPlotInStructure)

        plotIn.SPL.NumGroups = numGrp1s * numGrp2s
        plotIn.SPL.NumGrp1s = numGrp1s
        plotIn.SPL.NumGrp2s = numGrp2s
        plotIn.SPL.NumRows = numRows
        ReDim plotIn.SPL.GroupName(plotIn.SPL.NumGroups)
        ReDim plotIn.SPL.Grp1Name(plotIn.SPL.NumGrp1s)
        ReDim plotIn.SPL.Grp2Name(plotIn.SPL.NumGrp2s)

        For Grp1 As Integer = 1 To numGrp1s
            plotIn.SPL.Grp1Name(Grp1) = grp1Names(Grp1)
            For Grp2 As Integer = 1 To numGrp2s
                plotIn.SPL.GroupName(Grp2) = grp2Names(Grp2)
                plotIn.SPL.Grp2Name(Grp2) = grp2Names(Grp2)
            Next Grp2
        Next Grp1

        Dim BarNum As Integer = 0
        ReDim plotIn.XYData(numRows)
        For C As Integer = 1 To numRows
            With plotIn.XYData(C)
                .Grp1 = grp1s(C)
                .Grp2 = grp2s(C)
                ' Flattens the (Grp1, Grp2) pair into a cell number. For example, with numGrp2s =
                ' 3, a row with Grp1 = 2 and Grp2 = 1 gets 3 * (2 - 1) + 1 = 4, which matches the
                ' C that InitTwoFactorData gives that cell.
                .Group = (numGrp2s * (.Grp1 - 1)) + .Grp2
                .Y = values(C)
                .X = .Grp1
            End With
        Next C
        plotIn.SPL.Labels.X = xLabel
        plotIn.SPL.Labels.Y = yLabel
        plotIn.SPL.Labels.G = groupLabel
        plotIn.SPL.Labels.T = title
        plotIn.SPL.Labels.T2 = title2

    End Sub
    ''' <summary>
    ''' Does work only when graphicsFlag &gt; 0; otherwise nothing changes, including metaFileCount
    ''' and metaFileNames. It registers a new metafile name, writes a note to the panel, stamps SPL,
    ''' optionally lets the user edit in the bar-chart form, and then calls FinishGraphics.
    ''' </summary>
    Friend Sub ConfigurePlotAndShowDialog(ByVal formType As BRAVATRO.Enums._FormType, ByVal plotType As PlotKind, ByVal graphicsFlag As Integer, ByRef plotIn As BoxPlotModule.BoxPlotInStructure, ByRef metaFileCount As Integer, ByRef metaFileNames() As String, ByRef inString As String, ByVal editInteractive As Integer, ByRef panel As BRAVATRO.PanelFrm, Optional ByVal allowDialog As Boolean = True)

        If graphicsFlag > 0 Then
            'Do graphics, add to MetaFileNames
            metaFileCount = metaFileCount + 1
            ' ReDim Preserve grows the 1-based list by one and keeps the earlier names. For
            ' example, when the count goes from 2 to 3, the new name lands at index 3.
            ReDim Preserve metaFileNames(metaFileCount)
            ' For any other PlotKind, no note is written and the new slot stays Nothing, and that
            ' Nothing then becomes SPL.MetaFileName.
            If plotType = BarChartRenderer.PlotKind.ExtendedBar Then
                ' The note is a string-table text followed by the running metafile counter.
                RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(531786) & metaFileCount)
                metaFileNames(metaFileCount) = FileHelpers.MakeMetaFileName(StringTable2.GetText(531825), StringTable2.GetText(531842))
            ElseIf plotType = PlotKind.Triplicate Then
                RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(531849) & metaFileCount)
                metaFileNames(metaFileCount) = FileHelpers.MakeMetaFileName(StringTable2.GetText(531918), StringTable2.GetText(531842))
            ElseIf plotType = PlotKind.Standard Then
                RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(531941) & metaFileCount)
                metaFileNames(metaFileCount) = FileHelpers.MakeMetaFileName(StringTable2.GetText(531980), StringTable2.GetText(531842))
            End If
            plotIn.SPL.EditInteractive = editInteractive
            plotIn.SPL.MetaFileName = metaFileNames(metaFileCount)
            plotIn.SPL.Formtype = formType
            plotIn.SPL.GraphicsInitType = 2
            ' The dialog runs only when the caller allows it, the report form is not evaluating,
            ' and interactive editing is not set to No.
            If allowDialog And Not ReportSettings.GFormIsEvaluating Then
                If plotIn.SPL.EditInteractive <> BRAVATRO.Enums._YesNo.No Then
                    With AppContext.ChartFormFactory.GetBarChartForm().PlotIn
                        AppContext.ChartFormFactory.GetBarChartForm().FormType = formType
                        AppContext.ChartFormFactory.GetBarChartForm().BarChart.PlotType = plotType
                        ' The form gets its own SPL, XYData and YMinMax. Only InString flows back
                        ' into plotIn, and only when the dialog was not cancelled.
                        .SPL = plotIn.SPL.Clone
                        .InString = inString
                        .XYData = plotIn.XYData.Clone
                        .YMinMax = plotIn.YMinMax.Clone
                        AppContext.ChartFormFactory.GetBarChartForm().ShowDialog()
                        If Not AppContext.ChartFormFactory.GetBarChartForm().Cancelled Then inString = .InString
                        AppContext.ChartFormFactory.GetBarChartForm().Dispose()
                    End With
                End If
            End If
            ' InString is set whether or not the dialog ran, so FinishGraphics sees either the
            ' caller's string or the string the dialog edited.
            plotIn.InString = inString
            FinishGraphics(formType, plotType, plotIn)
        Else
            'Don't do graphics.
        End If

    End Sub


    <System.Serializable()> _
    Partial Public Structure BarChartStructure
        Implements ICloneable

    End Structure

End Module
End Namespace

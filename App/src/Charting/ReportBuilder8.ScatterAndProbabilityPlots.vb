' Builds two chart sections of a report that compares two groups: a scatter plot of each cell's
' plotted position on two factors, and a probability plot of residuals split by group. Each method
' fills a ChartStructures parameter record and a 1-based point array, then passes them to a
' charting helper that sets the shared Step counter. Sections are written into Report only when
' Step comes back positive. Both methods then add and commit a footnote section when both cells
' have missing values and _footnoteFlag is nonzero; this replaces _footnotes on each call.
Imports Nevron.Chart
Imports System.Math
Imports Nevron.Chart.WinForm
Imports TXTextControl
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder8

    Private Sub BuildScatterPlot()

        Dim PlotParms As ChartStructures.SpInParmsType
        Dim PlotArray() As ChartStructures.PlotArrayType

        PlotParms.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
        PlotParms.VariableLabels = _variableLabels
        PlotParms.EditInteractive = CInt(Tags(35).Settings(0))

        PlotParms.Overlay = 0
        PlotParms.NumGroups = 2
        ' ReDim to NumGroups gives indices 0 to 2. Only 1 and 2 are filled, so slot 0 stays
        ' unused, as it does in PlotArray below.
        ReDim PlotParms.GroupName(PlotParms.NumGroups)

        PlotParms.GroupName(1) = Cells(1).GroupName
        PlotParms.GroupName(2) = Cells(2).GroupName

        PlotParms.Labels.XVar = StringTable2.GetText(738891)
        PlotParms.Labels.YVar = StringTable2.GetText(713083)
        PlotParms.Labels.T = StringTable2.GetText(808854) & PlotParms.Labels.XVar & StringTable2.GetText(512479) & PlotParms.Labels.YVar & StringTable2.GetText(862257)
        PlotParms.DataLabelVar = 0

        PlotParms.Labels.X = PlotParms.Labels.XVar
        PlotParms.Labels.Y = PlotParms.Labels.YVar
        PlotParms.Labels.T1 = ""
        PlotParms.Labels.T2 = ""
        PlotParms.Labels.G = StringTable2.GetText(627054)
        PlotParms.OutMsg = PlotParms.Labels.T
        PlotParms.Labels.XVarDataType = ValueModule.DataKind.Ascending2
        PlotParms.Labels.YVarDataType = ValueModule.DataKind.Ascending2

        With Tags(34)
            PlotParms.PlotSubType = .PlotSubType
            PlotParms.ShowRadiusPct = .ShowRadiusPct
            PlotParms.ShowAlpha = .ShowAlpha
            PlotParms.ShowNoInt = .ShowNoInt
            PlotParms.NumRows = 4
        End With

        ' Four rows, one per cell per factor. With NumRows 4 the array spans 0 to 4 and is read
        ' from index 1.
        ReDim PlotArray(PlotParms.NumRows)

        ' Points 1 and 2 come from cell 1 and points 3 and 4 from cell 2. X is the factor index
        ' and Y is that cell's Plot(k).Pos. Group is 1 when the cell index equals the factor index
        ' (points 1 and 4) and 2 otherwise.
        With PlotArray(1)
            .Text = StorageHelper.GetVariableDisplayName(_factors(1), _variableLabels, 0)
            .W = 1
            .F = 1
            .X = 1
            .Y = Cells(1).Plot(1).Pos
            .Group = 1
        End With

        With PlotArray(2)
            .Text = StorageHelper.GetVariableDisplayName(_factors(2), _variableLabels, 0)
            .W = 1
            .F = 1
            .X = 2
            .Y = Cells(1).Plot(2).Pos
            .Group = 2
        End With

        With PlotArray(3)
            .Text = StorageHelper.GetVariableDisplayName(_factors(1), _variableLabels, 0)
            .W = 1
            .F = 1
            .X = 1
            .Y = Cells(2).Plot(1).Pos
            .Group = 2
        End With

        With PlotArray(4)
            .Text = StorageHelper.GetVariableDisplayName(_factors(2), _variableLabels, 0)
            .W = 1
            .F = 1
            .X = 2
            .Y = Cells(2).Plot(2).Pos
            .Group = 1
        End With

        ' Step is cleared before the call so it carries only what this chart's helper returns. If
        ' it stays 0, no sections are written.
        [Step] = 0
        Call ChartHelpers.ShowScatterPlot(PlotParms, PlotArray, [Step], Legends, Tags(34).Settings(0), Panel)

        If ([Step] > 0) Then
            Report.FirstSectionTitle = 1
            Call ReportPrinter.WriteSections([Step], StringTable2.GetText(770213), 20, 20, 9, Legends, Direction, Notes, _rulers, _sectionLists, Report)
        End If

        ' VB's And evaluates all three tests without short-circuiting. The footnote appears only
        ' when both cells report missing values and the flag is set.
        If Cells(1).Miss.NumMiss > 0.0 And _
            Cells(2).Miss.NumMiss > 0.0 And _
            _footnoteFlag <> 0 Then
            ' ReDim drops any earlier footnotes, leaving one entry built by joining seven text
            ' pieces.
            ReDim _footnotes(1)
            _footnotes(1) = StringTable2.GetText(862284)
            _footnotes(1) += StringTable2.GetText(862478)
            _footnotes(1) += StringTable2.GetText(862597)
            _footnotes(1) += StringTable2.GetText(862773)
            _footnotes(1) += StringTable2.GetText(862963)
            _footnotes(1) += StringTable2.GetText(863143)
            _footnotes(1) += StringTable2.GetText(863321)
            Call RulerReport2.WriteTitleSection(0, StringTable2.GetText(863386), 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)

            Call ReportPrinter.Commit(Report)
        End If

    End Sub

    Private Sub BuildProbPlot()

        ' Tag 73 supplies the plot settings, while the interactive-edit flag is read from tag 74.
        Dim TagIndex As Integer = 73
        Dim PlotParms As ChartStructures.SpInParmsType
        Dim PlotArray() As ChartStructures.PlotArrayType

        PlotParms.EditInteractive = CInt(Tags(74).Settings(0))

        PlotParms.VariableLabels = _variableLabels
        PlotParms.Formtype = BRAVATRO.Enums._FormType.ProbPlotFrm
        PlotParms.Overlay = 0

        PlotParms.PlotSubType = Tags(TagIndex).PlotSubType
        PlotParms.ShowRadiusPct = Tags(TagIndex).ShowRadiusPct
        PlotParms.ShowNoInt = Tags(TagIndex).ShowNoInt
        PlotParms.ShowAlpha = Tags(TagIndex).ShowAlpha

        PlotParms.NumGroups = 2
        ReDim PlotParms.GroupName(PlotParms.NumGroups)
        PlotParms.GroupName(1) = StringTable2.GetText(863479)
        PlotParms.GroupName(2) = StringTable2.GetText(863490)

        ' Provisional value, replaced by the actual point count before the chart is drawn.
        PlotParms.NumRows = Order
        PlotParms.Labels.X = StringTable2.GetText(533475)
        PlotParms.Labels.Y = StringTable2.GetText(729507)

        PlotParms.Labels.XVar = PlotParms.Labels.X
        PlotParms.Labels.YVar = PlotParms.Labels.Y
        PlotParms.Labels.T = StringTable2.GetText(863501)
        PlotParms.Labels.T2 = ""
        PlotParms.Labels.T1 = ""
        PlotParms.Labels.G = StringTable2.GetText(863572)

        ' Splits the Order data points by group into two residual lists (observed minus
        ' predicted): group 1 goes into Weights and the rest into Residuals. For example, Order 5
        ' with groups 1,2,1,1,2 gives Level 3 and Depth 2. Both arrays are sized Order so that
        ' either one can hold every point.
        Level = 0
        Depth = 0
        ReDim Weights(Order)
        ReDim Residuals(Order)
        For Stride = 1 To Order
            If _dataPoints(Stride).Group = 1 Then
                Level = Level + 1
                Weights(Level) = _dataPoints(Stride).Observed - _dataPoints(Stride).Predicted
            Else
                Depth = Depth + 1
                Residuals(Depth) = _dataPoints(Stride).Observed - _dataPoints(Stride).Predicted
            End If
        Next Stride

        ' Each sort covers only the filled prefix, so the unused tail slots are left out.
        Call RankUtilities.SortValues2(Level, Weights)
        Call RankUtilities.SortValues2(Depth, Residuals)

        ' Tolerance is the running write index. Group 1 fills PlotArray 1 to Level and group 2
        ' fills Level+1 to Level+Depth. Each point uses its residual as both X and Y, and Row
        ' holds its position within its own sorted group.
        Tolerance = 0
        ReDim PlotArray(Order)
        For Stride = 1 To Level
            Tolerance = Tolerance + 1
            With PlotArray(CInt(Tolerance))
                .X = Weights(Stride)
                .Y = Weights(Stride)
                .Group = 1
                .F = 1
                .W = 1
                ' CInt(Stride.ToString()) round-trips the loop counter, so Row equals Stride.
                .Row = CInt(Stride.ToString())
            End With
        Next Stride

        For Stride = 1 To Depth
            Tolerance = Tolerance + 1
            With PlotArray(CInt(Tolerance))
                .X = Residuals(Stride)
                .Y = Residuals(Stride)
                .Group = 2
                .F = 1
                .W = 1
                .Row = CInt(Stride.ToString())
            End With
        Next Stride

        [Step] = 0

        ' With no data points (for example Order 0), the converter is skipped and Step stays 0, so
        ' neither the chart sections nor the plot are written.
        If Tolerance > 0 Then
            PlotParms.NumRows = CInt(Tolerance)
            Call ProbPlotConverter.ExchangeParameters(PlotParms, PlotArray, [Step], Legends, Tags(TagIndex).Settings(0), Tags(TagIndex).PlotSubType, Panel)
        End If

        If [Step] > 0 Then
            Report.FirstSectionTitle = 1
            Call ReportPrinter.WriteSections([Step], StringTable2.GetText(557538), 23, 23, _
                           9, Legends, Direction, Notes, _rulers, _sectionLists, Report)
        End If

        ' Same condition as the scatter plot. Here the footnote is built from ten text pieces and
        ' written under its own title before the report is committed.
        If Cells(1).Miss.NumMiss > 0.0 And _
            Cells(2).Miss.NumMiss > 0.0 And _
            _footnoteFlag <> 0 Then
            ReDim _footnotes(1)
            _footnotes(1) = StringTable2.GetText(863589)
            _footnotes(1) += StringTable2.GetText(863781)
            _footnotes(1) += StringTable2.GetText(863969)
            _footnotes(1) += StringTable2.GetText(864105)
            _footnotes(1) += StringTable2.GetText(864283)
            _footnotes(1) += StringTable2.GetText(864463)
            _footnotes(1) += StringTable2.GetText(864516)
            _footnotes(1) += StringTable2.GetText(864710)
            _footnotes(1) += StringTable2.GetText(864892)
            _footnotes(1) += StringTable2.GetText(865086)
            Call RulerReport2.WriteTitleSection(0, StringTable2.GetText(865207), 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)

            Call ReportPrinter.Commit(Report)
        End If

    End Sub
End Class
End Namespace

' Builds the per-group sections of a Deming regression report and the plot dialogs that feed them.
' BuildGroupReport picks a section by reportType and, when that section's flag is nonzero, runs a
' fill or export routine before handing the section to ReportPrinter.WriteSections. The fill
' routines load a 1-based PlotArray from one group's X and Y data, and BuildCombinedRegressionPlot
' merges the rows of every group that was fitted without error. Each routine overwrites fields of
' the shared SpInParms before opening a dialog, so fields a routine leaves unset keep whatever an
' earlier call stored.
Namespace Charting

    Partial Friend NotInheritable Class DemingReportWriter

        ''' <summary>
        ''' Only reportType values 1, 2 and 3 produce a section; any other value still runs the
        ''' label setup and the single-group setup below, then does nothing more.
        ''' </summary>
        Private Sub BuildGroupReport(ByVal reportType As Integer, ByVal groupIndex As Integer)

            'Declaration of variables.
            Dim G As Integer
            Dim I As Integer
            Dim J As Integer
            Dim M As Integer

            ConfigurePlotLabels()
            ' Each group section is treated as one group: ReDim(1) gives slots 0 and 1, and only
            ' slot 1 receives this group's label.
            SpInParms.NumGroups = 1
            ReDim SpInParms.GroupName(1)
            SpInParms.GroupName(1) = _regression.GroupingLabels(groupIndex)
            SpInParms.Labels.G = StringTable2.GetText(24170)

            Select Case reportType
                Case 1
                    'Regression plot section.
                    If _regressionPlotEnabled <> 0 Then
                        FillRegressionPlot(groupIndex)
                    End If
                    Document.FirstSectionTitle = 1
                    Document.PictureSizeFlag = 12
                    ' The title is the base text alone when there is one grouping level; with more
                    ' levels it gets the separator and this group's formatted label. The first
                    ' argument differs per case: PageCounter here, _recordCount for the difference
                    ' plot and _coefficientRowCount for group detail.
                    ReportPrinter.WriteSections(PageCounter, StringTable2.GetText(653007) & If(_regression.NumGroupingLevels > 1, StringTable2.GetText(819999) & _groupSeparator & StringTable2.GetText(519221) & FormatHelpers.FormatLabel(_regression.GroupingLabels(groupIndex), False), ""), 4, 4, 1, ColumnHeaders, LineCount, RowHeaders, _rulers, SectionLists, Document)

                Case 2
                    'Difference plot section.
                    If _differencePlotEnabled <> 0 Then
                        FillResidualPlot(groupIndex)
                    End If
                    Document.FirstSectionTitle = 1
                    Document.PictureSizeFlag = 0
                    ReportPrinter.WriteSections(_recordCount, StringTable2.GetText(653167) & If(_regression.NumGroupingLevels > 1, StringTable2.GetText(819999) & _groupSeparator & StringTable2.GetText(519221) & FormatHelpers.FormatLabel(_regression.GroupingLabels(groupIndex), False), ""), 4, 4, 1, _columnTitles, LineCount, RowHeaders, _rulers, SectionLists, Document)

                Case 3
                    'Group detail section.
                    If _groupPlotEnabled <> 0 Then
                        ' One export runs for each pair of group entry and entry item, giving
                        ' _groupCount × _entryItemCount calls. Both arrays are read from index 1.
                        For G = 1 To _groupCount
                            For I = 1 To _entryItemCount
                                Deming_MakePlotFile(_groupEntries(G), _entryItems(I), groupIndex)
                            Next I
                        Next G
                    End If
                    ' Unlike the nested export above, these run once per group entry, with no
                    ' entry-item loop.
                    If _groupResidualEnabled <> 0 Then
                        For J = 1 To _groupCount
                            ExportResidualSeries(_groupEntries(J), groupIndex)
                        Next J
                    End If
                    If _groupCoefficientEnabled <> 0 Then
                        For M = 1 To _groupCount
                            ExportResidualColumn(_groupEntries(M), groupIndex)
                        Next M
                    End If
                    Document.FirstSectionTitle = 1
                    Document.PictureSizeFlag = 0
                    ReportPrinter.WriteSections(_coefficientRowCount, StringTable2.GetText(653222) & If(_regression.NumGroupingLevels > 1, StringTable2.GetText(819999) & _groupSeparator & StringTable2.GetText(519221) & FormatHelpers.FormatLabel(_regression.GroupingLabels(groupIndex), False), ""), 4, 4, 1, _coefficientLabels, LineCount, RowHeaders, _rulers, SectionLists, Document)
            End Select

        End Sub

        ''' <summary>
        ''' The array is indexed from 1; ReDim(N) creates slots 0 to N and slot 0 keeps default
        ''' values. Every point is tagged as group 1, to match the single group name set by
        ''' BuildGroupReport, and gets F and W of 1.0. The row number doubles as the point's text.
        ''' </summary>
        Private Sub FillRegressionPlot(ByVal groupIndex As Integer)

            'Declaration of variables.
            Dim PlotArray() As ChartStructures.PlotArrayType
            Dim I As Integer

            With _regression.Group(groupIndex)
                ReDim PlotArray(CInt(.N))
                For I = 1 To CInt(.N)
                    PlotArray(I).X = .XData(I)
                    PlotArray(I).Y = .YData(I)
                    PlotArray(I).Row = CInt(.Row(I))
                    PlotArray(I).Text = CStr(.Row(I))
                    PlotArray(I).Group = 1
                    PlotArray(I).F = 1.0
                    PlotArray(I).W = 1.0
                Next I
                SpInParms.Formtype = BRAVATRO.Enums._FormType.DemingRegPlotFrm
                SpInParms.NumRows = CInt(.N)
            End With

            ' The first value of column definition 102 is converted with CInt to set interactive
            ' editing; definition 101 supplies the plot options and the dialog's last argument.
            SpInParms.EditInteractive = CInt(_columnDefinitions(102).Values(0))
            SpInParms.Labels.X = AxisLabels.XLabel
            SpInParms.Labels.Y = AxisLabels.YLabel
            ' The prefix text is added only when the regression is of the weighted kind; otherwise
            ' the title starts with the fixed text.
            SpInParms.Labels.T = If(_regression.Reg_Type = DemingModel.RegressionKind.Weighted, StringTable2.GetText(888427), "") & StringTable2.GetText(888446) & SpInParms.Labels.Y & StringTable2.GetText(531230) & SpInParms.Labels.X
            SpInParms.Labels.T2 = If(_regression.NumGroupingLevels > 1, _groupSeparator & StringTable2.GetText(519221) & FormatHelpers.FormatLabel(_regression.GroupingLabels(groupIndex), False) & StringTable2.GetText(280137), "") & StringTable2.GetText(888489)

            'Copy the regression results, with this group in the first slot.
            SpInParms.Deming = CType(_regression.Clone(), DemingModel.DemingRegType)
            ' The chosen group is moved into slot 1 of the copy, matching the points tagged as
            ' group 1. For example, with groupIndex 3, slot 1 receives a clone of slot 3 and the
            ' other slots are unchanged.
            SpInParms.Deming.Group(1) = CType(SpInParms.Deming.Group(groupIndex).Clone(), DemingModel.DemingRegGroupType)

            With _columnDefinitions(101)
                SpInParms.PlotSubType = .PlotSubType
                SpInParms.ShowRadiusPct = .ShowRadiusPct
                SpInParms.ShowAlpha = .ShowAlpha
                SpInParms.ShowNoInt = .ShowNoInt
            End With

            SpInParms.OutMsg = StringTable2.GetText(888518)
            BootstrapModule.ShowPlotDialog(SpInParms, PlotArray, PageCounter, ColumnHeaders, _columnDefinitions(101).Values(0), _panelForm)

        End Sub

        ''' <summary>
        ''' GroupName gets a label for every grouping level, but rows are added only for groups
        ''' whose BetaError is not set. A failed group therefore keeps its name and has no points.
        ''' </summary>
        Private Sub BuildCombinedRegressionPlot()

            'Declaration of variables.
            Dim PlotArray() As ChartStructures.PlotArrayType
            Dim E As Integer
            Dim G As Integer
            Dim I As Integer

            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(888575))

            SpInParms.NumGroups = _regression.NumGroupingLevels
            ReDim SpInParms.GroupName(SpInParms.NumGroups)
            For E = 1 To SpInParms.NumGroups
                SpInParms.GroupName(E) = _regression.GroupingLabels(E)
            Next E
            SpInParms.Labels.G = _groupSeparator

            ' The array starts with only slot 0, and NumRows serves as the running offset where
            ' the next group's rows are written.
            ReDim PlotArray(0)
            SpInParms.Formtype = BRAVATRO.Enums._FormType.DemingRegPlotFrm
            SpInParms.NumRows = 0
            SpInParms.EditInteractive = CInt(_columnDefinitions(102).Values(0))
            SpInParms.Labels.X = AxisLabels.XLabel
            SpInParms.Labels.Y = AxisLabels.YLabel
            SpInParms.Labels.T = If(_regression.Reg_Type = DemingModel.RegressionKind.Weighted, StringTable2.GetText(888427), "") & StringTable2.GetText(888446) & SpInParms.Labels.Y & StringTable2.GetText(531230) & SpInParms.Labels.X
            SpInParms.Labels.T2 = ""
            SpInParms.Deming = CType(_regression.Clone(), DemingModel.DemingRegType)

            With _columnDefinitions(101)
                SpInParms.PlotSubType = .PlotSubType
                SpInParms.ShowRadiusPct = .ShowRadiusPct
                SpInParms.ShowAlpha = .ShowAlpha
                SpInParms.ShowNoInt = .ShowNoInt
            End With

            'Append the rows of every group that was fitted without error.
            For G = 1 To _regression.NumGroupingLevels
                With _regression.Group(G)
                    If Not .BetaError Then
                        ' ReDim Preserve keeps the rows already copied while growing the array.
                        ' For example, groups of 5 and 3 rows give slots 1 to 5 and then 6 to 8,
                        ' ending with NumRows at 8.
                        ReDim Preserve PlotArray(CInt(SpInParms.NumRows + .N))
                        For I = 1 To CInt(.N)
                            PlotArray(SpInParms.NumRows + I).X = .XData(I)
                            PlotArray(SpInParms.NumRows + I).Y = .YData(I)
                            PlotArray(SpInParms.NumRows + I).Row = CInt(.Row(I))
                            PlotArray(SpInParms.NumRows + I).Text = CStr(.Row(I))
                            ' Group holds the group's own index, so after a skipped group the
                            ' numbers jump but still match GroupName.
                            PlotArray(SpInParms.NumRows + I).Group = G
                            PlotArray(SpInParms.NumRows + I).F = 1.0
                            PlotArray(SpInParms.NumRows + I).W = 1.0
                        Next I
                        ' NumRows is raised only after the inner loop, because the loop uses the
                        ' old value as its offset. Raising it earlier would leave a gap of N empty
                        ' slots.
                        SpInParms.NumRows = CInt(SpInParms.NumRows + .N)
                    End If
                End With
            Next G

            SpInParms.OutMsg = StringTable2.GetText(888616)
            BootstrapModule.ShowPlotDialog(SpInParms, PlotArray, PageCounter, ColumnHeaders, _columnDefinitions(101).Values(0), _panelForm)

        End Sub

        ''' <summary>
        ''' Each point plots the difference between the two methods against their average. For
        ''' example, X of 10 and Y of 8 give the point (9, 2). Formtype and Deming are not set here,
        ''' so they keep the values from any earlier call.
        ''' </summary>
        Private Sub FillResidualPlot(ByVal groupIndex As Integer)

            'Declaration of variables.
            Dim PlotArray() As ChartStructures.PlotArrayType
            Dim I As Integer

            'Difference against average of the two methods.
            With _regression.Group(groupIndex)
                ReDim PlotArray(CInt(.N))
                For I = 1 To CInt(.N)
                    PlotArray(I).Y = .XData(I) - .YData(I)
                    PlotArray(I).X = (.XData(I) + .YData(I)) / 2.0
                    PlotArray(I).Row = CInt(.Row(I))
                    PlotArray(I).Text = CStr(.Row(I))
                    PlotArray(I).Group = 1
                    PlotArray(I).F = 1.0
                    PlotArray(I).W = 1.0
                Next I
                SpInParms.NumRows = CInt(.N)
            End With

            ' This plot reads column definitions 105 and 104 instead of 102 and 101, so its
            ' options are set separately from the regression plot.
            SpInParms.EditInteractive = CInt(_columnDefinitions(105).Values(0))
            ' Both axis labels join the X and Y method labels with fixed text, and the title then
            ' joins these two new labels.
            SpInParms.Labels.Y = StringTable2.GetText(865824) & AxisLabels.XLabel & StringTable2.GetText(1741) & AxisLabels.YLabel & StringTable2.GetText(36886)
            SpInParms.Labels.X = StringTable2.GetText(888691) & AxisLabels.XLabel & StringTable2.GetText(532058) & AxisLabels.YLabel & StringTable2.GetText(888712)
            SpInParms.Labels.T = StringTable2.GetText(808854) & SpInParms.Labels.Y & StringTable2.GetText(531230) & SpInParms.Labels.X
            SpInParms.Labels.T2 = ""

            With _columnDefinitions(104)
                SpInParms.PlotSubType = .PlotSubType
                SpInParms.ShowRadiusPct = .ShowRadiusPct
                SpInParms.ShowAlpha = .ShowAlpha
                SpInParms.ShowNoInt = .ShowNoInt
            End With

            SpInParms.OutMsg = StringTable2.GetText(888721)
            ' The scatter plot is shown with _recordCount and _columnTitles, the same pair that
            ' BuildGroupReport passes when writing the difference section.
            ChartHelpers.ShowScatterPlot(SpInParms, PlotArray, _recordCount, _columnTitles, _columnDefinitions(104).Values(0), _panelForm)

        End Sub

    End Class

End Namespace

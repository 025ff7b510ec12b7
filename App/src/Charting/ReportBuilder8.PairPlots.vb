' Two routines that turn the paired observations in _dataPoints into scatter charts and add them
' to the report. Each one fills a SpInParmsType with group names, axis labels and display options
' taken from entries in Tags. It then builds a PlotArray of Order points, indexed from 1, and
' passes both to ChartHelpers.ShowScatterPlot, after which [Step] is read. A positive [Step] makes
' ReportPrinter.WriteSections emit the chart sections. A footnote section follows when both Cells
' have counts and _footnoteFlag is set. The two routines differ only in how each point's X and Y
' are derived and labelled.
Namespace Charting

    Partial Friend NotInheritable Class ReportBuilder8

        ''' <summary>
        ''' Plots each pair's first value against its second, with the display names of _factors(1)
        ''' and _factors(2) as axis labels and Tags(64) and Tags(65) supplying the options.
        ''' </summary>
        Private Sub BuildCoordinatePlot()

            'Create Data For No-Difference Scatter Plot
            If Order < 1 Then Return
            Dim IP As ChartStructures.SpInParmsType
            Dim PlotArray() As ChartStructures.PlotArrayType

            With IP
                .Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
                .VariableLabels = _variableLabels
                .EditInteractive = CType(Tags(65).Values(0), Integer)
                .Overlay = 0
                .NumGroups = 2
                ' ReDim to NumGroups gives indices 0 to 2, and only 1 and 2 are filled.
                ReDim .GroupName(.NumGroups)
                .GroupName(1) = StringTable2.GetText(28068)
                .GroupName(2) = StringTable2.GetText(20294)
                .Labels.XVar = StorageHelper.GetVariableDisplayName(_factors(1), _variableLabels, 0)
                .Labels.YVar = StorageHelper.GetVariableDisplayName(_factors(2), _variableLabels, 0)
                .Labels.T = StringTable2.GetText(808854) & .Labels.XVar & StringTable2.GetText(512479) & .Labels.YVar
                .DataLabelVar = 0
                .Labels.X = .Labels.XVar
                .Labels.Y = .Labels.YVar
                .Labels.T1 = ""
                .Labels.T2 = ""
                .Labels.G = StringTable2.GetText(863572)
                .OutMsg = .Labels.T
                ' Each axis type is looked up from its factor's variable number, so the plot
                ' follows the underlying variable's kind.
                .Labels.XVarDataType = ExportHelpers.GetVarType(_factors(1).Var.VarNo)
                .Labels.YVarDataType = ExportHelpers.GetVarType(_factors(2).Var.VarNo)
                With Tags(64)
                    IP.PlotSubType = .PlotSubType
                    IP.ShowRadiusPct = .ShowRadiusPct
                    IP.ShowAlpha = .ShowAlpha
                    IP.ShowNoInt = .ShowNoInt
                End With
                .NumRows = Order
                ' PlotArray runs from 0 to Order, but points fill only 1 to Order, leaving index 0
                ' unused.
                ReDim PlotArray(.NumRows)
                For Stride = 1 To Order
                    ' Both branches copy Value1 to X and Value2 to Y and differ only in group:
                    ' group 1 stays 1, and any other value, such as 0 or 3, is plotted as group 2.
                    If _dataPoints(Stride).Group = 1 Then
                        PlotArray(Stride).X = _dataPoints(Stride).Value1
                        PlotArray(Stride).Y = _dataPoints(Stride).Value2
                        PlotArray(Stride).Group = 1
                    Else
                        PlotArray(Stride).X = _dataPoints(Stride).Value1
                        PlotArray(Stride).Y = _dataPoints(Stride).Value2
                        PlotArray(Stride).Group = 2
                    End If
                    ' Each point is labelled with its row number, so the seventh pair shows "7",
                    ' and it gets a fixed W and F of 1.
                    PlotArray(Stride).Text = Stride.ToString
                    PlotArray(Stride).W = 1.0#
                    PlotArray(Stride).F = 1.0#
                Next Stride
            End With

            ' [Step] is cleared before plotting, so a value still at zero afterwards means there
            ' are no chart sections to write.
            [Step] = 0
            ' This test always passes after the early return, and NumRows is reassigned the same
            ' Order.
            If Order > 0 Then
                IP.NumRows = Order
                ChartHelpers.ShowScatterPlot(IP, PlotArray, [Step], Legends, Tags(64).Values(0), Panel)
            End If

            If [Step] > 0 Then
                Report.FirstSectionTitle = 1
                ReportPrinter.WriteSections([Step], StringTable2.GetText(590644), 24, 24, 9, Legends, Direction, Notes, _rulers, _sectionLists, Report)
            End If


            ' VB's And evaluates every operand, so Cells(1) and Cells(2) are read even when
            ' _footnoteFlag is zero.
            If Cells(1).Stats.Count > 0.0 And Cells(2).Stats.Count > 0.0 And _footnoteFlag <> 0 Then
                ' Resizing discards any earlier footnotes, and four string-table pieces are joined
                ' into the single entry at index 1.
                ReDim _footnotes(1)
                _footnotes(1) = StringTable2.GetText(865286)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(865319)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(865465)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(865635)
                RulerReport2.WriteTitleSection(0, StringTable2.GetText(865746), 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)
                ' Commit runs only on the footnote path, so when the footnote is skipped this
                ' routine does not commit the report itself.
                ReportPrinter.Commit(Report)
            End If

        End Sub

        ''' <summary>
        ''' Plots the sum of each pair against its difference, with options taken from Tags(52) and
        ''' Tags(53).
        ''' </summary>
        Private Sub BuildSumDiffPlot()

            'Create Data For Difference Plot
            If Order < 1 Then Return
            Dim IP As ChartStructures.SpInParmsType
            Dim PlotArray() As ChartStructures.PlotArrayType

            With IP
                .Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
                .VariableLabels = _variableLabels
                .EditInteractive = CType(Tags(53).Values(0), Integer)
                .Overlay = 0
                .NumGroups = 2
                ReDim .GroupName(.NumGroups)
                .GroupName(1) = StringTable2.GetText(28068)
                .GroupName(2) = StringTable2.GetText(20294)
                ' Axis labels are built from the two cell names framed by string-table pieces
                ' rather than from a variable's display name.
                .Labels.XVar = StringTable2.GetText(865813) & Cells(1).Name & StringTable2.GetText(532058) & Cells(2).Name & StringTable2.GetText(36886)
                .Labels.YVar = StringTable2.GetText(865824) & Cells(1).Name & StringTable2.GetText(1741) & Cells(2).Name & StringTable2.GetText(36886)
                .Labels.T = StringTable2.GetText(808854) & .Labels.XVar & StringTable2.GetText(512479) & .Labels.YVar
                .DataLabelVar = 0
                .Labels.X = .Labels.XVar
                .Labels.Y = .Labels.YVar
                .Labels.T1 = ""
                .Labels.T2 = ""
                .Labels.G = StringTable2.GetText(863572)
                .OutMsg = .Labels.T
                ' Both axes get the fixed kind Ascending2 because sums and differences are
                ' computed values, not a stored variable.
                .Labels.XVarDataType = ValueModule.DataKind.Ascending2
                .Labels.YVarDataType = ValueModule.DataKind.Ascending2
                With Tags(52)
                    IP.PlotSubType = .PlotSubType
                    IP.ShowRadiusPct = .ShowRadiusPct
                    IP.ShowAlpha = .ShowAlpha
                    IP.ShowNoInt = .ShowNoInt
                End With
                .NumRows = Order
                ReDim PlotArray(.NumRows)
                For Stride = 1 To Order
                    PlotArray(Stride).Text = Stride.ToString
                    PlotArray(Stride).W = 1.0#
                    PlotArray(Stride).F = 1.0#
                    ' X is the sum for every point, so Value1 5 and Value2 3 give X = 8.
                    PlotArray(Stride).X = _dataPoints(Stride).Value1 + _dataPoints(Stride).Value2
                    ' The sign of Y depends on the group: group 1 uses Value1 - Value2 (5 - 3 =
                    ' 2), and any other group uses Value2 - Value1 (3 - 5 = -2) and is plotted as
                    ' group 2.
                    If _dataPoints(Stride).Group = 1 Then
                        PlotArray(Stride).Y = _dataPoints(Stride).Value1 - _dataPoints(Stride).Value2
                        PlotArray(Stride).Group = 1
                    Else
                        PlotArray(Stride).Y = _dataPoints(Stride).Value2 - _dataPoints(Stride).Value1
                        PlotArray(Stride).Group = 2
                    End If
                Next Stride
            End With

            [Step] = 0
            ' NumRows is not reassigned here, since it already equals Order from the setup above.
            If Order > 0 Then
                ChartHelpers.ShowScatterPlot(IP, PlotArray, [Step], Legends, Tags(52).Values(0), Panel)
            End If

            If [Step] > 0 Then
                Report.FirstSectionTitle = 1
                ReportPrinter.WriteSections([Step], StringTable2.GetText(770278), 21, 21, 9, Legends, Direction, Notes, _rulers, _sectionLists, Report)
            End If


            ' The same three conditions gate this footnote, which is assembled from fifteen
            ' string-table pieces into one entry.
            If Cells(1).Stats.Count > 0.0 And Cells(2).Stats.Count > 0.0 And _footnoteFlag <> 0 Then
                ReDim _footnotes(1)
                _footnotes(1) = StringTable2.GetText(865849)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(866049)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(866241)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(866433)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(866567)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(866709)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(866899)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(867067)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(867237)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(867328)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(867494)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(867585)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(867749)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(867915)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(868109)
                RulerReport2.WriteTitleSection(0, StringTable2.GetText(868305), 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)
                ReportPrinter.Commit(Report)
            End If

        End Sub

    End Class

End Namespace

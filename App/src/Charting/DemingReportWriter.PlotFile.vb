' Builds residual charts and stored-value output for one regression group, chosen by GrpNum, from
' the per-point arrays in _regression.Group(GrpNum). Each routine copies the points at indices 1
' to N into a new array, so index 0 of each such array is left at its default. The scatter plot,
' histogram and probability plot build their residual-axis labels from the same StringTable2
' pieces around AxisLabels.YVarText or XVarText. The routines write chart settings into the shared
' SpInParms and read options from fixed _columnDefinitions entries before passing the result to
' ChartHelpers or PlotDialogs with _panelForm.
Namespace Charting

    Partial Friend NotInheritable Class DemingReportWriter

        ''' <summary>
        ''' Builds one point per observation, with Y taken from the residual kind in YResid and X
        ''' from the axis kind in XResid, then sets labels and options in SpInParms and shows the
        ''' scatter plot. An enum value that no Case matches leaves that coordinate at zero for
        ''' every point.
        ''' </summary>
        Private Sub Deming_MakePlotFile(ByVal YResid As GroupEntry, ByVal XResid As PlotAxisKind, ByVal GrpNum As Integer)
            'Find plotting variable information
            Dim YExpr, XExpr As String
            ' Upper bound N gives N+1 elements, and only indices 1 to N are filled.
            Dim PlotData(_regression.Group(GrpNum).N) As ChartStructures.PlotArrayType
            Dim I As Integer

            For I = 1 To _regression.Group(GrpNum).N
                'Y Residuals
                Select Case YResid
                    Case GroupEntry.WeightedResid
                        PlotData(I).Y = _regression.Group(GrpNum).WeightedResid(I)
                    Case GroupEntry.YResid
                        PlotData(I).Y = _regression.Group(GrpNum).YResid(I)
                    Case GroupEntry.RawYResid
                        PlotData(I).Y = _regression.Group(GrpNum).RawYResid(I)
                    Case GroupEntry.XResid
                        PlotData(I).Y = _regression.Group(GrpNum).XResid(I)
                End Select
                'X Values
                Select Case XResid
                    Case PlotAxisKind.YHat
                        PlotData(I).X = _regression.Group(GrpNum).Yhat(I)
                    Case PlotAxisKind.XHat
                        PlotData(I).X = _regression.Group(GrpNum).Xhat(I)
                    Case PlotAxisKind.AverageHat
                        ' The X value is the midpoint of the two fitted values, so Xhat 4 and Yhat
                        ' 6 give X = 5.
                        PlotData(I).X = (_regression.Group(GrpNum).Xhat(I) + _regression.Group(GrpNum).Yhat(I)) / 2
                    Case PlotAxisKind.YData
                        PlotData(I).X = _regression.Group(GrpNum).YData(I)
                    Case PlotAxisKind.XData
                        PlotData(I).X = _regression.Group(GrpNum).XData(I)
                    Case PlotAxisKind.AverageData
                        ' This is the same midpoint as above but taken from the observed data, so
                        ' XData 10 and YData 14 give 12.
                        PlotData(I).X = (_regression.Group(GrpNum).XData(I) + _regression.Group(GrpNum).YData(I)) / 2
                End Select
                'Transfer these extra variables
                PlotData(I).Row = _regression.Group(GrpNum).Row(I)
                ' Text receives the same source row as Row, so each point can be identified by the
                ' row it came from.
                PlotData(I).Text = _regression.Group(GrpNum).Row(I)
                ' Group, F and W are set to the constant 1 for every point, so all points fall in
                ' a single group and carry equal F and W values.
                PlotData(I).Group = 1
                PlotData(I).F = 1
                PlotData(I).W = 1
            Next I

            'Store the number of points in the plotting variable
            SpInParms.NumRows = _regression.Group(GrpNum).N

            'See if the user wants to edit the plot interactively
            SpInParms.EditInteractive = _columnDefinitions(109).Options(0)

            ' The Y-axis label names the residual kind around the variable names, and YExpr holds
            ' the shorter form used later in the title.
            Select Case YResid
                Case GroupEntry.WeightedResid
                    SpInParms.Labels.Y = StringTable2.GetText(888794) & AxisLabels.YVarText & StringTable2.GetText(292912) & AxisLabels.XVarText
                    YExpr = StringTable2.GetText(653551)
                Case GroupEntry.YResid
                    SpInParms.Labels.Y = StringTable2.GetText(526401) & AxisLabels.YVarText & StringTable2.GetText(888841)
                    YExpr = StringTable2.GetText(653590)
                Case GroupEntry.RawYResid
                    SpInParms.Labels.Y = StringTable2.GetText(888860) & AxisLabels.YVarText & StringTable2.GetText(888895)
                    YExpr = StringTable2.GetText(653631)
                Case GroupEntry.XResid
                    SpInParms.Labels.Y = StringTable2.GetText(526401) & AxisLabels.XVarText & StringTable2.GetText(888918)
                    YExpr = StringTable2.GetText(653684)
            End Select

            ' For the data axes, the label is just the variable name and XExpr copies it. For the
            ' hat axes, XExpr uses a different prefix from the label but the same suffix.
            Select Case XResid
                Case PlotAxisKind.YHat
                    SpInParms.Labels.X = StringTable2.GetText(888937) & AxisLabels.YVarText & StringTable2.GetText(888978)
                    XExpr = StringTable2.GetText(888993) & AxisLabels.YVarText & StringTable2.GetText(888978)
                Case PlotAxisKind.XHat
                    SpInParms.Labels.X = StringTable2.GetText(888937) & AxisLabels.XVarText & StringTable2.GetText(889014)
                    XExpr = StringTable2.GetText(888993) & AxisLabels.XVarText & StringTable2.GetText(889014)
                Case PlotAxisKind.AverageHat
                    SpInParms.Labels.X = StringTable2.GetText(889029) & AxisLabels.XVarText & StringTable2.GetText(292912) & AxisLabels.YVarText & StringTable2.GetText(889092)
                    XExpr = StringTable2.GetText(889125)
                Case PlotAxisKind.YData
                    SpInParms.Labels.X = AxisLabels.YVarText
                    XExpr = SpInParms.Labels.X
                Case PlotAxisKind.XData
                    SpInParms.Labels.X = AxisLabels.XVarText
                    XExpr = SpInParms.Labels.X
                Case PlotAxisKind.AverageData
                    SpInParms.Labels.X = StringTable2.GetText(888691) & AxisLabels.XVarText & StringTable2.GetText(532058) & AxisLabels.YVarText & StringTable2.GetText(888712)
                    XExpr = SpInParms.Labels.X
            End Select

            ' The title is "YExpr, separator, XExpr". If no Case matched, the unassigned string is
            ' Nothing, which the & operator treats as empty.
            SpInParms.Labels.T = YExpr & StringTable2.GetText(531230) & XExpr
            SpInParms.Labels.YVarDataType = ValueModule.DataKind.Ascending2

            ' SpInParms is a shared member rather than a local, so the secondary title is cleared
            ' here to drop any value left from an earlier plot.
            SpInParms.Labels.T2 = ""

            ' The plot style options come from definition 108, while the interactive-edit flag
            ' above comes from definition 109.
            SpInParms.PlotSubType = _columnDefinitions(108).PlotSubType
            SpInParms.ShowRadiusPct = _columnDefinitions(108).ShowRadiusPct
            SpInParms.ShowAlpha = _columnDefinitions(108).ShowAlpha
            SpInParms.ShowNoInt = _columnDefinitions(108).ShowNoInt

            ' The output message combines the final Y and X axis labels, so it must be built after
            ' both Select blocks have run.
            SpInParms.OutMsg = StringTable2.GetText(889180) & SpInParms.Labels.Y & StringTable2.GetText(512479) & SpInParms.Labels.X

            Call ChartHelpers.ShowScatterPlot(SpInParms, PlotData, _coefficientRowCount, _coefficientLabels, _columnDefinitions(108).Options(0), _panelForm)

        End Sub

        ''' <summary>
        ''' Collects the chosen residual kind for the group, sorts the values in place and shows
        ''' them in a histogram. The histogram is titled with a fixed prefix followed by the same
        ''' residual label that the scatter plot uses on its Y axis.
        ''' </summary>
        Private Sub ExportResidualSeries(ByVal YResid As GroupEntry, ByVal GrpNum As Integer)
            'Dimension variable to hold the residual values
            Dim Res(_regression.Group(GrpNum).N) As Double
            Dim YName As String
            Dim I As Integer

            ' The loop fills indices 1 to N, matching the count passed to SortValues2 and
            ' ShowHistogram.
            For I = 1 To _regression.Group(GrpNum).N
                Select Case YResid
                    Case GroupEntry.WeightedResid
                        Res(I) = _regression.Group(GrpNum).WeightedResid(I)
                    Case GroupEntry.YResid
                        Res(I) = _regression.Group(GrpNum).YResid(I)
                    Case GroupEntry.RawYResid
                        Res(I) = _regression.Group(GrpNum).RawYResid(I)
                    Case GroupEntry.XResid
                        Res(I) = _regression.Group(GrpNum).XResid(I)
                End Select
            Next I

            'Sort the residual values
            RankUtilities.SortValues2(_regression.Group(GrpNum).N, Res)

            ' These labels match the Y-axis labels in Deming_MakePlotFile exactly, so a change to
            ' one should be made to the other.
            Select Case YResid
                Case GroupEntry.WeightedResid
                    YName = StringTable2.GetText(888794) & AxisLabels.YVarText & StringTable2.GetText(292912) & AxisLabels.XVarText
                Case GroupEntry.YResid
                    YName = StringTable2.GetText(526401) & AxisLabels.YVarText & StringTable2.GetText(888841)
                Case GroupEntry.RawYResid
                    YName = StringTable2.GetText(888860) & AxisLabels.YVarText & StringTable2.GetText(888895)
                Case GroupEntry.XResid
                    YName = StringTable2.GetText(526401) & AxisLabels.XVarText & StringTable2.GetText(888918)
            End Select

            ' Display options come from definition 111, and the first option of definition 112 is
            ' converted with CInt. The same YName is passed once with the title prefix and once on
            ' its own.
            PlotDialogs.ShowHistogram("", _columnDefinitions(111).Options(0), CInt(_columnDefinitions(112).Options(0)), _columnDefinitions(111).PlotSubType, _coefficientRowCount, _coefficientLabels, _regression.Group(GrpNum).N, Res, StringTable2.GetText(817270) & YName, YName, _panelForm)

        End Sub

        ''' <summary>
        ''' Fills and sorts the residuals in the same way as ExportResidualSeries, then passes them
        ''' to ShowProbabilityPlot with definitions 114 and 115.
        ''' </summary>
        Private Sub ExportResidualColumn(ByVal YResid As GroupEntry, ByVal GrpNum As Integer)
            'YResid decides with set of residuals to check.
            'GrpNum decides which group.

            'Tells how closely distributed the observations are along a normal distribution. If we assume that the
            'population from which we have taken the sample is normal, then all of the normal plots should be quite linear.

            'Dimension a variable to hold the residual values
            Dim Res(_regression.Group(GrpNum).N) As Double
            Dim S As String
            Dim I As Integer

            For I = 1 To _regression.Group(GrpNum).N
                Select Case YResid
                    Case GroupEntry.WeightedResid
                        Res(I) = _regression.Group(GrpNum).WeightedResid(I)
                    Case GroupEntry.YResid
                        Res(I) = _regression.Group(GrpNum).YResid(I)
                    Case GroupEntry.RawYResid
                        Res(I) = _regression.Group(GrpNum).RawYResid(I)
                    Case GroupEntry.XResid
                        Res(I) = _regression.Group(GrpNum).XResid(I)
                End Select
            Next I

            'Sort the residual values
            RankUtilities.SortValues2(_regression.Group(GrpNum).N, Res)

            ' The weighted case uses the short expression that serves as YExpr in the scatter
            ' plot, while the other cases use the full axis label.
            Select Case YResid
                Case GroupEntry.WeightedResid
                    S = StringTable2.GetText(653551)
                Case GroupEntry.YResid
                    S = StringTable2.GetText(526401) & AxisLabels.YVarText & StringTable2.GetText(888841)
                Case GroupEntry.RawYResid
                    S = StringTable2.GetText(888860) & AxisLabels.YVarText & StringTable2.GetText(888895)
                Case GroupEntry.XResid
                    S = StringTable2.GetText(526401) & AxisLabels.XVarText & StringTable2.GetText(888918)
            End Select

            ' The constants 1 and 0 are fixed for every call from here. N and the sorted Res array
            ' are passed with index 0 unused.
            PlotDialogs.ShowProbabilityPlot(_columnDefinitions(114), _columnDefinitions(115), VariableLabelCount, _coefficientRowCount, _coefficientLabels, _regression.Group(GrpNum).N, Res, S, _panelForm, 1, 0)

        End Sub

        ''' <summary>
        ''' Writes each active stored-value slot for every point in the group into a worksheet cell
        ''' located by the point's source Row and the slot's FCol. Slot numbers 1 to 11 each select
        ''' a fixed per-point array, so for example slot 5 writes Xhat and slot 10 writes
        ''' WeightedResid.
        ''' </summary>
        Private Sub ScaleStoredValues(ByVal GrpNum As Integer)
            Dim I, J As Integer

            ' The guard tests NumSVC, while the inner loop runs to NumSV, so nothing is written
            ' unless NumSVC is positive.
            If _storage.NumSVC > 0 Then
                For I = 1 To _regression.Group(GrpNum).N
                    For J = 1 To _storage.NumSV
                        ' Only slots flagged exactly 1 are written. A slot above 11 matches no
                        ' Case and is skipped.
                        If _storage.SV(J).Active = 1 Then
                            Select Case J
                                Case 1
                                    ExportHelpers.SetCellValue(_regression.Group(GrpNum).YPred_Data(I), CInt(_regression.Group(GrpNum).Row(I)), _storage.SV(J).FCol)
                                Case 2
                                    ExportHelpers.SetCellValue(_regression.Group(GrpNum).YPredSE_Data(I), CInt(_regression.Group(GrpNum).Row(I)), _storage.SV(J).FCol)
                                Case 3
                                    ExportHelpers.SetCellValue(_regression.Group(GrpNum).YPredLCL_Data(I), CInt(_regression.Group(GrpNum).Row(I)), _storage.SV(J).FCol)
                                Case 4
                                    ExportHelpers.SetCellValue(_regression.Group(GrpNum).YPredUCL_Data(I), CInt(_regression.Group(GrpNum).Row(I)), _storage.SV(J).FCol)
                                Case 5
                                    ExportHelpers.SetCellValue(_regression.Group(GrpNum).Xhat(I), CInt(_regression.Group(GrpNum).Row(I)), _storage.SV(J).FCol)
                                Case 6
                                    ExportHelpers.SetCellValue(_regression.Group(GrpNum).Yhat(I), CInt(_regression.Group(GrpNum).Row(I)), _storage.SV(J).FCol)
                                Case 7
                                    ExportHelpers.SetCellValue(_regression.Group(GrpNum).XResid(I), CInt(_regression.Group(GrpNum).Row(I)), _storage.SV(J).FCol)
                                Case 8
                                    ExportHelpers.SetCellValue(_regression.Group(GrpNum).YResid(I), CInt(_regression.Group(GrpNum).Row(I)), _storage.SV(J).FCol)
                                Case 9
                                    ExportHelpers.SetCellValue(_regression.Group(GrpNum).RawYResid(I), CInt(_regression.Group(GrpNum).Row(I)), _storage.SV(J).FCol)
                                Case 10
                                    ExportHelpers.SetCellValue(_regression.Group(GrpNum).WeightedResid(I), CInt(_regression.Group(GrpNum).Row(I)), _storage.SV(J).FCol)
                                Case 11
                                    ExportHelpers.SetCellValue(_regression.Group(GrpNum).Weights(I), CInt(_regression.Group(GrpNum).Row(I)), _storage.SV(J).FCol)
                            End Select
                        End If
                    Next J
                Next I
            End If
        End Sub

    End Class

End Namespace

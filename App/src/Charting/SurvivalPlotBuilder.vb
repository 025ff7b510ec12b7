' Builds line-plot point lists for survival charts in three ways: by scanning one group's rows
' into a step curve, by reading one group's row from parallel value, lower and upper arrays, or by
' reading one group's slice of a three-dimensional array. Each builder returns early when there is
' nothing to scan, sets the X range, truncates XYData to its first slot, appends points through
' KMPlotHelpers.AddDataPoint, and finally resizes XYData to NumDataPoints.
Namespace Charting
Module SurvivalPlotBuilder
    ' Subroutine for computing one line for each group
    Public Sub BuildGroupPlot(ByVal kind As KMPlotHelpers.PlotKind, ByVal groupNum As Integer, ByRef settings As StatisticalRecords.ChartSettings, ByRef rows() As StatisticalRecords.WeibullRowType, ByRef plot As ChartStructures.LinePlotDataType)

        Dim lowerValue, upperValue As Double
        Dim lastValue As Double
        Dim startTime As Double, lastTime As Double
        Dim currentValue As Double


        ' RowCount is the number of rows to scan; below 1 the plot is left unchanged.
        If settings.RowCount < 1 Then Exit Sub

        plot.XMinMax.Min = settings.MinTime
        plot.XMinMax.Max = settings.MaxTime


        ' Truncates XYData to a single slot, keeping index 0, before points are appended.
        ReDim Preserve plot.XYData(0 To 0)

        ' Any other kind leaves the starting values at 0 and the Y and bound ranges untouched.
        Select Case kind

            Case KMPlotHelpers.PlotKind.LegendPercentFitBand ' Function values
                currentValue = 1
                upperValue = 1
                lowerValue = 1

            Case KMPlotHelpers.PlotKind.LegendFitCI ' Hazard values
                currentValue = 0
                upperValue = 0
                lowerValue = 0
                plot.YMinMax.Min = settings.HazardMin
                plot.YMinMax.Max = settings.HazardMax
                plot.CLMinMax.Min = settings.HazardBoundMin
                plot.CLMinMax.Max = settings.HazardBoundMax
        End Select

        'For Hazard plots, the first point will also at zero at the vertical
        ' axis to be consistent with legacy programs
        startTime = 0
        ' Every curve starts at time zero with the starting value, which is 1 for the function
        ' kind and 0 for the hazard kind.
        Call KMPlotHelpers.AddDataPoint(startTime, currentValue, lowerValue, upperValue, 0, plot)


        lastTime = startTime 'Save the current time
        lastValue = currentValue

        For row As Integer = 1 To settings.RowCount
            If rows(row).GroupNum = groupNum Then
                ' A row with nonzero Censor makes a vertical step: one point at the old value,
                ' then one at the new value at the same time. For example, with a current value of
                ' 1 and a row at time 5 whose SurvivalCL(1).Value is 0.9, the points are (5, 1)
                ' and then (5, 0.9).
                If rows(row).Censor <> 0 Then
                    ' lastValue keeps the level from before the most recent step time, so that
                    ' later rows at that same time can be drawn at the pre-step level.
                    If lastTime <> rows(row).Time Then
                        lastTime = rows(row).Time
                        lastValue = currentValue
                    End If
                    Call KMPlotHelpers.AddDataPoint(rows(row).Time, currentValue, lowerValue, upperValue, 0, plot)
                    Select Case kind
                        Case KMPlotHelpers.PlotKind.LegendPercentFitBand
                            currentValue = rows(row).SurvivalCL(1).Value
                            upperValue = rows(row).SurvivalCL(1).Upper
                            lowerValue = rows(row).SurvivalCL(1).Lower

                        Case KMPlotHelpers.PlotKind.LegendFitCI
                            ' EstimateIndex picks which hazard entry is plotted.
                            currentValue = rows(row).Hazard(settings.EstimateIndex).Value
                            upperValue = rows(row).Hazard(settings.EstimateIndex).Upper
                            lowerValue = rows(row).Hazard(settings.EstimateIndex).Lower
                    End Select
                    Call KMPlotHelpers.AddDataPoint(rows(row).Time, currentValue, lowerValue, upperValue, 0, plot)
                ElseIf rows(row).Time = lastTime Then
                    Call KMPlotHelpers.AddDataPoint(rows(row).Time, lastValue, 0.0#, 0.0#, 1, plot)
                Else
                    Call KMPlotHelpers.AddDataPoint(rows(row).Time, currentValue, 0.0#, 0.0#, 1, plot)
                End If
            End If
        Next row
        ' When the group's last censored time is later than its last failure time, the line is
        ' extended flat to TMaxCensor. This happens only if points beyond the starting one were
        ' added.
        If settings.Groups(groupNum).TMaxFail < settings.Groups(groupNum).TMaxCensor Then
            If plot.NumDataPoints > 1 Then Call KMPlotHelpers.AddDataPoint(settings.Groups(groupNum).TMaxCensor, currentValue, lowerValue, upperValue, 0, plot)
        End If

        ' Trims the array to NumDataPoints so it holds exactly the points that were added.
        ReDim Preserve plot.XYData(0 To plot.NumDataPoints)
    End Sub

    ' Subroutine for computing one line for each subgroup
    Public Sub BuildMatrixPlot(ByVal group As Integer, ByRef count As Integer, ByRef settings As StatisticalRecords.ChartSettings, ByRef valueData(,) As Double, ByRef lowerData(,) As Double, ByRef upperData(,) As Double, ByRef plot As ChartStructures.LinePlotDataType)

        Dim upperValue As Double
        Dim pointValue, lowerValue As Double


        If count < 1 Then Exit Sub

        plot.XMinMax.Min = 0.0#
        plot.XMinMax.Max = settings.MaxEventTime

        ReDim Preserve plot.XYData(0 To 0)


        For index As Integer = 1 To count
            ' Get the XY point pair for the line
            pointValue = valueData(group, index)
            lowerValue = lowerData(group, index)
            upperValue = upperData(group, index)

            ' X values come from row 0 of valueData, which all groups share. Y values come from
            ' the group's own row, with column indices starting at 1.
            Call KMPlotHelpers.AddDataPoint(valueData(0, index), pointValue, lowerValue, upperValue, 0, plot)

        Next index

        ReDim Preserve plot.XYData(0 To plot.NumDataPoints)
    End Sub

    Public Sub BuildArrayPlot(ByVal kind As KMPlotHelpers.PlotKind, ByVal group As Integer, ByRef count As Integer, ByRef settings As StatisticalRecords.ChartSettings, ByRef plotData(,,) As Double, ByRef plot As ChartStructures.LinePlotDataType)


        If count < 1 Then Exit Sub

        ' Any other kind leaves the X range unchanged.
        Select Case kind
            Case KMPlotHelpers.PlotKind.LegendPercentFitBand, KMPlotHelpers.PlotKind.LegendFitCI
                plot.XMinMax.Min = settings.MinTime
                plot.XMinMax.Max = settings.MaxTime
            Case KMPlotHelpers.PlotKind.LegendRefCI
                plot.XMinMax.Min = 0.0#
                plot.XMinMax.Max = settings.MaxEventTime
        End Select

        ReDim Preserve plot.XYData(0 To 0)


        For index As Integer = 1 To count
            ' Get the XY point pair for the configuration
            Call KMPlotHelpers.AddDataPoint(plotData(0, group, index), plotData(2, group, index), plotData(1, group, index), plotData(3, group, index), 0, plot)
        Next index

        ReDim Preserve plot.XYData(0 To plot.NumDataPoints)
    End Sub

End Module
End Namespace

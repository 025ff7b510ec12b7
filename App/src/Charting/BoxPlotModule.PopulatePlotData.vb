' Fills a box-plot input structure with generated sample data: it sets group counts and numbered
' group names, then writes one XYData row per point for every group and subgroup pair. Y values
' come from a fixed table, or from a single midpoint value for summary input, which also gets
' error bounds. When the limits ask for custom ranges, the finished rows go to RescalePlotData.
Namespace Charting
Partial Module BoxPlotModule

#Region "Box Plot"

    Public Sub PopulatePlotData(ByRef limits As ChartStructures.DataLimitsType, ByRef plotIn As BoxPlotInStructure, ByVal inputType As BRAVATRO.Enums._ProcDataInputType)

        Dim i, n As Integer

        plotIn.SPL.Labels.SetDefaults()

        Dim YMin As Double = 3.0#
        Dim YMax As Double = 118.0#
        Dim p() As Double = {0.0#, YMin, 5.0#, 10.0#, 11.0#, 12.0#, 13.0#, 14.0#, 15.0#, 20.0#, 21.0#, 22.0#, 23.0#, 24.0#, 25.0#, 26.0#, 27.0#, 28.0#, 29.0#, 30.0#, 31.0#, 32.0#, 33.0#, 34.0#, 35.0#, 36.0#, 37.0#, 38.0#, 39.0#, 40.0#, 45.0#, 46.0#, 47.0#, 48.0#, 49.0#, 50.0#, 55.0#, 57.0#, 83.0#, YMax}
        If inputType = BRAVATRO.Enums._ProcDataInputType.Summary Then
            ' Summary input uses one point per group, the midpoint (118 - 3) / 2 = 57.5; element 0
            ' is never read because the point loop starts at 1.
            p = New Double(1) {0.0#, (YMax - YMin) / 2.0#}
            limits.NumPointsPerGroup = 1
        Else
            p = New Double() {0.0#, YMin, 5.0#, 10.0#, 11.0#, 12.0#, 13.0#, 14.0#, 15.0#, 20.0#, 21.0#, 22.0#, 23.0#, 24.0#, 25.0#, 26.0#, 27.0#, 28.0#, 29.0#, 30.0#, 31.0#, 32.0#, 33.0#, 34.0#, 35.0#, 36.0#, 37.0#, 38.0#, 39.0#, 40.0#, 45.0#, 46.0#, 47.0#, 48.0#, 49.0#, 50.0#, 55.0#, 57.0#, 83.0#, YMax}
            ' The table has 40 elements with upper bound 39, so every value after the leading zero
            ' gives one row.
            limits.NumPointsPerGroup = p.GetUpperBound(0)
        End If

        plotIn.SPL.NumGrp1s = MathHelper.Larger(limits.NumGroups, 1)
        plotIn.SPL.NumGrp2s = MathHelper.Larger(limits.NumSubGroups, 1)
        plotIn.SPL.NumGroups = plotIn.SPL.NumGrp1s * plotIn.SPL.NumGrp2s
        ' For example, 2 groups, 3 subgroups and 39 points give 234 rows.
        plotIn.SPL.NumRows = plotIn.SPL.NumGroups * limits.NumPointsPerGroup

        ' Set up group names. Each is automatically filled in with the group number.
        ReDim plotIn.SPL.GroupName(plotIn.SPL.NumGroups)
        For i = 1 To plotIn.SPL.NumGroups
            plotIn.SPL.GroupName(i) = StringTable2.GetText(60663) & CStr(i)
        Next
        ReDim plotIn.SPL.Grp1Name(limits.NumGroups)
        ' Top-level names use a different string when there are no subgroups.
        If plotIn.SPL.NumGrp2s = 1 Then
            For i = 1 To limits.NumGroups
                plotIn.SPL.Grp1Name(i) = StringTable2.GetText(171794) & CStr(i)
            Next
        Else
            For i = 1 To limits.NumGroups
                plotIn.SPL.Grp1Name(i) = StringTable2.GetText(531772) & CStr(i)
            Next
        End If

        ReDim plotIn.SPL.Grp2Name(limits.NumSubGroups)
        For i = 1 To limits.NumSubGroups
            plotIn.SPL.Grp2Name(i) = StringTable2.GetText(531779) & CStr(i)
        Next

        plotIn.XYData = New ChartStructures.PlotArrayType(plotIn.SPL.NumRows) {}
        Dim j As Integer = 0

        ' ee numbers each group and subgroup pair in order, while j numbers rows across all pairs,
        ' starting at 1.
        Dim ee As Integer = 0
        For gg As Integer = 1 To limits.NumGroups
            For ff As Integer = 1 To limits.NumSubGroups
                ee = ee + 1
                For g1 As Integer = 1 To limits.NumPointsPerGroup ' This would be the inner loop
                    j = j + 1
                    With plotIn.XYData(j)
                        .Grp1 = gg
                        .Grp2 = ff
                        .Group = ee
                        ' Dividing by the fourth root of the subgroup index lowers later
                        ' subgroups: subgroup 1 keeps the table value and subgroup 16 halves it.
                        .Y = p(g1) / (ff ^ 0.25)
                        .F = 1.0#
                        .X = gg
                        .Text = j.ToString
                        If inputType = BRAVATRO.Enums._ProcDataInputType.Summary Then ' Different procs require you to put the +/- variables in different locations.
                            ' The error bounds are plus or minus 5% of Y; for 57.5 the delta is
                            ' 2.875, giving 54.625 to 60.375.
                            .ErrY.UserDelta = .Y / 20
                            .ErrY.UserLowerBound = .Y - .ErrY.UserDelta
                            .ErrY.UserUpperBound = .Y + .ErrY.UserDelta
                        End If
                    End With
                Next g1
            Next ff
        Next gg

        If limits.Custom = 1 Then ' 'Custom' means that the user wants to set his own plot ranges instead of using the default.
            Dim Axis As ChartStructures.AxisParmsType
            Axis.Ref.MinPlot = limits.YMin
            Axis.Ref.MaxPlot = limits.YMax
            Axis.Scale = 1
            ' j now holds the count of rows written. The default range of 3 to 118 is passed along
            ' with the requested axis range.
            RescalePlotData(j, YMin, YMax, Axis, plotIn.XYData, inputType)
        End If

    End Sub

#End Region

End Module
End Namespace

Namespace Charting
Partial Module BoxPlotModule

#Region "Box Plot"

    Public Sub PopulatePlotData(ByRef d As ChartStructures.DataLimitsType, ByRef e As BoxPlotInStructure, ByVal g As BRAVATRO.Enums._ProcDataInputType)

        Dim i, n As Integer

        e.SPL.Labels.SetDefaults()

        Dim YMin As Double = 3.0#
        Dim YMax As Double = 118.0#
        ' Element 0 is a placeholder because rows read p(1) onward. The values from YMin to YMax
        ' give the sample boxes and whiskers a spread.
        Dim p() As Double = {0.0#, YMin, 5.0#, 10.0#, 11.0#, 12.0#, 13.0#, 14.0#, 15.0#, 20.0#, 21.0#, 22.0#, 23.0#, 24.0#, 25.0#, 26.0#, 27.0#, 28.0#, 29.0#, 30.0#, 31.0#, 32.0#, 33.0#, 34.0#, 35.0#, 36.0#, 37.0#, 38.0#, 39.0#, 40.0#, 45.0#, 46.0#, 47.0#, 48.0#, 49.0#, 50.0#, 55.0#, 57.0#, 83.0#, YMax}
        If g = BRAVATRO.Enums._ProcDataInputType.Summary Then
            ' Summary input gets one value per group: (118 - 3) / 2 = 57.5.
            p = New Double(1) {0.0#, (YMax - YMin) / 2.0#}
            d.NumPointsPerGroup = 1
        Else
            p = New Double() {0.0#, YMin, 5.0#, 10.0#, 11.0#, 12.0#, 13.0#, 14.0#, 15.0#, 20.0#, 21.0#, 22.0#, 23.0#, 24.0#, 25.0#, 26.0#, 27.0#, 28.0#, 29.0#, 30.0#, 31.0#, 32.0#, 33.0#, 34.0#, 35.0#, 36.0#, 37.0#, 38.0#, 39.0#, 40.0#, 45.0#, 46.0#, 47.0#, 48.0#, 49.0#, 50.0#, 55.0#, 57.0#, 83.0#, YMax}
            ' The upper bound is used rather than the length because index 0 is skipped, so 40
            ' entries give 39 points.
            d.NumPointsPerGroup = p.GetUpperBound(0)
        End If

        e.SPL.NumGrp1s = MathHelper.ScaleValue(d.NumGroups, 1)
        e.SPL.NumGrp2s = MathHelper.ScaleValue(d.NumSubGroups, 1)
        e.SPL.NumGroups = e.SPL.NumGrp1s * e.SPL.NumGrp2s
        e.SPL.NumRows = e.SPL.NumGroups * d.NumPointsPerGroup

        ' Set up group names. Each is automatically filled in with the group number.
        ReDim e.SPL.GroupName(e.SPL.NumGroups)
        For i = 1 To e.SPL.NumGroups
            e.SPL.GroupName(i) = StringTable2.GetText(60663) & CStr(i)
        Next
        ReDim e.SPL.Grp1Name(d.NumGroups)
        ' Without subgroups, the top-level groups use a different label text.
        If e.SPL.NumGrp2s = 1 Then
            For i = 1 To d.NumGroups
                e.SPL.Grp1Name(i) = StringTable2.GetText(171794) & CStr(i)
            Next
        Else
            For i = 1 To d.NumGroups
                e.SPL.Grp1Name(i) = StringTable2.GetText(531772) & CStr(i)
            Next
        End If

        ReDim e.SPL.Grp2Name(d.NumSubGroups)
        For i = 1 To d.NumSubGroups
            e.SPL.Grp2Name(i) = StringTable2.GetText(531779) & CStr(i)
        Next

        ' Rows are 1-based, so slot 0 stays unused.
        e.XYData = New ChartStructures.PlotArrayType(e.SPL.NumRows) {}
        Dim j As Integer = 0

        Dim ee As Integer = 0
        For gg As Integer = 1 To d.NumGroups
            For ff As Integer = 1 To d.NumSubGroups
                ee = ee + 1
                For g1 As Integer = 1 To d.NumPointsPerGroup ' This would be the inner loop
                    j = j + 1
                    With e.XYData(j)
                        .Grp1 = gg
                        .Grp2 = ff
                        .Group = ee
                        ' Each subgroup is divided by the fourth root of its number so the boxes
                        ' differ; for example, subgroup 16 halves its values.
                        .Y = p(g1) / (ff ^ 0.25)
                        .F = 1.0#
                        .X = gg
                        .Text = j.ToString
                        If g = BRAVATRO.Enums._ProcDataInputType.Summary Then ' Different procs require you to put the +/- variables in different locations.
                            ' The bounds are Y plus or minus 5%. For Y = 57.5 that is 54.625 to
                            ' 60.375.
                            .ErrY.UserDelta = .Y / 20
                            .ErrY.UserLowerBound = .Y - .ErrY.UserDelta
                            .ErrY.UserUpperBound = .Y + .ErrY.UserDelta
                        End If
                    End With
                Next g1
            Next ff
        Next gg

        If d.Custom = 1 Then ' 'Custom' means that the user wants to set his own plot ranges instead of using the default.
            Dim Axis As ChartStructures.AxisParmsType
            Axis.Ref.MinPlot = d.YMin
            Axis.Ref.MaxPlot = d.YMax
            Axis.Scale = 1
            ' j is the count of rows written. The sample range 3 to 118 is mapped onto the user's
            ' limits.
            RescalePlotData(j, YMin, YMax, Axis, e.XYData, g)
        End If

    End Sub

#End Region

End Module
End Namespace

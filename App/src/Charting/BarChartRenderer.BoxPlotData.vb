' Builds sample data for a box-plot chart and a draw-order table for a bar chart. BuildBoxPlotData
' sizes the group, subgroup and row arrays from the chart limits and labels each level with
' string-table text plus its number. It then fills one row per point with its group indices, an X
' equal to its top-level group, and a Y that is either evenly spaced or random within the chart's
' Y range. BuildBarChartOrder turns entries of the chart's plot order into sequential object
' numbers.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module BarChartRenderer


    Friend Sub BuildBoxPlotData( _
     ByRef limits As ChartStructures.DataLimitsType, _
     ByRef boxPlot As BoxPlotModule.BoxPlotInStructure, _
     ByVal kind As BarChartRenderer.PlotKind)

        'HORIZONTAL X IS GROUP.
        'VERTICAL Y IS PERCENTAGE.


        boxPlot.SPL.Labels.SetDefaults()

        Dim yRange As Double
        Dim groupIndex As Integer
        Dim row As Integer
        Dim previousY As Double
        Dim yMax As Double
        Dim yMin As Double

        ' Triplicate plots three points per group and every other kind plots one; because limits
        ' is ByRef, the caller sees this count.
        If kind = BarChartRenderer.PlotKind.Triplicate Then
            limits.NumPointsPerGroup = 3
        Else
            limits.NumPointsPerGroup = 1
        End If

        ' Counts are clamped to at least 1, so NumGroups and NumRows are never zero; e.g. 4
        ' groups, 0 subgroups and triplicate give 4*1=4 groups and 12 rows. The arrays index from
        ' 1, leaving slot 0 unused.
        boxPlot.SPL.NumGrp1s = MathHelper.Larger(limits.NumGroups, 1)
        boxPlot.SPL.NumGrp2s = MathHelper.Larger(limits.NumSubGroups, 1)
        boxPlot.SPL.NumGroups = boxPlot.SPL.NumGrp1s * boxPlot.SPL.NumGrp2s
        boxPlot.SPL.NumRows = boxPlot.SPL.NumGroups * limits.NumPointsPerGroup

        ReDim boxPlot.XYData(0 To boxPlot.SPL.NumRows)
        ReDim boxPlot.SPL.GroupName(0 To boxPlot.SPL.NumGroups)
        For groupIndex = 1 To boxPlot.SPL.NumGroups
            boxPlot.SPL.GroupName(groupIndex) = StringTable2.GetText(60663) & groupIndex
        Next groupIndex

        ReDim boxPlot.SPL.Grp1Name(0 To limits.NumGroups)
        ' Top-level labels use a different string-table prefix when there is only one subgroup
        ' level.
        If boxPlot.SPL.NumGrp2s = 1 Then
            For groupIndex = 1 To limits.NumGroups
                boxPlot.SPL.Grp1Name(groupIndex) = StringTable2.GetText(171794) & groupIndex
            Next groupIndex
        Else
            For groupIndex = 1 To limits.NumGroups
                boxPlot.SPL.Grp1Name(groupIndex) = StringTable2.GetText(531772) & groupIndex
            Next groupIndex
        End If

        ReDim boxPlot.SPL.Grp2Name(0 To limits.NumSubGroups)
        For groupIndex = 1 To limits.NumSubGroups
            boxPlot.SPL.Grp2Name(groupIndex) = StringTable2.GetText(531779) & groupIndex
        Next groupIndex

        ReDim boxPlot.XYData(0 To boxPlot.SPL.NumRows)

        groupIndex = 0
        ' When Custom is 0 a built-in range applies: 90 to 100 for ExtendedBar and 0 to 100
        ' otherwise.
        If limits.Custom = 0 Then
            If kind = BarChartRenderer.PlotKind.ExtendedBar Then
                yMin = 90
                yMax = 100
            Else
                yMin = 0
                yMax = 100
            End If
        Else
            yMin = limits.YMin
            yMax = limits.YMax
        End If


        yRange = yMax - yMin
        ' previousY seeds the zero replacement below, so a first Y of zero becomes yMax/2.
        previousY = yMax

        row = 0
        ' The loops use the unclamped limits counts, so with zero subgroups no row is filled;
        ' groupIndex counts 1 upward with grp1 as the outer level.
        For grp1 = 1 To limits.NumGroups
            For grp2 = 1 To limits.NumSubGroups
                groupIndex = groupIndex + 1
                For point = 1 To limits.NumPointsPerGroup
                    row = row + 1
                    boxPlot.XYData(row).Grp1 = grp1
                    boxPlot.XYData(row).Grp2 = grp2
                    boxPlot.XYData(row).Group = groupIndex
                    boxPlot.XYData(row).X = grp1

                    ' Kinds other than ExtendedBar get a random Y scaled by yRange and offset by
                    ' yMin.
                    If kind = BarChartRenderer.PlotKind.ExtendedBar Then
                        ' BarChartFrm2 spaces Y across subgroups, other forms across groups; e.g.
                        ' range 90 to 100 with 3 groups gives grp1=2 a Y of 90+1*10/2=95.
                        If boxPlot.SPL.Formtype = _FormType.BarChartFrm2 Then
                            If limits.NumSubGroups > 1 Then
                                boxPlot.XYData(row).Y = yMin + (grp2 - 1) * yRange / (limits.NumSubGroups - 1)
                            Else
                                boxPlot.XYData(row).Y = yMax
                            End If
                        Else
                            If limits.NumGroups > 1 Then
                                boxPlot.XYData(row).Y = yMin + (grp1 - 1) * yRange / (limits.NumGroups - 1)
                            Else
                                boxPlot.XYData(row).Y = yMax
                            End If
                        End If
                        ' ExtendedBar takes the one-point branch above, so point is 1 here and the
                        ' division leaves Y unchanged.
                        boxPlot.XYData(row).Y = boxPlot.XYData(row).Y / point
                        ' A zero Y, which occurs at the first step when yMin is 0, is replaced by
                        ' half the previous row's Y; e.g. a custom range of 0 to 100 gives the
                        ' first row 50.
                        If boxPlot.XYData(row).Y = 0 Then
                            boxPlot.XYData(row).Y = previousY / 2
                        End If
                        previousY = boxPlot.XYData(row).Y
                    Else
                        'RANDOM NUMBER
                        boxPlot.XYData(row).Y = RandomSource.NextDouble() * yRange + yMin
                    End If
                Next point
            Next grp2
        Next grp1


    End Sub

    ''' <summary>
    ''' The first Order entry equal to 12 gets ObjOrder(12)=1, and NumObjects ends at 1 if such an
    ''' entry exists, else 0.
    ''' </summary>
    Friend Sub BuildBarChartOrder( _
     ByRef chart As BarChartRenderer.BarChartStructure)

        Dim orderIndex As Integer

        'SORTS PLOT ORDERS
        '------------------------------------
        chart.NumObjects = 0
        ' Only slot 3 holds a target (12) and only sort(3) is set; slot 0 is never read because
        ' the slot loop starts at 1.
        Dim Neworder(5) As Integer
        Neworder(0) = 0
        Neworder(1) = 0
        Neworder(2) = 0
        Neworder(3) = 12
        Neworder(4) = 0
        Neworder(5) = 0

        Dim sort(5) As Integer
        sort(0) = 0
        sort(1) = 0
        sort(2) = 0
        sort(3) = 1
        sort(4) = 0
        sort(5) = 0


        'SORT ORDER
        ReDim chart.ObjOrder(0 To chart.NumOrder)
        Dim pass As Integer
        ' The flag is cleared after the first match, so later entries and passes 2 to 5 add
        ' nothing.
        For pass = 1 To 5
            '  PLOT ORDER
            '  -----------
            For orderIndex = 0 To chart.NumOrder
                For slot = 1 To 5
                    If sort(slot) <> 0 Then
                        If chart.Order(orderIndex) = Neworder(slot) Then
                            chart.NumObjects = chart.NumObjects + 1
                            ' ObjOrder is indexed by the order value itself, so NumOrder must be
                            ' at least 12 whenever an entry equals 12.
                            chart.ObjOrder(chart.Order(orderIndex)) = chart.NumObjects
                            sort(slot) = 0
                            Exit For
                        End If
                    End If
                Next slot
            Next orderIndex
        Next pass


    End Sub

End Module
End Namespace

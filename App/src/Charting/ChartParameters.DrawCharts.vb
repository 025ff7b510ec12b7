' Builds two quality-control plots from per-subgroup statistics: an Xbar chart, and a chart of
' either ranges or standard deviations. Each method fills ten line slots of
' AxisLayoutModule.QCPlotLineDataType and hands them to AxisLayoutModule.EditQCPlot. Both follow
' the same order: reset the slots, walk the subgroups adding data, limit and band points, add a
' fitted trend line and spec or axis labels, then lay out the plot. They share class state in
' XbarCharts, _chartParams, SubgroupIndex, CategoryCount and FillStyle. Wherever a value is
' switched off, -1.7E+308 is passed in its place.
Namespace Charting
  Partial Friend NotInheritable Class ChartParameters

#Region " Attributes "
#End Region

#Region " DrawXbarChart Procedure "

    ''' <summary>
    ''' Draws the Xbar chart. It reads only class fields, and its output goes to EditQCPlot. Any
    ''' exception is swallowed, and Title is then set to a string-table text.
    ''' </summary>
    Private Sub DrawXbarChart()

      Dim AllLines() As AxisLayoutModule.QCPlotLineDataType = Nothing

      ' With no subgroups nothing is drawn. Later steps also index XbarCharts(obscount), which
      ' needs obscount of at least 1.
      If _chartParams.obscount < 1 Then Return

      Try
        Dim LineCount As Integer
        Dim I As Integer
        Dim LineKind As AxisLayoutModule.LineLabelKind
        Dim Specs As Double()
        Dim ScaleDesc As ChartStructures.LabelSubstitutesType


        ' Slot roles by index: 0 raw values, 1 subgroup means, 2 center line, 3 trend line, 4
        ' primary limits, 5 secondary limits and 9 specs. The three sigma bands use the slots from
        ' LineLabelKind.First onward.
        ReDim AllLines(9)
        For LineCount = 0 To 9
          AllLines(LineCount).Reset(1)
        Next

        ' SubgroupIndex is a class field used as the subgroup counter. After the loop it is left at
        ' obscount+1.
        For SubgroupIndex = 1 To _chartParams.obscount
          For I = 1 To XbarCharts(SubgroupIndex).NumRawData
            AxisLayoutModule.AddPoint(SubgroupIndex, XbarCharts(SubgroupIndex).RawData(I), AllLines(0).Groups(1))
          Next
          If _chartParams.PrimaryFlag = 0 Then
            ' The out-of-limit flag is True whenever primary limits are off. Otherwise it is True
            ' only when the mean lies strictly outside the primary limits.
            AxisLayoutModule.AddLimitLine(SubgroupIndex, XbarCharts(SubgroupIndex).xbar, -1.7E+308, -1.7E+308, True, AllLines(1).Groups(1), XbarCharts(SubgroupIndex).Xruns, GroupNames(SubgroupIndex), VariableNames(SubgroupIndex))
          Else
            AxisLayoutModule.AddLimitLine(SubgroupIndex, XbarCharts(SubgroupIndex).xbar, -1.7E+308, -1.7E+308, XbarCharts(SubgroupIndex).xbar > _
            XbarCharts(SubgroupIndex).XPriLimits.Upper Or XbarCharts(SubgroupIndex).xbar < XbarCharts(SubgroupIndex).XPriLimits.Lower, AllLines(1).Groups(1), XbarCharts(SubgroupIndex).Xruns, GroupNames(SubgroupIndex), VariableNames(SubgroupIndex))
          End If
          ' PrimaryFlag and SecondaryFlag are tested as Booleans here, so any nonzero value adds
          ' the limit pair.
          If _chartParams.PrimaryFlag Then
            AxisLayoutModule.AddPoint(SubgroupIndex, XbarCharts(SubgroupIndex).XPriLimits.Lower, XbarCharts(SubgroupIndex).XPriLimits.Upper, AllLines(4).Groups(1))
          End If
          If _chartParams.SecondaryFlag Then
            AxisLayoutModule.AddPoint(SubgroupIndex, XbarCharts(SubgroupIndex).XSecLimits.Lower, XbarCharts(SubgroupIndex).XSecLimits.Upper, AllLines(5).Groups(1))
          End If
          Dim LineOrder As Integer
          LineKind = AxisLayoutModule.LineLabelKind.First
          ' Bands are added widest first. For example, with primary upper limit 13, center 10 and
          ' PrimaryMult 3, Incr is 1. LineOrder 3, 2 and 1 then give pairs (7,13), (8,12) and
          ' (9,11) in consecutive LineKind slots. When PrimaryMult is not positive, every band
          ' collapses onto the center.
          For LineOrder = 3 To 1 Step -1
            Dim Incr As Double
            Dim Tmp1, Tmp2 As Double
            If _chartParams.PrimaryMult > 0.0 Then
              ' XCenter is indexed by the absolute segment number, so a negative Segment reads the
              ' same entry as its positive value.
              Incr = (XbarCharts(SubgroupIndex).XPriLimits.Upper - _chartParams.XCenter(System.Math.Abs(XbarCharts(SubgroupIndex).Segment))) / _chartParams.PrimaryMult
            Else
              Incr = 0.0
            End If
            Tmp2 = _chartParams.XCenter(System.Math.Abs(XbarCharts(SubgroupIndex).Segment)) + Incr * LineOrder
            Tmp1 = _chartParams.XCenter(System.Math.Abs(XbarCharts(SubgroupIndex).Segment)) + Incr * -LineOrder
            AxisLayoutModule.AddPoint(SubgroupIndex, Tmp1, Tmp2, AllLines(LineKind).Groups(1))
            LineKind += 1
          Next
          AxisLayoutModule.AddPoint(SubgroupIndex, _chartParams.XCenter(System.Math.Abs(XbarCharts(SubgroupIndex).Segment)), AllLines(2).Groups(1))

        Next SubgroupIndex

        ' Picks the x values that feed the trend equation below. Methods 0 and 2 use 1 to
        ' obscount. Method 1 uses the first and last chart rows. Method 3 uses Last minus N
        ' through Last. Methods 4 and 5 use the Row of the first and last subgroups. Any other
        ' method leaves both fields at their previous values.
        Select Case _chartParams.CalcRows.Method
          Case 0
            CategoryCount = 1
            FillStyle = _chartParams.obscount
          Case 1
            CategoryCount = _chartParams.ChartRows.FirstRow
            FillStyle = _chartParams.ChartRows.LastRow
          Case 2
            CategoryCount = 1
            FillStyle = _chartParams.obscount
          Case 3
            CategoryCount = _chartParams.ChartRows.Last - _chartParams.ChartRows.N
            FillStyle = _chartParams.ChartRows.Last
          Case 4
            CategoryCount = XbarCharts(1).Row
            FillStyle = XbarCharts(_chartParams.obscount).Row
          Case 5
            CategoryCount = XbarCharts(1).Row
            FillStyle = XbarCharts(_chartParams.obscount).Row
        End Select

        Dim XX(2) As Double
        ' The trend value is intercept axbar plus slope bxbar times the chosen x, using each end
        ' subgroup's own segment. The line is drawn straight from subgroup 1 to subgroup obscount.
        XX(1) = _chartParams.axbar(System.Math.Abs(XbarCharts(1).Segment)) + _chartParams.bxbar(System.Math.Abs(XbarCharts(1).Segment)) * CategoryCount
        XX(2) = _chartParams.axbar(System.Math.Abs(XbarCharts(_chartParams.obscount).Segment)) + _chartParams.bxbar(System.Math.Abs(XbarCharts(_chartParams.obscount).Segment)) * FillStyle
        AxisLayoutModule.AddPoint(1.0, XX(1), AllLines(3).Groups(1))
        AxisLayoutModule.AddPoint(CDbl(_chartParams.obscount), XX(2), AllLines(3).Groups(1))


        ReDim Specs(3)
        ' Index 0 is unused. Each spec is placed at both ends so it spans the chart, and unflagged
        ' specs get the off value.
        Specs(1) = If(_chartParams.TargetFlag <> 0, _chartParams.Target, -1.7E+308)
        Specs(2) = If(_chartParams.LowerSpecFlag <> 0, _chartParams.LowerSpec, -1.7E+308)
        Specs(3) = If(_chartParams.UpperSpecFlag <> 0, _chartParams.UpperSpec, -1.7E+308)
        AxisLayoutModule.AddPoint(1.0, Specs(1), Specs(2), Specs(3), False, AllLines(9).Groups(1), 0, "")
        AxisLayoutModule.AddPoint(CDbl(_chartParams.obscount), Specs(1), Specs(2), Specs(3), False, AllLines(9).Groups(1), 0, "")

        With ScaleDesc
          .Y = StringTable2.GetText(874252)
          ' When a label variable is set, the x-axis caption is taken from GroupLabels at the
          ' current ReplicationIndex.
          If _chartParams.LabelVar > 0 Then
            .X = GroupLabels(ReplicationIndex)
          Else
            .X = StringTable2.GetText(83544)
          End If
          .T = .Y & StringTable2.GetText(358464)
          .G = StringTable2.GetText(24170)
          .XVarDataType = _chartParams.LabelVarDataType
        End With
        ' The final argument is 0 here, whereas the range chart passes i1, the count of leading
        ' subgroups it skipped.
        AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.XbarLayout, _chartParams.obscount, AllLines, ScaleDesc, 64, 65, _
        Ranks(HistogramBins), RowNames, GraphMode, SaveFileName, SampleRecords, _panel, 0)
      Catch obj As System.Exception
        Title = StringTable2.GetText(874291)
      End Try
    End Sub

#End Region

#Region " DrawRangeChart Procedure "

    ''' <summary>
    ''' Draws the range chart, or the standard-deviation chart when RangeChart is nonzero. It
    ''' mirrors DrawXbarChart but may start at subgroup 2.
    ''' </summary>
    Private Sub DrawRangeChart()

      Dim AllLines() As AxisLayoutModule.QCPlotLineDataType = Nothing
      Dim LineCount As Integer
      Dim i1, i2 As Integer
      Dim LineKind As AxisLayoutModule.LineLabelKind
      Dim ScaleDesc As ChartStructures.LabelSubstitutesType
      Dim XX() As Double

      If _chartParams.obscount < 1 Then Return

      Try
        ReDim AllLines(9)
        For LineCount = 0 To 9
          AllLines(LineCount).Reset(1)
        Next
        ' i2 is the first subgroup plotted and i1 is always i2 - 1. When MaxCount exceeds 1, every
        ' subgroup is plotted. Otherwise subgroup 1 is skipped, except under two conditions. One
        ' is method 1 with a first row other than 1. The other is method 3 with N below
        ' ChartRows.Last.
        If _chartParams.MaxCount > 1 Then
          i1 = 0
          i2 = 1
        Else
          If _chartParams.CalcRows.Method = 1 Then
            If _chartParams.CalcRows.FirstRow = 1 Then
              i1 = 1
              i2 = 2
            Else
              i2 = 1
              i1 = 0
            End If
          ElseIf _chartParams.CalcRows.Method = 3 Then
            If _chartParams.CalcRows.N >= _chartParams.ChartRows.Last Then
              i1 = 1
              i2 = 2
            Else
              i2 = 1
              i1 = 0
            End If
          Else
            i1 = 1
            i2 = 2
          End If
        End If
        For SubgroupIndex = i2 To _chartParams.obscount
          ' RangeChart selects the plotted statistic, Range or StandardDeviation. Both are checked
          ' against the same Rprilimits and reported with Rruns.
          If _chartParams.RangeChart = 0 Then
            If _chartParams.PrimaryFlag = 0 Then
              AxisLayoutModule.AddLimitLine(SubgroupIndex, XbarCharts(SubgroupIndex).Range, -1.7E+308, -1.7E+308, True, AllLines(1).Groups(1), XbarCharts(SubgroupIndex).Rruns, GroupNames(SubgroupIndex), VariableNames(SubgroupIndex))
            Else
              AxisLayoutModule.AddLimitLine(SubgroupIndex, XbarCharts(SubgroupIndex).Range, -1.7E+308, -1.7E+308, XbarCharts(SubgroupIndex).Range > _
               XbarCharts(SubgroupIndex).Rprilimits.Upper Or XbarCharts(SubgroupIndex).Range < XbarCharts(SubgroupIndex).Rprilimits.Lower, AllLines(1).Groups(1), XbarCharts(SubgroupIndex).Rruns, GroupNames(SubgroupIndex), VariableNames(SubgroupIndex))
            End If
          Else
            If _chartParams.PrimaryFlag = 0 Then
              AxisLayoutModule.AddLimitLine(SubgroupIndex, XbarCharts(SubgroupIndex).StandardDeviation, -1.7E+308, -1.7E+308, True, AllLines(1).Groups(1), XbarCharts(SubgroupIndex).Rruns, GroupNames(SubgroupIndex), VariableNames(SubgroupIndex))
            Else
              AxisLayoutModule.AddLimitLine(SubgroupIndex, XbarCharts(SubgroupIndex).StandardDeviation, -1.7E+308, -1.7E+308, XbarCharts(SubgroupIndex).StandardDeviation > _
               XbarCharts(SubgroupIndex).Rprilimits.Upper Or XbarCharts(SubgroupIndex).StandardDeviation < XbarCharts(SubgroupIndex).Rprilimits.Lower, AllLines(1).Groups(1), XbarCharts(SubgroupIndex).Rruns, GroupNames(SubgroupIndex), VariableNames(SubgroupIndex))
            End If
          End If
          If _chartParams.PrimaryFlag Then
            AxisLayoutModule.AddPoint(SubgroupIndex, XbarCharts(SubgroupIndex).Rprilimits.Lower, XbarCharts(SubgroupIndex).Rprilimits.Upper, AllLines(4).Groups(1))
          End If
          If _chartParams.SecondaryFlag Then
            AxisLayoutModule.AddPoint(SubgroupIndex, XbarCharts(SubgroupIndex).RSecLimits.Lower, XbarCharts(SubgroupIndex).RSecLimits.Upper, AllLines(5).Groups(1))
          End If
          Dim LineOrder As Integer
          LineKind = AxisLayoutModule.LineLabelKind.First
          For LineOrder = 3 To 1 Step -1
            Dim Incr As Double
            Dim Tmp1, Tmp2 As Double
            If _chartParams.PrimaryMult > 0.0 Then
              Incr = (XbarCharts(SubgroupIndex).Rprilimits.Upper - _chartParams.rcenter(System.Math.Abs(XbarCharts(SubgroupIndex).Segment))) / _chartParams.PrimaryMult
            Else
              Incr = 0.0
            End If
            ' Unlike the Xbar bands, each edge goes through MathHelper.Larger with 0.0, which
            ' bounds it by zero. With center 2, Incr 1 and LineOrder 3, the lower edge -1 becomes
            ' 0.
            Tmp2 = MathHelper.Larger(_chartParams.rcenter(System.Math.Abs(XbarCharts(SubgroupIndex).Segment)) + Incr * LineOrder, 0.0)
            Tmp1 = MathHelper.Larger(_chartParams.rcenter(System.Math.Abs(XbarCharts(SubgroupIndex).Segment)) + Incr * -LineOrder, 0.0)
            AxisLayoutModule.AddPoint(SubgroupIndex, Tmp1, Tmp2, AllLines(LineKind).Groups(1))
            LineKind += 1
          Next
          AxisLayoutModule.AddPoint(SubgroupIndex, _chartParams.rcenter(System.Math.Abs(XbarCharts(SubgroupIndex).Segment)), AllLines(2).Groups(1))

        Next SubgroupIndex

        ' Same x mapping as the Xbar chart. The trend line, however, starts at subgroup i2 rather
        ' than 1.
        Select Case _chartParams.CalcRows.Method
          Case 0
            CategoryCount = 1
            FillStyle = _chartParams.obscount
          Case 1
            CategoryCount = _chartParams.ChartRows.FirstRow
            FillStyle = _chartParams.ChartRows.LastRow
          Case 2
            CategoryCount = 1
            FillStyle = _chartParams.obscount
          Case 3
            CategoryCount = _chartParams.ChartRows.Last - _chartParams.ChartRows.N
            FillStyle = _chartParams.ChartRows.Last
          Case 4
            CategoryCount = XbarCharts(1).Row
            FillStyle = XbarCharts(_chartParams.obscount).Row
          Case 5
            CategoryCount = XbarCharts(1).Row
            FillStyle = XbarCharts(_chartParams.obscount).Row
        End Select

        ReDim XX(2)
        ' Uses the arbar/brbar intercept and slope of the first plotted subgroup's segment. That
        ' subgroup may be subgroup 2 when subgroup 1 was skipped.
        XX(1) = _chartParams.arbar(System.Math.Abs(XbarCharts(i2).Segment)) + _chartParams.brbar(System.Math.Abs(XbarCharts(i2).Segment)) * CategoryCount
        XX(2) = _chartParams.arbar(System.Math.Abs(XbarCharts(_chartParams.obscount).Segment)) + _chartParams.brbar(System.Math.Abs(XbarCharts(_chartParams.obscount).Segment)) * FillStyle
        AxisLayoutModule.AddPoint(CDbl(i2), XX(1), AllLines(3).Groups(1))
        AxisLayoutModule.AddPoint(CDbl(_chartParams.obscount), XX(2), AllLines(3).Groups(1))
        ' The y caption follows the statistic plotted, and the title appends the same suffix text
        ' used by the Xbar chart.
        If _chartParams.RangeChart = 0 Then
          ScaleDesc.Y = StringTable2.GetText(874588)
        Else
          ScaleDesc.Y = StringTable2.GetText(874613)
        End If
        If _chartParams.LabelVar > 0 Then
          ScaleDesc.X = GroupLabels(ReplicationIndex)
        Else
          ScaleDesc.X = StringTable2.GetText(83544)
        End If
        ScaleDesc.T = ScaleDesc.Y & StringTable2.GetText(358464)
        ScaleDesc.G = StringTable2.GetText(24170)
        ScaleDesc.XVarDataType = _chartParams.LabelVarDataType

        ' Passing i1 lets the layout account for subgroups left out at the start.
        AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.RangeLayout, _chartParams.obscount, AllLines, ScaleDesc, 80, 81, _
                 Ranks(HistogramBins), RowNames, GraphMode, SaveFileName, SampleRecords, _panel, i1)
      Catch obj As System.Exception
        ' Failures anywhere above leave the plot undrawn and set Title to a string-table text
        ' instead of raising.
        Title = StringTable2.GetText(874672)
      End Try

    End Sub
#End Region


  End Class
End Namespace

' Computes per-phase control limits for the range or standard-deviation chart and for the X-bar
' chart, and widens the shared plot-axis bounds to fit them. It then renders whichever plots the
' parameters enable. The two limit methods loop Phase from 1 to EndColumn, write their results
' into _parameters arrays indexed by phase, and then pass each phase to
' ControlChartHelpers.ComputeRegressionLine. They share working fields such as Phase, Scale,
' ScaleFactor, BaseLine and the plot min/max bounds, which are not declared in these methods, so a
' bound that one phase widens stays widened for later phases. RenderCharts reads the enabled flags
' and calls the matching plot builders, and it builds histograms itself from the raw data in
' _points.
Namespace Charting
Partial Friend NotInheritable Class ControlChartBuilder

    ''' <summary>
    ''' Works on the range chart when RangeChart is 0 and on the standard-deviation chart otherwise.
    ''' In both branches Scale is the center, ScaleFactor is the primary limit width per unit of
    ''' multiplier, and BaseLine is derived from ScaleFactor and CenterX for the secondary limits.
    ''' </summary>
    Private Sub ComputeControlLimits2()
        For Phase = 1 To EndColumn
            If _parameters.RangeChart = 0 Then
                Coefficient = _parameters.ThirdMeanConstant
                Sigma = Mean
                Correlation = MathHelper2.RangeCenterFactor(_parameters.mincount(Phase), ResidualValues)
                Variance = MathHelper2.RangeSpreadFactor(_parameters.mincount(Phase), SeriesValues)
                StdError = MathHelper.Larger(Sigma, Variance)
                Scale = Matrix(Phase, Mode)
                ScaleFactor = Coefficient * CorrelationMatrix(Phase, Mode)
                CenterX = Correlation * CorrelationMatrix(Phase, Mode)
                BaseLine = MathHelper.Larger(ScaleFactor, CenterX)
                ' Length and Depth take the plot bounds as they stand before this phase widens
                ' them.
                Length = RangePlotMin
                Depth = RangePlotMax
            Else
                MaxX = MinY
                Factor = _parameters.FirstMeanConstant
                MaxY = MathHelper2.SigmaCenterFactor(_parameters.mincount(Phase))
                Precision = MathHelper2.SigmaSpreadFactor(_parameters.mincount(Phase), MaxY)
                OriginX = MathHelper.Larger(MaxX, MaxY)
                MaxValue = MathHelper.Larger(Factor, Precision)
                Scale = Heatmap(Phase, Mode)
                ScaleFactor = Factor * CorrelationMatrix(Phase, Mode)
                CenterX = Precision * CorrelationMatrix(Phase, Mode)
                BaseLine = MathHelper.Larger(ScaleFactor, CenterX)
                Length = SdPlotMin
                Depth = SdPlotMax
            End If
            ' The center and BaseLine are stored for every phase, even when PrimaryMult is 0 and
            ' no primary limits are written.
            _parameters.rcenter(Phase) = Scale
            _parameters.rsigma(Phase) = BaseLine
            If _parameters.PrimaryMult <> 0 Then
                ' Limits are Scale plus or minus PrimaryMult times ScaleFactor. With Scale 10,
                ' PrimaryMult 3 and ScaleFactor 2 they are 16 and 4, so a RangePlotMax of 14 grows
                ' to 16. The bounds are only ever widened here, never narrowed.
                LimitUpper = Scale + _parameters.PrimaryMult * ScaleFactor
                LimitLower = Scale - _parameters.PrimaryMult * ScaleFactor
                If _parameters.RangeChart = 0 Then
                    If RangePlotMax < LimitUpper Then
                        RangePlotMax = LimitUpper
                    End If
                    If RangePlotMin > LimitLower Then
                        RangePlotMin = LimitLower
                    End If
                    ' Only the active chart's limit pair gets values, and the other pair is set to
                    ' 0, so a phase never carries limits for both charts.
                    _parameters.rbarLow(Phase) = LimitLower
                    _parameters.rbarUp(Phase) = LimitUpper
                    _parameters.sbarLow(Phase) = 0
                    _parameters.sbarUp(Phase) = 0
                Else
                    If SdPlotMax < LimitUpper Then
                        SdPlotMax = LimitUpper
                    End If
                    If SdPlotMin > LimitLower Then
                        SdPlotMin = LimitLower
                    End If
                    _parameters.rbarLow(Phase) = 0
                    _parameters.rbarUp(Phase) = 0
                    _parameters.sbarLow(Phase) = LimitLower
                    _parameters.sbarUp(Phase) = LimitUpper
                End If
            End If
            AppHelpers.Tick()
            If _parameters.SecondaryFlag <> 0 Then
                ' Secondary limits use BaseLine instead of ScaleFactor, and they only widen the
                ' axis bounds; they are not stored in _parameters.
                LimitUpper = Scale + _parameters.SecondaryMult * BaseLine
                LimitLower = Scale - _parameters.SecondaryMult * BaseLine
                If _parameters.RangeChart = 0 Then
                    If RangePlotMax < LimitUpper Then
                        RangePlotMax = LimitUpper
                    End If
                    If RangePlotMin > LimitLower Then
                        RangePlotMin = LimitLower
                    End If
                Else
                    If SdPlotMax < LimitUpper Then
                        SdPlotMax = LimitUpper
                    End If
                    If SdPlotMin > LimitLower Then
                        SdPlotMin = LimitLower
                    End If
                End If
            End If
            ' Runs after the phase's limits are set, and passes that phase's arbar and brbar
            ' entries.
            ControlChartHelpers.ComputeRegressionLine(Phase, _parameters.obscount, _parameters.ChartType, _parameters.RangeChart, _points, _parameters.arbar(Phase), _parameters.brbar(Phase), _panel)
            AppHelpers.Tick()
        Next
    End Sub

    Private Sub ComputeXBarLimits()
        ' When spec lines are shown, the mean axis is first extended to cover them, so the limit
        ' checks below can only widen it further.
        If _parameters.showspecs = 1 Then
            If _parameters.UpperSpecFlag = -1 Then
                MathHelper.ExtendRange(_parameters.UpperSpec, MeanPlotMin, MeanPlotMax)
            End If
            If _parameters.LowerSpecFlag <> 0 Then
                MathHelper.ExtendRange(_parameters.LowerSpec, MeanPlotMin, MeanPlotMax)
            End If
        End If
        SqrtMaxCount = System.Math.Sqrt(_parameters.MaxCount)
        For Phase = 1 To EndColumn
            ' A nonzero FixedMeanInt takes the center from column 0 of MeanTable; otherwise it
            ' comes from column 1.
            If _parameters.FixedMeanInt <> 0 Then
                Scale = MeanTable(Phase, 0)
            Else
                Scale = MeanTable(Phase, 1)
            End If
            _parameters.XCenter(Phase) = Scale
            ' The stored sigma divides by the square root of MaxCount. With CorrelationMatrix 6
            ' and MaxCount 4 it is 3, so PrimaryMult 3 puts xbarUp at Scale plus 9.
            _parameters.XSigma(Phase) = CorrelationMatrix(Phase, Mode) / SqrtMaxCount
            If _parameters.PrimaryMult <> 0 Then
                _parameters.xbarUp(Phase) = Scale + (_parameters.PrimaryMult * _parameters.XSigma(Phase))
                _parameters.xbarLow(Phase) = Scale - (_parameters.PrimaryMult * _parameters.XSigma(Phase))
                ' The axis width divides by the square root of this phase's mincount instead. With
                ' mincount 9, the same values give a width of 6, while the stored limits stay at
                ' plus or minus 9.
                AxisLimitWidth = _parameters.PrimaryMult * CorrelationMatrix(Phase, Mode) / System.Math.Sqrt(_parameters.mincount(Phase))
                If MeanPlotMax < Scale + AxisLimitWidth Then
                    MeanPlotMax = Scale + AxisLimitWidth
                End If
                If MeanPlotMin > Scale - AxisLimitWidth Then
                    MeanPlotMin = Scale - AxisLimitWidth
                End If
            End If
            If _parameters.SecondaryFlag <> 0 Then
                ' SecondaryUpper and SecondaryLower are computed the same way with SecondaryMult
                ' and are left in those fields rather than stored in _parameters.
                SecondaryUpper = Scale + (_parameters.SecondaryMult * _parameters.XSigma(Phase))
                SecondaryLower = Scale - (_parameters.SecondaryMult * _parameters.XSigma(Phase))
                AxisLimitWidth = _parameters.SecondaryMult * CorrelationMatrix(Phase, Mode) / System.Math.Sqrt(_parameters.mincount(Phase))
                If MeanPlotMax < Scale + AxisLimitWidth Then
                    MeanPlotMax = Scale + AxisLimitWidth
                End If
                If MeanPlotMin > Scale - AxisLimitWidth Then
                    MeanPlotMin = Scale - AxisLimitWidth
                End If
            End If

            ControlChartHelpers.ComputeRegressionLine(Phase, _parameters.obscount, _parameters.ChartType, _parameters.RangeChart, _points, _parameters.axbar(Phase), _parameters.BxBar(Phase), _panel)
        Next
    End Sub

    Private Sub RenderCharts()

        ' A note is added to the notes box before any plot is built.
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(46))

        'XBar='X bar'Plot
        If _parameters.ShowXBARplot <> 0 Then
            ' Each time-series builder starts with StartColumn 1. The histogram below uses 2,
            ' which selects its entry in SectionIndices.
            StartColumn = 1
            BuildXbarPlot()
        End If

        'EwmaXbar='EWMA (X bar)' Plot
        If _parameters.ShowEwmaXbar <> 0 Then
            StartColumn = 1
            BuildEwmaPlot()
        End If

        'Ma='MA' Plot
        If _parameters.ShowMA <> 0 Then
            StartColumn = 1
            BuildMovingAveragePlot()
        End If

        'Cusum = 'Cusum' plot
        If _parameters.showCusum <> 0 Then
            StartColumn = 1
            BuildCusumChart()
        End If

        'RPlot = 'R' plot
        If _parameters.ShowRplot <> 0 Then
            StartColumn = 1
            BuildRangeChart()
        End If

        'EwmaR = 'EWMA (R)' plot
        If _parameters.ShowEwmaR <> 0 Then
            StartColumn = 1
            BuildEwmaChart()
        End If

        'Histogram = 'Histogram' plot
        If _parameters.ShowHistogram <> 0 Then
            StartColumn = 2

            ' With zero or one segment, all data goes into one histogram; with more segments, each
            ' segment gets its own histogram.
            Select Case _parameters.CalcRows.NumSegments
                Case 0, 1
                    ' The array is sized for the largest possible count and filled from index 1,
                    ' then trimmed to Temp, the number of values copied, so index 0 is never
                    ' filled.
                    Dim datamat(_parameters.NumVars * _parameters.obscount) As Double
                    Dim Temp As Integer
                    Temp = 0
                    For _pointIndex = 1 To _parameters.obscount
                        ' Only points with a positive Segment are included in the pooled
                        ' histogram; all other points are left out.
                        If _points(_pointIndex).Segment > 0 Then
                            For LineIndex = 1 To _points(_pointIndex).NumRawData
                                Temp = Temp + 1
                                datamat(Temp) = _points(_pointIndex).RawData(LineIndex)
                            Next
                        End If
                    Next
                    ReDim Preserve datamat(Temp)
                    Dim MainText As String = ""
                    PlotDialogs.ShowHistogram(MainText, ItemRecords(20).Stress(0), CInt(ItemRecords(21).Stress(0)), ItemRecords(20).ItemCount, SectionIndices(StartColumn), Keywords, Temp, datamat, StringTable2.GetText(39110), StringTable2.GetText(173078), _panel)
                Case Else
                    ' Phase is reused here as the segment number, so after this loop it no longer
                    ' holds the last value set by the limit methods.
                    For Phase = 1 To _parameters.CalcRows.NumSegments
                        Dim datamat(_parameters.NumVars * _parameters.obscount) As Double
                        ' With InputType 1, the title shows the row span from rFirst to RLast.
                        ' Otherwise, StageType 1 appends the phase number to Description, and any
                        ' other stage type uses Description alone.
                        If _parameters.InputType = 1 Then
                            TitleFontName = StringTable2.GetText(874177) & _parameters.CalcRows.rFirst(Phase) & StringTable2.GetText(819697) & _parameters.CalcRows.RLast(Phase) & Description
                        Else

                            'Put in the standard title label.
                            If _parameters.StageType = 1 Then
                                TitleFontName = Description & StringTable2.GetText(820110) & CStr(Phase)
                            Else
                                TitleFontName = Description
                            End If
                        End If
                        Dim Temp As Integer
                        Temp = 0
                        For _pointIndex = 1 To _parameters.obscount
                            ' A point is included only when its Segment equals the current phase
                            ' exactly.
                            If _points(_pointIndex).Segment = Phase Then
                                For LineIndex = 1 To _points(_pointIndex).NumRawData
                                    Temp = Temp + 1
                                    datamat(Temp) = _points(_pointIndex).RawData(LineIndex)
                                Next
                            End If
                        Next
                        ReDim Preserve datamat(Temp)
                        Dim MainText As String = ""
                        ' The segment title is appended to the same base title string that the
                        ' pooled histogram uses.
                        PlotDialogs.ShowHistogram(MainText, ItemRecords(20).Stress(0), CInt(ItemRecords(21).Stress(0)), ItemRecords(20).ItemCount, SectionIndices(StartColumn), Keywords, Temp, datamat, StringTable2.GetText(39110) & TitleFontName, StringTable2.GetText(173078), _panel)
                    Next
            End Select

        End If

    End Sub

End Class
End Namespace

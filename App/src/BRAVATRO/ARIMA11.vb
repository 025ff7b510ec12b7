' Loads one value column into a time series, fits a time-series model to it, and reports the fit
' through shared class-level fields rather than through parameters. Run stores the panel's records
' and the panel, then calls the steps in a fixed order: set-up, series loading, trend removal and
' differencing, estimation, fitting, residual autocorrelation, report text and plots. The first
' step that sets ErrorMessage ends the run, and that message is appended to the panel's notes.
' InitializeSeries reads the column, fills gaps with neighbour averages, optionally takes logs,
' builds time positions that also cover the forecast rows, and copies the result into
' CopiedSeries. ComputeAutocorrelations turns FitResiduals into autocorrelations and cumulative Q
' statistics for the report steps.
Option Strict Off
Option Explicit On

Namespace BRAVATRO
Partial Public NotInheritable Class ARIMA11

#Region "Variables"
    Dim MeanEstimate As Double
    Dim VarianceEstimate As Double
    Dim StandardError As Double
    Dim ParameterCount As Integer
    Dim TitleText As String
    Dim AcfPlotCount As Integer
    Dim SeriesPlotCount As Integer
    Dim ReportLabel As String
    Dim PlotX As Double
    Dim PlotY As Double
    Dim IterationCount As Integer
    Dim MaProbability As Double
    Dim MaZValue As Double
    Dim MaTermLabel As String
    Dim MaStandardError As Double
    Dim MaCoefficient As Double
    Dim MaLagStep As Integer
    Dim MaTermIndex As Integer
    Dim ArProbability As Double
    Dim ArZValue As Double
    Dim ArTermLabel As String
    Dim ArStandardError As Double
    Dim ArCoefficient As Double
    Dim ArLagStep As Integer
    Dim ArTermIndex As Integer
    Dim ArTermCount As Integer
    Dim MaTermCount As Integer
    Dim SeasonalOrderText As String
    Dim FilePathText As String
    Dim PseudoRSquared As Double
    Dim ErrorSumOfSquares As Double
    Dim ReportPageCount As Integer
    Dim SavedCoefficient As Double
    Dim BlockIndex As Integer
    Dim ErrorCount As Integer
    Dim MeanValue As Double
    Dim Determinant As Double
    Dim StopMessage As String
    Dim ColumnTitle As String
    Dim ResidualSum As Double
    Dim ColumnCount As Integer
    Dim PerturbationStep As Double
    Dim SolveCount As Integer
    Dim CoefficientPosition As Integer
    Dim DifferencePass As Integer
    Dim DifferenceLag As Integer
    Dim TotalSumOfSquares As Double
    Dim TimeSumOfSquares As Double
    Dim CrossProductSum As Double
    Dim TimeValue As Double
    Dim SeriesValue As Double
    Dim SeriesSum As Double
    Dim MeanTime As Double
    Dim MissingCount As Integer
    Dim LimitZ As Double
    Dim LimitProbability As Double
    Dim ResidualVariance As Double
    Dim SeriesMean As Double
    Dim Drift As Double
    Dim Intercept As Double
    Dim LagCount As Integer
    Dim LastPlotIndex As Integer
    Dim ResidualSumOfSquares As Double
    Dim TimeIndex As Integer
    Dim SeriesOffset As Integer
    Dim WorkLength As Integer
    Dim EdgePadding As Integer
    Dim SeriesLength As Integer
    Dim PsiLeadCount As Integer
    Dim ExpandedMaOrder As Integer
    Dim ExpandedArOrder As Integer
    Dim QProbability As Double
    Dim QDegreesOfFreedom As Double
    Dim CoefficientCount As Integer
    Dim HeaderWritten As Integer
    Dim CellOffset As Integer
    Dim AcfLag As Integer
    Dim AcfRowCount As Integer
    Dim AcfCriticalValue As Double
    Dim QTerm As Double
    Dim QScale As Double
    Dim LagCovarianceSum As Double
    Dim ResidualMean As Double
    Dim LagZeroCovariance As Double
    Dim MaxLag As Integer
    ''' <summary>
    ''' Held as Double so the divisions in ComputeAutocorrelations are floating-point even though it
    ''' counts rows.
    ''' </summary>
    Dim SampleCount As Double
    Dim ForecastEnd As Integer
    Dim ColumnIndex As Integer
    Dim SeasonIndexCounter As Integer
    Dim PeriodPosition As Integer
    Dim ColIndex As Integer
    Dim NextObservation As Double
    Dim PreviousObservation As Double
    Dim InterpolationFlag As Integer
    ''' <summary>
    ''' Set to 1 by InitializeSeries when any row holds the missing sentinel; that routine never
    ''' clears it.
    ''' </summary>
    Dim MissingValueFlag As Integer
    Dim NegativeFlag As Integer
    Dim ColumnIndex2 As Integer
    ''' <summary>
    ''' MinObservation and MaxObservation are the range that InitializeSeries collects through
    ''' UpdateMinMax, before logs are taken.
    ''' </summary>
    Dim MaxObservation As Double
    Dim MinObservation As Double
    Dim SectionCount As Integer
    Dim ObservationCount As Integer
    ''' <summary>
    ''' An empty or unset message means every step so far succeeded; Run stops at the first
    ''' non-empty one.
    ''' </summary>
    Dim ErrorMessage As String
    Dim WarningMessage As String
    Dim AutoRegressiveOrder As Integer
    Dim CellWidth As Integer
    Dim DataLength As Integer
    Dim SeasonalArOrder As Integer
    Dim SeasonalMaOrder As Integer
    Dim SeasonalDifferenceCount As Integer
    Dim ResidualCount As Integer
    Dim EstimationMethod As Integer
    Dim OptimizerMode As Integer
    Dim ModelTitle As String
    Dim ModelLabel As String
    Dim ValueColumnIndex As Integer
    Dim ConstantFlag As Integer
    Dim TrendFlag As Integer
    Dim PeriodLength As Integer
    Dim PeriodSkip As Integer
    Dim LagMaximum As Integer
    Dim LagMinimum As Integer
    Dim HorizonStep As Integer
    Dim PredictionCount As Integer
    Dim ResultCount As Integer
    Dim ResultIndex As Integer
    Dim Alpha As Double
    Dim DampingFactor As Double
    Dim RelativeTolerance As Double
    Dim MaxSolves As Integer
    Dim ForecastCount As Integer
    Dim BaseLength As Integer
    Dim BlockLength As Integer
    Dim SeasonLength As Integer
    Dim SeasonalPeriodLength As Integer
    Dim RemoveTrendFlag As Integer
    Dim RemoveMeanFlag As Integer
    Dim SeasonalMaOrder2 As Integer
    Dim SeasonalDiffOrder As Integer
    Dim SeasonalArOrder2 As Integer
    Dim MaOrder2 As Integer
    Dim Differences As Integer
    Dim ArOrder2 As Integer
    Dim LogScaleFlag As Integer

    Dim Document As Charting.PlotData.HeType
    Dim ValueCells() As Object
    Dim SectionList() As Charting.PlotData.SectionListType
    Dim MatrixPrint As Charting.MatrixPrinter.MatPrintType
    Dim FactorList() As Charting.StatisticalTypes.FactorType
    Dim ValueList() As Charting.ValueModule.ValueType
    Dim RulerList() As Charting.PlotData.RulerType
    Dim LabelTexts() As String
    Dim RawValues() As Object

    ''' <summary>
    ''' Series values in rows 1..DataLength, with -1.7E+308 marking a missing value until
    ''' interpolation; they hold logarithms only when LogScaleFlag is 1.
    ''' </summary>
    Dim LogValues() As Double
    ''' <summary>
    ''' Time position for each row 1..DataLength+ForecastCount, so forecast rows get positions past
    ''' the data.
    ''' </summary>
    Dim SeasonPositions() As Double

    Dim Predictions() As Double
    ''' <summary>
    ''' Read by ComputeAutocorrelations at rows 1..DataLength, so it must be filled by the fit
    ''' before that call.
    ''' </summary>
    Dim FitResiduals() As Double
    Dim PassResiduals() As Double
    Dim WorkingSeries() As Double
    Dim PerturbedResiduals() As Double
    Dim CoefficientStandardErrors() As Double
    Dim BackwardResiduals() As Double
    Dim CoefficientCodes() As Double
    Dim DiffSeries() As Double
    ''' <summary>
    ''' Copy of the prepared series in rows 1..ObservationCount; row 0 is not written.
    ''' </summary>
    Dim CopiedSeries() As Double
    Dim ArCoefficients() As Double
    Dim MaCoefficients() As Double
    Dim HeaderLabels() As String
    Dim ArCoefficients2() As Double
    Dim MaCoefficients2() As Double
    Dim SeasonalArCoefficients() As Double
    Dim SeasonalMaCoefficients() As Double
    Dim CovarianceMatrix(,) As Double
    Dim ScaleVector() As Double
    Dim DataTable(,) As Double
    ''' <summary>
    ''' ResidualAutocorrelations and QStatistics are indexed 1..MaxLag; row 0 stays zero.
    ''' </summary>
    Dim ResidualAutocorrelations() As Double
    Dim QStatistics() As Double
    Dim HessianMatrix(,) As Double
    Dim ResultVector() As Double
    Dim ParameterVector() As Double
    Dim StartValues() As Double
    Dim ExpandedMa() As Double
    Dim UpperLimits() As Double
    Dim LowerLimits() As Double
    Dim ErrorVector() As Double
    Dim WorkVector() As Double
    Dim SpareVector() As Double
    Dim DesignMatrix(,) As Double
    Dim DeltaVector() As Double
    Dim IndexMap() As Integer
    Dim SeriesPlotFiles() As String
    Dim AcfPlotFiles() As String
    Dim CategoryCodes() As Integer

#End Region

#Region "Interface"
    ''' <summary>
    ''' Set by Run from the caller's Records before any step reads it.
    ''' </summary>
    Dim ReportSections() As Charting.PlotData.VariableInfo

    ''' <summary>
    ''' Set by Run; failure messages go to this panel's notes box.
    ''' </summary>
    Dim OwnerPanel As PanelFrm


    Dim ExpandedAr() As Double
    Dim PsiWeights() As Double
    Dim PlotSettingsIndex As Integer
    Dim PlotEditIndex As Integer

#End Region
    Private Sub InitializeSeries()
        ' RawValues takes one row's cells on each ApplyRowValues call, and ValueColumnIndex picks
        ' the series value from it.
        ReDim RawValues(Charting.ReportSettings.SortColumnIndex)
        ObservationCount = 0
        ReDim LogValues(DataLength)
        ObservationCount = 0
        ' The range starts at the extremes, so the first value replaces both bounds.
        MinObservation = 1.7E+308
        MaxObservation = -1.7E+308
        For ColumnIndex2 = 1 To DataLength
            Call Charting.ExportHelpers.ApplyRowValues(ColumnIndex2, 1, ValueList, RawValues, NegativeFlag)
            LogValues(ColumnIndex2) = CDbl(RawValues(ValueColumnIndex))
            ' A row flagged negative by ApplyRowValues is marked missing with the sentinel.
            If NegativeFlag = 1 Then
                LogValues(ColumnIndex2) = -1.7E+308
            End If
            ' This runs before the log-scale test, so non-positive values and sentinels still
            ' count toward the range.
            Call Charting.MathHelper.UpdateMinMax(LogValues(ColumnIndex2), MinObservation, MaxObservation)
            If LogScaleFlag = 1 Then
                ' Logs are undefined for zero or negatives, so under log scale those rows become
                ' missing.
                If LogValues(ColumnIndex2) <= 0 Then
                    LogValues(ColumnIndex2) = -1.7E+308
                End If
            End If
            If LogValues(ColumnIndex2) = -1.7E+308 Then
                MissingValueFlag = 1
            End If
        Next
        InterpolationFlag = 0
        Call Charting.AppHelpers.Tick()
        ' Gaps are filled in row order and each filled value is written back, so inside a run of
        ' gaps the next gap uses it as its previous value. For 2, gap, gap, 8 the first gap gets
        ' (2+8)/2 = 5 and the second (5+8)/2 = 6.5.
        If MissingValueFlag = 1 Then
            InterpolationFlag = 1
            For ColumnIndex2 = 1 To DataLength
                If LogValues(ColumnIndex2) = -1.7E+308 Then
                    PreviousObservation = -1.7E+308
                    NextObservation = -1.7E+308
                    ' The backward search sets both ends, so a gap with nothing valid after it
                    ' copies the previous value.
                    For ColIndex = ColumnIndex2 - 1 To 1 Step -1
                        If LogValues(ColIndex) <> -1.7E+308 Then
                            PreviousObservation = LogValues(ColIndex)
                            NextObservation = PreviousObservation
                            Exit For
                        End If
                    Next
                    For ColIndex = ColumnIndex2 + 1 To DataLength
                        If LogValues(ColIndex) <> -1.7E+308 Then
                            ' With no valid value before the gap, both ends take the next valid
                            ' value, so a leading gap copies it.
                            If PreviousObservation = -1.7E+308 Then
                                PreviousObservation = LogValues(ColIndex)
                            End If
                            NextObservation = LogValues(ColIndex)
                            Exit For
                        End If
                    Next
                    LogValues(ColumnIndex2) = (PreviousObservation + NextObservation) / 2
                End If
            Next
        End If
        ' Logs are taken after interpolation, so filled values are averages on the original scale.
        If LogScaleFlag = 1 Then
            For ColumnIndex2 = 1 To DataLength
                LogValues(ColumnIndex2) = Charting.MathHelper.SafeLog(LogValues(ColumnIndex2))
            Next
        End If
        If SeasonLength > 0 Then
            ' With a season, counting starts one place before BlockLength inside index BaseLength;
            ' without one, it starts one index before BaseLength.
            PeriodPosition = BlockLength - 1
            SeasonIndexCounter = BaseLength
        Else
            SeasonIndexCounter = BaseLength - 1
        End If
        ' Positions also cover the ForecastCount rows past the last observation.
        ReDim SeasonPositions(DataLength + ForecastCount)
        For ColumnIndex2 = 1 To DataLength + ForecastCount
            If SeasonalPeriodLength > 0 Then
                PeriodPosition = PeriodPosition + 1
                If PeriodPosition > SeasonalPeriodLength Then
                    PeriodPosition = 1
                    SeasonIndexCounter = SeasonIndexCounter + 1
                End If
                ' Each row advances one place within the period, and a new index starts after
                ' SeasonalPeriodLength places. For SeasonLength > 0 with BaseLength 10, BlockLength 3
                ' and period 4, the rows read 10.5, 10.75, 11.0, 11.25.
                SeasonPositions(ColumnIndex2) = SeasonIndexCounter + CDbl(PeriodPosition - 1) / SeasonalPeriodLength
            Else
                ' Without a seasonal period each row takes the next whole index, so BaseLength 10
                ' gives 10, 11, 12 and so on.
                SeasonIndexCounter = SeasonIndexCounter + 1
                ColumnIndex = ColumnIndex + 1
                SeasonPositions(ColumnIndex2) = SeasonIndexCounter
            End If
        Next
        ObservationCount = DataLength
        Call Charting.AppHelpers.Tick()
        ' Fewer than five rows sets a string-table message and leaves CopiedSeries unbuilt, which
        ' makes Run skip the later steps.
        If ObservationCount < 5 Then
            ErrorMessage = Charting.StringTable2.GetText(735278)
            Exit Sub
        End If
        ForecastEnd = ObservationCount
        ReDim CopiedSeries(ObservationCount)
        For ColumnIndex2 = 1 To ForecastEnd
            CopiedSeries(ColumnIndex2) = LogValues(ColumnIndex2)
        Next
    End Sub

    Private Sub ComputeAutocorrelations()
        ' With fewer than four rows the arrays are left as they were, since at least one lag needs
        ' DataLength - 3 >= 1.
        If DataLength < 4 Then
            Exit Sub
        End If
        SampleCount = DataLength
        ' MaxLag is DataLength - 3, capped at 48; 20 rows give 17 lags and 100 rows give 48.
        If (DataLength - 3) < 48 Then
            MaxLag = DataLength - 3
        Else
            MaxLag = 48
        End If
        ' ReDim clears both arrays, and the Q loop relies on this because it adds onto
        ' QStatistics.
        ReDim ResidualAutocorrelations(MaxLag)
        ReDim QStatistics(MaxLag)
        LagZeroCovariance = 0
        For ColumnIndex2 = 1 To DataLength
            ' ResidualMean is used as it stands, because this routine never sets it.
            LagZeroCovariance = LagZeroCovariance + Math.Pow(FitResiduals(ColumnIndex2) - ResidualMean, 2)
        Next
        ' The lag-zero and lag-k sums are both divided by n, so ResidualAutocorrelations(k) is the ratio
        ' c(k)/c(0).
        LagZeroCovariance = LagZeroCovariance / SampleCount
        ' Residuals that are constant or nearly so give a lag-zero value at or below the
        ' tolerance; the ratios are then skipped to avoid dividing by it, and both arrays stay
        ' zero.
        If LagZeroCovariance > Charting.ReportSettings.Tolerance Then
            For ColIndex = 1 To MaxLag
                LagCovarianceSum = 0
                If ColIndex Mod 5 = 0 Then
                    Call Charting.AppHelpers.Tick()
                End If
                ' Lag k pairs the n - k rows that have a partner k places ahead.
                For ColumnIndex2 = 1 To DataLength - ColIndex
                    LagCovarianceSum = LagCovarianceSum + (FitResiduals(ColumnIndex2) - ResidualMean) * (FitResiduals(ColumnIndex2 + ColIndex) - ResidualMean)
                Next
                ResidualAutocorrelations(ColIndex) = LagCovarianceSum / SampleCount / LagZeroCovariance
            Next
            ' QScale is n(n+2); for n = 10 it is 120, the factor used in the existing example
            ' below.
            QScale = SampleCount * (SampleCount + 2)
            For ColIndex = 1 To MaxLag
                If ColIndex Mod 5 = 0 Then
                    Call Charting.AppHelpers.Tick()
                End If
                ' Each term is n(n+2)·r(k)²/(n−k) and is added to every lag from k up to MaxLag.
                ' QStatistics(m) therefore holds the running sum over lags 1..m. For n = 10
                ' and r(1) = 0.5, the term is 0.25·120/9 ≈ 3.33.
                QTerm = ResidualAutocorrelations(ColIndex) * QScale * ResidualAutocorrelations(ColIndex) / (SampleCount - ColIndex)
                For ColumnIndex2 = ColIndex To MaxLag
                    QStatistics(ColumnIndex2) = QStatistics(ColumnIndex2) + QTerm
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold:
    ''' set-up first, then the computation (the estimate before the fit that uses its
    ''' coefficients, the residual autocorrelations after the fit that gives the residuals), then
    ''' the report, and each plot before the section that shows it. A step that fails ends the run
    ''' with its message.
    ''' </summary>
    Friend Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ReportSections = Records
        OwnerPanel = Frm
        ' RulerList gets 15 entries (0..14) before any step runs.
        ReDim RulerList(14)
        InitializeStrings()
        InitializeSeries()
        ' Len counts an unset string as zero, so the trend and differencing steps run only when
        ' loading left no message.
        If Len(ErrorMessage) = 0 Then
            EstimateTrend()
            RemoveTrend()
            ApplyDifferencing()
        End If
        If Len(ErrorMessage) = 0 Then EstimateModel()
        ' The fit runs only when estimation succeeded, since it uses the estimated coefficients.
        If Len(ErrorMessage) = 0 Then FitModel()
        If Len(ErrorMessage) > 0 Then
            Charting.RichTextHelper.AppendNote(OwnerPanel.RichTextBox_Notes, ErrorMessage)
            Exit Sub
        End If
        ' Placed after the error exit because it reads FitResiduals, which only a successful fit
        ' fills.
        ComputeAutocorrelations()
        WriteReportHeader()
        WriteReport()
        WriteMatrixTable()
        WriteCoefficientRows()
        WriteAcfReport()
        WriteResidualReport()
        ' Plot data is built before the section that shows it, and the residual plot before the
        ' second section.
        BuildPlotData()
        WriteFirstSection()
        BuildResidualPlot()
        WriteSecondSection()
    End Sub
End Class
End Namespace

' Reads two numeric columns of the panel's data row by row and keeps the rows where both values
' are present. For those pairs it builds running sums, per-row differences and the sum of
' cross-deviations from the two means. Run is the entry point: it stores the records and the
' panel, passes _labelNames with the procedure code to LookupTables.RouteByCode, then calls
' ComputeCovariance and RunAnalysis in that order. The steps share data only through the private
' fields, so the samples, value arrays and CrossProduct that ComputeCovariance leaves behind are
' what RunAnalysis finds.
Namespace Charting
Partial Friend NotInheritable Class PageBuilder

#Region " Private Declarations "

   Private SignificanceLevel As Double
   Private _titleText As String
   Private _subtitleText As String
   Private _tolerance As Double
   Private _xLabel As String
   Private _startIndex As Integer
   Private _alphaCount As Integer
   Private SecondaryStat As Double
   Private _scale As Double
   Private ScratchCounter As Integer
   Private _dataFileName As String
   Private ScaledRatio As Object
   ''' <summary>
   ''' One X minus Y difference per kept row, stored at slots 1 to N; slot 0 is never written.
   ''' </summary>
   Private PairDifferences() As Double
   Private _pageCount As Integer
   Private _outputPath As String
   Private _headerText2 As String
   Private _footerText As String
   Private _noteText As String
   Private _captionText As String
   ''' <summary>
   ''' After ComputeCovariance, N matches the kept-pair count, and Mean still holds the plain sum of
   ''' the differences because it is never divided.
   ''' </summary>
   Private CombinedSample As TestResultTypes.MeanType
   Private _headerText As String
   Private _footerText2 As String
   Private _resultText As String

   Private Panel As BRAVATRO.PanelFrm
   Private MinSumSquares As Double
   Private ColumnIndexes() As Integer
   Private RowLabels() As String
   Private _dataSource As PlotData.HeType
   Private TitleText As String
   Private HypothesisProbability As Double
   Private SecondaryAlpha As Double
   Private _primaryPlot As PlotData.ScatPlotInType
   Private _secondaryPlot As PlotData.ScatPlotInType
   Private LoopIndex As Integer
   Private _offset As Double
   Private _filterText As String
   Private _formulaText As String
   Private _dependentName As String
   ''' <summary>
   ''' N counts the kept pairs and is the write index for every value array; Mean holds a running
   ''' sum until it is divided after the loop.
   ''' </summary>
   Private FirstSample As TestResultTypes.MeanType
   Private SecondSample As TestResultTypes.MeanType
   Private _groupCount As Integer
   Private FirstMoments() As Double
   Private SecondMoments() As Double
   Private ThirdMoments() As Double
   Private FirstNormalityTest As NormalityTests.NormTestType
   Private SecondNormalityTest As NormalityTests.NormTestType
   Private ThirdNormalityTest As NormalityTests.NormTestType
   Private RowCount As Integer
   Private _rowCount As Integer
   Private _columnCount As Integer
   Private _selectionCount As Integer
   Private PlotVariables() As PlotData.VariableInfo
   Private _cellValues() As Object
   Private ResultText As String
   Private _currentRow As Integer
   Private ColumnNames() As String
   Private _firstRow As Integer
   Private _lastRow As Integer
   Private _labelNames() As String
   Private _sheetIndex As Integer
   Private RegressionResult As StatTypes.AnalysisContext
   Private _rulerItem As PlotData.RulerType
   Private _rulerItems() As PlotData.RulerType
   Private _sectionCount As Integer
   Private _sectionItems() As PlotData.SectionListType
   Private _columnIndex As Integer
   Private BuildScatterFlag As Integer
   Private _pageIndex As Integer
   Private _zoomLevel As Integer
   Private _markerSize As Integer
   Private RunFirstTestFlag As Integer
   Private _fontSize As Integer
   Private _marginLeft As Integer
   Private RunSecondTestFlag As Integer
   Private RunOverlayFlag As Integer
   Private RunThirdTestFlag As Integer
   Private _precision As Integer
   Private _decimalPlaces As Integer
   Private _plotTypes() As ChartStructures.ScatterPlotType
   Private ReportBuffer As String
   Private ScatterPlotSettings As PlotData.ScatPlotMakeType
   Private FirstSums() As Double
   Private SecondSums() As Double
   Private ThirdSums() As Double
   ''' <summary>
   ''' The sum of (x minus mean x) times (y minus mean y) over the kept pairs, not divided by any
   ''' count.
   ''' </summary>
   Private CrossProduct As Double
   Private PlotSeriesList() As Network.PairedStatistic
   Private _plotOptions As PlotData.AnalysisRow
   Private _caption As String
   Private _importPath As String
   Private ConfidenceOptions As TestResultTypes.ConfidenceSettings
   Private _ratioValue As Double
   Private _groupIndex As Integer

   Private _sourceValue As Object
   Private _previousValue As Object
   Private _defaultValue As Object
   Private _minValue As Object
   Private _maxValue As Object
   Private _currentValue As Object
   Private _cachedValue As Object
   Private _nextValue As Object
   Private _lastValue As Object
   Private XVariable As ValueModule.ValueType
   Private PreviousXVariable As ValueModule.ValueType
   Private YVariable As ValueModule.ValueType
   Private VariableLabelFlag As Integer
   ''' <summary>
   ''' Indexed by _groupIndex to choose which variable numbers become the X and Y columns.
   ''' </summary>
   Private _firstVarNumbers() As Integer
   Private _secondVarNumbers() As Integer
   Private _valueSlotA As Object
   Private _valueSlotB As Object
   Private _valueSlotC As Object
   Private _valueSlotD As Object
   Private _valueSlotE As Object
   Private _valueSlotF As Object
   Private _valueSlotG As Object
   Private _valueSlotH As Object
   Private CategoryLabel As String
   Private SubtitleLabel As String
   Private _slotI As Object
   Private _slotJ As Object
   Private _slotK As Object
   Private _slotL As Object
   Private _slotM As Object
   Private _slotN As Object
   Private _rowsWritten As Integer
   Private _columnsWritten As Integer
   Private _outputRowCount As Integer
   Private _outputColumnCount As Integer
   Private _headerRowCount As Integer
   Private _dataRowCount As Integer
   Private _groupWidth As Integer
   Private _groupHeight As Integer
   Private _nullCount As Integer
   Private _validCount As Integer
   Private _missingCount As Integer
   Private _totalCount As Integer
   Private _maxCount As Integer
   Private GroupNames() As String
   Private _labelsB() As String
   Private RankTest As PassMarkovModule.WilcoxonType
   Private _deltaValue As Double
   Private FirstValues() As Double
   ''' <summary>
   ''' Object copies of the kept X values, read back in the cross-deviation loop.
   ''' </summary>
   Private PairXValues() As Object
   Private SecondValues() As Double
   Private PairYValues() As Object
   Private _currentLeft As Object
   Private _currentRight As Double
   Private _currentRightObject As Object

#End Region

   ''' <summary>
   ''' Collects the paired X and Y values over rows _firstRow to _lastRow and derives means,
   ''' differences and CrossProduct. Panel and _labelNames must already be set, which is why Run
   ''' assigns them before calling this method.
   ''' </summary>
   Private Sub ComputeCovariance()

      RichTextHelper.AppendNote(Panel.RichTextBox_Notes, _labelNames(3))

      ' Both columns come from the same _groupIndex slot, so the two variable-number arrays must
      ' line up entry for entry.
      XVariable.VarNo = _firstVarNumbers(_groupIndex)
      YVariable.VarNo = _secondVarNumbers(_groupIndex)
      XVariable.InternalType = BRAVATRO.Enums._InternalType.Numeric
      YVariable.InternalType = BRAVATRO.Enums._InternalType.Numeric
      CategoryLabel = ExportHelpers.BuildLabel(VariableLabelFlag, 0, 0, _firstVarNumbers(_groupIndex))
      SubtitleLabel = ExportHelpers.BuildLabel(VariableLabelFlag, 0, 0, _secondVarNumbers(_groupIndex))

      ' The arrays are sized to _rowCount plus one because ReDim gives an upper bound. The number
      ' of kept rows must stay within _rowCount, or the writes at index N go out of range.
      ReDim FirstValues(_rowCount)
      ReDim SecondValues(_rowCount)
      ReDim PairXValues(_rowCount)
      ReDim PairYValues(_rowCount)
      ReDim PairDifferences(_rowCount)

      ' These resets come before the loop, because the loop only adds to N and to the Mean sums.
      BootstrapLimits.ResetMean(FirstSample)
      BootstrapLimits.ResetMean(SecondSample)
      BootstrapLimits.ResetMean(CombinedSample)
      BootstrapLimits.ResetInterval(ConfidenceOptions)

      For _currentRow = _firstRow To _lastRow
         ' Every thousandth row number (1000, 2000, …) ticks the app and writes a progress note
         ' that includes the row number.
         If _currentRow Mod 1000 = 0 Then
            AppHelpers.Tick()
            RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_currentRow))
         End If
         ' Rows for which TryAdvance returns False are skipped entirely and add nothing to any
         ' count.
         If ConditionChecker.TryAdvance(_currentRow) Then
            XVariable.Row = _currentRow
            YVariable.Row = _currentRow
            _currentLeft = ExportHelpers.GetRowValue(XVariable)
            _currentRightObject = ExportHelpers.GetRowValue(YVariable)

            ' A pair is kept only if both values are present. If either is missing, the row is
            ' dropped for both columns, so the X and Y arrays stay aligned at the same index.
            If Not XVariable.IsMissing And Not YVariable.IsMissing Then
               FirstSample.N = FirstSample.N + 1
               ' N is raised first, so the first kept pair goes into slot 1.
               FirstValues(FirstSample.N) = _currentLeft
               SecondValues(FirstSample.N) = _currentRightObject
               PairXValues(FirstSample.N) = _currentLeft
               PairYValues(FirstSample.N) = _currentRightObject
               FirstSample.Mean = FirstSample.Mean + _currentLeft
               SecondSample.Mean = SecondSample.Mean + _currentRightObject
               ' The difference is formed as X plus (−Y). For example, the pairs (2,5) and (4,9)
               ' give −3 and −5, which adds −8 to CombinedSample.Mean.
               PairDifferences(FirstSample.N) = MathHelper.AddValues(FirstValues(FirstSample.N), -SecondValues(FirstSample.N))
               CombinedSample.Mean = CombinedSample.Mean + PairDifferences(FirstSample.N)
            End If
         End If
      Next
      AppHelpers.Tick()
      ' All three samples share the same pair count, since a row counts only when both values
      ' exist.
      SecondSample.N = FirstSample.N
      CombinedSample.N = FirstSample.N
      CrossProduct = 0.0#
      ' With no kept pairs, the division is skipped, so the means stay as zero sums and
      ' CrossProduct stays 0.
      If FirstSample.N > 0 Then
         FirstSample.Mean = FirstSample.Mean / FirstSample.N
         SecondSample.Mean = SecondSample.Mean / SecondSample.N
         ' Worked example with the pairs (2,5) and (4,9): the means are 3 and 7, the deviations
         ' are (−1,−2) and (1,2), and CrossProduct is 2 + 2 = 4.
         For LoopIndex = 1 To CInt(FirstSample.N)
            _deltaValue = PairXValues(LoopIndex) - FirstSample.Mean
            _currentRight = PairYValues(LoopIndex) - SecondSample.Mean
            CrossProduct += _deltaValue * _currentRight
         Next
      End If
   End Sub


   ''' <summary>
   ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
   ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
   ''' their order (reading and set-up first).
   ''' </summary>
   Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
       PlotVariables = Records
       Panel = Frm
       ' ComputeCovariance reads _labelNames(3), so this lookup has to run before it.
       LookupTables.RouteByCode(ProcIdNum, _labelNames)
       ComputeCovariance()
       ' This runs after ComputeCovariance, so it sees the sums, means, arrays and CrossProduct
       ' left in the fields.
       RunAnalysis()
   End Sub
End Class
End Namespace

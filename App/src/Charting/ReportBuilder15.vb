' Fits a linear model of the variable at index _column on components described by _loadings and
' _norms, once for each count of leading components from 0 to _dataCount. Each fit's coefficients,
' standard errors, R-squared and residual spread are kept in _clusters. Run stores the panel's
' records and the panel, then calls the steps in a fixed order. The steps pass data only through
' class fields, so any step that reads _loadings, _norms, _means or _values needs them filled
' first. ComputeClusterStatistics knows which fit to fill only through _current, so that field
' must be set before each call.
Namespace Charting

    Partial Friend NotInheritable Class ReportBuilder15

        Private _title As String
        Private _caption As String
        Private _pageWidth As Integer
        Private _leftIndex As Integer
        Private _dimension As Integer
        Private _maxRatio As Double
        Private _cumulativePercent As Double
        Private _lowerBound As Double
        Private _currentDelta As Double
        Private _noteText As String
        Private _colCounter As Integer
        Private _rowCounter As Integer
        Private _columns As Integer
        Private Scale As Double
        Private _offset As Double
        Private _rowMax As Double
        Private _rowSumSquares As Double
        Private _formatColumnCount As Integer
        Private _rowIndex As Integer
        Private _mean As Double
        Private _description As String
        Private _explainedMeanSquare As Double
        Private _slope As Double
        Private _pValue As Double
        Private _fRatio As Double
        Private _sigma As Double
        Private _variance As Double
        Private _degreesOfFreedom As Double
        Private _explainedDf As Double
        Private _currentValue As Double
        Private _residual As Double
        Private _explainedSum As Double
        Private _total As Double
        Private _itemCount As Integer
        Private _index As Integer
        Private _ratio As Double
        Private _sampleSize As Integer
        Private _order As Integer
        Private _step As Integer
        Private _level As Integer
        Private _coefficient As Double
        Private _factor As Double
        Private _residualTemp As Double
        Private _mode As Integer
        Private _dataRow As Integer
        Private _kind As Integer
        Private _code As Integer
        Private _totalWeight As Double
        Private _group As Integer
        Private _pass As Integer
        Private _headerNote As String
        Private _phase As Integer
        Private _sequence As Integer
        Private _iteration As Integer
        Private _rank As Integer
        Private _columnIndex As Integer
        Private _rowCursor As Integer
        Private _section As Integer
        Private _shift As Integer
        Private _fileName As String
        Private _filePath As String
        Private _epsilon As Double
        Private _alpha As Double
        Private _beta As Double
        Private _capacity As Integer
        Private _width As Integer
        Private _height As Integer
        Private _depth As Integer
        Private _slot As Integer
        Private _gamma As Double
        Private _tag As Integer
        Private _channel As Integer
        Private _handle As Integer
        Private _version As String
        Private _delta As Double
        Private _status As Integer
        Private _clusterId As Integer
        Private _tip As String
        Private _quality As Integer
        Private _modelName As String
        Private _formula As String
        Private _shortCode As Short
        ''' <summary>
        ''' Set to _observationCount − 1 in ComputeClusterStatistics; it scales the regression sum
        ''' up and is the base that R-squared divides by.
        ''' </summary>
        Private _denominator As Double
        Private _observationCount As Integer
        Private _innerIndex As Integer
        Private _inverseValue As Double
        Private _message As String
        ''' <summary>
        ''' Holds _split while the fit loop runs, so that _current can be put back to it afterwards.
        ''' </summary>
        Private _previous As Integer
        ''' <summary>
        ''' Selects which _clusters entry ComputeClusterStatistics fills; after ComputeStatistics it
        ''' equals _split.
        ''' </summary>
        Private _current As Integer
        ''' <summary>
        ''' Run stops right after ValidateVariables when this holds -1.
        ''' </summary>
        Private _position As Integer
        Private _bound As Integer
        Private _start As Integer
        Private _end As Integer
        Private _lower As Integer
        Private _upper As Integer
        Private _groupCounter As Integer
        Private _right As Integer
        Private _alignment As Integer
        Private _lastRow As Integer
        Private _front As Integer
        Private _back As Integer
        Private _zone As Integer
        Private _sector As Integer
        Private _ring As Integer
        Private _band As Integer
        Private _layer As Integer
        Private _cell As Integer
        Private _bin As Integer
        Private _slice As Integer
        Private _chunk As Integer
        Private _batch As Integer
        Private _pool As Integer
        Private _queue As Integer
        Private _bucket As Integer
        Private _lane As Integer
        Private _track As Integer
        Private _includeNotes As Integer
        Private _probe As Integer
        Private _sample As Integer
        Private _snapshot As Integer
        Private _marker As Integer
        Private _anchor As Integer
        Private _origin As Integer
        Private _pivot As Integer
        Private _rowWeight As Double
        Private _weightColumn As Integer
        Private _increment As Integer
        Private _axis As Integer
        ''' <summary>
        ''' Serves both as the index of the fitted variable in _dataMatrix, _means and _values and
        ''' as the offset in the degrees of freedom _observationCount − _column.
        ''' </summary>
        Private _column As Integer
        Private _variable As Integer
        Private _split As Integer
        Private _spread As Double
        Private _degree As Integer
        Private _repeat As Integer
        Private _loopIndex As Integer
        Private _header As String
        Private _wave As Integer
        ''' <summary>
        ''' Number of components and upper bound of every 1-based loop here; index 0 of the arrays
        ''' sized by it holds either the intercept or the base fit.
        ''' </summary>
        Private _dataCount As Integer
        Private _maxIndex As Integer
        Private _seed As Integer
        Private _report As PlotData.HeType
        Private _input As PlotData.ScatPlotInType
        Private _plots() As ChartStructures.ScatterPlotType
        Private _secondInput As PlotData.ScatPlotInType
        Private _sectionLists() As PlotData.SectionListType
        Private _scalar As ValueModule.ValueType
        Private _valueRows() As ValueModule.ValueType
        Private _matPrint As MatrixPrinter.MatPrintType
        Private _indices() As Integer
        Private _builder As PlotData.ScatPlotMakeType
        Private _secondBuilder As PlotData.ScatPlotMakeType
        Private _result As ValueModule.ValueType
        Private _helper As PlotData.AnalysisRow
        Private _rulers() As PlotData.RulerType
        Private _entries() As Object
        Private _samples() As Object
        ''' <summary>
        ''' Handed to LookupTables.RouteByCode in Run; entries 53 and 54 end _message.
        ''' </summary>
        Private _labels2() As String
        ''' <summary>
        ''' Used as the scale of each variable: raw coefficients are rescaled by
        ''' sqrt(|_values(_column)/_values(i)|) and standard errors divide by _values(i).
        ''' </summary>
        Private _values() As Double
        Private _ranks() As Integer
        Private _groups() As Integer
        Private _permutation() As Integer
        Private _outcomes() As Object
        Private _covarianceMatrix(,) As Double
        Private _means() As Double
        ''' <summary>
        ''' Entry 0 holds the coefficients of all components, and every other entry copies its
        ''' leading ones from there.
        ''' </summary>
        Private _clusters() As StatTypes.ChartSeries
        Private _dataMatrix(,) As Double
        ''' <summary>
        ''' A norm at or below ReportSettings.Tolerance zeroes both its component's coefficient and
        ''' that component's share of the variance factors.
        ''' </summary>
        Private _norms() As Double
        ''' <summary>
        ''' Row j is a variable and column i a component, as VarianceFactors(j) sums _loadings(j,
        ''' i)^2 over components i.
        ''' </summary>
        Private _loadings(,) As Double
        Private _centers() As Double
        Private _residuals() As Double
        Private _labels() As Object
        Private _comments() As Object
        Private _factors2() As StatisticalTypes.FactorType
        Private _factors() As StatisticalTypes.FactorType
        Private _thirdFactors() As StatisticalTypes.FactorType
        Private _names() As String
        Private _columnNames() As String
        Private _rowLabels() As String
        Private _formats() As String
        Private _items() As PlotData.VariableInfo
        Private _panel As BRAVATRO.PanelFrm
        Private _source As Object
        Private _counts() As Integer
        Private _table(,) As Integer
        ''' <summary>
        ''' Holds column _column of _dataMatrix for rows 1 to _dataCount, so it can be passed to
        ''' MultiplyByMode as a vector.
        ''' </summary>
        Private _transformed() As Double
        Private _fitted() As Double
        Private _titles() As String
        Private _indexes() As Integer
        Private _keys() As String
        Private _lambdas() As Double
        Private _minValues() As Double
        Private _maxValues() As Double
        Private _codes() As String
        Private _variableNames() As String
        Private _covariance(,) As Double
        Private _rowHeaders() As String
        Private _columnFooters() As String
        Private _correlation(,) As Double
        Private _columnHeaders() As String
        Private _extras() As Object
        Private _notes() As String
        Private _factorCount As Integer
        Private _nodes As Integer
        Private _edges As Integer
        Private _terms As Integer

        Private Sub ComputeStatistics()
            ' One fit per component count, 0.._dataCount; nothing else sizes the list.
            ReDim _clusters(_dataCount)
            ReDim _clusters(0).StandardizedBetas(_dataCount)
            ReDim _clusters(0).ComponentCoefficients(_dataCount)
            ReDim _transformed(_dataCount)
            For _loopIndex = 1 To _dataCount
                _transformed(_loopIndex) = _dataMatrix(_loopIndex, _column)
            Next
            ReDim _fitted(_dataCount)
            ' Mode 1 combines _loadings with the copied column; ComputeClusterStatistics later
            ' calls mode 0 with the same matrix on the coefficients.
            MatrixRoutines.MultiplyByMode(1, _dataCount, _dataCount, _loadings, _transformed, _fitted)
            For _loopIndex = 1 To _dataCount
                ' Components below the tolerance keep the zero that ReDim gave them, so they drop
                ' out of every fit.
                If _norms(_loopIndex) > ReportSettings.Tolerance Then
                    _clusters(0).ComponentCoefficients(_loopIndex) = _fitted(_loopIndex) / _norms(_loopIndex)
                End If
            Next
            ' Entry 0 is fitted with all coefficients set, but ComputeClusterStatistics sums
            ' variance factors over components 1 to _current only, so its VarianceFactors and
            ' StdErrors stay zero.
            _current = 0
            ComputeClusterStatistics()
            _previous = _split
            ' Fit k keeps coefficients 1 to k from entry 0 and zero for the rest; with _dataCount
            ' = 3, entry 2 uses coefficients 1 and 2 and leaves coefficient 3 at 0.
            For _current = 1 To _dataCount
                ReDim _clusters(_current).ComponentCoefficients(_dataCount)
                _clusters(_current).ComponentCount = _current
                For _loopIndex = 1 To _current
                    _clusters(_current).ComponentCoefficients(_loopIndex) = _clusters(0).ComponentCoefficients(_loopIndex)
                Next
                ComputeClusterStatistics()
            Next
            ' Leaves _current at the saved _split, not at the last fit.
            _current = _previous
            ' Label 53 follows the count when _dataCount − _split is exactly 1, label 54
            ' otherwise; e.g. 5 − 4 = 1 picks 53, while 5 − 2 = 3 picks 54.
            If _dataCount - _split = 1 Then
                _message = StringTable2.GetText(1075192) & CStr(_dataCount - _split) & StringTable2.GetText(50052) & _labels2(53)
            Else
                _message = StringTable2.GetText(1075192) & CStr(_dataCount - _split) & StringTable2.GetText(50052) & _labels2(54)
            End If
        End Sub

        ''' <summary>
        ''' RegressionSS is added to, not reset, so it starts from zero only on the first call for
        ''' an entry; VarianceFactors is re-sized on every call.
        ''' </summary>
        Private Sub ComputeClusterStatistics()
            ' Mode 0 turns the component coefficients of this entry into StandardizedBetas, one
            ' per variable.
            MatrixRoutines.MultiplyByMode(0, _dataCount, _dataCount, _loadings, _clusters(_current).ComponentCoefficients, _clusters(_current).StandardizedBetas)
            ReDim _clusters(_current).VarianceFactors(_dataCount)
            For _loopIndex = 1 To _current
                _inverseValue = _norms(_loopIndex)
                ' A norm at or below the tolerance is not inverted. Such a norm then adds nothing
                ' to the variance factors.
                If _inverseValue > ReportSettings.Tolerance Then
                    _inverseValue = 1 / _inverseValue
                Else
                    _inverseValue = 0
                End If
                ' VarianceFactors(j) sums _loadings(j, i)^2 / _norms(i) over the first _current
                ' components; all terms are non-negative, so a fit with more components never
                ' lowers it.
                For _innerIndex = 1 To _dataCount
                    _clusters(_current).VarianceFactors(_innerIndex) = _clusters(_current).VarianceFactors(_innerIndex) + _loadings(_innerIndex, _loopIndex) ^ 2 * _inverseValue
                Next
            Next
            ' Before scaling, RegressionSS is the sum over variables of StandardizedBetas(i) ·
            ' _dataMatrix(i, _column).
            For _loopIndex = 1 To _dataCount
                _clusters(_current).RegressionSS = _clusters(_current).RegressionSS + _clusters(_current).StandardizedBetas(_loopIndex) * _dataMatrix(_loopIndex, _column)
            Next
            _denominator = _observationCount - 1
            ' With _observationCount = 11, _denominator is 10; a raw sum of 0.6 gives RegressionSS
            ' = 6 and RSquared = 0.6, and with _column = 3, RootMse = sqrt(|(10 − 6)/(11 − 3)|) ≈
            ' 0.707.
            _clusters(_current).RegressionSS = _clusters(_current).RegressionSS * _denominator
            ' Math.Abs keeps the square root defined when the residual part is negative; if
            ' _observationCount equals _column the divisor is zero, and Double division then
            ' yields infinity or NaN rather than raising.
            _clusters(_current).RootMse = Math.Sqrt(Math.Abs((_denominator - _clusters(_current).RegressionSS) / (_observationCount - _column)))
            _clusters(_current).RSquared = _clusters(_current).RegressionSS / _denominator
            ' Scales _values(_column) by the unexplained share 1 − RSquared over the same degrees
            ' of freedom as RootMse.
            _clusters(_current).ResidualStdDev = Math.Sqrt(Math.Abs(_values(_column) * (1 - _clusters(_current).RSquared) / (_observationCount - _column)))
            ReDim _clusters(_current).Coefficients(_dataCount)
            ReDim _clusters(_current).StdErrors(_dataCount)
            ' Index 0 of Coefficients is the intercept; StdErrors(0) is never set and stays 0.
            _clusters(_current).Coefficients(0) = _means(_column)
            For _loopIndex = 1 To _dataCount
                ' Converts beta i to the raw scale; e.g. beta 0.5 with _values(_column) = 16 and
                ' _values(i) = 4 gives 0.5 · sqrt(4) = 1.
                _clusters(_current).Coefficients(_loopIndex) = _clusters(_current).StandardizedBetas(_loopIndex) * Math.Sqrt(Math.Abs(_values(_column) / _values(_loopIndex)))
                ' The intercept ends as _means(_column) − Σ Coefficients(i) ·
                ' _means(i).
                _clusters(_current).Coefficients(0) = _clusters(_current).Coefficients(0) - _clusters(_current).Coefficients(_loopIndex) * _means(_loopIndex)
                _clusters(_current).StdErrors(_loopIndex) = Math.Sqrt(_clusters(_current).VarianceFactors(_loopIndex) / _values(_loopIndex)) * _clusters(_current).ResidualStdDev
            Next
        End Sub


        ''' <summary>
        ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
        ''' the panel, from which the steps read their inputs, and runs the steps in the order their data
        ''' need: the data are read and summed, the selection is checked (a failed check ends the run),
        ''' then the fit, its residuals and the report.
        ''' </summary>
        Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
            ' Kept in fields, where the parameterless steps below can reach them.
            _items = Records
            _panel = Frm
            ' Runs before any step; ComputeStatistics later reads entries 53 and 54 of _labels2.
            LookupTables.RouteByCode(ProcIdNum, _labels2)
            ' Rulers 1 to 9 of the report's tables; no fragment sets their tab stops, so the tables
            ' keep the document's default tabs.
            ReDim _rulers(9)
            ComputeStatistics2()
            ValidateVariables()
            ' This is the only early exit; every step after it runs unconditionally in the order
            ' shown.
            If _position = -1 Then Exit Sub
            ComputeCorrelationMatrix()
            ' Reads _loadings, _norms, _dataMatrix, _means and _values, which must be filled
            ' before this call.
            ComputeStatistics()
            ComputeResiduals()
            ' The writers run only after ComputeResiduals, so every fit in _clusters and _message
            ' is already set when they start.
            WriteReport()
            WriteTitleSection()
            WriteSummarySection()
            WriteMatrixTable()
            BuildFullReport()
            BuildShortReport()
            BuildRatingTable()
            BuildFixedColumnTable()
            RenderSummaryPage()
            RenderNotesPage()
            BuildDetailPage()
            BuildSummaryTable()
            BuildPercentPage()
        End Sub
    End Class

End Namespace

' Collects the two samples behind a two-group box plot and hands them to the analysis and layout
' steps. Run stores the records and panel, loads the procedure's label texts, and then picks one
' of two readers. One reader takes non-missing numbers from two columns. The other takes them from
' one column and splits the rows into two groups by their grouping code. Both readers refill
' 1-based value and row-label arrays and leave each group's count in N and its running sum in
' Mean. The steps share all of this through the class's fields rather than through parameters.
Namespace Charting
Partial Friend NotInheritable Class BoxPlotBuilder2

    Private _valueOne As Double
    Private _titleOne As String
    Private _labelOne As String
    Private _valueTwo As Double
    Private _titleTwo As String
    Private _startRow As Integer
    Private _alphaRows As Integer
    ''' <summary>
    ''' Grouping setup passed to StorageHelper: NumVars picks the reader in Run, and together with
    ''' _factorsOne and _breakTable it maps each row to a group code.
    ''' </summary>
    Private _breakParams As PlotData.BreakParmType
    Private _factorsOne As StatisticalTypes.FactorType()
    Private _breakTable As Object(,)
    Private _currentGroupCode As Integer
    ''' <summary>
    ''' Code that a row's group code must equal to join group one in ReadFactorGroups; _groupTwoCode
    ''' plays the same part for group two.
    ''' </summary>
    Private _groupOneCode As Integer
    Private _groupTwoCode As Integer
    Private _alpha As Double
    Private _upperLimit As Double
    Private _outputPrefix As String
    Private _pageCount As Integer
    Private _pageCount2 As Integer
    Private _heading As String
    Private _footer As String
    Private _captionA As String
    Private _captionB As String
    Private _captionC As String
    Private _captionD As String
    Private _noteOne As String
    Private _noteTwo As String
    Private _panel As BRAVATRO.PanelFrm
    Private _factorsTwo As StatisticalTypes.FactorType()
    Private _heType As PlotData.HeType
    Private _median As Double
    Private _medianUpperRank As Double
    Private _medianLowerRank As Double
    Private _boxPlotInput As BoxPlotModule.BoxPlotInStructure
    Private _inputType As BRAVATRO.Enums._InputType
    Private _columnIndex As Integer
    Private _alphaLevel As Double
    Private _xAxisTitle As String
    Private _yAxisTitle As String
    Private _resultLabelOne As String
    Private _resultLabelTwo As String
    Private _equalVariance As TestResultTypes.EqualVarianceType
    ''' <summary>
    ''' Per-group tally filled by the readers: N counts the accepted values and Mean holds their
    ''' sum, not an average, when a reader ends.
    ''' </summary>
    Private _groupOneStats As TestResultTypes.MeanType
    Private _groupTwoStats As TestResultTypes.MeanType
    Private _sampleSize As Integer
    Private _valuesOne As Double()
    Private _valuesTwo As Double()
    Private _mannWhitneyResult As TestResultTypes.MannWhitneytype
    Private _rankOrder As Integer()
    Private _normalityOne As NormalityTests.NormTestType
    Private _normalityTwo As NormalityTests.NormTestType
    Private _minRow As Integer
    Private _lineCount2 As Integer
    Private _minColumn As Integer
    ''' <summary>
    ''' Upper bound of the value and label arrays, which hold indexes 0 to _sampleCount. Slot 0
    ''' stays unused because N is raised before each store, so each group must stay within
    ''' _sampleCount accepted values.
    ''' </summary>
    Private _sampleCount As Integer
    Private _maxIndex As Integer
    Private _columns As PlotData.VariableInfo()
    Private _rawCells As Object()
    Private _criticalValue As Double
    Private _testStatistic As Double
    Private _medianLowerTail As Double
    Private _outputLineOne As String
    Private _outputLineTwo As String
    Private _totalCount As Integer
    Private _threshold As Double
    Private _currentRow As Integer
    ''' <summary>
    ''' First row both readers scan; the scan runs through _endIndex inclusive.
    ''' </summary>
    Private _startIndex As Integer
    Private _endIndex As Integer
    ''' <summary>
    ''' Text table filled by LookupTables.RouteByCode in Run; the readers post entry 89 or entry 3
    ''' from it as the heading of their notes.
    ''' </summary>
    Private _labels As String()
    Private _pointCount As Integer
    Private _lineCount As Integer
    Private _chartSettings As StatTypes.AnalysisContext
    Private _rulers As PlotData.RulerType()
    Private _rulerCount As Integer
    Private _sectionLists As PlotData.SectionListType()
    Private _sectionCount As Integer
    Private _showDetails As Integer
    Private _totalRowsTwo As Integer
    Private _columnOffset As Integer
    Private _bufferSize As Integer
    Private _sampleIndexA As Integer
    Private _sampleIndexB As Integer
    Private _stepCount As Integer
    Private _decimalPlaces As Integer
    Private _firstRowIndex As Integer
    Private _lastRowIndex As Integer
    Private _rowOffset As Integer
    Private _columnCount As Integer
    Private _cellWidth As Integer
    Private _cellHeight As Integer
    Private _groupCount As Integer
    Private _markerCount As Integer
    Private _scaleFactorOne As Double
    Private _scaleFactorTwo As Double
    Private _scatterPlots As ChartStructures.ScatterPlotType()
    Private _scatterX As Double()
    Private _scatterY As Double()
    Private _boxPlotSeries As Network.PairedStatistic()
    Private _sheetName As String
    Private _fileName As String
    Private _tTestResult As TestResultTypes.Ttest2TwoMeansType
    Private _tTestOutput As Object
    Private _tStatistic As Double
    Private _factorIndexOne As Integer
    Private _factorIndexTwo As Integer
    Private _rowValueA As Object
    Private _rowValueB As Object
    Private _rowValueC As Object
    Private _rowValueD As Object
    Private _rowValueE As Object
    Private _rowValueF As Object
    Private _rowValueG As Object
    Private _rowValueH As Object
    Private _rowValueI As Object
    Private _valueTypeIndex As Integer
    ''' <summary>
    ''' Row cursor for the first column: a reader sets VarNo and the numeric type once, then moves
    ''' Row for each row and checks IsMissing after each GetRowValue.
    ''' </summary>
    Private _rowCellOne As ValueModule.ValueType
    Private _rowCellOneCopy As ValueModule.ValueType
    Private _cellIndex As Integer
    ''' <summary>
    ''' Row cursor for the second column, used only when the groups come from two columns.
    ''' </summary>
    Private _rowCellTwo As ValueModule.ValueType
    Private _rowCellTwoCopy As ValueModule.ValueType
    Private _leftIndex As Integer
    Private _rowIndex As Integer
    Private _cellValueA As Object
    Private _cellValueB As Object
    Private _cellValueC As Object
    Private _cellValueD As Object
    Private _cellValueE As Object
    Private _cellValueF As Object
    Private _cellValueG As Object
    Private _cellValueH As Object
    Private _cellValueI As Object
    Private _cellValueJ As Object
    Private _prefixOne As String
    Private _breakLineOne As String
    Private _breakLineTwo As String
    Private _suffixOne As String
    Private _valueObjectA As Object
    Private _valueObjectB As Object
    Private _valueObjectC As Object
    Private _valueObjectD As Object
    Private _valueObjectE As Object
    Private _valueObjectF As Object
    Private _valueObjectG As Object
    Private _countOne As Integer
    Private _countTwo As Integer
    Private _countThree As Integer
    Private _countFour As Integer
    Private _countFive As Integer
    Private _countSix As Integer
    Private _countSeven As Integer
    Private _countEight As Integer
    Private _countNine As Integer
    Private _countTen As Integer
    Private _countEleven As Integer
    Private _countTwelve As Integer
    Private _countThirteen As Integer
    Private _seriesNames As String()
    Private _categoryNames As String()
    ''' <summary>
    ''' Accepted values of group one from index 1 up to _groupOneStats.N; _groupTwoValues has the
    ''' same layout for group two.
    ''' </summary>
    Private _groupOneValues As Double()
    Private _groupOneSum As Double
    Private _groupOneRanks As Double()
    Private _groupTwoValues As Double()
    Private _groupTwoSum As Double
    Private _groupTwoRanks As Double()
    ''' <summary>
    ''' Row numbers of the stored values as text, index-aligned with the value arrays, so each value
    ''' can be traced back to its row.
    ''' </summary>
    Private _groupOneLabels As String()
    Private _groupTwoLabels As String()
    Private _matrixValues As Double(,)
    Private _currentCellValue As Object
    Private _recordCount As Integer
    Private _resultOne As String
    Private _factorsAll As StatisticalTypes.FactorType()

#Region "Private Methods - ReadGroupedRows"

    ''' <summary>
    ''' Reads both columns over the same rows, each into its own group. A row missing in one column
    ''' still adds its value from the other, so the two N counts can differ. For rows 5 to 7 with
    ''' column two missing at row 6, group one ends with N 3 and group two with N 2.
    ''' </summary>
    Private Sub ReadGroupedRows()
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _labels(89))
        _rowCellOne.VarNo = _factorsAll(_factorIndexOne).Var.VarNo
        _rowCellTwo.VarNo = _factorsAll(_factorIndexTwo).Var.VarNo
        _rowCellOne.InternalType = BRAVATRO.Enums._InternalType.Numeric
        _rowCellTwo.InternalType = BRAVATRO.Enums._InternalType.Numeric

        _breakLineOne = _
             StorageHelper.GetVariableDisplayName(_factorsAll(_factorIndexOne), _rowIndex, 0)
        _breakLineTwo = _
            StorageHelper.GetVariableDisplayName(_factorsAll(_factorIndexTwo), _rowIndex, 0)

        _outputLineOne = _breakLineOne
        _outputLineTwo = _breakLineTwo

        ' ReDim without Preserve discards the arrays of any earlier run, so a new read never mixes
        ' in old samples.
        ReDim _groupOneValues(_sampleCount)
        ReDim _groupTwoValues(_sampleCount)
        ReDim _groupOneLabels(_sampleCount)
        ReDim _groupTwoLabels(_sampleCount)


        BootstrapLimits.ResetMean(_groupOneStats)
        BootstrapLimits.ResetMean(_groupTwoStats)
        BootstrapLimits.InitTwoMeans(_tTestResult)

        For _currentRow = _startIndex To _endIndex
            ' Progress is posted every 1000th row: a scan from 1 to 2500 ticks and posts notes at
            ' rows 1000 and 2000.
            If _currentRow Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & _currentRow)
            End If

            ' A row this check turns down is skipped for both columns alike.
            If (ConditionChecker.TryAdvance(_currentRow)) Then

                _rowCellOne.Row = _currentRow
                _currentCellValue = ExportHelpers.GetRowValue(_rowCellOne)
                If _rowCellOne.IsMissing = False Then
                    ' N is raised before the store, so the first value lands at index 1 and N
                    ' always equals the last index filled.
                    _groupOneStats.N = _groupOneStats.N + 1
                    _groupOneValues(CInt(_groupOneStats.N)) = _currentCellValue
                    _groupOneLabels(CInt(_groupOneStats.N)) = _currentRow
                    ' Mean gathers a running sum: values 2, 4 and 9 leave it at 15 with N at 3.
                    _groupOneStats.Mean += _currentCellValue
                End If


                _rowCellTwo.Row = _currentRow
                _currentCellValue = ExportHelpers.GetRowValue(_rowCellTwo)
                If _rowCellTwo.IsMissing = False Then
                    _groupTwoStats.N = _groupTwoStats.N + 1
                    _groupTwoValues(CInt(_groupTwoStats.N)) = _currentCellValue
                    _groupTwoLabels(CInt(_groupTwoStats.N)) = _currentRow
                    _groupTwoStats.Mean += _currentCellValue
                End If

            End If

        Next
    End Sub

#End Region

#Region "Private Methods - ReadFactorGroups"

    ''' <summary>
    ''' Reads one column and splits its rows into two groups by the code StorageHelper.GetGroupCode
    ''' gives each row. Rows whose code matches neither group code are left out.
    ''' </summary>
    Private Sub ReadFactorGroups()

        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _labels(3))

        _rowCellOne.VarNo = _factorsAll(_factorIndexOne).Var.VarNo
        _rowCellOne.InternalType = BRAVATRO.Enums._InternalType.Numeric

        _resultOne = _
             StorageHelper.GetVariableDisplayName(_factorsAll(_factorIndexOne), _rowIndex, 0)

        ReDim _groupOneValues(_sampleCount)
        ReDim _groupTwoValues(_sampleCount)
        ReDim _groupOneLabels(_sampleCount)
        ReDim _groupTwoLabels(_sampleCount)

        BootstrapLimits.ResetMean(_groupOneStats)
        BootstrapLimits.ResetMean(_groupTwoStats)
        BootstrapLimits.InitTwoMeans(_tTestResult)

        ' Same display name as _resultOne; it serves as the common start of both group headings.
        _prefixOne = StorageHelper.GetVariableDisplayName(_factorsAll(_factorIndexOne), _rowIndex, 0)

        _breakLineOne = _
             StorageHelper.GetGroupLabel(_groupOneCode, _breakParams, _factorsOne, _breakTable, _rowIndex, _valueTypeIndex)
        _breakLineTwo = _
            StorageHelper.GetGroupLabel(_groupTwoCode, _breakParams, _factorsOne, _breakTable, _rowIndex, _valueTypeIndex)

        ' Each heading is the column name, then the separator text, then that group's label from
        ' GetGroupLabel.
        _outputLineOne = _prefixOne & StringTable2.GetText(825698) & _breakLineOne
        _outputLineTwo = _prefixOne & StringTable2.GetText(825698) & _breakLineTwo

        For _currentRow = _startIndex To _endIndex
            If _currentRow Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & _currentRow)
            End If

            If (ConditionChecker.TryAdvance(_currentRow)) Then

                ' The group code is found only for rows that pass the condition check, before any
                ' value is read.
                _currentGroupCode = StorageHelper.GetGroupCode(_currentRow, _breakParams, _factorsOne, _breakTable)

                If _currentGroupCode = _groupOneCode Then

                    _rowCellOne.Row = _currentRow
                    _currentCellValue = ExportHelpers.GetRowValue(_rowCellOne)
                    If _rowCellOne.IsMissing = False Then
                        _groupOneStats.N = _groupOneStats.N + 1
                        _groupOneValues(CInt(_groupOneStats.N)) = _currentCellValue
                        _groupOneLabels(CInt(_groupOneStats.N)) = _currentRow
                        _groupOneStats.Mean += _currentCellValue
                    End If
                End If

                ' This is a separate If rather than ElseIf, so when _groupOneCode equals
                ' _groupTwoCode the row is added to both groups.
                If _currentGroupCode = _groupTwoCode Then

                    ' Both groups come from the same column, so _rowCellOne is reused here.
                    _rowCellOne.Row = _currentRow
                    _currentCellValue = ExportHelpers.GetRowValue(_rowCellOne)
                    If _rowCellOne.IsMissing = False Then
                        _groupTwoStats.N = _groupTwoStats.N + 1
                        _groupTwoValues(CInt(_groupTwoStats.N)) = _currentCellValue
                        _groupTwoLabels(CInt(_groupTwoStats.N)) = _currentRow
                        _groupTwoStats.Mean += _currentCellValue
                    End If
                End If

            End If

        Next
    End Sub

#End Region


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first). The groups come from two columns when no grouping
    ''' variable is given (_breakParams.NumVars 0, as the box plot's labels tell), else from one column
    ''' split by its grouping codes.
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        _columns = Records
        _panel = Frm
        ' Thirteen ruler slots, indexes 0 to 12, allocated fresh on each run.
        ReDim _rulers(12)
        ' Fills _labels for this procedure id before either reader posts its heading from that
        ' table.
        LookupTables.RouteByCode(ProcIdNum, _labels)
        If _breakParams.NumVars = 0 Then
            ReadGroupedRows()
        Else
            ReadFactorGroups()
        End If
        ' The chosen reader has already filled the group arrays and tallies, so the analysis and
        ' layout calls that follow work on this run's samples.
        RunBoxPlotAnalysis()
        BuildLayout()
    End Sub
End Class
End Namespace

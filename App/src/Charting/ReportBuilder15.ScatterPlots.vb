' Builds two scatter plots and a correlation matrix for a report, and checks the chosen variables,
' all through fields shared across the partial class. Both plot builders fill an SpInParmsType
' with labels and group names. They then lay out one point for each pair of data rows: X is a
' cluster's component count and Y is one of that cluster's values for each row, grouped by row
' index. ComputeCorrelationMatrix turns the packed covariance matrix into a full symmetric
' correlation matrix and passes it to an eigen decomposition. ValidateVariables stops at the first
' duplicate or unmatched variable number, or the first diagonal variance below tolerance, and sets
' _position to -1.
Imports BRAVATRO.Enums
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder15

    '-------------------------------------------------------------------
    'Calls Scatter plot frame and places data into arrays
    Private Sub BuildScatterPlot(ByVal plotItem As Integer, ByVal editItem As Integer, ByVal labelItem As Integer)

        Dim InVars As ChartStructures.SpInParmsType
        Dim ScatPlotData() As ChartStructures.PlotArrayType
        Dim groupIndex As Integer

        'Fill screen variables
        InVars.Formtype = _FormType.ScatPlotFrm1
        ' VariableLabels and EditInteractive come from the first value of the label and edit
        ' items, converted with CInt, so each of those items needs at least one value.
        InVars.VariableLabels = CInt(_items(labelItem).Values(0))
        InVars.EditInteractive = CInt(_items(editItem).Values(0))

        'Assign data to InVars
        With _items(plotItem)
            InVars.PlotSubType = .PlotSubType
            InVars.ShowRadiusPct = .ShowRadiusPct
            InVars.ShowAlpha = .ShowAlpha
            InVars.ShowNoInt = .ShowNoInt
        End With
        InVars.Overlay = 0
        InVars.NumGroups = _dataCount
        ' ReDim gives indexes 0 to NumGroups, and the names fill 1 to NumGroups, so slot 0 stays
        ' empty.
        ReDim InVars.GroupName(InVars.NumGroups)

        For groupIndex = 1 To InVars.NumGroups
            InVars.GroupName(groupIndex) = _rowLabels(groupIndex)
        Next

        'Fill in ScreenInfo array
        InVars.Labels.G = StringTable2.GetText(&H80CBF)
        InVars.Labels.T1 = ""
        InVars.Labels.T2 = ""

        ' Each cluster adds one point per data row, so the row count is _dataCount squared; for
        ' example, 4 rows give 16 points.
        _quality = _dataCount * _dataCount
        InVars.NumRows = _quality
        InVars.Labels.XVar = StringTable2.GetText(&H64ED1)
        InVars.Labels.YVar = _rowLabels(_variable)
        InVars.Labels.X = InVars.Labels.XVar
        InVars.Labels.Y = InVars.Labels.YVar
        InVars.Labels.T = StringTable2.GetText(&H106805) + _rowLabels(_variable)
        InVars.OutMsg = StringTable2.GetText(&H8DDB5)
        InVars.Labels.XVarDataType = ValueModule.DataKind.Ascending2
        InVars.Labels.YVarDataType = ValueModule.DataKind.Ascending2

        'Fill data into ScatPlotData
        _status = 0

        ' Points are written to slots 1 to NumRows, with _status as the running index; slot 0 is
        ' left unused.
        ReDim ScatPlotData(0 To InVars.NumRows)
        For _clusterId = 1 To _dataCount 'Row variable
            ' All points from one cluster share this X value, so each cluster forms a vertical
            ' column of points.
            _delta = _clusters(_clusterId).ComponentCount 'horizontal coordinate
            For _loopIndex = 1 To _dataCount
                _status = _status + 1
                With ScatPlotData(_status)
                    .X = _delta
                    .Group = _loopIndex
                    ' With _dataCount 3, cluster 2 writes slots 4, 5 and 6, taking
                    ' StandardizedBetas(1) to (3) as Y and groups 1 to 3.
                    .Y = _clusters(_clusterId).StandardizedBetas(_loopIndex)
                    .W = 1.0#
                    .F = 1.0#
                    .Text = ""
                End With
            Next _loopIndex
        Next _clusterId
        AppHelpers.Tick()

        'Add plot information
        If _status > 0 Then
            ' NumRows is reset to the number of points actually written; when _dataCount is 0
            ' nothing is written and no plot is shown.
            InVars.NumRows = _status
            ' The first value of the plot item goes to ShowScatterPlot together with the shared
            ' _upper, _names and _panel.
            ChartHelpers.ShowScatterPlot(InVars, ScatPlotData, _upper, _names, _items(plotItem).Values(0), _panel)
        End If
    End Sub
    '-------------------------------------------------------------------
    'Calls Scatter plot frame and places data into arrays
    Private Sub BuildScatterPlotWithLabels(ByVal plotItem As Integer, ByVal editItem As Integer, ByVal labelItem As Integer)
        Dim InVars As ChartStructures.SpInParmsType
        Dim ScatPlotData() As ChartStructures.PlotArrayType
        Dim groupIndex As Integer

        'Fill screen variables
        InVars.Formtype = _FormType.ScatPlotFrm1
        InVars.VariableLabels = CInt(_items(labelItem).Values(0))
        InVars.EditInteractive = CInt(_items(editItem).Values(0))

        'Assign data to InVars
        With _items(plotItem)
            InVars.PlotSubType = .PlotSubType
            InVars.ShowRadiusPct = .ShowRadiusPct
            InVars.ShowAlpha = .ShowAlpha
            InVars.ShowNoInt = .ShowNoInt
        End With
        InVars.Overlay = 0
        InVars.NumGroups = _dataCount
        ReDim InVars.GroupName(InVars.NumGroups)
        For groupIndex = 1 To InVars.NumGroups
            InVars.GroupName(groupIndex) = _rowLabels(groupIndex)
        Next

        'Fill in ScreenInfo array
        InVars.Labels.G = StringTable2.GetText(&H80CBF)
        InVars.Labels.T1 = ""
        InVars.Labels.T2 = ""

        _quality = _dataCount * _dataCount
        InVars.NumRows = _quality
        InVars.Labels.XVar = StringTable2.GetText(&H64ED1)
        InVars.Labels.YVar = _rowLabels(_variable)
        InVars.Labels.X = InVars.Labels.XVar
        InVars.Labels.Y = InVars.Labels.YVar
        ' Unlike BuildScatterPlot, the title is a fixed string and does not have the row label
        ' appended.
        InVars.Labels.T = StringTable2.GetText(&H106826)
        InVars.OutMsg = StringTable2.GetText(&H106865)
        InVars.Labels.XVarDataType = ValueModule.DataKind.Ascending2
        InVars.Labels.YVarDataType = ValueModule.DataKind.Ascending2

        'Fill data into ScatPlotData
        _status = 0

        ReDim ScatPlotData(0 To InVars.NumRows)
        For _clusterId = 1 To _dataCount 'Row variable
            _delta = _clusters(_clusterId).ComponentCount 'horizontal coordinate
            For _loopIndex = 1 To _dataCount
                _status = _status + 1
                With ScatPlotData(_status)
                    .X = _delta
                    .Group = _loopIndex
                    ' Y comes from VarianceFactors instead of StandardizedBetas; this and the
                    ' title and message strings are the only differences from BuildScatterPlot.
                    .Y = _clusters(_clusterId).VarianceFactors(_loopIndex)
                    .W = 1.0#
                    .F = 1.0#
                    .Text = ""
                End With
            Next _loopIndex
        Next _clusterId
        AppHelpers.Tick()

        'Add plot information
        If _status > 0 Then
            InVars.NumRows = _status
            ChartHelpers.ShowScatterPlot(InVars, ScatPlotData, _upper, _names, _items(plotItem).Values(0), _panel)
        End If
    End Sub
    '----------------------------------------------------
    'Builds the correlation matrix from the packed covariance matrix
    Private Sub ComputeCorrelationMatrix()

        ' ReDim returns a zeroed array, so any cell that the loop skips stays 0.
        ReDim _dataMatrix(_column, _column)
        ReDim _values(_column)
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _labels2(16))

        For _handle = 1 To _column
            ' ComputeBlockPosition gives, through its last two arguments, the indexes of element
            ' (i, j) in _covarianceMatrix.
            MatrixPrinter.ComputeBlockPosition(_handle, _handle, _channel, _tag)
            ' Ticks once every 50 rows so long runs keep reporting progress.
            If _handle Mod 50 = 0 Then
                AppHelpers.Tick()
            End If
            _gamma = _covarianceMatrix(_channel, _tag)
            ' Diagonal variances below tolerance count as zero, and a zero variance keeps that
            ' row's correlations at 0.
            If _gamma < ReportSettings.Tolerance Then
                _gamma = 0.0#
            End If
            ' _values keeps each cleaned diagonal variance.
            _values(_handle) = _gamma
            For _slot = _handle To _column
                MatrixPrinter.ComputeBlockPosition(_handle, _slot, _depth, _height)
                MatrixPrinter.ComputeBlockPosition(_slot, _slot, _width, _capacity)
                If _handle = _column And _slot = _column Then
                    ' _denominator ends up holding the covariance at the last diagonal position
                    ' (_column, _column).
                    _denominator = _covarianceMatrix(_depth, _height)
                End If
                _beta = _covarianceMatrix(_width, _capacity)
                If _beta < ReportSettings.Tolerance Then
                    _beta = 0.0#
                End If
                ' The divisor is the square root of the product of the two variances; for example,
                ' variances 4 and 9 with covariance 3 give 3 / 6 = 0.5.
                _alpha = _gamma * _beta
                If _alpha < ReportSettings.Tolerance Then
                    _alpha = 0.0#
                Else
                    _alpha = Math.Sqrt(_alpha)
                End If
                _epsilon = _covarianceMatrix(_depth, _height)
                ' Small covariances of either sign are set to zero.
                If Math.Abs(_epsilon) < ReportSettings.Tolerance Then
                    _epsilon = 0.0#
                End If
                ' On the diagonal, the variance divided by itself gives 1.
                If _alpha > 0.0# Then
                    _dataMatrix(_handle, _slot) = _epsilon / _alpha
                    ' The mirrored write keeps the matrix symmetric, so each pair only needs to be
                    ' computed once.
                    _dataMatrix(_slot, _handle) = _dataMatrix(_handle, _slot)
                End If
            Next _slot
        Next _handle
        AppHelpers.Tick()

        ReDim _norms(_dataCount)
        ReDim _loadings(_dataCount, _dataCount)
        ' The decomposition works on the first _dataCount rows of _dataMatrix and writes its
        ' results to _norms and _loadings.
        MatrixPrinter.EigenDecompose(_dataCount, 1, _dataMatrix, _norms, _loadings)
        AppHelpers.Tick()

    End Sub
    '----------------------------------------------------
    'Checks the selected variables
    Private Sub ValidateVariables()

        ' _position stays 0 if every check passes; each failure sets it to -1 before leaving.
        _position = 0
        _filePath = StringTable2.GetText(&H7D5DE)
        _fileName = StringTable2.GetText(&H7D5DE)
        ReDim _permutation(_variable)
        ReDim _ranks(_variable)

        For _loopIndex = 1 To _dataCount
            _ranks(_loopIndex) = 0
            ' _permutation holds the variable numbers in factor order.
            _permutation(_loopIndex) = _factors(_loopIndex).Var.VarNo
        Next _loopIndex

        For _loopIndex = 1 To _dataCount
            _shift = _permutation(_loopIndex)
            _section = 0
            If _loopIndex > 1 Then
                ' Compares _shift with the variables already matched; for example, VarNo 5, 7, 5
                ' fails on the third entry. Setting _innerIndex past the limit ends the loop
                ' early.
                For _innerIndex = 1 To _loopIndex - 1
                    If _factors(_ranks(_innerIndex)).Var.VarNo = _shift Then
                        _section = 1
                        _innerIndex = _loopIndex + 1
                    End If
                Next _innerIndex
            End If
            If _section = 1 Then
                MsgBox(_labels2(5) & StringTable2.GetText(&HC384) & _shift & StringTable2.GetText(&HC384) & _labels2(14), MsgBoxStyle.OkOnly)
                _position = -1
                Exit Sub
            End If
            ' _ranks gets the first factor index whose VarNo matches, and stays 0 when none does,
            ' which is reported below.
            For _innerIndex = 1 To _dataCount
                If _shift = _factors(_innerIndex).Var.VarNo Then
                    _ranks(_loopIndex) = _innerIndex
                    _innerIndex = _dataCount + 1
                End If
            Next _innerIndex
            If _ranks(_loopIndex) = 0 Then
                MsgBox(_labels2(5) & StringTable2.GetText(&HC384) & _shift & StringTable2.GetText(&HC384) & _labels2(14), MsgBoxStyle.OkOnly)
                _position = -1
                Exit Sub
            End If
        Next _loopIndex
        AppHelpers.Tick()

        ' Every diagonal variance must reach the tolerance, so a variable with zero variance
        ' fails.
        For _loopIndex = 1 To _column
            MatrixPrinter.ComputeBlockPosition(_loopIndex, _loopIndex, _rowCursor, _columnIndex)
            If _covarianceMatrix(_rowCursor, _columnIndex) < ReportSettings.Tolerance Then
                MsgBox(_labels2(5) & StringTable2.GetText(&HC384) & _factors(_loopIndex).Var.VarNo & StringTable2.GetText(&HC384) & _labels2(8), MsgBoxStyle.OkOnly)
                _position = -1
                Exit Sub
            End If
        Next _loopIndex
        AppHelpers.Tick()

        ' Both calls store the index pair of the last diagonal element, one into _rank and
        ' _iteration and the other into _sequence and _phase.
        MatrixPrinter.ComputeBlockPosition(_column, _column, _rank, _iteration)
        AppHelpers.Tick()
        MatrixPrinter.ComputeBlockPosition(_column, _column, _sequence, _phase)

    End Sub

End Class
End Namespace

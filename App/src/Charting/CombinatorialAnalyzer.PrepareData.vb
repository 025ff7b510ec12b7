' Builds the tables for a combinatorial analysis of several factors and then hands them to
' Calculate. It first scans every case, keeps those that pass ConditionChecker and the weight
' rule, and collects each factor's distinct levels into _dataGrid. Next it sorts the levels of
' text and date factors and copies them in sorted order into _cellValues2. Finally it sizes the
' cell space and the per-factor strides. Any failure leaves a message in _errorMessage and ends
' the step early.
Imports Microsoft.VisualBasic.CompilerServices

Namespace Charting
Partial Friend NotInheritable Class CombinatorialAnalyzer

#Region "Variables"




#End Region

#Region "Process"

    ''' <summary>
    ''' Reads the valid cases, sorts the levels of each factor and runs the calculation.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrepareData()
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(33))
        ReDim _counts(0)
        ReDim _levels(7)
        ReDim _activeFlags(7)
        ReDim _interactionWeights(7)
        ReDim _flags(7)
        ReDim _cellValues2(0, 0)
        ' _dataGrid keeps room for up to 20 distinct levels per factor, with row i belonging to
        ' factor i.
        _columnCount = 20
        ReDim _dataGrid(InputSize, _columnCount)
        ReDim _highTable(InputSize)
        _cursorLimit = 0
        ' _cursorLimit becomes the highest variable number used by the design, so _rawValues can
        ' hold every value that ApplyRowValues writes for a case.
        For Column = 1 To _designSize
            If _cursorLimit < _valueItems(Column).VarNo Then
                _cursorLimit = _valueItems(Column).VarNo
            End If
        Next
        ReDim _rawValues(_cursorLimit)
        _sigmaCount = 0
        ReDim _includeFlags(_caseCount)
        ReDim _gradients(_caseCount)
        For _caseIndex = 1 To _caseCount
            ' Every 1000th case appends a progress note with the case number.
            If _caseIndex Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, ResourceStrings.GetString(268331) & CStr(_caseIndex))
            End If
            If ConditionChecker.TryAdvance(_caseIndex) Then
                ExportHelpers.ApplyRowValues(_caseIndex, _designSize, _valueItems, _rawValues, _offsetIndex)
                ' A nonzero _offsetIndex after ApplyRowValues skips the case entirely, so it is
                ' never counted or merged.
                If _offsetIndex = 0 Then
                    ' With a weight variable (_stepIndex > 0), the case is included when its
                    ' weight is positive or when _excludeNonPositive is above zero. Without a
                    ' weight variable every case counts with weight 1.
                    If _stepIndex > 0 Then
                        _gradients(_caseIndex) = CDbl(_rawValues(_stepIndex))
                        If _gradients(_caseIndex) > 0 Or _excludeNonPositive > 0 Then
                            _includeFlags(_caseIndex) = 1
                        End If
                    Else
                        _gradients(_caseIndex) = 1
                        _includeFlags(_caseIndex) = 1
                    End If
                    If _includeFlags(_caseIndex) = 1 Then
                        _sigmaCount = _sigmaCount + 1
                        ' Included cases feed their factor values into _dataGrid, and the
                        ' per-factor distinct counts are kept in _levels.
                        RankStatistics.MergeFactorValues(InputSize, _columnCount, _factors, _levels, _rawValues, _dataGrid)
                    End If
                End If
            End If
        Next
        ' With no valid case the step stops here and sets _errorMessage.
        If _sigmaCount < 1 Then
            _errorMessage = _messages(17)
            Exit Sub
        End If
        _maxLevelCount = 0
        For _index = 1 To InputSize
            If _levels(_index) > _maxLevelCount Then
                _maxLevelCount = _levels(_index)
            End If
        Next
        ReDim _cellValues2(InputSize, _maxLevelCount)
        For _index = 1 To InputSize
            _levelCount = _levels(_index)
            ' A factor needs at least two levels to be analysed, so one with fewer stops the step
            ' and names the factor by its index.
            If _levels(_index) < 2 Then
                _errorMessage = _messages(72) & Format(_index, "")
                Exit Sub
            End If
            If _levelCount > 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, ResourceStrings.GetString(996792))
                Select Case _factors(_index).Var.DataType
                    Case ValueModule.DataKind.Ascending2, ValueModule.DataKind.Text2
                        ReDim _pendingItems(_levelCount)
                        ReDim _columnMap(_levelCount)
                        For Column = 1 To _levelCount
                            Dim args() As Object = New Object() {_dataGrid(_index, Column)}
                            Dim copyBack() As Boolean = New Boolean() {True}
                            ' A member of the Strings module, named by a resource string, is
                            ' late-bound on each level. Its result becomes the sort key, and if
                            ' the call changes its argument the change is written back to the
                            ' grid.
                            Dim result As Object = NewLateBinding.LateGet(Nothing, GetType(Strings), ResourceStrings.GetString(291663), args, Nothing, Nothing, copyBack)
                            If copyBack(0) Then
                                _dataGrid(_index, Column) = args(0)
                            End If
                            _pendingItems(Column) = result
                        Next
                        RankUtilities.OrderObjectValues(1, _levelCount, _pendingItems, _columnMap, ValueModule.DataKind.Ascending2)
                    Case ValueModule.DataKind.Date2
                        ReDim _pendingItems(_levelCount)
                        ReDim _columnMap(_levelCount)
                        For Column = 1 To _levelCount
                            If ExportHelpers.IsDateText(_dataGrid(_index, Column)) Then
                                ' Date levels that parse as dates are sorted by their OLE
                                ' automation number, so their order follows time rather than text.
                                _pendingItems(Column) = CDate(_dataGrid(_index, Column)).ToOADate()
                            Else
                                Dim args() As Object = New Object() {_dataGrid(_index, Column)}
                                Dim copyBack() As Boolean = New Boolean() {True}
                                Dim result As Object = NewLateBinding.LateGet(Nothing, GetType(Strings), ResourceStrings.GetString(291663), args, Nothing, Nothing, copyBack)
                                If copyBack(0) Then
                                    _dataGrid(_index, Column) = args(0)
                                End If
                                _pendingItems(Column) = result
                            End If
                        Next
                        RankUtilities.OrderObjectValues(1, _levelCount, _pendingItems, _columnMap, ValueModule.DataKind.Ascending2)
                End Select
                ' _columnMap lists the original grid columns in sorted order, so _cellValues2
                ' receives the levels ascending.
                For Column = 1 To _levelCount
                    _cellValues2(_index, Column) = _dataGrid(_index, _columnMap(Column))
                Next
                StorageHelper.ApplyOrderToRow(_index, _levelCount, _cellValues2, _factors(_index).Var)
            End If
        Next
        If _sigmaCount < 1 Then
            _errorMessage = _messages(17)
            Exit Sub
        End If
        _cellCount = 1
        ' There are 2^InputSize subsets of factors. For example, 3 factors give _lastIndex 8 and
        ' VocabSize 7, the number of non-empty subsets.
        _lastIndex = CInt(2 ^ InputSize)
        VocabSize = _lastIndex - 1
        For Column = 1 To InputSize
            ' The cell count is the product of (levels + 1). For example, factors with 2 and 3
            ' levels give 3 × 4 = 12 cells.
            _cellCount = _cellCount * (_levels(Column) + 1)
        Next
        If InputSize > 1 Then
            ' Each factor after the first gets a mixed-radix stride equal to the product of
            ' (levels + 1) over the earlier factors. For example, with levels 2, 3 and 4, factor 2
            ' gets stride 3 and factor 3 gets stride 12.
            For _flagValue = 2 To InputSize
                If _levels(_flagValue) > 0 Then
                    _interactionWeights(_flagValue) = 1
                    For _innerIndex2 = 1 To _flagValue - 1
                        _interactionWeights(_flagValue) = _interactionWeights(_flagValue) * (_levels(_innerIndex2) + 1)
                    Next
                End If
            Next
        End If
        ' Both flag arrays are recreated with zeros and one extra slot just before Calculate runs.
        ReDim _activeFlags(8)
        ReDim _flags(8)
        Calculate()
        If Len(_errorMessage) > 0 Then
            Exit Sub
        End If
    End Sub

#End Region

End Class
End Namespace

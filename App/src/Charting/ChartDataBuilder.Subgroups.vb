' Groups the rows that pass the row filter and are in use into subgroups, and lays their response
' values out in a two-dimensional grid for charting. CalculateSubgroupSizes must run first. It
' counts the subgroups into _qcRowCount and, when subgroups follow a variable, sets SubgroupSize
' to the longest run. BuildChartMatrix sizes _cellGrid from those two values and then fills it. It
' calls BackupAndResetSegments once to save the calc and chart segment bounds, and calls
' ExtendSegmentRows as rows are placed so those bounds are rewritten as grid rows instead of
' source rows. Both builders share the fields _currentRow, _isFirstRow and _isDirty as loop state.
Namespace Charting
Partial Friend NotInheritable Class ChartDataBuilder


    '2.  The _cellGrid Array is defined.

    Private Sub CalculateSubgroupSizes()
        ' Counts subgroups without storing any values. With SubgroupType 0, a subgroup is a run of
        ' consecutive rows that share the same non-blank subgroup value, so a value that comes
        ' back after a different one starts a new subgroup. Example: A, A, B, B, B, A gives
        ' _qcRowCount 3 and SubgroupSize 3. Any other SubgroupType cuts the rows into blocks of
        ' the existing SubgroupSize.
        Dim memberCount As Integer ' Counts members of the selected subgroup
        Dim maxCount As Integer ' Max number of obs in a subgroup
        Dim currentValue As Object
        Dim previousValue As Object
        ' The subgroup variable is read as text, and only its Row changes from row to row.
        Dim subgroupValue As ValueModule.ValueType
        subgroupValue.VarNo = _parameters.SubgroupVar
        subgroupValue.InternalType = BRAVATRO.Enums._InternalType.Text

        _isFirstRow = True
        If _parameters.SubgroupType = 0 Then
            _parameters.SubgroupSize = 0
            For _currentRow = _parameters.First To _parameters.Last
                If ConditionChecker.TryAdvance(_currentRow) Then
                    _isDirty = ControlChartHelpers.RowInUse(_currentRow, _parameters)
                    If _isDirty Then

                        ' While the leading rows have a blank subgroup value, this branch runs
                        ' again and resets the counters, so counting starts at the first non-blank
                        ' value.
                        If _isFirstRow Then
                            memberCount = 1
                            maxCount = 1
                            subgroupValue.Row = _currentRow
                            currentValue = ExportHelpers.GetRowValue(subgroupValue)
                            previousValue = ExportHelpers.GetRowValue(subgroupValue)
                            If currentValue <> "" Then _isFirstRow = False
                            _qcRowCount = 1
                        Else
                            subgroupValue.Row = _currentRow
                            currentValue = ExportHelpers.GetRowValue(subgroupValue)
                            ' A blank subgroup value neither extends nor breaks the current run.
                            If currentValue <> "" Then
                                If currentValue = previousValue Then
                                    memberCount += 1
                                    If memberCount > maxCount Then maxCount = memberCount
                                Else
                                    memberCount = 1
                                    _qcRowCount += 1
                                End If
                                previousValue = currentValue
                            End If
                        End If
                    End If

                End If
            Next
            ' If no row qualifies, maxCount keeps its default of 0.
            _parameters.SubgroupSize = maxCount
        Else ' Subgroup Type is a fixed size
            memberCount = 0
            ' Starts at 1 so that a partial final block still counts. Example: SubgroupSize 5 and
            ' 12 in-use rows give blocks of 5, 5 and 2, and _qcRowCount ends at 3. With no rows it
            ' stays 1.
            _qcRowCount = 1
            For _currentRow = _parameters.First To _parameters.Last
                If ConditionChecker.TryAdvance(_currentRow) Then
                    _isDirty = ControlChartHelpers.RowInUse(_currentRow, _parameters)
                    If _isDirty Then
                        memberCount += 1
                        If memberCount > _parameters.SubgroupSize Then
                            memberCount = 1
                            _qcRowCount += 1
                        End If
                    End If
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Fills _cellGrid with one grid row per subgroup. Response values go in columns 1 to
    ''' SubgroupSize, the label value in column SubgroupSize + 1 and the point label in SubgroupSize
    ''' + 2, both taken from the first source row of each subgroup. Row 0 and column 0 are never
    ''' written. The walk over rows mirrors CalculateSubgroupSizes, which is what keeps groupRow
    ''' within _qcRowCount.
    ''' </summary>
    Private Sub BuildChartMatrix()
        Dim previousValue As Object
        Dim labelValue As ValueModule.ValueType
        Dim groupRow, groupColumn, fillColumn As Integer
        'currentValue and previousValue are used to determine the break points for the subgroup
        Dim pointLabelValue As ValueModule.ValueType
        '      -- This is a variable that contains the response value to add
        ' to the array on a row basis.  It speeds the program up.
        '6.  The variables and their types are assigned.
        If _parameters.LabelVar > 0 Then
            ReDim _cellGrid(_qcRowCount, _parameters.SubgroupSize + 1)
            labelValue.VarNo = _parameters.LabelVar
            labelValue.InternalType = BRAVATRO.Enums._InternalType.Text
        End If
        If _parameters.PointLabelVar > 0 Then
            ' When both label variables are set, this second ReDim replaces the first with the
            ' wider array; nothing has been written yet, so no data is lost. With only
            ' PointLabelVar set, column SubgroupSize + 1 stays empty.
            ReDim _cellGrid(_qcRowCount, _parameters.SubgroupSize + 2)
            pointLabelValue.VarNo = _parameters.PointLabelVar
            pointLabelValue.InternalType = BRAVATRO.Enums._InternalType.Text
        End If
        If _parameters.LabelVar <= 0 And _parameters.PointLabelVar <= 0 Then
            ReDim _cellGrid(_qcRowCount, _parameters.SubgroupSize)
        End If
        Dim responseValue As ValueModule.ValueType
        responseValue.VarNo = _parameters.RespVar
        responseValue.InternalType = BRAVATRO.Enums._InternalType.Numeric
        Dim currentValue As Object
        Dim subgroupValue As ValueModule.ValueType
        subgroupValue.VarNo = _parameters.SubgroupVar
        subgroupValue.InternalType = BRAVATRO.Enums._InternalType.Text

        '9.  The first time flag is set.
        _isFirstRow = True

        ' Must run before any ExtendSegmentRows call, which compares source rows against the saved
        ' Hold bounds and rebuilds rFirst and RLast from zero.
        BackupAndResetSegments()


        'Write data to the _cellGrid array.
        '12. The _cellGrid array is defined.
        _resultCount = 0
        If _parameters.SubgroupType = 0 Then
            For _currentRow = _parameters.First To _parameters.Last
                If ConditionChecker.TryAdvance(_currentRow) Then
                    _isDirty = ControlChartHelpers.RowInUse(_currentRow, _parameters)
                    If _isDirty Then
                        If _isFirstRow Then
                            subgroupValue.Row = _currentRow
                            responseValue.Row = _currentRow
                            currentValue = ExportHelpers.GetRowValue(subgroupValue)
                            previousValue = ExportHelpers.GetRowValue(subgroupValue)
                            ' Leading rows with a blank subgroup value write nothing and leave the
                            ' segment bounds untouched.
                            If currentValue <> "" Then
                                _isFirstRow = False
                                groupRow = 1
                                groupColumn = 1
                                _cellGrid(groupRow, groupColumn) = ExportHelpers.GetRowValue(responseValue)
                                ExtendSegmentRows(groupRow)
                                If _parameters.LabelVar > 0 Then
                                    labelValue.Row = _currentRow
                                    _cellGrid(groupRow, _parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(labelValue)
                                End If
                                If _parameters.PointLabelVar > 0 Then
                                    pointLabelValue.Row = _currentRow
                                    _cellGrid(groupRow, _parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(pointLabelValue)
                                End If
                            End If
                        Else
                            subgroupValue.Row = _currentRow
                            responseValue.Row = _currentRow
                            currentValue = ExportHelpers.GetRowValue(subgroupValue)
                            If currentValue <> "" Then
                                If currentValue = previousValue Then 'This is a point in the same group.
                                    groupColumn += 1
                                    _cellGrid(groupRow, groupColumn) = ExportHelpers.GetRowValue(responseValue)
                                    ExtendSegmentRows(groupRow)
                                Else
                                    ' Closes a short subgroup by writing -1.7E+308 into its unused
                                    ' cells. Example: with SubgroupSize 3, a subgroup of two
                                    ' values gets column 3 set. Both branches then open the next
                                    ' grid row with this row's response.
                                    If groupColumn < _parameters.SubgroupSize Then
                                        For fillColumn = groupColumn + 1 To _parameters.SubgroupSize
                                            _cellGrid(groupRow, fillColumn) = -1.7E+308
                                        Next
                                        groupColumn = 1
                                        groupRow += 1
                                        _cellGrid(groupRow, groupColumn) = ExportHelpers.GetRowValue(responseValue)
                                        ExtendSegmentRows(groupRow)
                                    Else
                                        groupColumn = 1
                                        groupRow += 1
                                        _cellGrid(groupRow, groupColumn) = ExportHelpers.GetRowValue(responseValue)
                                        ExtendSegmentRows(groupRow)
                                    End If
                                    If _parameters.LabelVar > 0 Then
                                        labelValue.Row = _currentRow
                                        _cellGrid(groupRow, _parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(labelValue)
                                    End If
                                    If _parameters.PointLabelVar > 0 Then
                                        pointLabelValue.Row = _currentRow
                                        _cellGrid(groupRow, _parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(pointLabelValue)
                                    End If
                                End If
                                previousValue = currentValue
                            Else
                                ' A blank subgroup value adds no value but still maps this source
                                ' row to the current grid row in the segment bounds.
                                ExtendSegmentRows(groupRow)
                            End If
                        End If
                    End If
                Else
                    ' Rows rejected by ConditionChecker.TryAdvance still map to the current grid
                    ' row.
                    ExtendSegmentRows(groupRow)
                End If
            Next
            ' groupRow is 0 only when no row had a non-blank subgroup value, and then there is no
            ' group to pad.
            If groupRow > 0 And groupColumn < _parameters.SubgroupSize Then
                ' Pads the last group of the grouping mode up to SubgroupSize columns.
                For fillColumn = groupColumn + 1 To _parameters.SubgroupSize
                    _cellGrid(groupRow, fillColumn) = -1.7E+308
                Next
            End If
        Else
            ' Fixed-size mode: each in-use row takes the next column, and a new grid row begins
            ' once SubgroupSize columns are full.
            groupRow = 1 'This is the row of the next observation
            groupColumn = 0 ' This is the column of the next observation
            For _currentRow = _parameters.First To _parameters.Last
                If ConditionChecker.TryAdvance(_currentRow) Then
                    _isDirty = ControlChartHelpers.RowInUse(_currentRow, _parameters)
                    If _isDirty Then
                        groupColumn += 1 ' Increment the column
                        ' Labels for the first block are read here, because the break test below
                        ' fires only for later blocks.
                        If groupRow = 1 And groupColumn = 1 Then
                            If _parameters.LabelVar > 0 Then
                                labelValue.Row = _currentRow
                                _cellGrid(groupRow, _parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(labelValue)
                            End If
                            If _parameters.PointLabelVar > 0 Then
                                pointLabelValue.Row = _currentRow
                                _cellGrid(groupRow, _parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(pointLabelValue)
                            End If
                        End If
                        ' Example: with SubgroupSize 4, the fifth in-use row makes groupColumn 5,
                        ' so it starts grid row 2 at column 1 and supplies that row's labels.
                        If groupColumn > _parameters.SubgroupSize Then
                            groupRow += 1
                            groupColumn = 1
                            If _parameters.LabelVar > 0 Then
                                labelValue.Row = _currentRow
                                _cellGrid(groupRow, _parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(labelValue)
                            End If
                            If _parameters.PointLabelVar > 0 Then
                                pointLabelValue.Row = _currentRow
                                _cellGrid(groupRow, _parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(pointLabelValue)
                            End If
                        End If
                        responseValue.Row = _currentRow
                        _cellGrid(groupRow, groupColumn) = ExportHelpers.GetRowValue(responseValue)
                        ExtendSegmentRows(groupRow)
                    End If
                Else
                    ExtendSegmentRows(groupRow)
                End If
            Next
            ' Pads the last block; with no in-use rows, the whole of grid row 1 is padded. After
            ' the loop, _currentRow is one past _parameters.Last, so the ExtendSegmentRows calls
            ' here only change a segment whose saved range covers that row.
            If groupColumn < _parameters.SubgroupSize Then
                For fillColumn = groupColumn + 1 To _parameters.SubgroupSize
                    _cellGrid(groupRow, fillColumn) = -1.7E+308
                    ExtendSegmentRows(groupRow)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Saves the rFirst and RLast of each calc and chart segment into the Hold arrays, then
    ''' replaces rFirst and RLast with fresh arrays. Segments use indexes 1 to NumSegments, and
    ''' index 0 is unused. Afterwards the Hold arrays keep the source-row ranges, while rFirst and
    ''' RLast are refilled with grid rows by ExtendSegmentRows.
    ''' </summary>
    Private Sub BackupAndResetSegments()
        'This sub is used to initialize the rfirst, RLast arrays
        Dim d As Integer
        ReDim _parameters.CalcRows.rFirstHold(_parameters.CalcRows.NumSegments)
        ReDim _parameters.CalcRows.RLastHold(_parameters.CalcRows.NumSegments)
        For d = 1 To _parameters.CalcRows.NumSegments
            _parameters.CalcRows.rFirstHold(d) = _parameters.CalcRows.rFirst(d)
            _parameters.CalcRows.RLastHold(d) = _parameters.CalcRows.RLast(d)
        Next

        ReDim _parameters.ChartRows.rFirstHold(_parameters.ChartRows.NumSegments)
        ReDim _parameters.ChartRows.RLastHold(_parameters.ChartRows.NumSegments)
        For d = 1 To _parameters.ChartRows.NumSegments
            _parameters.ChartRows.rFirstHold(d) = _parameters.ChartRows.rFirst(d)
            _parameters.ChartRows.RLastHold(d) = _parameters.ChartRows.RLast(d)
        Next
        ' ReDim without Preserve gives zeros, which ExtendSegmentRows reads as no grid row
        ' assigned yet.
        ReDim _parameters.CalcRows.rFirst(_parameters.CalcRows.NumSegments)
        ReDim _parameters.CalcRows.RLast(_parameters.CalcRows.NumSegments)
        ReDim _parameters.ChartRows.rFirst(_parameters.ChartRows.NumSegments)
        ReDim _parameters.ChartRows.RLast(_parameters.ChartRows.NumSegments)
    End Sub

    ''' <summary>
    ''' For every calc and chart segment whose saved source-row range contains _currentRow, records
    ''' groupRow as the segment's first grid row if none is set yet, and raises its last grid row to
    ''' groupRow. Example: a segment that held source rows 10 to 25, whose rows fall in grid rows 3
    ''' through 5, ends with rFirst 3 and RLast 5.
    ''' </summary>
    Private Sub ExtendSegmentRows(ByVal groupRow As Integer)

        Dim e As Integer

        'Store the current row as the first row of the group if appropriate
        For e = 1 To _parameters.CalcRows.NumSegments
            If _currentRow >= _parameters.CalcRows.rFirstHold(e) And _currentRow <= _parameters.CalcRows.RLastHold(e) Then
                ' A call made before the first group exists passes groupRow = 0. That leaves rFirst at
                ' zero and does not raise RLast, so it changes nothing.
                If _parameters.CalcRows.rFirst(e) = 0 Then _parameters.CalcRows.rFirst(e) = groupRow
                If groupRow > _parameters.CalcRows.RLast(e) Then _parameters.CalcRows.RLast(e) = groupRow
            End If
        Next
        ' Applies the same mapping to the chart segments, which are tracked separately from the
        ' calc segments and may have different ranges.
        For e = 1 To _parameters.ChartRows.NumSegments
            If _currentRow >= _parameters.ChartRows.rFirstHold(e) And _currentRow <= _parameters.ChartRows.RLastHold(e) Then
                If _parameters.ChartRows.rFirst(e) = 0 Then _parameters.ChartRows.rFirst(e) = groupRow
                If groupRow > _parameters.ChartRows.RLast(e) Then _parameters.ChartRows.RLast(e) = groupRow
            End If
        Next


    End Sub
End Class

End Namespace

' Groups the in-use rows of a data range into subgroups and lays their response values into a
' two-dimensional grid for the control charts. CalculateSubgroupSizes runs a first pass that
' counts subgroups into _controlLimitCount and, for ID-based grouping, sets the largest subgroup
' size. BuildChartGrid relies on both values to size _cells, then makes a second pass to fill it.
' Subgroups come either from runs of equal consecutive subgroup IDs (SubgroupType 0) or from
' fixed-size blocks of rows. While filling, ResetSegmentRows and RecordSegmentRow rebuild the calc
' and chart segment ranges, turning data-row bounds into grid-row bounds through the shared
' _currentRow field.
Namespace Charting

    ''' <summary>
    ''' Builds the subgroup grid used by the quality control charts
    ''' </summary>
    Partial Friend NotInheritable Class CapabilityAnalyzer

        ''' <summary>
        ''' Count the subgroups and find the largest subgroup size
        ''' </summary>
        Private Sub CalculateSubgroupSizes()

            ' SubgroupSize counts the length of the current run of equal IDs; SubgroupSizeMax
            ' keeps the longest run seen, which becomes the grid width.
            Dim SubgroupSize As Integer ' Current subgroup size
            Dim SubgroupSizeMax As Integer ' Maximum subgroup size
            ' X holds the previous non-empty subgroup ID so each row can be compared with the one
            ' before it.
            Dim X As Object
            Dim SubGroupHold As Object
            Dim SubGroupLV As ValueModule.ValueType

            '*****************************************
            '* Initialize to receive subgroup values *
            '*****************************************
            With SubGroupLV
                ' Subgroup IDs are read as text from the subgroup variable, so the equality test
                ' below compares the values returned for this variable.
                .VarNo = _chartParams.SubgroupVar ' Variable Number
                .InternalType = BRAVATRO.Enums._InternalType.Text ' Data type of internal array
            End With
            ' _isDirty stays True until a row with a non-empty subgroup ID has been seen; it marks
            ' that the first group has not started yet.
            _isDirty = True

            '*************************************************
            '* Find the largest subgroup size
            '*************************************************
            If _chartParams.SubgroupType = 0 Then ' Only for variable sub groups
                ' Cleared before the scan so the size is rebuilt from the data; it is replaced by
                ' the longest run after the loop.
                _chartParams.SubgroupSize = 0

                ' _currentRow is a shared field, not a local, so the value it holds is what other
                ' methods see while the rows are visited in order from First to Last.
                For _currentRow = _chartParams.First To _chartParams.Last
                    ' Only rows accepted by ConditionChecker and then by RowInUse take part in
                    ' counting; skipped rows neither extend nor break a run.
                    If ConditionChecker.TryAdvance(_currentRow) Then
                        _isReady = ControlChartHelpers.RowInUse(_currentRow, _chartParams)
                        If _isReady Then
                            '**********************************************************
                            '* Start the subgroup size with the first value.          *
                            '* Get a new value if not.                                *
                            '**********************************************************
                            If _isDirty Then
                                ' Both counters start at one because this first row opens the
                                ' first subgroup.
                                SubgroupSize = 1
                                SubgroupSizeMax = 1

                                SubGroupLV.Row = _currentRow ' current data row
                                ' First value
                                SubGroupHold = ExportHelpers.GetRowValue(SubGroupLV)
                                X = ExportHelpers.GetRowValue(SubGroupLV)
                                ' An empty ID does not start grouping; _isDirty stays True and the
                                ' next in-use row is tried as the first one again.
                                If SubGroupHold <> "" Then
                                    _isDirty = False
                                End If
                                ' Set to one here even when the ID was empty, so a range with any
                                ' in-use row reports at least one subgroup.
                                _controlLimitCount = 1

                                '************************
                                '*   For 2nd values     *
                                '************************
                            ElseIf _isDirty = False Then
                                SubGroupLV.Row = _currentRow ' current data row
                                SubGroupHold = ExportHelpers.GetRowValue(SubGroupLV)

                                ' Rows with an empty ID are ignored: they neither grow the run nor
                                ' change X, so equal IDs on both sides of them still join one
                                ' group.
                                If SubGroupHold <> "" Then
                                    ' Only consecutive equal IDs form a group, so A, B, A yields
                                    ' three subgroups. Example with IDs A, A, B, B, B, C: sizes
                                    ' run 1, 2, 1, 2, 3, 1, the maximum is 3 and the count ends at
                                    ' 3.
                                    If SubGroupHold = X Then
                                        SubgroupSize = SubgroupSize + 1
                                        If SubgroupSize > SubgroupSizeMax Then SubgroupSizeMax = SubgroupSize
                                    Else
                                        SubgroupSize = 1
                                        _controlLimitCount = _controlLimitCount + 1
                                    End If
                                    ' X is updated on every non-empty ID so the next row compares
                                    ' against its immediate predecessor.
                                    X = SubGroupHold
                                End If
                            End If
                        End If
                    End If
                Next _currentRow
                ' The longest run becomes the number of value columns, so shorter groups are
                ' padded in BuildChartGrid.
                _chartParams.SubgroupSize = SubgroupSizeMax
            Else
                '********************
                '* From the P chart *
                '********************
                SubgroupSize = 0
                ' For fixed-size grouping SubgroupSize is taken from the parameters as given and
                ' only the number of groups is counted.
                _controlLimitCount = 1
                For _currentRow = _chartParams.First To _chartParams.Last
                    If ConditionChecker.TryAdvance(_currentRow) Then
                        _isReady = ControlChartHelpers.RowInUse(_currentRow, _chartParams)
                        If _isReady Then
                            ' A new group starts each time the counter passes the fixed size; with
                            ' size 3 and seven in-use rows the counter runs 1, 2, 3, 1, 2, 3, 1
                            ' and three groups are counted.
                            SubgroupSize = SubgroupSize + 1
                            If SubgroupSize > _chartParams.SubgroupSize Then
                                SubgroupSize = 1
                                _controlLimitCount = _controlLimitCount + 1
                            End If
                        End If
                    End If
                Next _currentRow
            End If
        End Sub

        ''' <summary>
        ''' Fill the chart grid with the subgroup values and labels
        ''' </summary>
        Private Sub BuildChartGrid()

            ' SubGroupIDHold keeps the previous non-empty subgroup ID; SubGroupHold is the ID of
            ' the current row.
            Dim SubGroupIDHold As Object
            Dim SubGroupHold As Object
            ' SubgroupLVIndex is the column in the current grid row where the next value goes;
            ' SubgroupRVIndex is only a loop counter for padding.
            Dim SubgroupLVIndex As Integer ' Index counter for internal SubGroupLV array
            Dim SubGroupLV As ValueModule.ValueType
            Dim SubgroupRVIndex As Integer ' Index counter for internal SubGroupRV array
            Dim SubGroupRV As ValueModule.ValueType
            ' DataCount is the current grid row, one per subgroup, starting at 1, so row 0 of
            ' _cells is never written.
            Dim DataCount As Integer ' Counter for number of data items
            Dim PointLabel As ValueModule.ValueType
            Dim TimeLabel As ValueModule.ValueType


            '*************************************
            '* Set the size of the grid array    *
            '*************************************
            If _chartParams.LabelVar > 0 Then
                ' Columns 1 to SubgroupSize hold values, column SubgroupSize + 1 the time label
                ' and SubgroupSize + 2 the point label. When both label variables are set, the
                ' second ReDim replaces this one with the wider grid.
                ReDim _cells(_controlLimitCount, _chartParams.SubgroupSize + 1)
                With TimeLabel
                    .VarNo = _chartParams.LabelVar
                    .InternalType = BRAVATRO.Enums._InternalType.Text
                End With
            End If
            If _chartParams.PointLabelVar > 0 Then
                ReDim _cells(_controlLimitCount, _chartParams.SubgroupSize + 2)
                With PointLabel
                    .VarNo = _chartParams.PointLabelVar
                    .InternalType = BRAVATRO.Enums._InternalType.Text
                End With
            End If
            ' Without labels the grid has exactly SubgroupSize value columns besides the unused
            ' index 0.
            If _chartParams.LabelVar <= 0 And _chartParams.PointLabelVar <= 0 Then
                ReDim _cells(_controlLimitCount, _chartParams.SubgroupSize)
            End If

            '***********************************************
            '* Initialize to receive subgroup values and   *
            '* the X values                                *
            '***********************************************
            With SubGroupLV
                ' Values to plot are read as numbers from the response variable, while the
                ' grouping ID comes from the subgroup variable as text.
                .VarNo = _chartParams.RespVar
                .InternalType = BRAVATRO.Enums._InternalType.Numeric
            End With

            With SubGroupRV
                .VarNo = _chartParams.SubgroupVar
                .InternalType = BRAVATRO.Enums._InternalType.Text
            End With
            ' As in CalculateSubgroupSizes, True means the first non-empty subgroup ID has not
            ' been found yet.
            _isDirty = True

            '**************************************************
            '* Reset the segment row arrays                   *
            '**************************************************
            ResetSegmentRows()
            ' The segment arrays have just been copied to their hold arrays and zeroed, which has
            ' to happen before any RecordSegmentRow call in the loops below.
            _groupCount = 0

            ' The ID-based branch follows the runs found by CalculateSubgroupSizes; the other
            ' branch cuts rows into blocks of the fixed SubgroupSize.
            If _chartParams.SubgroupType = 0 Then

                For _currentRow = _chartParams.First To _chartParams.Last
                    If ConditionChecker.TryAdvance(_currentRow) Then
                        _isReady = ControlChartHelpers.RowInUse(_currentRow, _chartParams)
                        If _isReady Then
                            '*********************************************************************
                            '* For the first values                                              *
                            '* Get new SubGroupID, X and take first Y value.  Set lower limit of *
                            '* the value array                                                   *
                            '*********************************************************************
                            If _isDirty Then

                                '************************
                                '* Get the subgroup ID  *
                                '************************
                                SubGroupRV.Row = _currentRow ' current data row
                                ' Both readers point at the same row: the ID decides where the
                                ' value goes and the response gives the value.
                                SubGroupLV.Row = _currentRow ' current data row

                                ' First value
                                SubGroupHold = ExportHelpers.GetRowValue(SubGroupRV)
                                ' Remembers the ID that opened the first group for comparison with
                                ' later rows.
                                SubGroupIDHold = ExportHelpers.GetRowValue(SubGroupRV)
                                ' An empty ID leaves _isDirty True and DataCount at 0, so no value
                                ' is stored and the next in-use row is tried as the first again.
                                If SubGroupHold <> "" Then
                                    _isDirty = False
                                    DataCount = 1
                                    SubgroupLVIndex = 1

                                    '**********************
                                    '* Set values         *
                                    '**********************
                                    _cells(DataCount, SubgroupLVIndex) = ExportHelpers.GetRowValue(SubGroupLV) ' The value to plot
                                    ' Records that the current data row falls in grid row
                                    ' DataCount for every segment range that contains it.
                                    RecordSegmentRow(DataCount)

                                    If _chartParams.LabelVar > 0 Then
                                        TimeLabel.Row = _currentRow ' current data row
                                        ' Labels are taken from the first row of each subgroup
                                        ' only.
                                        _cells(DataCount, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(TimeLabel)
                                    End If

                                    If _chartParams.PointLabelVar > 0 Then
                                        PointLabel.Row = _currentRow ' current data row
                                        _cells(DataCount, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabel)
                                    End If
                                End If

                                '*********************************************************
                                '* For 2nd plus values                                   *
                                '* Test if new subgroup ID equals the old. If not then   *
                                '* reset things.  If the same increment those values.    *
                                '*********************************************************
                            Else
                                SubGroupLV.Row = _currentRow ' current data row
                                SubGroupRV.Row = _currentRow ' current data row
                                SubGroupHold = ExportHelpers.GetRowValue(SubGroupRV)
                                If SubGroupHold <> "" Then
                                    '************************************************
                                    '* If we are in the same group then add the    *
                                    '* value.                                       *
                                    '* Else start a new subgroup                    *
                                    '************************************************
                                    If SubGroupHold = SubGroupIDHold Then
                                        ' Same ID as the previous non-empty row, so the value goes
                                        ' into the next column of the same grid row.
                                        SubgroupLVIndex = SubgroupLVIndex + 1
                                        _cells(DataCount, SubgroupLVIndex) = ExportHelpers.GetRowValue(SubGroupLV) ' The value to plot
                                        RecordSegmentRow(DataCount)
                                    Else
                                        '*************************************************************
                                        '* Else if we switched to a new subgroup then make sure that *
                                        '* the Y limits of the old subgroup are properly set.        *
                                        '*************************************************************
                                        If SubgroupLVIndex < _chartParams.SubgroupSize Then
                                            ' Unfilled columns of a short group get -1.7E+308 as a
                                            ' filler. With IDs A, A, B and SubgroupSize 3, grid
                                            ' row 1 holds A's two values and column 3 receives the
                                            ' filler before B starts in grid row 2.
                                            For SubgroupRVIndex = SubgroupLVIndex + 1 To _chartParams.SubgroupSize
                                                _cells(DataCount, SubgroupRVIndex) = -1.7E+308
                                            Next SubgroupRVIndex
                                            SubgroupLVIndex = 1
                                            ' Each change of ID opens a new grid row, and its
                                            ' first value goes into column 1.
                                            DataCount = DataCount + 1
                                            _cells(DataCount, SubgroupLVIndex) = ExportHelpers.GetRowValue(SubGroupLV) ' The value to plot
                                            RecordSegmentRow(DataCount)

                                        Else
                                            '*************************************************************
                                            '* The old subgroup is full, so no limits need to be set    *
                                            '*************************************************************
                                            SubgroupLVIndex = 1
                                            ' A full group needs no filler, so the new group
                                            ' simply opens the next grid row.
                                            DataCount = DataCount + 1
                                            _cells(DataCount, SubgroupLVIndex) = ExportHelpers.GetRowValue(SubGroupLV) ' The value to plot
                                            RecordSegmentRow(DataCount)
                                        End If

                                        '*********************************
                                        '* Store the new subgroup labels *
                                        '*********************************
                                        If _chartParams.LabelVar > 0 Then
                                            TimeLabel.Row = _currentRow ' current data row
                                            ' Labels for the new group come from its first row,
                                            ' matching the handling of the first group above.
                                            _cells(DataCount, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(TimeLabel)
                                        End If

                                        If _chartParams.PointLabelVar > 0 Then
                                            PointLabel.Row = _currentRow ' current data row
                                            _cells(DataCount, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabel)
                                        End If
                                    End If

                                    ' Updated only for non-empty IDs, so an empty-ID row does not
                                    ' split a group.
                                    SubGroupIDHold = SubGroupHold
                                Else
                                    ' A row with an empty ID stores no value but is still counted
                                    ' in the segment ranges under the current grid row.
                                    RecordSegmentRow(DataCount)
                                End If
                            End If
                        End If

                    Else
                        ' Rows rejected by ConditionChecker are still recorded against the current
                        ' grid row, so segment ranges that contain them map to it. Before the
                        ' first group DataCount is 0, and recording 0 leaves the range unset.
                        RecordSegmentRow(DataCount)
                    End If
                Next _currentRow

                ' Pad the last variable subgroup up to the largest subgroup size
                If SubgroupLVIndex < _chartParams.SubgroupSize Then
                    For SubgroupRVIndex = SubgroupLVIndex + 1 To _chartParams.SubgroupSize
                        _cells(DataCount, SubgroupRVIndex) = -1.7E+308
                    Next SubgroupRVIndex
                End If

                '*********************************************************
                '* From the P chart                                      *
                '*********************************************************
            Else
                ' Filling starts at grid row 1 with the column counter at 0, so the first in-use
                ' row goes to column 1.
                DataCount = 1
                SubgroupLVIndex = 0
                For _currentRow = _chartParams.First To _chartParams.Last
                    If ConditionChecker.TryAdvance(_currentRow) Then
                        _isReady = ControlChartHelpers.RowInUse(_currentRow, _chartParams)
                        If _isReady Then
                            ' The column counter advances before the checks, so it reaches
                            ' SubgroupSize + 1 exactly when a row overflows the current block.
                            SubgroupLVIndex = SubgroupLVIndex + 1
                            '************************************
                            '* For the first values             *
                            '* Get new Y label.                 *
                            '************************************
                            If DataCount = 1 And SubgroupLVIndex = 1 Then
                                ' Labels for the first block come from its first row; later blocks
                                ' get theirs below when they open.
                                If _chartParams.LabelVar > 0 Then
                                    TimeLabel.Row = _currentRow ' current data row
                                    _cells(DataCount, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(TimeLabel)
                                End If

                                If _chartParams.PointLabelVar > 0 Then
                                    PointLabel.Row = _currentRow ' current data row
                                    _cells(DataCount, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabel)
                                End If
                            End If

                            '*********************************************************
                            '* For 2nd plus Y values. This tests if total number of  *
                            '* items has been exceeded                               *
                            '*********************************************************
                            If SubgroupLVIndex > _chartParams.SubgroupSize Then
                                ' The overflowing row opens the next grid row and becomes its
                                ' first value.
                                DataCount = DataCount + 1
                                SubgroupLVIndex = 1
                                '*********************
                                '* Get New Y Label   *
                                '*********************
                                If _chartParams.LabelVar > 0 Then
                                    TimeLabel.Row = _currentRow ' current data row
                                    _cells(DataCount, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(TimeLabel)
                                End If

                                If _chartParams.PointLabelVar > 0 Then
                                    PointLabel.Row = _currentRow ' current data row
                                    _cells(DataCount, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabel)
                                End If
                            End If

                            '***********************************************
                            '*   Now store the value                       *
                            '***********************************************
                            SubGroupLV.Row = _currentRow
                            ' Every in-use row stores a value; unlike the ID-based branch there
                            ' are no empty-ID rows to skip.
                            _cells(DataCount, SubgroupLVIndex) = ExportHelpers.GetRowValue(SubGroupLV) ' The value to plot
                            RecordSegmentRow(DataCount)
                        End If

                    Else
                        ' Rejected rows are mapped to the current grid row, as in the ID-based
                        ' branch.
                        RecordSegmentRow(DataCount)
                    End If
                Next _currentRow

                '***************************************************
                '* Make sure data size is set properly at the end  *
                '***************************************************
                If SubgroupLVIndex < _chartParams.SubgroupSize Then
                    ' Pads the last, partly filled block; with size 3 and seven rows the third
                    ' grid row holds one value and columns 2 and 3 get the filler.
                    For SubgroupRVIndex = SubgroupLVIndex + 1 To _chartParams.SubgroupSize
                        _cells(DataCount, SubgroupRVIndex) = -1.7E+308
                        RecordSegmentRow(DataCount)
                    Next SubgroupRVIndex
                End If
            End If
        End Sub

        ''' <summary>
        ''' Set the first and last rows
        ''' </summary>
        Private Sub ResetSegmentRows()

            Dim tIndex As Integer ' Temporary index

            ' The current rFirst and RLast arrays hold data-row bounds for each segment; they are
            ' copied into the Hold arrays, which RecordSegmentRow reads as the source ranges.
            ' Indexes run from 1 to NumSegments, and index 0 is allocated but unused.
            ReDim _chartParams.CalcRows.rFirstHold(_chartParams.CalcRows.NumSegments)
            ReDim _chartParams.CalcRows.RLastHold(_chartParams.CalcRows.NumSegments)
            ' Save calc array rows temporarily
            For tIndex = 1 To _chartParams.CalcRows.NumSegments
                _chartParams.CalcRows.rFirstHold(tIndex) = _chartParams.CalcRows.rFirst(tIndex)
                _chartParams.CalcRows.RLastHold(tIndex) = _chartParams.CalcRows.RLast(tIndex)
            Next tIndex

            ReDim _chartParams.ChartRows.rFirstHold(_chartParams.ChartRows.NumSegments)
            ReDim _chartParams.ChartRows.RLastHold(_chartParams.ChartRows.NumSegments)
            ' Save chart array rows temporarily
            For tIndex = 1 To _chartParams.ChartRows.NumSegments
                _chartParams.ChartRows.rFirstHold(tIndex) = _chartParams.ChartRows.rFirst(tIndex)
                _chartParams.ChartRows.RLastHold(tIndex) = _chartParams.ChartRows.RLast(tIndex)
            Next tIndex

            ' Initialize new rows arrays.
            ' This assures that there are not repeat segments in the subroutine below
            ReDim _chartParams.CalcRows.rFirst(_chartParams.CalcRows.NumSegments)
            ' ReDim without Preserve zeroes rFirst and RLast, so 0 acts as "not yet set" for
            ' RecordSegmentRow, and the arrays are rebuilt in grid-row terms.
            ReDim _chartParams.CalcRows.RLast(_chartParams.CalcRows.NumSegments)
            ReDim _chartParams.ChartRows.rFirst(_chartParams.ChartRows.NumSegments)
            ReDim _chartParams.ChartRows.RLast(_chartParams.ChartRows.NumSegments)

        End Sub

        ''' <summary>
        ''' Set segment values for periodic parameters
        ''' </summary>
        Private Sub RecordSegmentRow(ByVal dataIndex As Integer)

            Dim tIndex As Integer ' Temporary index

            '***************************************************
            '* Initialize calc chart beginning and ending rows *
            '***************************************************
            For tIndex = 1 To _chartParams.CalcRows.NumSegments
                ' A segment applies when the current data row lies inside its saved data-row
                ' range. The row is read from the shared _currentRow, so this must be called while
                ' the fill loop stands on that row.
                If (_currentRow >= _chartParams.CalcRows.rFirstHold(tIndex)) And _
                (_currentRow <= _chartParams.CalcRows.RLastHold(tIndex)) Then
                    ' The first grid row recorded for a segment becomes its start, and later calls
                    ' only move the end. Example: a segment held as data rows 10 to 20, with rows
                    ' 10 to 14 in grid row 3 and rows 15 to 20 in grid row 4, ends as rFirst 3 and
                    ' RLast 4.
                    If _chartParams.CalcRows.rFirst(tIndex) = 0 Then _chartParams.CalcRows.rFirst(tIndex) = dataIndex
                    If dataIndex > _chartParams.CalcRows.RLast(tIndex) Then _chartParams.CalcRows.RLast(tIndex) = dataIndex
                End If
            Next tIndex

            '****************************************************
            '* Initialize chart chart beginning and ending rows *
            '****************************************************
            For tIndex = 1 To _chartParams.ChartRows.NumSegments
                ' Chart segments are mapped the same way as calc segments, independently of them.
                If (_currentRow >= _chartParams.ChartRows.rFirstHold(tIndex)) And _
                (_currentRow <= _chartParams.ChartRows.RLastHold(tIndex)) Then
                    If _chartParams.ChartRows.rFirst(tIndex) = 0 Then _chartParams.ChartRows.rFirst(tIndex) = dataIndex
                    If dataIndex > _chartParams.ChartRows.RLast(tIndex) Then _chartParams.ChartRows.RLast(tIndex) = dataIndex
                End If
            Next tIndex
        End Sub
    End Class
End Namespace

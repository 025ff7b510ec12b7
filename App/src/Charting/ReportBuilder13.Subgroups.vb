' Lays included data rows into a two-dimensional grid with one row per subgroup, ready for control
' charting. ComputeSubgroupSizes must run first: it scans the rows to find the number of subgroups
' and, when subgroups change with a variable's value, the subgroup size. BuildChartRows then sizes
' _gridValues from those two values and fills it with response values and optional label columns.
' As BuildChartRows places each source row, it calls TrackSegmentRow to turn the saved source-row
' ranges of each calculation and chart segment into subgroup-index ranges. ResetSegmentHolds
' prepares the saved ranges and clears the current ones.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder13
    ''' <summary>
    ''' Grid of subgroup rows 1 to _groupCount2 by response columns 1 to SubgroupSize, with the
    ''' label in column SubgroupSize+1 and the point label in column SubgroupSize+2 when those
    ''' variables are set. Index 0 of both dimensions is never written here.
    ''' </summary>
    Private _gridValues As Object(,)

#Region " Data Distinguisher Methods "
    ''' <summary>
    ''' Sets _groupCount2 and, for changing subgroups, SubgroupSize. The rows are filtered exactly
    ''' as in BuildChartRows, so the grid it sizes fits the rows that method places.
    ''' </summary>
    Private Sub ComputeSubgroupSizes()
        Dim j, NumInSub As Integer
        Dim Lbl1, SvalHold As Object
        Dim s1 As ValueModule.ValueType
        '  This routine determines what the subgroup size should be
        s1.VarNo = _chartParams.SubgroupVar
        s1.InternalType = BRAVATRO.Enums._InternalType.Text
        _isDirty = True
        ' Type 0 starts a new subgroup whenever the subgroup variable's value differs from that of
        ' the previous non-blank row. Only adjacent runs count, so a value that comes back later
        ' starts a new subgroup.
        If _chartParams.SubgroupType = 0 Then
            '  Changing Subgroups
            _chartParams.SubgroupSize = 0
            ' _dataRow is a field, not a local, because TrackSegmentRow reads it to find the
            ' source row.
            For _dataRow = _chartParams.First To _chartParams.Last
                If ConditionChecker.TryAdvance(_dataRow) Then
                    _isRowIncluded = ControlChartHelpers.RowInUse(_dataRow, _chartParams)
                    If _isRowIncluded Then
                        ' While still dirty, every included row restarts the counts, so leading
                        ' rows with a blank subgroup value are dropped and the first non-blank
                        ' value opens subgroup 1.
                        If _isDirty Then
                            NumInSub = 1
                            j = 1
                            s1.Row = _dataRow
                            Lbl1 = ExportHelpers.GetRowValue(s1)
                            SvalHold = ExportHelpers.GetRowValue(s1)
                            If Lbl1 <> "" Then _isDirty = False
                            _groupCount2 = 1
                        Else
                            s1.Row = _dataRow
                            Lbl1 = ExportHelpers.GetRowValue(s1)
                            If Lbl1 <> "" Then
                                ' Example: included rows with values A,A,B,B,B,A give runs of 2, 3
                                ' and 1, so _groupCount2 ends at 3 and j at 3.
                                If Lbl1 = SvalHold Then
                                    NumInSub = NumInSub + 1
                                    If NumInSub > j Then
                                        j = NumInSub
                                    End If
                                Else
                                    NumInSub = 1
                                    _groupCount2 = _groupCount2 + 1
                                End If
                                SvalHold = Lbl1
                            End If
                        End If
                    End If
                End If
            Next _dataRow
            ' The size is the longest run, so every subgroup fits. If no row was included, j stays
            ' 0.
            _chartParams.SubgroupSize = j
        Else
            '  Fixed Subgroup Size
            NumInSub = 0
            _groupCount2 = 1
            ' With a fixed size, the count is the ceiling of included rows over SubgroupSize. For
            ' example, 10 included rows with size 4 give 3 subgroups. With no included rows the
            ' count stays 1.
            For _dataRow = _chartParams.First To _chartParams.Last
                If ConditionChecker.TryAdvance(_dataRow) Then
                    _isRowIncluded = ControlChartHelpers.RowInUse(_dataRow, _chartParams)
                    If _isRowIncluded Then
                        NumInSub = NumInSub + 1
                        If NumInSub > _chartParams.SubgroupSize Then
                            NumInSub = 1
                            _groupCount2 = _groupCount2 + 1
                        End If
                    End If
                End If
            Next _dataRow
        End If
    End Sub
    ''' <summary>
    ''' Fills _gridValues row by row. Blank cells in short subgroups get -1.7E+308, and labels are
    ''' taken from the first source row of each subgroup.
    ''' </summary>
    Private Sub BuildChartRows()
        Dim C1 As ValueModule.ValueType
        Dim L1, L2 As ValueModule.ValueType
        Dim i, j, k As Integer
        Dim Lbl1, SvalHold As Object
        '  This routine pulls the data from the database and stores it
        '  in an object array, which it allocates first.
        '  This routine also loads the labels, if they are present.
        If _chartParams.LabelVar > 0 Then
            _gridValues = New Object(_groupCount2, _chartParams.SubgroupSize + 1) {}
            L1.VarNo = _chartParams.LabelVar
            L1.InternalType = BRAVATRO.Enums._InternalType.Text
        End If
        If _chartParams.PointLabelVar > 0 Then
            ' This replaces any grid allocated just above, so when both label variables are set
            ' the grid has two extra columns. When only the point label is set, column
            ' SubgroupSize+1 stays empty.
            _gridValues = New Object(_groupCount2, _chartParams.SubgroupSize + 2) {}
            L2.VarNo = _chartParams.PointLabelVar
            L2.InternalType = BRAVATRO.Enums._InternalType.Text
        End If
        If _chartParams.LabelVar <= 0 And _chartParams.PointLabelVar <= 0 Then
            _gridValues = New Object(_groupCount2, _chartParams.SubgroupSize) {}
        End If
        C1.VarNo = _chartParams.RespVar
        C1.InternalType = BRAVATRO.Enums._InternalType.Numeric
        Dim s1 As ValueModule.ValueType
        s1.VarNo = _chartParams.SubgroupVar
        s1.InternalType = BRAVATRO.Enums._InternalType.Text
        _isDirty = True
        ' The segment ranges must be saved and cleared before any TrackSegmentRow call, because
        ' that method compares against the saved ranges and fills the cleared ones.
        ResetSegmentHolds()
        _footerLines = 0
        If _chartParams.SubgroupType = 0 Then
            '  Changing Subgroups
            For _dataRow = _chartParams.First To _chartParams.Last
                If ConditionChecker.TryAdvance(_dataRow) Then
                    _isRowIncluded = ControlChartHelpers.RowInUse(_dataRow, _chartParams)
                    If _isRowIncluded Then
                        If _isDirty Then
                            s1.Row = _dataRow
                            C1.Row = _dataRow
                            Lbl1 = ExportHelpers.GetRowValue(s1)
                            SvalHold = ExportHelpers.GetRowValue(s1)
                            ' Nothing is stored until a non-blank subgroup value appears. Until
                            ' then i is 0, and TrackSegmentRow(0) changes no range.
                            If Lbl1 <> "" Then
                                _isDirty = False
                                i = 1
                                j = 1
                                _gridValues(i, j) = ExportHelpers.GetRowValue(C1)
                                TrackSegmentRow(i)
                                If _chartParams.LabelVar > 0 Then
                                    L1.Row = _dataRow
                                    _gridValues(i, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(L1)
                                End If
                                If _chartParams.PointLabelVar > 0 Then
                                    L2.Row = _dataRow
                                    _gridValues(i, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(L2)
                                End If
                            End If
                        Else
                            s1.Row = _dataRow
                            C1.Row = _dataRow
                            Lbl1 = ExportHelpers.GetRowValue(s1)
                            If Lbl1 <> "" Then
                                If Lbl1 = SvalHold Then
                                    j = j + 1
                                    _gridValues(i, j) = ExportHelpers.GetRowValue(C1)
                                    TrackSegmentRow(i)
                                Else
                                    ' A new subgroup value pads the rest of the current row before
                                    ' moving on. Because SubgroupSize is the longest run, j never
                                    ' exceeds it as long as the same rows are included as in
                                    ' ComputeSubgroupSizes.
                                    If j < _chartParams.SubgroupSize Then
                                        For k = j + 1 To _chartParams.SubgroupSize
                                            _gridValues(i, k) = -1.7E+308
                                        Next k
                                        j = 1
                                        i = i + 1
                                        _gridValues(i, j) = ExportHelpers.GetRowValue(C1)
                                        TrackSegmentRow(i)
                                    Else
                                        j = 1
                                        i = i + 1
                                        _gridValues(i, j) = ExportHelpers.GetRowValue(C1)
                                        TrackSegmentRow(i)
                                    End If
                                    If _chartParams.LabelVar > 0 Then
                                        L1.Row = _dataRow
                                        _gridValues(i, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(L1)
                                    End If
                                    If _chartParams.PointLabelVar > 0 Then
                                        L2.Row = _dataRow
                                        _gridValues(i, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(L2)
                                    End If
                                End If
                                SvalHold = Lbl1
                            Else
                                ' Rows with a blank subgroup value add no data but still count
                                ' toward the current subgroup's segment ranges, as do rows
                                ' rejected by ConditionChecker on the branch below.
                                TrackSegmentRow(i)
                            End If
                        End If
                    End If
                Else
                    TrackSegmentRow(i)
                End If
            Next _dataRow
            ' The last subgroup is padded too when it is short.
            If i > 0 And j < _chartParams.SubgroupSize Then
                For k = j + 1 To _chartParams.SubgroupSize
                    _gridValues(i, k) = -1.7E+308
                Next k
            End If
        Else
            '  Fixed Subgroup Size
            i = 1
            j = 0
            For _dataRow = _chartParams.First To _chartParams.Last
                If ConditionChecker.TryAdvance(_dataRow) Then
                    _isRowIncluded = ControlChartHelpers.RowInUse(_dataRow, _chartParams)
                    If _isRowIncluded Then
                        j = j + 1
                        ' The first included row supplies the labels for subgroup 1. Later
                        ' subgroups take theirs from the row that opens them, below.
                        If i = 1 And j = 1 Then
                            If _chartParams.LabelVar > 0 Then
                                L1.Row = _dataRow
                                _gridValues(i, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(L1)
                            End If
                            If _chartParams.PointLabelVar > 0 Then
                                L2.Row = _dataRow
                                _gridValues(i, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(L2)
                            End If
                        End If
                        ' Wraps to a new grid row once SubgroupSize values are placed. For
                        ' example, with size 4 the fifth included row opens subgroup 2 at column
                        ' 1.
                        If j > _chartParams.SubgroupSize Then
                            i = i + 1
                            j = 1
                            If _chartParams.LabelVar > 0 Then
                                L1.Row = _dataRow
                                _gridValues(i, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(L1)
                            End If
                            If _chartParams.PointLabelVar > 0 Then
                                L2.Row = _dataRow
                                _gridValues(i, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(L2)
                            End If
                        End If
                        C1.Row = _dataRow
                        _gridValues(i, j) = ExportHelpers.GetRowValue(C1)
                        TrackSegmentRow(i)
                    End If
                Else
                    TrackSegmentRow(i)
                End If
            Next _dataRow
            ' Pads the last short subgroup. Once the loop has finished, _dataRow has stepped one
            ' past Last, so these calls only extend a segment whose saved range reaches that row.
            ' With no included rows, all of row 1 is padded.
            If j < _chartParams.SubgroupSize Then
                For k = j + 1 To _chartParams.SubgroupSize
                    _gridValues(i, k) = -1.7E+308
                    TrackSegmentRow(i)
                Next k
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies each segment's current source-row range into the Hold arrays for both CalcRows and
    ''' ChartRows. It then reallocates rFirst and RLast so their elements start at zero.
    ''' </summary>
    Private Sub ResetSegmentHolds()
        '  This routine sets up the segment arrays
        Dim i As Integer
        '  Allocate the Segment Arrays
        ReDim _chartParams.CalcRows.rFirstHold(_chartParams.CalcRows.NumSegments)
        ReDim _chartParams.CalcRows.RLastHold(_chartParams.CalcRows.NumSegments)
        For i = 1 To _chartParams.CalcRows.NumSegments
            _chartParams.CalcRows.rFirstHold(i) = _chartParams.CalcRows.rFirst(i)
            _chartParams.CalcRows.RLastHold(i) = _chartParams.CalcRows.RLast(i)
        Next i
        '  Allocate the Segment Arrays
        ReDim _chartParams.ChartRows.rFirstHold(_chartParams.ChartRows.NumSegments)
        ReDim _chartParams.ChartRows.RLastHold(_chartParams.ChartRows.NumSegments)
        For i = 1 To _chartParams.ChartRows.NumSegments
            _chartParams.ChartRows.rFirstHold(i) = _chartParams.ChartRows.rFirst(i)
            _chartParams.ChartRows.RLastHold(i) = _chartParams.ChartRows.RLast(i)
        Next i
        ' A zero rFirst is how TrackSegmentRow tells that a segment has not yet received a
        ' subgroup index. A zero RLast lets any positive index replace it.
        ReDim _chartParams.CalcRows.rFirst(_chartParams.CalcRows.NumSegments)
        ReDim _chartParams.CalcRows.RLast(_chartParams.CalcRows.NumSegments)
        ReDim _chartParams.ChartRows.rFirst(_chartParams.ChartRows.NumSegments)
        ReDim _chartParams.ChartRows.RLast(_chartParams.ChartRows.NumSegments)
    End Sub
    ''' <summary>
    ''' Converts source-row segment ranges into subgroup ranges. When the current row _dataRow lies
    ''' inside a segment's saved source range, subgroup j extends that segment. rFirst takes the
    ''' first j seen and RLast the largest. For example, if source rows 1-10 form subgroups 1-2, the
    ''' segment becomes 1-2.
    ''' </summary>
    Private Sub TrackSegmentRow(ByVal j As Integer)
        Dim i As Integer
        ' Calculation and chart segments are mapped separately with the same rule, so one source
        ' row can extend a segment in each set.
        For i = 1 To _chartParams.CalcRows.NumSegments
            If _dataRow >= _chartParams.CalcRows.rFirstHold(i) And _dataRow <= _chartParams.CalcRows.RLastHold(i) Then
                ' Callers pass subgroup indexes that never go down, so the first index recorded is
                ' also the smallest. A call with 0 leaves rFirst at 0 and never raises RLast.
                If _chartParams.CalcRows.rFirst(i) = 0 Then _chartParams.CalcRows.rFirst(i) = j
                If j > _chartParams.CalcRows.RLast(i) Then _chartParams.CalcRows.RLast(i) = j
            End If
        Next i
        For i = 1 To _chartParams.ChartRows.NumSegments
            If _dataRow >= _chartParams.ChartRows.rFirstHold(i) And _dataRow <= _chartParams.ChartRows.RLastHold(i) Then
                If _chartParams.ChartRows.rFirst(i) = 0 Then _chartParams.ChartRows.rFirst(i) = j
                If j > _chartParams.ChartRows.RLast(i) Then _chartParams.ChartRows.RLast(i) = j
            End If
        Next i
    End Sub
#End Region
End Class
End Namespace

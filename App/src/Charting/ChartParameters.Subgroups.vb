' Groups the chart's data rows into subgroups for the R Chart and copies the response values into
' CellGrid, one grid row per subgroup. Subgroups come either from runs of equal values in a
' subgroup variable (SubgroupType 0) or from fixed-size blocks of consecutive in-use rows.
' CalculateSubgroupSizes must run first, because FillResultGrid sizes CellGrid from the GroupCount
' and SubgroupSize it leaves behind. FillResultGrid then calls BackupSegmentRows once and
' UpdateSegmentRanges for each row, which rewrites every segment's row range as a range of
' subgroup numbers. The shared field CurrentRow carries the row being processed into
' UpdateSegmentRanges.
Option Strict Off
Option Explicit On

Imports BRAVATRO

Namespace Charting
Partial Friend NotInheritable Class ChartParameters

    ''' <summary>
    ''' Both modes only count rows that pass ConditionChecker.TryAdvance and RowInUse, the same
    ''' tests FillResultGrid applies, so the grid dimensions match the rows it later stores.
    ''' </summary>
    Private Sub CalculateSubgroupSizes()
        'Counts number of rows for the R Chart output.  Also examines
        '  the data to determine what subgroup size was actually found.
        Dim cur As ValueModule.ValueType
        Dim p As Integer
        Dim SubgrSize As Integer
        Dim Subgr As Object
        Dim HoldSubgr As Object

        ' cur is reused for every row, and only its Row changes inside the loop.
        cur.VarNo = _chartParams.SubgroupVar
        cur.InternalType = Enums._InternalType.Text

        ' IsCentered stays True until a nonblank subgroup value is found, so the first rows with
        ' blank values keep restarting the count.
        IsCentered = True

        ' With SubgroupType 0, the subgroup size is measured from the data and not taken from the
        ' settings.
        If _chartParams.SubgroupType = 0 Then
            _chartParams.SubgroupSize = 0

            For CurrentRow = _chartParams.First To _chartParams.Last
                If ConditionChecker.TryAdvance(CurrentRow) Then
                    IsAutoScale = ControlChartHelpers.RowInUse(CurrentRow, _chartParams)
                    If IsAutoScale Then
                        If IsCentered Then
                            p = 1
                            SubgrSize = 1
                            cur.Row = CurrentRow
                            Subgr = ExportHelpers.GetRowValue(cur)
                            HoldSubgr = ExportHelpers.GetRowValue(cur)
                            If Subgr <> "" Then
                                IsCentered = False
                            End If
                            GroupCount = 1
                        Else
                            cur.Row = CurrentRow
                            Subgr = ExportHelpers.GetRowValue(cur)
                            If Subgr <> "" Then
                                ' Only adjacent equal values share a subgroup. For values
                                ' A,A,B,B,B,A the runs are 2, 3 and 1, giving SubgroupSize 3 and
                                ' GroupCount 3, because the second A starts a new group.
                                If Subgr = HoldSubgr Then
                                    p = p + 1
                                    If p > SubgrSize Then
                                        SubgrSize = p
                                    End If
                                Else
                                    p = 1
                                    GroupCount = GroupCount + 1
                                End If
                                HoldSubgr = Subgr
                            End If
                        End If
                    End If
                End If
            Next CurrentRow

            ' SubgrSize is the longest run seen. It stays 0 if no row qualified, and is 1 if every
            ' qualifying value was blank.
            _chartParams.SubgroupSize = SubgrSize
        Else
            'Calculate the number of subgroups for breaks
            p = 0
            ' GroupCount starts at 1, so zero in-use rows still yields one group. With 7 rows and
            ' size 3, p runs 1,2,3,1,2,3,1 and GroupCount ends at 3.
            GroupCount = 1
            For CurrentRow = _chartParams.First To _chartParams.Last
                If ConditionChecker.TryAdvance(CurrentRow) Then
                    IsAutoScale = ControlChartHelpers.RowInUse(CurrentRow, _chartParams)
                    If IsAutoScale Then
                        p = p + 1
                        If p > _chartParams.SubgroupSize Then
                            p = 1
                            GroupCount = GroupCount + 1
                        End If
                    End If
                End If
            Next CurrentRow
        End If

    End Sub
	''' <summary>
	''' Rows of CellGrid are subgroup numbers from 1 to GroupCount, and columns 1 to SubgroupSize
	''' hold response values. Index 0 in each dimension is left unused here.
	''' </summary>
	Private Sub FillResultGrid()

        'Stores data for R Chart.

        Dim cur As ValueModule.ValueType
        Dim y As ValueModule.ValueType
        Dim Subgr As Object
        Dim HoldSubgr As Object
        Dim k As Integer
        Dim CurSubgrNo As Integer
        Dim SubgrRow As Integer
        Dim j As Integer
        Dim z As ValueModule.ValueType
        Dim y2 As ValueModule.ValueType

        ' Column SubgroupSize+1 holds the label variable's value, taken from the first row of each
        ' subgroup.
        If _chartParams.LabelVar > 0 Then
            ReDim CellGrid(GroupCount, _chartParams.SubgroupSize + 1)
            z.VarNo = _chartParams.LabelVar
            z.InternalType = Enums._InternalType.Text
        End If
        ' Column SubgroupSize+2 holds the point label. When both labels are set, this ReDim
        ' replaces the one above, and since nothing has been stored yet, no data is lost.
        If _chartParams.PointLabelVar > 0 Then
            ReDim CellGrid(GroupCount, _chartParams.SubgroupSize + 2)
            y2.VarNo = _chartParams.PointLabelVar
            y2.InternalType = Enums._InternalType.Text
        End If
        If _chartParams.LabelVar <= 0 And _chartParams.PointLabelVar <= 0 Then
            ReDim CellGrid(GroupCount, _chartParams.SubgroupSize)
        End If
        y.VarNo = _chartParams.RespVar
        y.InternalType = Enums._InternalType.Numeric

        cur.VarNo = _chartParams.SubgroupVar
        cur.InternalType = Enums._InternalType.Text

        ' The backup just below must come before the first UpdateSegmentRanges call, because that
        ' method compares against the held row ranges and fills the cleared arrays.
        IsCentered = True

        'Add space for info for each segment
        BackupSegmentRows()

        LegendPosition = 0
        If _chartParams.SubgroupType = 0 Then
            For CurrentRow = _chartParams.First To _chartParams.Last
                If ConditionChecker.TryAdvance(CurrentRow) Then
                    IsAutoScale = ControlChartHelpers.RowInUse(CurrentRow, _chartParams)
                    If IsAutoScale Then
                        If IsCentered Then
                            cur.Row = CurrentRow
                            y.Row = CurrentRow
                            Subgr = ExportHelpers.GetRowValue(cur)
                            HoldSubgr = ExportHelpers.GetRowValue(cur)
                            ' A blank value at the start stores nothing and does not touch segment
                            ' ranges, so grouping begins at the first nonblank value.
                            If Subgr <> "" Then
                                IsCentered = False
                                CurSubgrNo = 1
                                k = 1
                                CellGrid(CurSubgrNo, k) = ExportHelpers.GetRowValue(y)
                                UpdateSegmentRanges(CurSubgrNo)
                                If _chartParams.LabelVar > 0 Then
                                    z.Row = CurrentRow
                                    CellGrid(CurSubgrNo, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(z)
                                End If
                                If _chartParams.PointLabelVar > 0 Then
                                    y2.Row = CurrentRow
                                    CellGrid(CurSubgrNo, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(y2)
                                End If
                            End If
                        Else
                            cur.Row = CurrentRow
                            y.Row = CurrentRow
                            Subgr = ExportHelpers.GetRowValue(cur)
                            If Subgr <> "" Then
                                ' k cannot pass SubgroupSize as long as both passes see the same
                                ' qualifying rows, because SubgroupSize is the longest run found
                                ' by CalculateSubgroupSizes.
                                If Subgr = HoldSubgr Then
                                    k = k + 1
                                    CellGrid(CurSubgrNo, k) = ExportHelpers.GetRowValue(y)
                                    UpdateSegmentRanges(CurSubgrNo)
                                Else
                                    ' Unused slots of the finished subgroup get the filler value.
                                    ' Both branches then start the next subgroup the same way and
                                    ' differ only in this padding.
                                    If k < _chartParams.SubgroupSize Then
                                        For j = k + 1 To _chartParams.SubgroupSize
                                            CellGrid(CurSubgrNo, j) = -1.7E+308
                                        Next j
                                        'Create New Subgroup
                                        k = 1
                                        CurSubgrNo = CurSubgrNo + 1
                                        CellGrid(CurSubgrNo, k) = ExportHelpers.GetRowValue(y)
                                        UpdateSegmentRanges(CurSubgrNo)
                                    Else
                                        'Create New Subgroup
                                        k = 1
                                        CurSubgrNo = CurSubgrNo + 1
                                        CellGrid(CurSubgrNo, k) = ExportHelpers.GetRowValue(y)
                                        UpdateSegmentRanges(CurSubgrNo)
                                    End If
                                    ' Label columns take their values from the row that opens the
                                    ' subgroup.
                                    If _chartParams.LabelVar > 0 Then
                                        z.Row = CurrentRow
                                        CellGrid(CurSubgrNo, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(z)
                                    End If
                                    If _chartParams.PointLabelVar > 0 Then
                                        y2.Row = CurrentRow
                                        CellGrid(CurSubgrNo, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(y2)
                                    End If
                                End If

                                HoldSubgr = Subgr
                            Else
                                ' A blank-valued row adds no value but still counts toward the
                                ' current subgroup's segment range.
                                UpdateSegmentRanges(CurSubgrNo)
                            End If
                        End If
                    End If
                Else
                    ' Rows rejected by TryAdvance are attributed to the current subgroup. Before
                    ' the first subgroup exists, CurSubgrNo is 0, and UpdateSegmentRanges then
                    ' changes nothing.
                    UpdateSegmentRanges(CurSubgrNo)
                End If
            Next CurrentRow
            ' Pads the last subgroup. For example, A(5),A(7),B(3) with SubgroupSize 2 gives row 1
            ' = 5,7 and row 2 = 3 followed by the filler.
            If CurSubgrNo > 0 And k < _chartParams.SubgroupSize Then
                'Add missing values to the last subgroup.
                For j = k + 1 To _chartParams.SubgroupSize
                    CellGrid(CurSubgrNo, j) = -1.7E+308
                Next j
            End If
        Else
            ' In fixed-size mode, subgroup 1 is open from the start, so labels come from the very
            ' first in-use row.
            CurSubgrNo = 1
            SubgrRow = 0
            For CurrentRow = _chartParams.First To _chartParams.Last
                If ConditionChecker.TryAdvance(CurrentRow) Then
                    IsAutoScale = ControlChartHelpers.RowInUse(CurrentRow, _chartParams)
                    If IsAutoScale Then
                        SubgrRow = SubgrRow + 1

                        If CurSubgrNo = 1 And SubgrRow = 1 Then
                            If _chartParams.LabelVar > 0 Then
                                z.Row = CurrentRow
                                CellGrid(CurSubgrNo, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(z)
                            End If
                            If _chartParams.PointLabelVar > 0 Then
                                y2.Row = CurrentRow
                                CellGrid(CurSubgrNo, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(y2)
                            End If
                        End If

                        ' With size 3, the fourth in-use row makes SubgrRow 4, which opens
                        ' subgroup 2 and resets the slot to 1.
                        If SubgrRow > _chartParams.SubgroupSize Then
                            'Create New Subgroup
                            CurSubgrNo = CurSubgrNo + 1
                            SubgrRow = 1
                            If _chartParams.LabelVar > 0 Then
                                z.Row = CurrentRow
                                CellGrid(CurSubgrNo, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(z)
                            End If
                            If _chartParams.PointLabelVar > 0 Then
                                y2.Row = CurrentRow
                                CellGrid(CurSubgrNo, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(y2)
                            End If
                        End If

                        y.Row = CurrentRow
                        CellGrid(CurSubgrNo, SubgrRow) = ExportHelpers.GetRowValue(y)
                        UpdateSegmentRanges(CurSubgrNo)
                    End If
                Else
                    UpdateSegmentRanges(CurSubgrNo)
                End If
            Next CurrentRow
            ' Fills the remaining slots of the last block. With zero in-use rows, all of row 1 is
            ' filled.
            If SubgrRow < _chartParams.SubgroupSize Then
                'Add missing values to subgroup values.
                For j = SubgrRow + 1 To _chartParams.SubgroupSize
                    CellGrid(CurSubgrNo, j) = -1.7E+308
                    UpdateSegmentRanges(CurSubgrNo)
                Next j
            End If
        End If
    End Sub
	''' <summary>
	''' Saves each segment's first and last source row into the Hold arrays, then empties rFirst and
	''' RLast so that UpdateSegmentRanges can refill them with subgroup numbers. Calling it a second
	''' time would back up subgroup numbers instead of row numbers.
	''' </summary>
	Private Sub BackupSegmentRows()
		Dim i As Integer
		' ReDim without Preserve gives a zero-filled array. Only indices 1 to NumSegments are
		' used.
		ReDim _chartParams.CalcRows.rFirstHold(_chartParams.CalcRows.NumSegments)
		ReDim _chartParams.CalcRows.RLastHold(_chartParams.CalcRows.NumSegments)
		For i = 1 To _chartParams.CalcRows.NumSegments
			_chartParams.CalcRows.rFirstHold(i) = _chartParams.CalcRows.rFirst(i)
			_chartParams.CalcRows.RLastHold(i) = _chartParams.CalcRows.RLast(i)
		Next i
		ReDim _chartParams.ChartRows.rFirstHold(_chartParams.ChartRows.NumSegments)
		ReDim _chartParams.ChartRows.RLastHold(_chartParams.ChartRows.NumSegments)
		For i = 1 To _chartParams.ChartRows.NumSegments
			_chartParams.ChartRows.rFirstHold(i) = _chartParams.ChartRows.rFirst(i)
			_chartParams.ChartRows.RLastHold(i) = _chartParams.ChartRows.RLast(i)
		Next i
		' These zeroed arrays are what UpdateSegmentRanges reads as "not yet assigned".
		ReDim _chartParams.CalcRows.rFirst(_chartParams.CalcRows.NumSegments)
		ReDim _chartParams.CalcRows.RLast(_chartParams.CalcRows.NumSegments)
		ReDim _chartParams.ChartRows.rFirst(_chartParams.ChartRows.NumSegments)
		ReDim _chartParams.ChartRows.RLast(_chartParams.ChartRows.NumSegments)
	End Sub
	''' <summary>
	''' For every segment whose held source-row range contains CurrentRow, this widens that
	''' segment's new range to include groupRow. Because subgroup numbers only rise during a fill,
	''' the first nonzero value is the smallest.
	''' </summary>
	Private Sub UpdateSegmentRanges(ByVal groupRow As Integer)
		Dim i As Integer
		For i = 1 To _chartParams.CalcRows.NumSegments
			' For example, a segment held as rows 10 to 20, whose rows fall into subgroups 4 to 7,
			' ends with rFirst 4 and RLast 7.
			If CurrentRow >= _chartParams.CalcRows.rFirstHold(i) And CurrentRow <= _chartParams.CalcRows.RLastHold(i) Then
				' Zero means no subgroup has been assigned yet, so the first nonzero groupRow becomes the
				' start of the range. This depends on BackupSegmentRows having cleared the arrays.
				If _chartParams.CalcRows.rFirst(i) = 0 Then _chartParams.CalcRows.rFirst(i) = groupRow
				' Keeps the largest subgroup number seen. A groupRow of 0 never raises RLast.
				If groupRow > _chartParams.CalcRows.RLast(i) Then _chartParams.CalcRows.RLast(i) = groupRow
			End If
		Next i
		' ChartRows segments are remapped in the same way, independently of CalcRows, so the two
		' sets may cover different rows.
		For i = 1 To _chartParams.ChartRows.NumSegments
			If CurrentRow >= _chartParams.ChartRows.rFirstHold(i) And CurrentRow <= _chartParams.ChartRows.RLastHold(i) Then
				If _chartParams.ChartRows.rFirst(i) = 0 Then _chartParams.ChartRows.rFirst(i) = groupRow
				If groupRow > _chartParams.ChartRows.RLast(i) Then _chartParams.ChartRows.RLast(i) = groupRow
			End If
		Next i
	End Sub
End Class
End Namespace

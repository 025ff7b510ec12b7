Namespace Charting
Partial Friend NotInheritable Class ControlChartCalculator

	Private Grid As Object(,)

#Region " CalculateSubgroupSizes "
    ''' <summary>
    ''' This must run before FillOutputTable. Sample and SubgroupSize set here size the Grid, and a
    ''' count smaller than the fill needs gives an index out of range.
    ''' </summary>
    Private Sub CalculateSubgroupSizes()
        Dim Size, MaxSize As Integer
        Dim Value As Object
        Dim SubgroupValue As Object
        Dim OneToDo1 As ValueModule.ValueType 'Holds the subgroup column

        'Declare the variables
        OneToDo1.VarNo = _chartParams.SubgroupVar
        OneToDo1.InternalType = BRAVATRO.Enums._InternalType.Text ' text

        'Check for the presence of a subgroup variable
        IsEnabled = True

        ' Subgroups are runs of consecutive rows with the same value, so a value that appears
        ' again later starts a new subgroup. Blank values are skipped and do not break a run.
        ' Example: A, A, B, A, A, A gives runs of 2, 1 and 3, so Sample is 3 and SubgroupSize is
        ' 3.
        If _chartParams.SubgroupType = 0 Then 'Group variable exists
            'First find the sizes of the groups
            _chartParams.SubgroupSize = 0
            For Row = _chartParams.First To _chartParams.Last 'Loop through all rows
                If ConditionChecker.TryAdvance(Row) Then 'Row is in range of interest
                    IsVisible = ControlChartHelpers.RowInUse(Row, _chartParams)
                    If IsVisible Then 'Row meets user exclusion requirements
                        If IsEnabled Then
                            Size = 1
                            MaxSize = 1
                            OneToDo1.Row = Row
                            Value = ExportHelpers.GetRowValue(OneToDo1)
                            SubgroupValue = ExportHelpers.GetRowValue(OneToDo1)
                            'Set a flag so we don't do this again once the first subgroup is found
                            If Value <> "" Then IsEnabled = False
                            Sample = 1
                        Else
                            OneToDo1.Row = Row
                            Value = ExportHelpers.GetRowValue(OneToDo1)
                            If Value <> "" Then
                                If Value = SubgroupValue Then
                                    'Increment the subgroup size
                                    Size = Size + 1
                                    'Keep the size of the biggest subgroup found
                                    If Size > MaxSize Then MaxSize = Size
                                Else
                                    'Start a new subgroup
                                    Size = 1
                                    Sample = Sample + 1
                                End If
                                'Save the subgroup value
                                SubgroupValue = Value
                            End If
                        End If
                    End If
                End If
            Next 'Next row
            ' The longest run becomes the width of the Grid and the size that shorter subgroups
            ' are padded to.
            _chartParams.SubgroupSize = MaxSize
        Else
            Size = 0
            ' Sample starts at 1 and grows each time a row overflows the fixed size. Example: 12
            ' included rows with size 5 start groups at rows 1, 6 and 11, so Sample is 3.
            Sample = 1
            For Row = _chartParams.First To _chartParams.Last 'Loop through all rows
                If ConditionChecker.TryAdvance(Row) Then 'Row is in range of interest
                    IsVisible = ControlChartHelpers.RowInUse(Row, _chartParams)
                    If IsVisible Then 'Row meets user exclusion requirements
                        Size = Size + 1
                        If Size > _chartParams.SubgroupSize Then
                            Size = 1
                            Sample = Sample + 1 'counts groups
                        End If
                    End If
                End If
            Next 'Next row
        End If
	End Sub
#End Region

#Region " FillOutputTable "
  Private Sub FillOutputTable()
		Dim SubgroupValue As Object
		Dim Resp As ValueModule.ValueType 'Holds the response column
		Dim CurrentGroup, CurrentSize, Lp As Integer
		Dim Label As ValueModule.ValueType 'Holds the label column
		Dim PointLabel As ValueModule.ValueType 'Holds the point label column
		Dim LastSubgroupValue As Object
		Dim Subgroup As ValueModule.ValueType 'Holds the subgroup index column

		'Size up the data array
		If _chartParams.LabelVar > 0 Then
			' Column SubgroupSize + 1 holds the group label and SubgroupSize + 2 the point label.
			' Row 0 and column 0 are not used.
			ReDim Grid(Sample, _chartParams.SubgroupSize + 1)
			Label.VarNo = _chartParams.LabelVar
			Label.InternalType = BRAVATRO.Enums._InternalType.Text
		End If
		If _chartParams.PointLabelVar > 0 Then
			' When both labels exist, this wider ReDim replaces the one above and still leaves
			' room for the label column.
			ReDim Grid(Sample, _chartParams.SubgroupSize + 2)
			PointLabel.VarNo = _chartParams.PointLabelVar
			PointLabel.InternalType = BRAVATRO.Enums._InternalType.Text
		End If
		If _chartParams.LabelVar <= 0 And _chartParams.PointLabelVar <= 0 Then ReDim Grid(Sample, _chartParams.SubgroupSize)

		Resp.VarNo = _chartParams.RespVar
		Resp.InternalType = BRAVATRO.Enums._InternalType.Numeric 'numeric
		Subgroup.VarNo = _chartParams.SubgroupVar
		Subgroup.InternalType = BRAVATRO.Enums._InternalType.Text 'text

		IsEnabled = True

		ResetRowSegments()

		'Fill in the data array
		TotalRows = 0
		If _chartParams.SubgroupType = 0 Then 'Group variable exists
            For Row = _chartParams.First To _chartParams.Last 'Loop through all rows
                ' Rows outside the range of interest are still recorded against the current group,
                ' but excluded rows are not recorded at all.
                If ConditionChecker.TryAdvance(Row) Then 'Row is in range of interest
                    IsVisible = ControlChartHelpers.RowInUse(Row, _chartParams)
                    If IsVisible Then 'Row meets user exclusion requirements
                        If IsEnabled Then
                            Subgroup.Row = Row
                            Resp.Row = Row
                            'Capture the subgroup value
                            SubgroupValue = ExportHelpers.GetRowValue(Subgroup)
                            LastSubgroupValue = ExportHelpers.GetRowValue(Subgroup)
                            ' Rows before the first non-blank subgroup value store nothing and are
                            ' not recorded in any segment.
                            If SubgroupValue <> "" Then
                                IsEnabled = False
                                'Start the first group
                                CurrentGroup = 1
                                CurrentSize = 1
                                'Put in first value
                                Grid(CurrentGroup, CurrentSize) = ExportHelpers.GetRowValue(Resp)
                                RecordRowSegment(CurrentGroup)
                                If _chartParams.LabelVar > 0 Then 'A label variable exists
                                    Label.Row = Row
                                    Grid(CurrentGroup, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(Label)
                                End If
                                If _chartParams.PointLabelVar > 0 Then 'A point label variable exists
                                    PointLabel.Row = Row
                                    Grid(CurrentGroup, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabel)
                                End If
                            End If
                        Else
                            Subgroup.Row = Row
                            Resp.Row = Row
                            SubgroupValue = ExportHelpers.GetRowValue(Subgroup)
                            If SubgroupValue <> "" Then
                                If SubgroupValue = LastSubgroupValue Then
                                    CurrentSize = CurrentSize + 1
                                    Grid(CurrentGroup, CurrentSize) = ExportHelpers.GetRowValue(Resp)
                                    RecordRowSegment(CurrentGroup)
                                Else
                                    ' if the group isn't full, fill it with missing value
                                    'indicators
                                    If CurrentSize < _chartParams.SubgroupSize Then
                                        For Lp = CurrentSize + 1 To _chartParams.SubgroupSize
                                            Grid(CurrentGroup, Lp) = -1.7E+308
                                        Next Lp
                                        'Increment the number of subgroups
                                        CurrentSize = 1
                                        CurrentGroup = CurrentGroup + 1
                                        Grid(CurrentGroup, CurrentSize) = ExportHelpers.GetRowValue(Resp)
                                        RecordRowSegment(CurrentGroup)
                                    Else
                                        'Start the subgroup size
                                        CurrentSize = 1
                                        'Increment group counter
                                        CurrentGroup = CurrentGroup + 1
                                        'Put in first value
                                        Grid(CurrentGroup, CurrentSize) = ExportHelpers.GetRowValue(Resp)
                                        RecordRowSegment(CurrentGroup)
                                    End If
                                    ' Labels come from the row that opens the group.
                                    If _chartParams.LabelVar > 0 Then 'A label variable exists
                                        Label.Row = Row
                                        Grid(CurrentGroup, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(Label)
                                    End If
                                    If _chartParams.PointLabelVar > 0 Then 'A point label variable exists
                                        PointLabel.Row = Row
                                        Grid(CurrentGroup, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabel)
                                    End If
                                End If
                                'Save the subgroup name
                                LastSubgroupValue = SubgroupValue
                            Else
                                ' A row with a blank subgroup value is counted in the current
                                ' group's segments but stores no value.
                                RecordRowSegment(CurrentGroup)
                            End If
                        End If
                    End If 'Test for inclusion
                Else
                    'Data row is not in range
                    RecordRowSegment(CurrentGroup)
                End If 'Test for within range over all
            Next 'Next row
            ' if the last group isn't full, fill it with missing value indicators
            If CurrentSize < _chartParams.SubgroupSize Then
                For Lp = CurrentSize + 1 To _chartParams.SubgroupSize
                    Grid(CurrentGroup, Lp) = -1.7E+308
                Next Lp
            End If
        Else
            'No subgroup variable
            CurrentGroup = 1
            CurrentSize = 0
            For Row = _chartParams.First To _chartParams.Last 'Loop through all rows
                If ConditionChecker.TryAdvance(Row) Then 'Row is in range of interest
                    IsVisible = ControlChartHelpers.RowInUse(Row, _chartParams)
                    If IsVisible Then 'Row meets user exclusion requirements
                        CurrentSize = CurrentSize + 1
                        'First time through
                        If CurrentGroup = 1 And CurrentSize = 1 Then
                            If _chartParams.LabelVar > 0 Then 'A label variable exists
                                Label.Row = Row
                                Grid(CurrentGroup, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(Label)
                            End If
                            If _chartParams.PointLabelVar > 0 Then 'A point label variable exists
                                PointLabel.Row = Row
                                Grid(CurrentGroup, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabel)
                            End If
                        End If
                        ' The first row past SubgroupSize opens the next group and supplies its
                        ' labels.
                        If CurrentSize > _chartParams.SubgroupSize Then
                            'Increment counters
                            CurrentGroup = CurrentGroup + 1
                            CurrentSize = 1
                            If _chartParams.LabelVar > 0 Then 'A label variable exists
                                Label.Row = Row
                                Grid(CurrentGroup, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(Label)
                            End If
                            If _chartParams.PointLabelVar > 0 Then 'A point label variable exists
                                PointLabel.Row = Row
                                Grid(CurrentGroup, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabel)
                            End If
                        End If
                        Resp.Row = Row
                        Grid(CurrentGroup, CurrentSize) = ExportHelpers.GetRowValue(Resp)
                        RecordRowSegment(CurrentGroup)
                    End If
                Else
                    RecordRowSegment(CurrentGroup)
                End If
            Next
            'Fill in last one(s)
            If CurrentSize < _chartParams.SubgroupSize Then
                ' Only the final group can be short here. Its empty cells get the marker, and each
                ' one is also recorded against the last group.
                For Lp = CurrentSize + 1 To _chartParams.SubgroupSize
                    Grid(CurrentGroup, Lp) = -1.7E+308
                    RecordRowSegment(CurrentGroup)
                Next Lp
            End If
        End If
	End Sub
#End Region

#Region " ResetRowSegments "
    ''' <summary>
    ''' Copies each segment's row range into the hold arrays, then clears rFirst and RLast so
    ''' RecordRowSegment can refill them with group numbers. The copy must come before the ReDim,
    ''' because ReDim without Preserve discards the old contents. After a fill, rFirst and RLast
    ''' hold group numbers, so a second call would copy those into the hold arrays as if they were
    ''' row numbers.
    ''' </summary>
    Private Sub ResetRowSegments()
        '- Used As a temporary holding location
		ReDim _chartParams.CalcRows.rFirstHold(_chartParams.CalcRows.NumSegments)
		ReDim _chartParams.CalcRows.RLastHold(_chartParams.CalcRows.NumSegments)
        For K As Integer = 1 To _chartParams.CalcRows.NumSegments
            _chartParams.CalcRows.rFirstHold(K) = _chartParams.CalcRows.rFirst(K)
            _chartParams.CalcRows.RLastHold(K) = _chartParams.CalcRows.RLast(K)
        Next K
		ReDim _chartParams.ChartRows.rFirstHold(_chartParams.ChartRows.NumSegments)
		ReDim _chartParams.ChartRows.RLastHold(_chartParams.ChartRows.NumSegments)
        For K As Integer = 1 To _chartParams.ChartRows.NumSegments
            _chartParams.ChartRows.rFirstHold(K) = _chartParams.ChartRows.rFirst(K)
            _chartParams.ChartRows.RLastHold(K) = _chartParams.ChartRows.RLast(K)
        Next K
		ReDim _chartParams.CalcRows.rFirst(_chartParams.CalcRows.NumSegments)
		ReDim _chartParams.CalcRows.RLast(_chartParams.CalcRows.NumSegments)
		ReDim _chartParams.ChartRows.rFirst(_chartParams.ChartRows.NumSegments)
		ReDim _chartParams.ChartRows.RLast(_chartParams.ChartRows.NumSegments)
	End Sub
#End Region

#Region " RecordRowSegment "
	''' <summary>
	''' Maps the current Row onto group numbers. For every segment whose held row range contains
	''' Row, rFirst keeps the first group seen and RLast the highest. Example: a segment of rows 10
	''' to 25, with subgroups of 5 starting at row 1 and every row included, becomes groups 2 to 5.
	''' </summary>
	Private Sub RecordRowSegment(GroupNumber As Integer) 'GroupNumber=physical filling counter
		For I As Integer = 1 To _chartParams.CalcRows.NumSegments
            If Row >= _chartParams.CalcRows.rFirstHold(I) And Row <= _chartParams.CalcRows.RLastHold(I) Then
                ' Zero means the start is not yet set, so a call with group 0 leaves the segment
                ' open for the next group.
                If _chartParams.CalcRows.rFirst(I) = 0 Then _chartParams.CalcRows.rFirst(I) = GroupNumber
                If GroupNumber > _chartParams.CalcRows.RLast(I) Then _chartParams.CalcRows.RLast(I) = GroupNumber
            End If
        Next I
		For K As Integer = 1 To _chartParams.ChartRows.NumSegments
            If Row >= _chartParams.ChartRows.rFirstHold(K) And Row <= _chartParams.ChartRows.RLastHold(K) Then
                If _chartParams.ChartRows.rFirst(K) = 0 Then _chartParams.ChartRows.rFirst(K) = GroupNumber
                If GroupNumber > _chartParams.ChartRows.RLast(K) Then _chartParams.ChartRows.RLast(K) = GroupNumber
            End If
        Next K
	End Sub
#End Region

End Class
End Namespace

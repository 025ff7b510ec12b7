' Groups the response values of the chosen data rows into subgroups for a control chart and maps
' the chart's row segments onto those subgroups. ComputeSubgroupSizes must run first: it sets
' Reserved, the subgroup count, and in variable mode also _parameters.SubgroupSize, and
' FillSubgroupTable uses both to size GridCells. FillSubgroupTable then walks the same rows again
' under the same filters and writes one subgroup per GridCells row. It calls BackupSegmentRows
' before that walk and RecordRowSegment during it. The methods share the class fields Repeats,
' IsLocked, IsVisible and Reserved, and RecordRowSegment reads Repeats, so it must be called while
' Repeats is the row just handled.
Imports BRAVATRO.Enums
Namespace Charting
Partial Friend NotInheritable Class ControlChartBuilder



''' <summary>
''' Counts subgroups into Reserved. When SubgroupType is 0, a subgroup is a run of consecutive used
''' rows that share the same subgroup-variable text, and the longest run becomes SubgroupSize. Blank
''' values are skipped without ending a run, and a value that comes back after a different one
''' starts a new subgroup. Example: values A, A, B, A give Reserved 3 and SubgroupSize 2.
''' </summary>
Private Sub ComputeSubgroupSizes()
    Dim SubN As Integer
    Dim X As Object
    Dim MaxN As Integer
    Dim I As Object
    Dim SubVars(0) As ValueModule.ValueType
    SubVars(0).VarNo = _parameters.SubgroupVar
    SubVars(0).InternalType = _InternalType.Text
    ' While IsLocked is True, no non-blank subgroup value has been seen yet.
    IsLocked = True
    If _parameters.SubgroupType = 0 Then
        _parameters.SubgroupSize = 0
        For Repeats = _parameters.First To _parameters.Last
            If ConditionChecker.TryAdvance(Repeats) Then
                IsVisible = ControlChartHelpers.RowInUse(Repeats, _parameters)
                If IsVisible Then
                    ' Each used row re-initialises the counters until a non-blank value appears.
                    ' So leading blank rows leave Reserved at 1 and MaxN at 1, and a column of
                    ' only blanks gives SubgroupSize 1.
                    If IsLocked Then
                        SubN = 1
                        MaxN = 1
                        SubVars(0).Row = Repeats
                        X = ExportHelpers.GetRowValue(SubVars(0))
                        I = ExportHelpers.GetRowValue(SubVars(0))
                        If X <> "" Then
                            IsLocked = False
                        End If
                        Reserved = 1
                    Else
                        ' Get the next value
                        SubVars(0).Row = Repeats
                        X = ExportHelpers.GetRowValue(SubVars(0))
                        If X <> "" Then
                            If X = I Then
                                SubN = SubN + 1
                                If SubN > MaxN Then
                                    MaxN = SubN
                                End If
                            Else
                                SubN = 1
                                Reserved = Reserved + 1
                            End If
                            I = X
                        End If
                    End If
                End If
            End If
        Next Repeats
        ' If no row was used, MaxN keeps its default of 0.
        _parameters.SubgroupSize = MaxN
    Else
        'Constant subgroup sizes
        SubN = 0
        ' SubN counts rows in the current subgroup, and a row that pushes it past SubgroupSize
        ' opens a new subgroup. Example: 7 used rows with size 3 give Reserved 3 (rows 1-3, 4-6
        ' and 7). Reserved starts at 1 even when no row is used.
        Reserved = 1
        For Repeats = _parameters.First To _parameters.Last
            If ConditionChecker.TryAdvance(Repeats) Then
                IsVisible = ControlChartHelpers.RowInUse(Repeats, _parameters)
                If IsVisible Then
                    SubN = SubN + 1
                    If SubN > _parameters.SubgroupSize Then
                        SubN = 1
                        Reserved = Reserved + 1
                    End If
                End If
            End If
        Next Repeats
    End If

End Sub

''' <summary>
''' Fills GridCells with one subgroup per row, putting response values in columns 1 to SubgroupSize.
''' It uses the same row filters and grouping rules as ComputeSubgroupSizes, so the row count stays
''' within Reserved. Extra columns hold text from the first row of each subgroup: SubgroupSize + 1
''' for LabelVar, + 2 for PointLabelVar and + 3 for PointLabelUpperVar. Slots after a subgroup's
''' last value are set to -1.7E+308.
''' </summary>
Private Sub FillSubgroupTable()
    Dim TempID As Object
    Dim CurrentID As Object
    Dim HoldInputCtr As Integer
    Dim VarCount As Integer
    Dim j As Integer
    Dim LabelVarValue As ValueModule.ValueType
    Dim PointLabelVar As ValueModule.ValueType
    Dim PointLabelUpperVar As ValueModule.ValueType
    'Dimension the input matrices
    If _parameters.LabelVar > 0 Then
        ReDim GridCells(Reserved, _parameters.SubgroupSize + 1)
        LabelVarValue.VarNo = _parameters.LabelVar
        LabelVarValue.InternalType = _InternalType.Text
    End If
    If _parameters.PointLabelVar > 0 Or _parameters.PointLabelUpperVar > 0 Then
        ' When both a label and a point label are set, this ReDim replaces the earlier one and
        ' widens the table to SubgroupSize + 3 columns. Nothing has been written yet, so no data
        ' is lost.
        ReDim GridCells(Reserved, _parameters.SubgroupSize + 3)
        If _parameters.PointLabelVar > 0 Then
            PointLabelVar.VarNo = _parameters.PointLabelVar
            PointLabelVar.InternalType = _InternalType.Text
        End If
        If _parameters.PointLabelUpperVar > 0 Then
            PointLabelUpperVar.VarNo = _parameters.PointLabelUpperVar
            PointLabelUpperVar.InternalType = _InternalType.Text
        End If
    End If
    If _parameters.LabelVar <= 0 And _parameters.PointLabelVar <= 0 And _parameters.PointLabelUpperVar <= 0 Then
        ' Without any label variable the table holds only the response columns. Index 0 in either
        ' dimension is never written here.
        ReDim GridCells(Reserved, _parameters.SubgroupSize)
    End If
    Dim ResponseVar As New ValueModule.ValueType
    ResponseVar.VarNo = _parameters.RespVar
    ResponseVar.InternalType = _InternalType.Numeric

    Dim XTemp As New ValueModule.ValueType
    XTemp.VarNo = _parameters.SubgroupVar
    XTemp.InternalType = _InternalType.Text
    IsLocked = True
    ' Must come before the walk. It saves the data-row bounds of each segment and clears rFirst
    ' and RLast, which RecordRowSegment then refills with GridCells row numbers.
    BackupSegmentRows()
    LegendPosition = 0
    If _parameters.SubgroupType = 0 Then

        For Repeats = _parameters.First To _parameters.Last
            If ConditionChecker.TryAdvance(Repeats) Then
                'Valid row. Determine if it passed the tests
                IsVisible = ControlChartHelpers.RowInUse(Repeats, _parameters)
                ' Rows that pass ConditionChecker but fail RowInUse are not recorded in any
                ' segment.
                If IsVisible Then
                    ' If first time through, initialize
                    If IsLocked Then
                        XTemp.Row = Repeats
                        ResponseVar.Row = Repeats
                        TempID = ExportHelpers.GetRowValue(XTemp)
                        CurrentID = ExportHelpers.GetRowValue(XTemp)
                        ' If the first subgroup value is blank, IsLocked stays set and the next
                        ' used row tries again. Such rows add nothing and are not recorded.
                        If TempID <> "" Then
                            IsLocked = False
                            HoldInputCtr = 1
                            VarCount = 1
                            GridCells(HoldInputCtr, VarCount) = ExportHelpers.GetRowValue(ResponseVar)
                            RecordRowSegment(HoldInputCtr)
                            If _parameters.LabelVar > 0 Then
                                LabelVarValue.Row = Repeats
                                GridCells(HoldInputCtr, _parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(LabelVarValue)
                            End If
                            If _parameters.PointLabelVar > 0 Then
                                PointLabelVar.Row = Repeats
                                GridCells(HoldInputCtr, _parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabelVar)
                            End If
                            If _parameters.PointLabelUpperVar > 0 Then
                                PointLabelUpperVar.Row = Repeats
                                GridCells(HoldInputCtr, _parameters.SubgroupSize + 3) = ExportHelpers.GetRowValue(PointLabelUpperVar)
                            End If
                        End If
                    Else
                        ' Get the next value
                        XTemp.Row = Repeats
                        ResponseVar.Row = Repeats
                        TempID = ExportHelpers.GetRowValue(XTemp)
                        If TempID <> "" Then
                            If TempID = CurrentID Then
                                'Same subgroup, increment subscript and add to QC input 
                                VarCount = VarCount + 1
                                GridCells(HoldInputCtr, VarCount) = ExportHelpers.GetRowValue(ResponseVar)
                                RecordRowSegment(HoldInputCtr)
                            Else
                                'New subgroup
                                'clear the remainder of the row
                                If VarCount < _parameters.SubgroupSize Then
                                    ' Example: with SubgroupSize 4 and a subgroup of 2 values,
                                    ' columns 3 and 4 get -1.7E+308. Both branches then open the
                                    ' next GridCells row the same way.
                                    For j = VarCount + 1 To _parameters.SubgroupSize
                                        GridCells(HoldInputCtr, j) = -1.7E+308
                                    Next j
                                    VarCount = 1
                                    HoldInputCtr = HoldInputCtr + 1
                                    GridCells(HoldInputCtr, VarCount) = ExportHelpers.GetRowValue(ResponseVar)
                                    RecordRowSegment(HoldInputCtr)
                                Else
                                    VarCount = 1
                                    HoldInputCtr = HoldInputCtr + 1
                                    GridCells(HoldInputCtr, VarCount) = ExportHelpers.GetRowValue(ResponseVar)
                                    RecordRowSegment(HoldInputCtr)
                                End If
                                If _parameters.LabelVar > 0 Then
                                    LabelVarValue.Row = Repeats
                                    GridCells(HoldInputCtr, _parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(LabelVarValue)
                                End If
                                If _parameters.PointLabelVar > 0 Then
                                    PointLabelVar.Row = Repeats
                                    GridCells(HoldInputCtr, _parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabelVar)
                                End If
                                If _parameters.PointLabelUpperVar > 0 Then
                                    PointLabelUpperVar.Row = Repeats
                                    GridCells(HoldInputCtr, _parameters.SubgroupSize + 3) = ExportHelpers.GetRowValue(PointLabelUpperVar)
                                End If
                            End If
                            ' CurrentID always holds the last non-blank value, so blank rows
                            ' between two equal values do not split the subgroup.
                            CurrentID = TempID
                        Else
                            ' A blank subgroup value adds no response, but the row still counts
                            ' toward the current subgroup's segment range.
                            RecordRowSegment(HoldInputCtr)
                        End If
                    End If
                End If
            Else
                ' Rows rejected by ConditionChecker are still recorded against the current
                ' GridCells row. Before the first subgroup HoldInputCtr is 0, and an r of 0 leaves
                ' the segment bounds unchanged.
                RecordRowSegment(HoldInputCtr)
            End If
        Next Repeats
        'Clear last partial row
        If VarCount < _parameters.SubgroupSize Then
            For j = VarCount + 1 To _parameters.SubgroupSize
                GridCells(HoldInputCtr, j) = -1.7E+308
            Next j
        End If
    Else
        ' Constant subgroup size

        HoldInputCtr = 1
        ' VarCount counts values in the current GridCells row. Going past SubgroupSize moves to
        ' the next row, which matches the constant-size count in ComputeSubgroupSizes.
        VarCount = 0
        For Repeats = _parameters.First To _parameters.Last
            If ConditionChecker.TryAdvance(Repeats) Then
                IsVisible = ControlChartHelpers.RowInUse(Repeats, _parameters)
                If IsVisible Then
                    VarCount = VarCount + 1
                    'First time
                    If HoldInputCtr = 1 And VarCount = 1 Then
                        If _parameters.LabelVar > 0 Then
                            LabelVarValue.Row = Repeats
                            GridCells(HoldInputCtr, _parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(LabelVarValue)
                        End If
                        If _parameters.PointLabelVar > 0 Then
                            PointLabelVar.Row = Repeats
                            GridCells(HoldInputCtr, _parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabelVar)
                        End If
                        If _parameters.PointLabelUpperVar > 0 Then
                            PointLabelUpperVar.Row = Repeats
                            GridCells(HoldInputCtr, _parameters.SubgroupSize + 3) = ExportHelpers.GetRowValue(PointLabelUpperVar)
                        End If
                    End If
                    If VarCount > _parameters.SubgroupSize Then
                        'New subgroup
                        HoldInputCtr = HoldInputCtr + 1
                        VarCount = 1
                        If _parameters.LabelVar > 0 Then
                            LabelVarValue.Row = Repeats
                            GridCells(HoldInputCtr, _parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(LabelVarValue)
                        End If
                        If _parameters.PointLabelVar > 0 Then
                            PointLabelVar.Row = Repeats
                            GridCells(HoldInputCtr, _parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabelVar)
                        End If
                        If _parameters.PointLabelUpperVar > 0 Then
                            PointLabelUpperVar.Row = Repeats
                            GridCells(HoldInputCtr, _parameters.SubgroupSize + 3) = ExportHelpers.GetRowValue(PointLabelUpperVar)
                        End If
                    End If
                    ' The response is written after any row change, so the first value of a new
                    ' subgroup lands in column 1.
                    ResponseVar.Row = Repeats
                    GridCells(HoldInputCtr, VarCount) = ExportHelpers.GetRowValue(ResponseVar)
                    RecordRowSegment(HoldInputCtr)
                End If
            Else
                RecordRowSegment(HoldInputCtr)
            End If
        Next Repeats
        'Clear last partial row
        If VarCount < _parameters.SubgroupSize Then
            For j = VarCount + 1 To _parameters.SubgroupSize
                GridCells(HoldInputCtr, j) = -1.7E+308
                ' This runs after the loop, once per padded slot, and tests whatever value the For
                ' loop left in Repeats.
                RecordRowSegment(HoldInputCtr)
            Next j
        End If
    End If
End Sub
''' <summary>
''' Copies each segment's first and last data rows (indices 1 to NumSegments, for both CalcRows and
''' ChartRows) into the Hold arrays. It then reallocates rFirst and RLast so every entry starts at
''' 0, which RecordRowSegment reads as not yet set.
''' </summary>
Private Sub BackupSegmentRows()
    ReDim _parameters.CalcRows.rFirstHold(_parameters.CalcRows.NumSegments)
    ReDim _parameters.CalcRows.RLastHold(_parameters.CalcRows.NumSegments)
    For RowsI = 1 To _parameters.CalcRows.NumSegments
        _parameters.CalcRows.rFirstHold(RowsI) = _parameters.CalcRows.rFirst(RowsI)
        _parameters.CalcRows.RLastHold(RowsI) = _parameters.CalcRows.RLast(RowsI)
    Next RowsI
    ReDim _parameters.ChartRows.rFirstHold(_parameters.ChartRows.NumSegments)
    ReDim _parameters.ChartRows.RLastHold(_parameters.ChartRows.NumSegments)
    For RowsI = 1 To _parameters.ChartRows.NumSegments
        _parameters.ChartRows.rFirstHold(RowsI) = _parameters.ChartRows.rFirst(RowsI)
        _parameters.ChartRows.RLastHold(RowsI) = _parameters.ChartRows.RLast(RowsI)
    Next RowsI
    ReDim _parameters.CalcRows.rFirst(_parameters.CalcRows.NumSegments)
    ReDim _parameters.CalcRows.RLast(_parameters.CalcRows.NumSegments)
    ReDim _parameters.ChartRows.rFirst(_parameters.ChartRows.NumSegments)
    ReDim _parameters.ChartRows.RLast(_parameters.ChartRows.NumSegments)
End Sub
''' <summary>
''' For every segment whose saved data-row range contains the current Repeats, sets the segment's
''' first GridCells row to r if it is still 0 and raises its last row to r. Example: a segment that
''' covers data rows 10 to 20, whose rows fall into GridCells rows 3 and 4, ends with rFirst 3 and
''' RLast 4. It needs BackupSegmentRows to have run first.
''' </summary>
Private Sub RecordRowSegment(ByVal r As Integer)
    'Checks whether the row should be added to the input rows. 
    For j = 1 To _parameters.CalcRows.NumSegments
        ' Segment ranges are checked independently, so a row inside several ranges updates each of
        ' them.
        If Repeats >= _parameters.CalcRows.rFirstHold(j) And Repeats <= _parameters.CalcRows.RLastHold(j) Then
            If _parameters.CalcRows.rFirst(j) = 0 Then _parameters.CalcRows.rFirst(j) = r
            If r > _parameters.CalcRows.RLast(j) Then _parameters.CalcRows.RLast(j) = r
        End If
    Next j
    For j = 1 To _parameters.ChartRows.NumSegments
        If Repeats >= _parameters.ChartRows.rFirstHold(j) And Repeats <= _parameters.ChartRows.RLastHold(j) Then
            If _parameters.ChartRows.rFirst(j) = 0 Then _parameters.ChartRows.rFirst(j) = r
            If r > _parameters.ChartRows.RLast(j) Then _parameters.ChartRows.RLast(j) = r
        End If
    Next j
End Sub

End Class
End Namespace

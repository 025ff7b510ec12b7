' Splits the included rows of an X-bar chart into subgroups and lays their response values out in
' a grid. ComputeSubgroupSizes walks the rows first to set GroupCount and SubgroupSize, and
' BuildOutputGrid then sizes OutputGrid from those two values and fills it. Subgroups are either
' runs of equal subgroup-variable values (SubgroupType 0) or consecutive blocks of a fixed size.
' Both methods filter rows in the same way, with TryAdvance then RowInUse, and share the class
' members CurrentRow, IsFirstRow, RowIncluded and GroupCount. While filling, BackupSegmentRows and
' RecordSegmentRow turn each segment's source-row range into a range of subgroup numbers.
Imports BRAVATRO.Enums

Namespace Charting

#Region "X-bar CHARTS"
    Partial Friend NotInheritable Class ChartReportBuilder

        'This private subroutine determines the size of the subgroups
        'and the number of subgroups in the block.
        Private Sub ComputeSubgroupSizes()
            ' Cnt is the length of the current run of equal subgroup values and MaxCnt is the
            ' longest run seen so far.
            Dim Cnt, MaxCnt As Integer
            Dim CurValue, SaveValue As Object
            Dim Crit As New ValueModule.ValueType

            Crit.VarNo = Parameters.SubgroupVar
            Crit.InternalType = _InternalType.Text

            ' IsFirstRow stays True until an included row has a nonempty subgroup value, so
            ' leading empty rows do not start the first run.
            IsFirstRow = True
            ' In run mode the subgroup size is the longest run. For example, values A,A,A,B,B,C
            ' give MaxCnt 3 and GroupCount 3.
            If Parameters.SubgroupType = 0 Then
                Parameters.SubgroupSize = 0
                For CurrentRow = Parameters.First To Parameters.Last
                    If ConditionChecker.TryAdvance(CurrentRow) Then
                        RowIncluded = ControlChartHelpers.RowInUse(CurrentRow, Parameters)
                        If RowIncluded Then
                            If IsFirstRow Then
                                Cnt = 1
                                MaxCnt = 1
                                Crit.Row = CurrentRow
                                CurValue = ExportHelpers.GetRowValue(Crit)
                                SaveValue = ExportHelpers.GetRowValue(Crit)
                                ' An empty first value leaves IsFirstRow set, so the next included
                                ' row is treated as the first again and re-initialises the counts.
                                If CurValue <> "" Then
                                    IsFirstRow = False
                                End If
                                GroupCount = 1
                            Else
                                Crit.Row = CurrentRow
                                CurValue = ExportHelpers.GetRowValue(Crit)
                                ' Empty values neither extend nor break a run, and SaveValue keeps
                                ' the last nonempty value. So A,"",A counts as one run of 2.
                                If CurValue <> "" Then
                                    If CurValue = SaveValue Then
                                        Cnt += 1
                                        If Cnt > MaxCnt Then MaxCnt = Cnt
                                    Else
                                        Cnt = 1
                                        GroupCount += 1
                                    End If
                                    SaveValue = CurValue
                                End If
                            End If
                        End If
                    End If
                Next
                ' If no included row was found, MaxCnt keeps its default of 0 and SubgroupSize
                ' becomes 0.
                Parameters.SubgroupSize = MaxCnt
            Else
                ' In fixed mode SubgroupSize is taken as given, and GroupCount starts at 1 even
                ' when no row is included. For example, 12 included rows with size 5 wrap at the
                ' 6th and 11th rows, which gives GroupCount 3.
                Cnt = 0
                GroupCount = 1
                For CurrentRow = Parameters.First To Parameters.Last
                    If ConditionChecker.TryAdvance(CurrentRow) Then
                        RowIncluded = ControlChartHelpers.RowInUse(CurrentRow, Parameters)
                        If RowIncluded Then
                            Cnt += 1
                            If Cnt > Parameters.SubgroupSize Then
                                Cnt = 1
                                GroupCount += 1
                            End If
                        End If
                    End If
                Next
            End If
        End Sub

        'This private subroutine retrieves the data from each subgroup
        'and puts it into the appropriate locations of the output grid.
        Private Sub BuildOutputGrid()
            Dim Cnt, CntSave, j As Integer
            Dim CurValue, SaveValue As Object
            Dim Value As New ValueModule.ValueType
            Dim LabelVal As New ValueModule.ValueType
            Dim PointLabelVal As New ValueModule.ValueType

            ' Grid rows 1 to GroupCount are subgroups, and columns 1 to SubgroupSize hold their
            ' values. Column SubgroupSize+1 holds the label and SubgroupSize+2 the point label.
            ' When PointLabelVar is set, this later ReDim allocates the +2 width whether or not
            ' LabelVar is set.
            If Parameters.LabelVar > 0 Then
                ReDim OutputGrid(GroupCount, Parameters.SubgroupSize + 1)
                LabelVal.VarNo = Parameters.LabelVar
                LabelVal.InternalType = _InternalType.Text
            End If

            If Parameters.PointLabelVar > 0 Then
                ReDim OutputGrid(GroupCount, Parameters.SubgroupSize + 2)
                PointLabelVal.VarNo = Parameters.PointLabelVar
                PointLabelVal.InternalType = _InternalType.Text
            End If

            If Parameters.LabelVar <= 0 And Parameters.PointLabelVar <= 0 Then
                ReDim OutputGrid(GroupCount, Parameters.SubgroupSize)
            End If

            Value.VarNo = Parameters.RespVar
            Value.InternalType = _InternalType.Numeric

            ' Reads the subgroup variable as text, as Crit does in ComputeSubgroupSizes, so run
            ' boundaries here match the counts used to size the grid.
            Dim SusbVal As New ValueModule.ValueType
            SusbVal.VarNo = Parameters.SubgroupVar
            SusbVal.InternalType = _InternalType.Text

            IsFirstRow = True
            ' Must run before the first RecordSegmentRow call, because that method reads the held
            ' source ranges and fills the zeroed ones.
            BackupSegmentRows()
            RowCounter = 0
            If Parameters.SubgroupType = 0 Then
                For CurrentRow = Parameters.First To Parameters.Last
                    If ConditionChecker.TryAdvance(CurrentRow) Then
                        RowIncluded = ControlChartHelpers.RowInUse(CurrentRow, Parameters)
                        If RowIncluded Then
                            If IsFirstRow Then
                                SusbVal.Row = CurrentRow
                                Value.Row = CurrentRow
                                CurValue = ExportHelpers.GetRowValue(SusbVal)
                                SaveValue = ExportHelpers.GetRowValue(SusbVal)
                                ' Labels come from the first row of each subgroup. The first
                                ' nonempty row opens subgroup 1 at column 1.
                                If CurValue <> "" Then
                                    IsFirstRow = False
                                    Cnt = 1
                                    CntSave = 1
                                    OutputGrid(Cnt, CntSave) = ExportHelpers.GetRowValue(Value)
                                    RecordSegmentRow(Cnt)
                                    If Parameters.LabelVar > 0 Then
                                        LabelVal.Row = CurrentRow
                                        OutputGrid(Cnt, Parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(LabelVal)
                                    End If
                                    If Parameters.PointLabelVar > 0 Then
                                        PointLabelVal.Row = CurrentRow
                                        OutputGrid(Cnt, Parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabelVal)
                                    End If

                                End If
                            Else
                                SusbVal.Row = CurrentRow
                                Value.Row = CurrentRow
                                CurValue = ExportHelpers.GetRowValue(SusbVal)
                                If CurValue <> "" Then
                                    ' Cnt is the subgroup (grid row) and CntSave is the column
                                    ' within it. A repeated value moves one column to the right.
                                    If CurValue = SaveValue Then
                                        CntSave = CntSave + 1
                                        OutputGrid(Cnt, CntSave) = ExportHelpers.GetRowValue(Value)
                                        RecordSegmentRow(Cnt)
                                    Else
                                        ' When a new value arrives and the previous subgroup is
                                        ' short, its remaining columns are filled with -1.7E+308
                                        ' first. For example, with size 3, a run of 1 gets that
                                        ' filler in columns 2 and 3.
                                        If CntSave < Parameters.SubgroupSize Then
                                            For j = CntSave + 1 To Parameters.SubgroupSize
                                                OutputGrid(Cnt, j) = -1.7E+308
                                            Next
                                            CntSave = 1
                                            Cnt = Cnt + 1
                                            OutputGrid(Cnt, CntSave) = ExportHelpers.GetRowValue(Value)
                                            RecordSegmentRow(Cnt)
                                        Else
                                            ' A previous subgroup that already has SubgroupSize
                                            ' values needs no filler.
                                            CntSave = 1
                                            Cnt = Cnt + 1
                                            OutputGrid(Cnt, CntSave) = ExportHelpers.GetRowValue(Value)
                                            RecordSegmentRow(Cnt)
                                        End If

                                        If Parameters.LabelVar > 0 Then
                                            LabelVal.Row = CurrentRow
                                            OutputGrid(Cnt, Parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(LabelVal)
                                        End If
                                        If Parameters.PointLabelVar > 0 Then
                                            PointLabelVal.Row = CurrentRow
                                            OutputGrid(Cnt, Parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabelVal)
                                        End If
                                    End If
                                    SaveValue = CurValue
                                Else
                                    ' A row with an empty subgroup value gets no grid cell, but it
                                    ' still extends its segment's range under the current
                                    ' subgroup.
                                    RecordSegmentRow(Cnt)
                                End If
                            End If
                        End If
                    Else
                        ' Rows rejected by TryAdvance are still recorded under the current
                        ' subgroup. Rows that pass TryAdvance but fail RowInUse are not recorded.
                        RecordSegmentRow(Cnt)
                    End If
                Next
                ' The last subgroup is padded here, since no later subgroup value triggers it.
                If CntSave < Parameters.SubgroupSize Then
                    For j = CntSave + 1 To Parameters.SubgroupSize
                        OutputGrid(Cnt, j) = -1.7E+308
                    Next
                End If
            Else
                ' Fixed mode fills the grid row by row, with Cnt as the subgroup and CntSave as
                ' the column.
                Cnt = 1
                CntSave = 0
                For CurrentRow = Parameters.First To Parameters.Last
                    If ConditionChecker.TryAdvance(CurrentRow) Then
                        RowIncluded = ControlChartHelpers.RowInUse(CurrentRow, Parameters)
                        If RowIncluded Then
                            CntSave = CntSave + 1
                            ' Only the very first included row sets the labels of subgroup 1. Each
                            ' later subgroup takes its labels when the wrap below opens it.
                            If Cnt = 1 And CntSave = 1 Then
                                If Parameters.LabelVar > 0 Then
                                    LabelVal.Row = CurrentRow
                                    OutputGrid(Cnt, Parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(LabelVal)
                                End If
                                If Parameters.PointLabelVar > 0 Then
                                    PointLabelVal.Row = CurrentRow
                                    OutputGrid(Cnt, Parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabelVal)
                                End If
                            End If
                            ' The row that overflows the current subgroup opens the next one at
                            ' column 1. For example, with size 5 the 6th included row goes to
                            ' subgroup 2, column 1.
                            If CntSave > Parameters.SubgroupSize Then
                                Cnt = Cnt + 1
                                CntSave = 1
                                If Parameters.LabelVar > 0 Then
                                    LabelVal.Row = CurrentRow
                                    OutputGrid(Cnt, Parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(LabelVal)
                                End If
                                If Parameters.PointLabelVar > 0 Then
                                    PointLabelVal.Row = CurrentRow
                                    OutputGrid(Cnt, Parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(PointLabelVal)
                                End If
                            End If
                            Value.Row = CurrentRow
                            OutputGrid(Cnt, CntSave) = ExportHelpers.GetRowValue(Value)
                            RecordSegmentRow(Cnt)
                        End If
                    Else
                        RecordSegmentRow(Cnt)
                    End If
                Next
                ' Pads the last, possibly short, subgroup. For example, 12 rows with size 5 leave
                ' subgroup 3 with values in columns 1 and 2 and filler in 3 to 5. Each padded slot
                ' is recorded using CurrentRow as the loop left it.
                If CntSave < Parameters.SubgroupSize Then
                    For j = CntSave + 1 To Parameters.SubgroupSize
                        OutputGrid(Cnt, j) = -1.7E+308
                        RecordSegmentRow(Cnt)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Saves each segment's source-row bounds in the Hold arrays, then empties rFirst and RLast
        ''' so RecordSegmentRow can rebuild them as subgroup numbers.
        ''' </summary>
        Private Sub BackupSegmentRows()
            ReDim Parameters.CalcRows.rFirstHold(Parameters.CalcRows.NumSegments)
            ReDim Parameters.CalcRows.RLastHold(Parameters.CalcRows.NumSegments)
            ' Only indices 1 to NumSegments are copied, which matches the range that
            ' RecordSegmentRow loops over.
            For i = 1 To Parameters.CalcRows.NumSegments
                Parameters.CalcRows.rFirstHold(i) = Parameters.CalcRows.rFirst(i)
                Parameters.CalcRows.RLastHold(i) = Parameters.CalcRows.RLast(i)
            Next i

            ReDim Parameters.ChartRows.rFirstHold(Parameters.ChartRows.NumSegments)
            ReDim Parameters.ChartRows.RLastHold(Parameters.ChartRows.NumSegments)
            For i = 1 To Parameters.ChartRows.NumSegments
                Parameters.ChartRows.rFirstHold(i) = Parameters.ChartRows.rFirst(i)
                Parameters.ChartRows.RLastHold(i) = Parameters.ChartRows.RLast(i)
            Next i

            ' ReDim without Preserve recreates the arrays, so every element starts at 0.
            ' RecordSegmentRow reads a zero rFirst as unset and raises RLast from 0.
            ReDim Parameters.CalcRows.rFirst(Parameters.CalcRows.NumSegments)
            ReDim Parameters.CalcRows.RLast(Parameters.CalcRows.NumSegments)
            ReDim Parameters.ChartRows.rFirst(Parameters.ChartRows.NumSegments)
            ReDim Parameters.ChartRows.RLast(Parameters.ChartRows.NumSegments)
        End Sub

        ''' <summary>
        ''' For every segment whose held source-row range contains CurrentRow, widens that segment's
        ''' range of subgroup numbers to include groupRow. A zero rFirst means unset, and groupRow never decreases
        ''' within a pass, so the first groupRow recorded is the lowest. Example: source rows of a segment
        ''' landing in subgroups 3 and 4 give rFirst 3 and RLast 4. A groupRow of 0, before any subgroup
        ''' starts, changes nothing.
        ''' </summary>
        Private Sub RecordSegmentRow(ByVal groupRow As Integer)
            For s As Integer = 1 To Parameters.CalcRows.NumSegments
                If CurrentRow >= Parameters.CalcRows.rFirstHold(s) And _
                    CurrentRow <= Parameters.CalcRows.RLastHold(s) Then

                    If Parameters.CalcRows.rFirst(s) = 0 Then Parameters.CalcRows.rFirst(s) = groupRow
                    If groupRow > Parameters.CalcRows.RLast(s) Then Parameters.CalcRows.RLast(s) = groupRow
                End If
            Next s

            ' ChartRows segments are remapped in the same way as CalcRows, so a row lying in
            ' segments of both updates each of them.
            For s As Integer = 1 To Parameters.ChartRows.NumSegments
                If CurrentRow >= Parameters.ChartRows.rFirstHold(s) And _
                    CurrentRow <= Parameters.ChartRows.RLastHold(s) Then
                    If Parameters.ChartRows.rFirst(s) = 0 Then Parameters.ChartRows.rFirst(s) = groupRow
                    If groupRow > Parameters.ChartRows.RLast(s) Then Parameters.ChartRows.RLast(s) = groupRow
                End If
            Next s
        End Sub
    End Class
#End Region

End Namespace

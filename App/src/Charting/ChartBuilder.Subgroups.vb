' Groups data rows into subgroups for a control chart and lays them out in a grid.
' CalculateSubgroupSizes runs first and sets _groupCount. With SubgroupType 0 it splits rows into
' runs of equal subgroup-variable values and sets SubgroupSize to the longest run; otherwise it
' keeps the given SubgroupSize and counts blocks of that many rows. BuildResultTable then sizes
' _cellGrid from those two numbers, fills it with response values and label columns, and pads
' short subgroups with -1.7E+308. Through BackupSegmentRows and RecordRowSegment it also turns
' each segment's data-row range into a range of grid rows. Option Strict Off lets the Object
' values be compared with strings at run time.
#Region "Option Statements"

Option Explicit On
Option Strict Off

#End Region

Namespace Charting

Partial Friend NotInheritable Class ChartBuilder

#Region "Local Instance Variables"

   ' *** UDT

#End Region

#Region "Count Number of Subgroups"

   ''' <summary>
   ''' Only rows that pass ConditionChecker.TryAdvance and RowInUse count. Example for fixed
   ''' subgroups: enabled values A, A, "", B, B, B, A give runs of 2, 3 and 1, so _groupCount = 3
   ''' and SubgroupSize = 3. The empty value is skipped without breaking the run, and a value that
   ''' returns later opens a new group.
   ''' </summary>
   Private Sub CalculateSubgroupSizes()

      Dim DataCount As Integer
      Dim Val1 As Object
      Dim DataLength As Integer
      Dim hold As Object
      Dim cdTmp As ValueModule.ValueType

      With cdTmp
         .VarNo = _chartParams.SubgroupVar
         .InternalType = BRAVATRO.Enums._InternalType.Text
      End With

      _isFirstRow = True
'   *** Fixed Subgroups ***
      If _chartParams.SubgroupType = 0 Then
         _chartParams.SubgroupSize = 0

         For _currentRow = _chartParams.First To _chartParams.Last

            If ConditionChecker.TryAdvance(_currentRow) Then
               _isEnabled = ControlChartHelpers.RowInUse(_currentRow, _chartParams)

               If _isEnabled Then
                  ' Until a row with a non-empty subgroup value is seen, each enabled row is
                  ' treated as the first. Its counters still start at 1, so if every value is
                  ' empty the result is one group of size 1.
                  If _isFirstRow Then
                     DataCount = 1
                     DataLength = 1
                     cdTmp.Row = _currentRow

                     ' *** Function Call
                     Val1 = ExportHelpers.GetRowValue(cdTmp)

                     ' hold keeps the previous non-empty subgroup value; each later value is
                     ' compared with it to detect the start of a new run.
                     hold = ExportHelpers.GetRowValue(cdTmp)
                     If Val1 <> "" Then
                        _isFirstRow = False
                     End If

                     _groupCount = 1
                  Else
                     cdTmp.Row = _currentRow

                     ' *** Function Call
                     Val1 = ExportHelpers.GetRowValue(cdTmp)

                     If Val1 <> "" Then
                        If Val1 = hold Then
                           DataCount = DataCount + 1
                           ' DataLength holds the longest run seen so far, not the current one.
                           If DataCount > DataLength Then
                              DataLength = DataCount
                           End If
                        Else
                           DataCount = 1
                           _groupCount = _groupCount + 1
                        End If
                        hold = Val1
                     End If
                  End If
               End If
            End If
         Next _currentRow
         ' SubgroupSize becomes the longest run, so every group fits in one grid row in
         ' BuildResultTable. If no row was enabled this is 0 and _groupCount keeps its previous
         ' value.
         _chartParams.SubgroupSize = DataLength

'   *** Rolling Sums ***
      Else
         ' Blocks are consecutive and do not overlap. Example: SubgroupSize 5 and 12 enabled rows
         ' give blocks of 5, 5 and 2, so _groupCount = 3. Because _groupCount starts at 1, even no
         ' enabled rows yields one group.
         DataCount = 0
         _groupCount = 1

         For _currentRow = _chartParams.First To _chartParams.Last
            If ConditionChecker.TryAdvance(_currentRow) Then
               _isEnabled = ControlChartHelpers.RowInUse(_currentRow, _chartParams)

               If _isEnabled = True Then
                  DataCount = DataCount + 1
                  If DataCount > _chartParams.SubgroupSize Then
                     DataCount = 1
                     _groupCount = _groupCount + 1
                  End If
               End If
            End If
         Next _currentRow
      End If

   End Sub

#End Region

   ''' <summary>
   ''' Must follow CalculateSubgroupSizes over the same rows and conditions. The grid is sized from
   ''' _groupCount and SubgroupSize, so a longer run or more groups would index past its bounds. Row
   ''' 0 and column 0 of _cellGrid are not written.
   ''' </summary>
   Private Sub BuildResultTable()

      Dim hold As Object
      Dim Val1 As Object

      Dim DataCount As Integer
      Dim DataLength As Integer

      Dim cdResp As New ValueModule.ValueType
      Dim cdSubgroup As New ValueModule.ValueType
      Dim cdLabel As New ValueModule.ValueType
      Dim cdPointLabel As New ValueModule.ValueType

      ' *** Dimension the Array

      If _chartParams.LabelVar > 0 Then
         ' Column SubgroupSize + 1 holds the label taken from each subgroup's first data row.
         ReDim _cellGrid(_groupCount, _chartParams.SubgroupSize + 1)
         cdLabel.VarNo = _chartParams.LabelVar
         cdLabel.InternalType = BRAVATRO.Enums._InternalType.Text
      End If

      If _chartParams.PointLabelVar > 0 Then
         ' This replaces the ReDim above and adds column SubgroupSize + 2 for the point label; the
         ' label column still fits when both variables are set.
         ReDim _cellGrid(_groupCount, _chartParams.SubgroupSize + 2)
         cdPointLabel.VarNo = _chartParams.PointLabelVar
         cdPointLabel.InternalType = BRAVATRO.Enums._InternalType.Text
      End If

      If _chartParams.LabelVar <= 0 And _chartParams.PointLabelVar <= 0 Then
         ReDim _cellGrid(_groupCount, _chartParams.SubgroupSize)
      End If

      cdResp.VarNo = _chartParams.RespVar
      cdResp.InternalType = BRAVATRO.Enums._InternalType.Numeric

      With cdSubgroup
         .VarNo = _chartParams.SubgroupVar
         .InternalType = BRAVATRO.Enums._InternalType.Text
      End With
      _isFirstRow = True

      ' Saves the segment bounds as data-row ranges and zeroes rFirst/RLast, which
      ' RecordRowSegment refills in grid-row units. It must run before any RecordRowSegment call.
      BackupSegmentRows()

      _resultCount = 0

      If _chartParams.SubgroupType = 0 Then
         ' *** Fixed Subgroup ***

         For _currentRow = _chartParams.First To _chartParams.Last
            ' The loop counter is the _currentRow field, which RecordRowSegment reads to find the
            ' segments holding this data row.
            If ConditionChecker.TryAdvance(_currentRow) Then
               _isEnabled = ControlChartHelpers.RowInUse(_currentRow, _chartParams)

               If _isEnabled Then
                  ' The first enabled row with a non-empty subgroup value opens grid row 1.
                  ' Enabled rows before it with an empty value are neither stored nor recorded in
                  ' any segment.
                  If _isFirstRow Then
                     cdSubgroup.Row = _currentRow
                     cdResp.Row = _currentRow
                     hold = ExportHelpers.GetRowValue(cdSubgroup)
                     ' Val1 keeps the subgroup value of the open grid row, and hold receives each
                     ' new row's value for comparison.
                     Val1 = ExportHelpers.GetRowValue(cdSubgroup)
                     If hold <> "" Then
                        _isFirstRow = False
                        DataCount = 1
                        DataLength = 1
                        ' Response values fill columns 1 onward of the current grid row, one per
                        ' data row in the subgroup.
                        _cellGrid(DataCount, DataLength) = ExportHelpers.GetRowValue(cdResp)

                        ' *** Function Call
                        RecordRowSegment(DataCount)

                        If _chartParams.LabelVar > 0 Then
                           cdLabel.Row = _currentRow
                           _cellGrid(DataCount, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(cdLabel)
                        End If

                        If _chartParams.PointLabelVar > 0 Then
                           cdPointLabel.Row = _currentRow
                           _cellGrid(DataCount, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(cdPointLabel)
                        End If
                     End If
                  Else
                     cdSubgroup.Row = _currentRow
                     cdResp.Row = _currentRow
                     hold = ExportHelpers.GetRowValue(cdSubgroup)
                     If hold <> "" Then
                        If hold = Val1 Then
                           DataLength = DataLength + 1
                           _cellGrid(DataCount, DataLength) = ExportHelpers.GetRowValue(cdResp)

                           ' *** Function Call
                           RecordRowSegment(DataCount)
                        Else
                           ' A new subgroup starts. Unused columns of the one being closed get the
                           ' missing-value marker: with SubgroupSize 4 and a 2-row subgroup,
                           ' columns 3 and 4 are filled. Both branches then open the next grid row
                           ' at column 1.
                           If DataLength < _chartParams.SubgroupSize Then
                              For i As Integer = DataLength + 1 To _chartParams.SubgroupSize
                                 _cellGrid(DataCount, i) = -1.7E+308
                              Next
                              DataLength = 1
                              DataCount = DataCount + 1
                              _cellGrid(DataCount, DataLength) = ExportHelpers.GetRowValue(cdResp)

                              ' *** Function Call
                              RecordRowSegment(DataCount)
                           Else ' *** fixup
                              DataLength = 1
                              DataCount = DataCount + 1
                              _cellGrid(DataCount, DataLength) = ExportHelpers.GetRowValue(cdResp)

                              ' *** Function Call
                              RecordRowSegment(DataCount)
                           End If

                           ' Labels are read only from the first data row of each subgroup.
                           If _chartParams.LabelVar > 0 Then
                              cdLabel.Row = _currentRow
                              _cellGrid(DataCount, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(cdLabel)
                           End If

                           If _chartParams.PointLabelVar > 0 Then
                              cdPointLabel.Row = _currentRow
                              _cellGrid(DataCount, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(cdPointLabel)
                           End If
                        End If
                        Val1 = hold
                     Else
                        ' An enabled row with an empty subgroup value is not stored, but it still
                        ' widens its segment to the current grid row.
                        RecordRowSegment(DataCount)
                     End If
                  End If
               End If
            Else ' ** not ob() ok
               ' Rows rejected by ConditionChecker.TryAdvance are also counted into the current
               ' grid row's segment. Rows that pass it but are not in use are not recorded.
               RecordRowSegment(DataCount)
            End If

         Next _currentRow

         ' The last fixed subgroup is padded with the missing-value marker as well.
         If DataCount > 0 And DataLength < _chartParams.SubgroupSize Then
            For i As Integer = DataLength + 1 To _chartParams.SubgroupSize
               _cellGrid(DataCount, i) = -1.7E+308
            Next
         End If

      Else
         'Rolling Sums
         DataCount = 1
         ' DataLength counts rows in the current block, and when it passes SubgroupSize the next
         ' grid row opens at column 1. Example with SubgroupSize 3 and 7 enabled rows: rows 1-3 go
         ' to grid row 1, rows 4-6 to row 2, and row 7 to row 3, column 1.
         DataLength = 0

         For _currentRow = _chartParams.First To _chartParams.Last
            If ConditionChecker.TryAdvance(_currentRow) Then
               _isEnabled = ControlChartHelpers.RowInUse(_currentRow, _chartParams)

               If _isEnabled Then
                  DataLength = DataLength + 1
                  ' Labels for grid row 1 are read here because the overflow branch below fires
                  ' only for later blocks.
                  If DataCount = 1 And DataLength = 1 Then
                     If _chartParams.LabelVar > 0 Then
                        cdLabel.Row = _currentRow
                        _cellGrid(DataCount, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(cdLabel)
                     End If
                     If _chartParams.PointLabelVar > 0 Then
                        cdPointLabel.Row = _currentRow
                        _cellGrid(DataCount, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(cdPointLabel)
                     End If
                  End If

                  If DataLength > _chartParams.SubgroupSize Then
                     DataCount = DataCount + 1
                     DataLength = 1
                     If _chartParams.LabelVar > 0 Then
                        cdLabel.Row = _currentRow
                        _cellGrid(DataCount, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(cdLabel)
                     End If
                     If _chartParams.PointLabelVar > 0 Then
                        cdPointLabel.Row = _currentRow
                        _cellGrid(DataCount, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(cdPointLabel)
                     End If
                  End If
                  cdResp.Row = _currentRow
                  _cellGrid(DataCount, DataLength) = ExportHelpers.GetRowValue(cdResp)

                  ' *** Function Call
                  RecordRowSegment(DataCount)
               End If
            Else ' not obs() ok
               RecordRowSegment(DataCount)
            End If

         Next _currentRow

         ' Pads the last block. When First <= Last, _currentRow is one past Last after the loop,
         ' so each RecordRowSegment call here affects only a segment whose saved range includes
         ' that row.
         If DataLength < _chartParams.SubgroupSize Then
            For n As Integer = DataLength + 1 To _chartParams.SubgroupSize
               _cellGrid(DataCount, n) = -1.7E+308
               RecordRowSegment(DataCount)
            Next
         End If
      End If

   End Sub

#Region "Re-Dim the Arrays"

   ''' <summary>
   ''' Copies rFirst/RLast for CalcRows and ChartRows into the Hold arrays, then recreates
   ''' rFirst/RLast with the same bounds. ReDim without Preserve sets every entry to 0, which
   ''' RecordRowSegment treats as unset. Index 0 is allocated, but the loops use 1 to NumSegments.
   ''' </summary>
   Private Sub BackupSegmentRows()

      Dim i As Integer

      ReDim _chartParams.CalcRows.rFirstHold(_chartParams.CalcRows.NumSegments)
      ReDim _chartParams.CalcRows.RLastHold(_chartParams.CalcRows.NumSegments)

' *** Backup Sub Headings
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

' *** Re-dim the Arrays

      ReDim _chartParams.CalcRows.rFirst(_chartParams.CalcRows.NumSegments)
      ReDim _chartParams.CalcRows.RLast(_chartParams.CalcRows.NumSegments)

      ReDim _chartParams.ChartRows.rFirst(_chartParams.ChartRows.NumSegments)
      ReDim _chartParams.ChartRows.RLast(_chartParams.ChartRows.NumSegments)

   End Sub

   ''' <summary>
   ''' Widens each segment to the grid rows holding its observations. For example, if a segment
   ''' covered data rows 10 to 25 and those rows landed in subgroups 3 to 5, it becomes rFirst = 3
   ''' and RLast = 5. A groupRow of 0 leaves a segment unset, because 0 is the unset marker.
   ''' </summary>
   Private Sub RecordRowSegment(ByVal groupRow As Integer)
      'called after each update. groupRow is the array
      'element the current obs is stored in.
      'The Row is _currentRow

      Dim i As Integer

      ' *** Update the Sub Headings
      For i = 1 To _chartParams.CalcRows.NumSegments
         ' rFirstHold/RLastHold are the saved data-row bounds, while rFirst/RLast are rebuilt as
         ' grid-row bounds. Rows are visited in ascending order and groupRow never decreases, so
         ' the first match gives the lowest grid row.
         If _currentRow >= _chartParams.CalcRows.rFirstHold(i) And _currentRow <= _chartParams.CalcRows.RLastHold(i) Then
            ' *** Found it
            If _chartParams.CalcRows.rFirst(i) = 0 Then
               ' *** Make sure that rFirst() is set... Find first
               _chartParams.CalcRows.rFirst(i) = groupRow
            End If
            ' RLast is 0 after BackupSegmentRows, so the first match with a positive groupRow sets
            ' it.
            If groupRow > _chartParams.CalcRows.RLast(i) Then
               ' *** Find Last
               _chartParams.CalcRows.RLast(i) = groupRow
            End If
         End If
      Next i

      ' The same mapping is done for ChartRows, kept separate from CalcRows.
      For i = 1 To _chartParams.ChartRows.NumSegments
         If _currentRow >= _chartParams.ChartRows.rFirstHold(i) And _currentRow <= _chartParams.ChartRows.RLastHold(i) Then
            ' *** Found it
            If _chartParams.ChartRows.rFirst(i) = 0 Then
               ' *** Make sure that rFirst() is set... Find first
               _chartParams.ChartRows.rFirst(i) = groupRow
            End If
            If groupRow > _chartParams.ChartRows.RLast(i) Then
               ' *** Find Last
               _chartParams.ChartRows.RLast(i) = groupRow
            End If
         End If
      Next i

   End Sub

#End Region

End Class

End Namespace

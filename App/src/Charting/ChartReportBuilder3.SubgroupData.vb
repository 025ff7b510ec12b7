' Splits the rows between _chartParams.First and _chartParams.Last into subgroups and lays their
' response values out in Grid, one subgroup per row, for the chart. GetSubgroupCounts runs first
' and sets Subgroups and _chartParams.SubgroupSize, which BuildSubgroupData then uses to size
' Grid. Subgroups are formed either from runs of equal key values in SubgroupVar (SubgroupType 0)
' or from consecutive blocks of SubgroupSize rows. BuildSubgroupData calls StoreRowRanges once to
' save the row-based segment ranges, then calls UpdateRowRanges as it walks the rows to rebuild
' those ranges in subgroup indices. All of these routines share the class field DegreesOfFreedom
' as the current row.
Imports BRAVATRO

Namespace Charting
Partial Friend NotInheritable Class ChartReportBuilder3

#Region "Get number of subgroups and subgroup size (Keyed)"
    ''' <summary>
    ''' Uses the same row filters as BuildSubgroupData (TryAdvance, then RowInUse), so the counts it
    ''' leaves match the rows that routine later stores.
    ''' </summary>
    Private Sub GetSubgroupCounts()
        'This subroutine gets the number and size of the subgroups.
        Dim subgroupCounter, maxSize As Integer
        ' Declared As Object and compared with "" and with each other through loose late-bound
        ' comparison.
        Dim currentKey, previousKey As Object

        Dim keyValue As New ValueModule.ValueType
        keyValue.VarNo = _chartParams.SubgroupVar
        keyValue.InternalType = Enums._InternalType.Text

        ' IsEnabled stays True until the first row with a non-empty key is seen.
        IsEnabled = True

        ' Subgroups come from runs of consecutive rows that share one key value. SubgroupSize is
        ' zeroed here and then set to the longest run.
        If _chartParams.SubgroupType = 0 Then  'balanced subgroups
            _chartParams.SubgroupSize = 0

            ' DegreesOfFreedom is a class field used as the row cursor, not a local.
            For DegreesOfFreedom = _chartParams.First To _chartParams.Last
                If ConditionChecker.TryAdvance(DegreesOfFreedom) Then

                    IsVisible = ControlChartHelpers.RowInUse(DegreesOfFreedom, _chartParams)
                    If IsVisible Then
                        If IsEnabled Then  'First keyed observation
                            subgroupCounter = 1 'Current subgroup counter
                            maxSize = 1 'Greatest subgroup size so far
                            keyValue.Row = DegreesOfFreedom

                            currentKey = ExportHelpers.GetRowValue(keyValue)
                            previousKey = ExportHelpers.GetRowValue(keyValue)

                            ' If the key is empty, IsEnabled stays True and the next visible row
                            ' re-runs this initialisation.
                            If currentKey <> "" Then
                                IsEnabled = False
                            End If

                            Subgroups = 1  'Count of subgroups

                        Else
                            keyValue.Row = DegreesOfFreedom
                            currentKey = ExportHelpers.GetRowValue(keyValue)
                            If currentKey <> "" Then
                                ' Only the previous key is compared. Keys A, A, B, A therefore
                                ' give 3 subgroups with a largest size of 2, because the second A
                                ' starts a new subgroup.
                                If currentKey = previousKey Then
                                    subgroupCounter = subgroupCounter + 1 'Increment current subgroup counter
                                    If subgroupCounter > maxSize Then maxSize = subgroupCounter
                                Else 'A new subgroup. Reset subgroup size and subgroup counter
                                    subgroupCounter = 1
                                    Subgroups = Subgroups + 1
                                End If

                                previousKey = currentKey
                            End If
                        End If
                    End If
                End If
            Next

            _chartParams.SubgroupSize = maxSize
        Else
            ' Fixed-size blocks: a new subgroup starts each time the counter passes SubgroupSize.
            ' With 12 rows and a size of 5, the counter wraps at rows 6 and 11, giving 3
            ' subgroups. With no rows, Subgroups stays 1.
            subgroupCounter = 0 'Current subgroup count
            Subgroups = 1  'Subgroup count

            For DegreesOfFreedom = _chartParams.First To _chartParams.Last
                If ConditionChecker.TryAdvance(DegreesOfFreedom) Then
                    IsVisible = ControlChartHelpers.RowInUse(DegreesOfFreedom, _chartParams)
                    If IsVisible Then
                        subgroupCounter = subgroupCounter + 1

                        If subgroupCounter > _chartParams.SubgroupSize Then
                            subgroupCounter = 1
                            Subgroups = Subgroups + 1
                        End If
                    End If
                End If
            Next
        End If
    End Sub
#End Region

    '========================================================================
#Region "Create dataset for rows in subgroup (Keyed)"


    ''' <summary>
    ''' Fills Grid(subgroup, position) with response values. It needs Subgroups and SubgroupSize
    ''' from GetSubgroupCounts, and it walks the rows with the same filters so that the indices stay
    ''' within the array bounds.
    ''' </summary>
    Private Sub BuildSubgroupData()
        'This subroutine gets the data for the chart
        Dim position, subgroupIndex As Integer
        Dim previousKey As Object
        Dim fillIndex As Integer

        Dim labelValue As New ValueModule.ValueType
        If _chartParams.LabelVar > 0 Then
            ' Column SubgroupSize + 1 holds the label of each subgroup's first row.
            ReDim Grid(0 To Subgroups, 0 To _chartParams.SubgroupSize + 1)
            labelValue.VarNo = _chartParams.LabelVar
            labelValue.InternalType = Enums._InternalType.Text
        End If

        Dim pointLabelValue As New ValueModule.ValueType
        If _chartParams.PointLabelVar > 0 Then
            ' When both label variables are set, this later ReDim wins and adds column
            ' SubgroupSize + 2 for the point label. Nothing has been stored yet, so the earlier
            ' ReDim loses no data.
            ReDim Grid(0 To Subgroups, 0 To _chartParams.SubgroupSize + 2)
            pointLabelValue.VarNo = _chartParams.PointLabelVar
            pointLabelValue.InternalType = Enums._InternalType.Text
        End If

        If _chartParams.LabelVar <= 0 And _chartParams.PointLabelVar <= 0 Then
            ReDim Grid(0 To Subgroups, 0 To _chartParams.SubgroupSize)
        End If

        Dim responseValue As New ValueModule.ValueType
        responseValue.VarNo = _chartParams.RespVar
        responseValue.InternalType = Enums._InternalType.Numeric
        Dim currentKey As Object

        Dim keyValue As New ValueModule.ValueType
        keyValue.VarNo = _chartParams.SubgroupVar
        keyValue.InternalType = Enums._InternalType.Text

        IsEnabled = True

        ' Must run before any UpdateRowRanges call: it saves the row ranges and zeroes rFirst and
        ' RLast, which UpdateRowRanges relies on.
        StoreRowRanges()

        'Get data for this analysis and store them in the grid
        NoteCount = 0

        If _chartParams.SubgroupType = 0 Then  'balanced subgroups
            For DegreesOfFreedom = _chartParams.First To _chartParams.Last
                If ConditionChecker.TryAdvance(DegreesOfFreedom) Then
                    IsVisible = ControlChartHelpers.RowInUse(DegreesOfFreedom, _chartParams)
                    If IsVisible Then
                        ' Until a non-empty key is found, subgroupIndex is 0. Range updates made
                        ' before then leave rFirst and RLast unchanged.
                        If IsEnabled Then         'First keyed observation
                            keyValue.Row = DegreesOfFreedom
                            responseValue.Row = DegreesOfFreedom
                            currentKey = ExportHelpers.GetRowValue(keyValue)
                            previousKey = ExportHelpers.GetRowValue(keyValue)
                            If currentKey <> "" Then
                                IsEnabled = False
                                subgroupIndex = 1 'Current subgroup counter
                                position = 1

                                Grid(subgroupIndex, position) = ExportHelpers.GetRowValue(responseValue)
                                UpdateRowRanges(subgroupIndex)
                                If _chartParams.LabelVar > 0 Then
                                    labelValue.Row = DegreesOfFreedom
                                    ' Labels are taken only from the row that opens a subgroup.
                                    Grid(subgroupIndex, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(labelValue)
                                End If
                                If _chartParams.PointLabelVar > 0 Then
                                    pointLabelValue.Row = DegreesOfFreedom
                                    Grid(subgroupIndex, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(pointLabelValue)
                                End If
                            End If
                        Else
                            keyValue.Row = DegreesOfFreedom
                            responseValue.Row = DegreesOfFreedom
                            currentKey = ExportHelpers.GetRowValue(keyValue)
                            If currentKey <> "" Then
                                If currentKey = previousKey Then
                                    position = position + 1 'Increment current subgroup counter

                                    Grid(subgroupIndex, position) = ExportHelpers.GetRowValue(responseValue)

                                    UpdateRowRanges(subgroupIndex)

                                Else

                                    ' When the key changes before the previous subgroup reached
                                    ' SubgroupSize values, its remaining slots are padded first.
                                    ' Both branches then open the next subgroup in the same way.
                                    If position < _chartParams.SubgroupSize Then
                                        'Fill in variables in row that is not full
                                        For fillIndex = position + 1 To _chartParams.SubgroupSize
                                            ' -1.7E+308 is written into every slot that received
                                            ' no response value.
                                            Grid(subgroupIndex, fillIndex) = -1.7E+308
                                        Next

                                        position = 1         'New subgroup! Reset subgroup counter.
                                        subgroupIndex = subgroupIndex + 1   'New subgroup! Increment current subgroup counter.
                                        Grid(subgroupIndex, position) = ExportHelpers.GetRowValue(responseValue)

                                        UpdateRowRanges(subgroupIndex)
                                    Else
                                        position = 1         'New subgroup! Reset subgroup counter.
                                        subgroupIndex = subgroupIndex + 1   'New subgroup! Increment current subgroup counter.
                                        Grid(subgroupIndex, position) = ExportHelpers.GetRowValue(responseValue)

                                        UpdateRowRanges(subgroupIndex)
                                    End If

                                    If _chartParams.LabelVar > 0 Then
                                        labelValue.Row = DegreesOfFreedom
                                        Grid(subgroupIndex, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(labelValue)
                                    End If
                                    If _chartParams.PointLabelVar > 0 Then
                                        pointLabelValue.Row = DegreesOfFreedom
                                        Grid(subgroupIndex, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(pointLabelValue)
                                    End If

                                End If

                                previousKey = currentKey
                            Else
                                ' A row with an empty key stores no value, but it still maps its
                                ' segment ranges onto the current subgroup.
                                UpdateRowRanges(subgroupIndex)
                            End If

                        End If
                    End If
                Else
                    ' Rows rejected by TryAdvance store nothing, but they still extend the segment
                    ' ranges to the current subgroup.
                    UpdateRowRanges(subgroupIndex)
                End If
            Next

            ' Pads the final subgroup. If no keyed row was ever found, subgroupIndex and position
            ' are both 0, so row 0 is the one padded.
            If position < _chartParams.SubgroupSize Then
                'Fill in variables in the last row if it is not full
                For fillIndex = position + 1 To _chartParams.SubgroupSize
                    Grid(subgroupIndex, fillIndex) = -1.7E+308
                Next
            End If
        Else
            ' Fixed-size layout: position counts from 1 to SubgroupSize within subgroupIndex,
            ' mirroring the counting in GetSubgroupCounts.
            subgroupIndex = 1
            position = 0

            For DegreesOfFreedom = _chartParams.First To _chartParams.Last
                If ConditionChecker.TryAdvance(DegreesOfFreedom) Then
                    IsVisible = ControlChartHelpers.RowInUse(DegreesOfFreedom, _chartParams)
                    If IsVisible Then
                        position = position + 1

                        ' The first subgroup gets its labels here, because the wrap check below
                        ' only handles later subgroups.
                        If subgroupIndex = 1 And position = 1 Then 'it's the first observation
                            If _chartParams.LabelVar > 0 Then
                                labelValue.Row = DegreesOfFreedom
                                Grid(subgroupIndex, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(labelValue)
                            End If
                            If _chartParams.PointLabelVar > 0 Then
                                pointLabelValue.Row = DegreesOfFreedom
                                Grid(subgroupIndex, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(pointLabelValue)
                            End If
                        End If

                        ' Wrapping happens on the row that would become position SubgroupSize + 1.
                        ' That row becomes position 1 of the next subgroup and supplies that
                        ' subgroup's labels.
                        If position > _chartParams.SubgroupSize Then
                            subgroupIndex = subgroupIndex + 1
                            position = 1

                            If _chartParams.LabelVar > 0 Then
                                labelValue.Row = DegreesOfFreedom
                                Grid(subgroupIndex, _chartParams.SubgroupSize + 1) = ExportHelpers.GetRowValue(labelValue)
                            End If
                            If _chartParams.PointLabelVar > 0 Then
                                pointLabelValue.Row = DegreesOfFreedom
                                Grid(subgroupIndex, _chartParams.SubgroupSize + 2) = ExportHelpers.GetRowValue(pointLabelValue)
                            End If
                        End If

                        responseValue.Row = DegreesOfFreedom
                        Grid(subgroupIndex, position) = ExportHelpers.GetRowValue(responseValue)
                        UpdateRowRanges(subgroupIndex)
                    End If

                Else
                    UpdateRowRanges(subgroupIndex)
                End If

            Next

            ' The last block may hold fewer than SubgroupSize rows. With 12 rows and a size of 5,
            ' positions 3 to 5 of subgroup 3 are padded.
            If position < _chartParams.SubgroupSize Then
                'We must fill in variables in row that is not full
                For fillIndex = position + 1 To _chartParams.SubgroupSize
                    Grid(subgroupIndex, fillIndex) = -1.7E+308
                    ' DegreesOfFreedom here holds whatever value the For loop left it with, so
                    ' these calls test that value against the saved ranges.
                    UpdateRowRanges(subgroupIndex)
                Next
            End If

        End If

    End Sub

#End Region
    '========================================================================
#Region "Make row active range flags keyed"

    ''' <summary>
    ''' Copies each segment's row-based rFirst and RLast into the Hold arrays for CalcRows and
    ''' ChartRows. Element 0 is not copied.
    ''' </summary>
    Private Sub StoreRowRanges()
        ' Store rfirst and RLAST so we can build keyed flags

        ReDim _chartParams.CalcRows.rFirstHold(_chartParams.CalcRows.NumSegments)
        ReDim _chartParams.CalcRows.RLastHold(_chartParams.CalcRows.NumSegments)

        Dim segment As Integer

        For segment = 1 To _chartParams.CalcRows.NumSegments
            _chartParams.CalcRows.rFirstHold(segment) = _chartParams.CalcRows.rFirst(segment)
            _chartParams.CalcRows.RLastHold(segment) = _chartParams.CalcRows.RLast(segment)
        Next

        ReDim _chartParams.ChartRows.rFirstHold(_chartParams.ChartRows.NumSegments)
        ReDim _chartParams.ChartRows.RLastHold(_chartParams.ChartRows.NumSegments)

        For segment = 1 To _chartParams.ChartRows.NumSegments
            _chartParams.ChartRows.rFirstHold(segment) = _chartParams.ChartRows.rFirst(segment)
            _chartParams.ChartRows.RLastHold(segment) = _chartParams.ChartRows.RLast(segment)
        Next

        ' ReDim without Preserve gives zeroed arrays of the same length. UpdateRowRanges treats a
        ' zero rFirst as not yet set.
        ReDim _chartParams.CalcRows.rFirst(_chartParams.CalcRows.NumSegments)
        ReDim _chartParams.CalcRows.RLast(_chartParams.CalcRows.NumSegments)

        ReDim _chartParams.ChartRows.rFirst(_chartParams.ChartRows.NumSegments)
        ReDim _chartParams.ChartRows.RLast(_chartParams.ChartRows.NumSegments)

    End Sub

#End Region

    '========================================================================
#Region "Get row active range flags keyed"
    ''' <summary>
    ''' Converts the saved row ranges into subgroup ranges. For each segment whose saved rows
    ''' contain the current row DegreesOfFreedom, it records the first subgroup seen and the largest
    ''' one. For example, with subgroups of 5 starting at row 1, a segment covering rows 10 to 20
    ''' becomes subgroups 2 to 4.
    ''' </summary>
    Private Sub UpdateRowRanges(ByVal subgroupIndex As Integer)
        'Final we must produce the Rfirst and RLAST
        'according to validrows,Rfirsthold, and Rlasthold
        Dim segment As Integer

        For segment = 1 To _chartParams.CalcRows.NumSegments
            If DegreesOfFreedom >= _chartParams.CalcRows.rFirstHold(segment) And DegreesOfFreedom <= _chartParams.CalcRows.RLastHold(segment) Then
                ' The first call that hits a segment fixes its rFirst. A subgroupIndex of 0 leaves
                ' it unset, so a later call can still fill it.
                If _chartParams.CalcRows.rFirst(segment) = 0 Then _chartParams.CalcRows.rFirst(segment) = subgroupIndex

                If subgroupIndex > _chartParams.CalcRows.RLast(segment) Then _chartParams.CalcRows.RLast(segment) = subgroupIndex
            End If
        Next

        ' ChartRows segments are mapped with the same rule as CalcRows, using their own saved
        ' ranges.
        For segment = 1 To _chartParams.ChartRows.NumSegments
            If DegreesOfFreedom >= _chartParams.ChartRows.rFirstHold(segment) And DegreesOfFreedom <= _chartParams.ChartRows.RLastHold(segment) Then
                If _chartParams.ChartRows.rFirst(segment) = 0 Then _chartParams.ChartRows.rFirst(segment) = subgroupIndex

                If subgroupIndex > _chartParams.ChartRows.RLast(segment) Then _chartParams.ChartRows.RLast(segment) = subgroupIndex
            End If
        Next
    End Sub

#End Region

End Class
End Namespace

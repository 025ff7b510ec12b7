Imports Microsoft.VisualBasic.CompilerServices

Namespace Charting
Partial Friend NotInheritable Class ExpressionParser

#Region " Methods "

#Region " Public "

    Private Sub Prepare()

        ' SourceValues and WorkValues are indexed 1 to PointCount, so both need at least PointCount + 1
        ' entries; index 0 is unused.
        PointCount = RangeRowCount

        If PointCount < 5 Then

            'Error: too few points'
            _errorMessage = ReportSettings.Messages(501)
            Exit Sub

        End If

        ObjectItems = New Object(PointCount) {}

        LeadingMissingCount = 0
        For TableIndex = 1 To PointCount

            If SourceValues(TableIndex) <> -1.7E+308 Then

                'Store nonmissing x value.'
                _currentValue = SourceValues(TableIndex)
                ' Setting the loop variable past PointCount ends the scan at the first regular
                ' value, so LeadingMissingCount is the count of leading missing points.
                TableIndex = PointCount + 1

            Else

                'Special.'
                LeadingMissingCount = TableIndex

            End If

        Next TableIndex

        ' At least five regular points must follow the leading gap; for example, PointCount = 8
        ' allows at most 3 leading missing points.
        If LeadingMissingCount > PointCount - 5 Then

            'Error: not enough data'
            _errorMessage = ReportSettings.Messages(502)
            Exit Sub

        End If

        'If any special x values'
        If LeadingMissingCount > 0 Then

            For TableIndex = 1 To LeadingMissingCount

                ' Leading missing points repeat the first regular value.
                SourceValues(TableIndex) = _currentValue

            Next TableIndex

        End If

        FirstRegular = LeadingMissingCount + 1
        LastRegular = PointCount
        Do While SourceValues(LastRegular) = -1.7E+308 And LastRegular > 0

            LastRegular -= 1

        Loop

        If LastRegular = 0 Then

            'Error: not enough data'
            _errorMessage = ReportSettings.Messages(503)
            Exit Sub

        End If
        If LastRegular <> PointCount Then

            ' Trailing missing points repeat the last regular value.
            For TableIndex = PointCount To LastRegular + 1 Step -1

                SourceValues(TableIndex) = SourceValues(LastRegular)

            Next TableIndex

        End If

        'special x value, find corners. Then put points in middle.'
        For TableIndex = FirstRegular To LastRegular

            ' Each filled point becomes the left end for the next one, so a gap moves halfway each
            ' step; for example, 10, missing, missing, 20 becomes 15 and then 17.5.
            If SourceValues(TableIndex) = -1.7E+308 Then

                'special x found. '
                NextRegular = TableIndex + 1

                'find next regular value.'
                Do While SourceValues(NextRegular) = -1.7E+308 And NextRegular < PointCount

                    NextRegular += 1

                Loop

                If NextRegular = PointCount Then

                    _errorMessage = ReportSettings.Messages(503)
                    Exit Sub

                End If

                'average the two end points.'
                SourceValues(TableIndex) = (SourceValues(TableIndex - 1) + SourceValues(NextRegular)) / 2

            End If

        Next TableIndex

        For _searchIndex = 1 To PointCount

            ObjectItems(_searchIndex) = SourceValues(_searchIndex)

        Next _searchIndex

        ComputeSlopes()

        ' There is no iteration limit, so this loop ends only when RefineSlopes leaves Density at
        ' exactly 0.
        Do

            RefineSlopes()

            '_______Rootfinder convergence test here.___________'
            If Density = 0.0R Then Exit Do

        Loop

        EnforceMonotonicity()

        Do

            RefineSlopes()

            '_______Rootfinder convergence test here.___________'
            If Density = 0.0R Then Exit Do

        Loop

        EnforceMonotonicity()

        ' The values are copied first so that the weighted average reads unsmoothed neighbours;
        ' for example, 2, 4, 10 gives 5, and the two end points stay unchanged.
        For _searchIndex = 1 To PointCount

            ObjectItems(_searchIndex) = WorkValues(_searchIndex)

        Next _searchIndex

        For _searchIndex = 2 To PointCount - 1

            WorkValues(_searchIndex) = 0.25R * ObjectItems(_searchIndex - 1) + 0.5R * ObjectItems(_searchIndex) + 0.25R * ObjectItems(_searchIndex + 1)

        Next _searchIndex

        'Reset original X array'
        ObjectItems = New Object(0) {}

    End Sub

#End Region

#Region " Private "

    ''' <summary>
    ''' Sets MedianResult to the median of MedianInput1, MedianInput2 and MedianInput3; for
    ''' example, 1, 5 and 3 give 3.
    ''' </summary>
    Private Sub TakeMedianOfThree()

        If MedianInput1 <= MedianInput2 Then

            If MedianInput2 <= MedianInput3 Then

                MedianResult = MedianInput2

            ElseIf MedianInput1 >= MedianInput3 Then

                MedianResult = MedianInput1

            Else

                MedianResult = MedianInput3

            End If

        ElseIf MedianInput2 >= MedianInput3 Then

            MedianResult = MedianInput2

        ElseIf MedianInput1 <= MedianInput3 Then

            MedianResult = MedianInput1

        Else

            MedianResult = MedianInput3

        End If

    End Sub


    Private Sub ComputeSlopes()

        MedianInput1 = ObjectItems(1)
        MedianInput2 = ObjectItems(2)
        ' The end value is the median of y1, y2 and the extrapolated 3*y2 - 2*y3; for example, y2
        ' = 4 and y3 = 6 give 0.
        MedianInput3 = 3 * ObjectItems(2) - 2 * ObjectItems(3)

        TakeMedianOfThree()

        WorkValues(1) = MedianResult

        ' Interior points take the median of themselves and their two neighbours, read from
        ' ObjectItems, so earlier results in this pass do not affect later points.
        For _searchIndex = 2 To PointCount - 1

            MedianInput1 = ObjectItems(_searchIndex - 1)
            MedianInput2 = ObjectItems(_searchIndex)
            MedianInput3 = ObjectItems(_searchIndex + 1)

            TakeMedianOfThree()

            WorkValues(_searchIndex) = MedianResult

        Next _searchIndex

        MedianInput1 = ObjectItems(PointCount)
        MedianInput2 = ObjectItems(PointCount - 1)
        MedianInput3 = 3 * ObjectItems(PointCount - 1) - 2 * ObjectItems(PointCount - 2)

        TakeMedianOfThree()

        WorkValues(PointCount) = MedianResult

        'Initialize for the convergence test.'
        Density = 0.0R

        'compute the difference between slopes.'
        For _searchIndex = 1 To PointCount

            'assign the error accumulator.'
            Density += NewLateBinding.LateGet(Nothing, GetType(Math), StringTable2.GetText(166521), New Object() {ObjectItems(_searchIndex) - WorkValues(_searchIndex)}, Nothing, Nothing, Nothing)

        Next _searchIndex

    End Sub


    ''' <summary>
    ''' One more pass of running medians: the last pass's result (WorkValues) becomes the input
    ''' (ObjectItems) and ComputeSlopes smooths it again, leaving in Density how much it changed.
    ''' </summary>
    Private Sub RefineSlopes()

        For _searchIndex = 1 To PointCount

            ObjectItems(_searchIndex) = WorkValues(_searchIndex)

        Next _searchIndex

        ComputeSlopes()

    End Sub


    Private Sub EnforceMonotonicity()

        ' A pair of equal neighbours that forms a peak or a valley is split; a pair that the
        ' series passes straight through is kept.
        If ObjectItems(2) <> ObjectItems(3) Then

        ElseIf (ObjectItems(1) <= ObjectItems(2) And ObjectItems(3) <= ObjectItems(4)) OrElse (ObjectItems(1) >= ObjectItems(2) And ObjectItems(3) >= ObjectItems(4)) Then

        Else

            ' Reading ObjectItems(5) here relies on the five-point minimum checked in Prepare.
            WorkValues(2) = ObjectItems(1)
            MedianInput1 = ObjectItems(3)
            MedianInput2 = ObjectItems(4)
            MedianInput3 = 3 * ObjectItems(4) - 2 * ObjectItems(5)

            TakeMedianOfThree()

            WorkValues(3) = MedianResult

        End If

        For _searchIndex = 3 To PointCount - 2

            If ObjectItems(_searchIndex) <> ObjectItems(_searchIndex + 1) Then

                Continue For

            ElseIf (ObjectItems(_searchIndex - 1) <= ObjectItems(_searchIndex) And ObjectItems(_searchIndex + 1) <= ObjectItems(_searchIndex + 2)) OrElse (ObjectItems(_searchIndex - 1) >= ObjectItems(_searchIndex) And ObjectItems(_searchIndex + 1) >= ObjectItems(_searchIndex + 2)) Then

                Continue For

            End If

            ' Each half of the pair is recomputed with the end rule, extrapolated from its own
            ' side.
            MedianInput1 = ObjectItems(_searchIndex)
            MedianInput2 = ObjectItems(_searchIndex - 1)
            MedianInput3 = 3 * ObjectItems(_searchIndex - 1) - 2 * ObjectItems(_searchIndex - 2)

            TakeMedianOfThree()

            WorkValues(_searchIndex) = MedianResult
            MedianInput1 = ObjectItems(_searchIndex + 1)
            MedianInput2 = ObjectItems(_searchIndex + 2)
            MedianInput3 = 3 * ObjectItems(_searchIndex + 2) - 2 * ObjectItems(_searchIndex + 3)

            TakeMedianOfThree()

            WorkValues(_searchIndex + 1) = MedianResult

        Next _searchIndex

        If ObjectItems(PointCount - 1) <> ObjectItems(PointCount - 2) Then

            Exit Sub

        ElseIf (ObjectItems(PointCount) <= ObjectItems(PointCount - 1) And ObjectItems(PointCount - 2) <= ObjectItems(PointCount - 3)) OrElse (ObjectItems(PointCount) >= ObjectItems(PointCount - 1) And ObjectItems(PointCount - 2) >= ObjectItems(PointCount - 3)) Then

            Exit Sub

        End If

        WorkValues(PointCount - 1) = ObjectItems(PointCount)
        MedianInput1 = ObjectItems(PointCount - 2)
        MedianInput2 = ObjectItems(PointCount - 3)
        MedianInput3 = 3 * ObjectItems(PointCount - 3) - 2 * ObjectItems(PointCount - 4)

        TakeMedianOfThree()

        WorkValues(PointCount - 2) = MedianResult

    End Sub

#End Region

#End Region

End Class
End Namespace

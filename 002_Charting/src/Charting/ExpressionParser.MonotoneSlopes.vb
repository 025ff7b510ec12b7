Imports Microsoft.VisualBasic.CompilerServices

Namespace Charting
Partial Friend NotInheritable Class ExpressionParser

#Region " Methods "

#Region " Public "

    Private Sub Prepare()

        ' SourceValues and DeferredList are indexed 1 to MaxWidth, so both need at least MaxWidth + 1
        ' entries; index 0 is unused.
        MaxWidth = RangeRowCount

        If MaxWidth < 5 Then

            'Error: too few points'
            _errorMessage = ReportSettings.Messages(501)
            Exit Sub

        End If

        ObjectItems = New Object(MaxWidth) {}

        ResourceVersion = 0
        For TableIndex = 1 To MaxWidth

            If SourceValues(TableIndex) <> -1.7E+308 Then

                'Store nonmissing x value.'
                _currentValue = SourceValues(TableIndex)
                ' Setting the loop variable past MaxWidth ends the scan at the first regular
                ' value, so ResourceVersion is the count of leading missing points.
                TableIndex = MaxWidth + 1

            Else

                'Special.'
                ResourceVersion = TableIndex

            End If

        Next TableIndex

        ' At least five regular points must follow the leading gap; for example, MaxWidth = 8
        ' allows at most 3 leading missing points.
        If ResourceVersion > MaxWidth - 5 Then

            'Error: not enough data'
            _errorMessage = ReportSettings.Messages(502)
            Exit Sub

        End If

        'If any special x values'
        If ResourceVersion > 0 Then

            For TableIndex = 1 To ResourceVersion

                ' Leading missing points repeat the first regular value.
                SourceValues(TableIndex) = _currentValue

            Next TableIndex

        End If

        MinWidth = ResourceVersion + 1
        LastPageNumber = MaxWidth
        Do While SourceValues(LastPageNumber) = -1.7E+308 And LastPageNumber > 0

            LastPageNumber -= 1

        Loop

        If LastPageNumber = 0 Then

            'Error: not enough data'
            _errorMessage = ReportSettings.Messages(503)
            Exit Sub

        End If
        If LastPageNumber <> MaxWidth Then

            ' Trailing missing points repeat the last regular value.
            For TableIndex = MaxWidth To LastPageNumber + 1 Step -1

                SourceValues(TableIndex) = SourceValues(LastPageNumber)

            Next TableIndex

        End If

        'special x value, find corners. Then put points in middle.'
        For TableIndex = MinWidth To LastPageNumber

            ' Each filled point becomes the left end for the next one, so a gap moves halfway each
            ' step; for example, 10, missing, missing, 20 becomes 15 and then 17.5.
            If SourceValues(TableIndex) = -1.7E+308 Then

                'special x found. '
                FirstPageNumber = TableIndex + 1

                'find next regular value.'
                Do While SourceValues(FirstPageNumber) = -1.7E+308 And FirstPageNumber < MaxWidth

                    FirstPageNumber += 1

                Loop

                If FirstPageNumber = MaxWidth Then

                    _errorMessage = ReportSettings.Messages(503)
                    Exit Sub

                End If

                'average the two end points.'
                SourceValues(TableIndex) = (SourceValues(TableIndex - 1) + SourceValues(FirstPageNumber)) / 2

            End If

        Next TableIndex

        For _searchIndex = 1 To MaxWidth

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
        For _searchIndex = 1 To MaxWidth

            ObjectItems(_searchIndex) = DeferredList(_searchIndex)

        Next _searchIndex

        For _searchIndex = 2 To MaxWidth - 1

            DeferredList(_searchIndex) = 0.25R * ObjectItems(_searchIndex - 1) + 0.5R * ObjectItems(_searchIndex) + 0.25R * ObjectItems(_searchIndex + 1)

        Next _searchIndex

        'Reset original X array'
        ObjectItems = New Object(0) {}

    End Sub

#End Region

#Region " Private "

    ''' <summary>
    ''' Sets Tolerance to the median of Ratio, Weight and Opacity; for example, 1, 5 and 3 give 3.
    ''' </summary>
    Private Sub ClampSlope()

        If Ratio <= Weight Then

            If Weight <= Opacity Then

                Tolerance = Weight

            ElseIf Ratio >= Opacity Then

                Tolerance = Ratio

            Else

                Tolerance = Opacity

            End If

        ElseIf Weight >= Opacity Then

            Tolerance = Weight

        ElseIf Ratio <= Opacity Then

            Tolerance = Ratio

        Else

            Tolerance = Opacity

        End If

    End Sub


    Private Sub ComputeSlopes()

        Ratio = ObjectItems(1)
        Weight = ObjectItems(2)
        ' The end value is the median of y1, y2 and the extrapolated 3*y2 - 2*y3; for example, y2
        ' = 4 and y3 = 6 give 0.
        Opacity = 3 * ObjectItems(2) - 2 * ObjectItems(3)

        ClampSlope()

        DeferredList(1) = Tolerance

        ' Interior points take the median of themselves and their two neighbours, read from
        ' ObjectItems, so earlier results in this pass do not affect later points.
        For _searchIndex = 2 To MaxWidth - 1

            Ratio = ObjectItems(_searchIndex - 1)
            Weight = ObjectItems(_searchIndex)
            Opacity = ObjectItems(_searchIndex + 1)

            ClampSlope()

            DeferredList(_searchIndex) = Tolerance

        Next _searchIndex

        Ratio = ObjectItems(MaxWidth)
        Weight = ObjectItems(MaxWidth - 1)
        Opacity = 3 * ObjectItems(MaxWidth - 1) - 2 * ObjectItems(MaxWidth - 2)

        ClampSlope()

        DeferredList(MaxWidth) = Tolerance

        'Initialize for the convergence test.'
        Density = 0.0R

        'compute the difference between slopes.'
        For _searchIndex = 1 To MaxWidth

            'assign the error accumulator.'
            Density += NewLateBinding.LateGet(Nothing, GetType(Math), StringTable2.GetText(166521), New Object() {ObjectItems(_searchIndex) - DeferredList(_searchIndex)}, Nothing, Nothing, Nothing)

        Next _searchIndex

    End Sub


    ''' <summary>
    ''' One more pass of running medians: the last pass's result (DeferredList) becomes the input
    ''' (ObjectItems) and ComputeSlopes smooths it again, leaving in Density how much it changed.
    ''' </summary>
    Private Sub RefineSlopes()

        For _searchIndex = 1 To MaxWidth

            ObjectItems(_searchIndex) = DeferredList(_searchIndex)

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
            DeferredList(2) = ObjectItems(1)
            Ratio = ObjectItems(3)
            Weight = ObjectItems(4)
            Opacity = 3 * ObjectItems(4) - 2 * ObjectItems(5)

            ClampSlope()

            DeferredList(3) = Tolerance

        End If

        For _searchIndex = 3 To MaxWidth - 2

            If ObjectItems(_searchIndex) <> ObjectItems(_searchIndex + 1) Then

                Continue For

            ElseIf (ObjectItems(_searchIndex - 1) <= ObjectItems(_searchIndex) And ObjectItems(_searchIndex + 1) <= ObjectItems(_searchIndex + 2)) OrElse (ObjectItems(_searchIndex - 1) >= ObjectItems(_searchIndex) And ObjectItems(_searchIndex + 1) >= ObjectItems(_searchIndex + 2)) Then

                Continue For

            End If

            ' Each half of the pair is recomputed with the end rule, extrapolated from its own
            ' side.
            Ratio = ObjectItems(_searchIndex)
            Weight = ObjectItems(_searchIndex - 1)
            Opacity = 3 * ObjectItems(_searchIndex - 1) - 2 * ObjectItems(_searchIndex - 2)

            ClampSlope()

            DeferredList(_searchIndex) = Tolerance
            Ratio = ObjectItems(_searchIndex + 1)
            Weight = ObjectItems(_searchIndex + 2)
            Opacity = 3 * ObjectItems(_searchIndex + 2) - 2 * ObjectItems(_searchIndex + 3)

            ClampSlope()

            DeferredList(_searchIndex + 1) = Tolerance

        Next _searchIndex

        If ObjectItems(MaxWidth - 1) <> ObjectItems(MaxWidth - 2) Then

            Exit Sub

        ElseIf (ObjectItems(MaxWidth) <= ObjectItems(MaxWidth - 1) And ObjectItems(MaxWidth - 2) <= ObjectItems(MaxWidth - 3)) OrElse (ObjectItems(MaxWidth) >= ObjectItems(MaxWidth - 1) And ObjectItems(MaxWidth - 2) >= ObjectItems(MaxWidth - 3)) Then

            Exit Sub

        End If

        DeferredList(MaxWidth - 1) = ObjectItems(MaxWidth)
        Ratio = ObjectItems(MaxWidth - 2)
        Weight = ObjectItems(MaxWidth - 3)
        Opacity = 3 * ObjectItems(MaxWidth - 3) - 2 * ObjectItems(MaxWidth - 4)

        ClampSlope()

        DeferredList(MaxWidth - 2) = Tolerance

    End Sub

#End Region

#End Region

End Class
End Namespace

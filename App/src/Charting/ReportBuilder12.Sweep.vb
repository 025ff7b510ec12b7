Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

#Region "Variables"
#End Region

#Region "Methods"
    ''' <summary>
    ''' Fills IntArray10 with one slot per pair (i, j), 1 &lt;= i &lt;= j &lt;= 6, walked row by row
    ''' so that IntOption55 runs from 1 to 21. Diagonal slots keep the highest level seen for an
    ''' index. An off-diagonal slot gets a code from 1 to 9 for its two levels. Only labels whose
    ''' Assignments entry is zero take part.
    ''' </summary>
    Private Sub BuildLookupTable()

        IntOption55 = 0
        ReDim IntArray10(21)
        ' IntArray11(i) is the slot of the pair (i, i): 1, 7, 12, 16, 19, 21. Nothing else sets it,
        ' and a pair (i, j) reads it for both indexes before the walk reaches (j, j).
        ReDim IntArray11(6)
        For _rowIndex = 1 To 6
            IntArray11(_rowIndex) = (_rowIndex - 1) * (14 - _rowIndex) \ 2 + 1
        Next _rowIndex

        For _rowIndex = 1 To 6
            For IntOption53 = _rowIndex To 6
                IntOption55 = IntOption55 + 1
                ' IntOption55 still advances for pairs above _size, so slot numbers keep the fixed
                ' layout that IntArray11 assumes; those slots stay zero.
                If _rowIndex <= _size And IntOption53 <= _size Then
                    ' Chr(48 + n) is the digit character for n, so index 3 matches a label whose
                    ' first character is "3".
                    TextOption16 = Chr(48 + _rowIndex)
                    TextOption15 = Chr(48 + IntOption53)
                    If _rowIndex = IntOption53 Then
                        For IntOption104 = 1 To IntOption72
                            If Assignments(IntOption104) = 0 Then
                                ' Only the first matching label with a zero assignment counts. Its
                                ' second character's digit is stored if above the level already held.
                                If Mid(Labels(IntOption104), 1, 1) = TextOption16 And Mid(Labels(IntOption104), 3, 1) = StringTable2.GetText(5584) Then
                                    If IntArray10(IntOption55) < CInt(Val(Mid(Labels(IntOption104), 2, 1))) Then
                                        IntArray10(IntOption55) = CInt(Val(Mid(Labels(IntOption104), 2, 1)))
                                    End If
                                    Exit For
                                End If
                            End If
                        Next IntOption104
                    Else
                        For IntOption104 = 1 To IntOption72
                            If Assignments(IntOption104) = 0 Then
                                ' The first and third characters are the two indexes, and the
                                ' second and fourth are their levels.
                                If Mid(Labels(IntOption104), 1, 1) = TextOption16 And Mid(Labels(IntOption104), 3, 1) = TextOption15 Then
                                    IntOption70 = CInt(Val(Mid(Labels(IntOption104), 2, 1)))
                                    IntOption68 = CInt(Val(Mid(Labels(IntOption104), 4, 1)))
                                    ' A pair label also raises the diagonal slot of each of its
                                    ' indexes, so a level seen only in pair labels still counts as
                                    ' that index's level.
                                    If IntArray10(IntArray11(_rowIndex)) < IntOption70 Then
                                        IntArray10(IntArray11(_rowIndex)) = IntOption70
                                    End If
                                    If IntArray10(IntArray11(IntOption53)) < IntOption68 Then
                                        IntArray10(IntArray11(IntOption53)) = IntOption68
                                    End If
                                    IntOption71 = 10 * IntOption70 + IntOption68
                                    ' Level pairs with both levels in 1..3 map to 1..9, and any
                                    ' other pair gives 0, which leaves the slot untouched.
                                    ' Example: label "1223" is pair (1, 2) with levels 2 and 3, so
                                    ' it gives code 23, mapped to 7. Slot 2 gets 7, slot 1 is
                                    ' raised to at least 2, and slot 7 is raised to at least 3.
                                    Select Case IntOption71
                                        Case 11
                                            IntOption20 = 1
                                        Case 12
                                            IntOption20 = 2
                                        Case 21
                                            IntOption20 = 3
                                        Case 22
                                            IntOption20 = 4
                                        Case 13
                                            IntOption20 = 5
                                        Case 31
                                            IntOption20 = 6
                                        Case 23
                                            IntOption20 = 7
                                        Case 32
                                            IntOption20 = 8
                                        Case 33
                                            IntOption20 = 9
                                        Case Else
                                            IntOption20 = 0
                                    End Select
                                    If IntOption20 > 0 Then
                                        ' The slot starts at zero and the walk exits after the
                                        ' first match, so it ends up holding just that one code.
                                        IntArray10(IntOption55) = IntArray10(IntOption55) * 10 + IntOption20
                                    End If
                                    Exit For
                                End If
                            End If
                        Next IntOption104
                    End If
                End If
            Next IntOption53
        Next _rowIndex
        AppHelpers.Tick()
    End Sub

    ''' <summary>
    ''' Moves one coordinate at a time, starting from the means in _slotMeans. SeriesArray12 is the
    ''' trial point and SeriesArray17 the last base point. RealOption11 is the best objective in the
    ''' current pass and RealOption12 the best at the base. Stops when no coordinate can move or
    ''' when RealOption17 exceeds RealOption75, then calls ComputeWeightedSum.
    ''' </summary>
    Private Sub Run()

        If IntOption101 = 2 Then Return
        BuildLookupTable()

        ReDim IntArray17(_size)
        For IntOption104 = 1 To _size

            ' IntArray17(k) is the level of index k, taken from its diagonal slot; SweepPass uses
            ' it to decide which coordinates may move.
            IntArray17(IntOption104) = IntArray10(IntArray11(IntOption104))
        Next IntOption104

        ReDim SeriesArray12(_size)
        ReDim SeriesArray17(_size)
        ' The intercept plus the weighted extra terms, which are read after the first _size
        ' entries of _slotMeans.
        RealOption18 = SeriesArray16(0)

        If _listedCount > 0 Then
            For IntOption104 = 1 To _listedCount

                RealOption18 = RealOption18 + _slotMeans(_size + IntOption104) * SeriesArray16(IntOption104)
            Next IntOption104
        End If

        For IntOption104 = 1 To _size
            SeriesArray12(IntOption104) = _slotMeans(IntOption104)
        Next IntOption104

        ' RealOption16 is the step and RealOption15 the factor it shrinks by. RealOption14 is a
        ' reference magnitude for telling whether a step still changes a value.
        RealOption17 = 0.0
        RealOption16 = 1.0
        RealOption15 = 1.0 / 10.0
        RealOption14 = 10.0

        For IntOption38 = 1 To _size

            SeriesArray17(IntOption38) = SeriesArray12(IntOption38)
        Next IntOption38

        EvaluateObjective()
        AppHelpers.Tick()

        ' Both best values start from the objective at the start point, which EvaluateObjective
        ' leaves in RealOption13.
        RealOption12 = RealOption13
        RealOption11 = RealOption13
        IntOption19 = 0
        IntOption18 = 0

        Do
            SweepPass()
            AppHelpers.Tick()
            ' A pass counts as failed if no coordinate could move (2 per coordinate) or if it did
            ' not improve on the base.
            If IntOption16 = _size + _size Or RealOption11 >= RealOption12 Then
                IntOption17 = 0
                For IntOption38 = 1 To _size

                    If SeriesArray12(IntOption38) <> SeriesArray17(IntOption38) Then
                        IntOption17 = 1
                        Exit For
                    End If
                Next IntOption38
                ' A trial point that has drifted from the base falls back to the base and retries
                ' at the same step. The step shrinks only when the point already sits on the base,
                ' for example from 1.0 to 0.1.
                If IntOption17 = 1 Then
                    For IntOption38 = 1 To _size

                        SeriesArray12(IntOption38) = SeriesArray17(IntOption38)
                    Next IntOption38
                Else
                    RealOption16 = RealOption16 * RealOption15
                    ' The search stops once even the shrunken step can move no coordinate.
                    If IntOption16 >= _size + _size Then
                        IntOption19 = 1
                    End If
                End If
            Else
                ' Improvement: keep the new best, then jump again by the same displacement, new =
                ' 2 * current - base, and the current point becomes the base. Example: base 2.0
                ' and current 3.0 give a trial of 4.0.
                RealOption12 = RealOption11
                For IntOption38 = 1 To _size

                    RealOption25 = SeriesArray12(IntOption38) + SeriesArray12(IntOption38) - SeriesArray17(IntOption38)
                    SeriesArray17(IntOption38) = SeriesArray12(IntOption38)

                    SeriesArray12(IntOption38) = RealOption25
                Next IntOption38
            End If
            ' IntOption18 cycles 0, 1, 2, 3, 4, 0 across passes.
            IntOption18 = IntOption18 + 1
            If IntOption18 = 5 Then IntOption18 = 0
        Loop Until IntOption19 = 1 Or RealOption17 > RealOption75
        ComputeWeightedSum()

    End Sub

    ''' <summary>
    ''' Each movable coordinate tries +step, then -step through RestoreCell, and keeps a move only
    ''' if the objective drops below RealOption11. IntOption16 adds 2 for a skipped coordinate and 1
    ''' for each direction where the step is too small to change the value.
    ''' </summary>
    Private Sub SweepPass()

        IntOption16 = 0

        For IntOption38 = 1 To _size
            ' And binds tighter than Or. Level 0 is always skipped, level 1 when IntOption100 is
            ' set, and levels above 2 when IntOption99 is set, so level 2 always moves.
            If IntArray17(IntOption38) = 0 Or IntArray17(IntOption38) = 1 And IntOption100 Or IntArray17(IntOption38) > 2 And IntOption99 Then
                IntOption16 = IntOption16 + 2
            Else

                RealOption25 = SeriesArray12(IntOption38)
                SeriesArray12(IntOption38) = RealOption25 + RealOption16

                ' If adding the step changes nothing at the scale of RealOption14, the step has
                ' become too small for this coordinate.
                If SeriesArray12(IntOption38) + RealOption14 = RealOption25 + RealOption14 Then
                    IntOption16 = IntOption16 + 1
                    RestoreCell()
                Else

                    EvaluateObjective()
                    If RealOption13 < RealOption11 Then
                        RealOption11 = RealOption13
                    Else
                        RestoreCell()
                    End If
                End If
            End If
        Next IntOption38
    End Sub

    ''' <summary>
    ''' Tries the opposite step for coordinate IntOption38 from its saved value RealOption25.
    ''' SweepPass sets both of these, so this runs only from there. If the value does not change or
    ''' does not improve, the coordinate returns to RealOption25.
    ''' </summary>
    Private Sub RestoreCell()

        SeriesArray12(IntOption38) = RealOption25 - RealOption16

        If SeriesArray12(IntOption38) + RealOption14 = RealOption25 + RealOption14 Then
            IntOption16 = IntOption16 + 1
            SeriesArray12(IntOption38) = RealOption25
        Else

            EvaluateObjective()
            If RealOption13 < RealOption11 Then
                RealOption11 = RealOption13
            Else
                SeriesArray12(IntOption38) = RealOption25
            End If
        End If
    End Sub
#End Region

End Class
End Namespace

' Selects model terms for removal by a backward search, then records how much each remaining term
' contributes, one after another. ProcessCodes applies InvertBasis to every term. It then
' repeatedly tries each eligible term and permanently removes the one whose change to Matrix03's
' corner cell, relative to Matrix04's, is smallest. InitializeMatrices later starts again from a
' copy of Matrix04, re-enters each term whose Assignments value is not negative, and adds each
' term's change to group totals chosen by its label. IntOption58 is set to the term index before
' every InvertBasis call, so that call depends on this shared field.
Namespace Charting
    Partial Friend NotInheritable Class ReportBuilder12

        Private Sub ProcessCodes()
            ' Applying InvertBasis to every term first gives the full-model state from which each
            ' removal is measured.
            For IntOption58 = 1 To IntOption72
                InvertBasis()
            Next
            AppHelpers.Tick()
            ' _totalSS is the divisor for every relative change below, and RealOption52 is the
            ' value that the changes are measured from.
            _totalSS = Matrix04(IntOption60, IntOption59)
            RealOption52 = Matrix03(IntOption60, IntOption59)
            _keptTermCount = IntOption72

' Target of the GoTo in the neighbour scan below, which starts a new search pass early.
DO_OVER_4:
            Do
                AppHelpers.Tick()
                ' RealOption67 is the ceiling: a term becomes the candidate only if its relative
                ' change is strictly below the best so far. IntOption39 staying 0 means no term
                ' qualified.
                RealOption51 = RealOption67
                IntOption39 = 0
                For IntOption58 = 1 To IntOption72
                    ' A term is eligible only when its IntArray13 flag is 1 and its Assignments
                    ' value is exactly 0. Removed terms carry -1, so they never qualify again.
                    If IntArray13(IntOption58) = 1 And Assignments(IntOption58) = 0 Then
                        ' The two InvertBasis calls on the same term form a trial. The first
                        ' toggles the term so its effect on the corner can be read, and the second
                        ' restores the state before the next term is tried. Dropping the second
                        ' would leave every tried term toggled.
                        InvertBasis()
                        ' Example: baseline 40, trial corner 43 and _totalSS 100 give 3 / 100 =
                        ' 0.03.
                        RealOption50 = Math.Abs(Matrix03(IntOption60, IntOption59) - RealOption52) / _totalSS
                        If RealOption50 < RealOption51 Then
                            RealOption51 = RealOption50
                            IntOption39 = IntOption58
                        End If
                        InvertBasis()
                        TextOption10 = Labels(IntOption58)
                        ComposeLabel(TextOption10, TextOption09, TextArray07)
                    End If
                Next
                If IntOption39 = 0 Then
                    Exit Do
                End If

                TextOption10 = Labels(IntOption39)
                ComposeLabel(TextOption10, TextOption09, TextArray07)
                ' _keptTermCount starts at IntOption72 and drops by one for each accepted term, so
                ' at least one term is always kept.
                If _keptTermCount <= 1 Then
                    Exit Do
                End If
                If RealOption51 > RealOption67 Then
                    Exit Do
                End If

                ' Removal is made permanent by toggling the chosen term once more without undoing
                ' it. The new corner becomes the baseline for the next pass, and -1 excludes the
                ' term from later passes and from InitializeMatrices.
                IntOption58 = IntOption39
                InvertBasis()
                _keptTermCount = _keptTermCount - 1
                RealOption52 = Matrix03(IntOption60, IntOption59)
                Assignments(IntOption39) = -1

                TextOption10 = Labels(IntOption39)
                ' Two neighbour labels are built by lowering one character's code by one: the
                ' fourth character for TextOption12 and the second for TextOption11. For label
                ' "2213" these are "2212" and "2113".
                TextOption16 = Mid(TextOption10, 1, 1)
                TextOption15 = Mid(TextOption10, 3, 1)
                TextOption14 = Mid(TextOption10, 2, 1)
                TextOption13 = Mid(TextOption10, 4, 1)
                TextOption08 = Chr(Asc(TextOption13) - 1)

                TextOption12 = TextOption16 & TextOption14 & TextOption15 & TextOption08
                ' When the lowered character equals this StringTable2 entry, the label is rebuilt
                ' from part of itself plus a different StringTable2 entry.
                If Mid(TextOption12, 4, 1) = StringTable2.GetText(5584) Then
                    TextOption12 = Mid(TextOption12, 1, 2) & StringTable2.GetText(1174652)
                End If

                TextOption11 = TextOption16 & Chr(Asc(TextOption14) - 1) & TextOption15 & TextOption13
                If Mid(TextOption11, 2, 1) = StringTable2.GetText(5584) Then
                    TextOption11 = Mid(TextOption11, 3, 2) & StringTable2.GetText(1174652)
                End If

                ' Each label that matches a neighbour has its Assignments value lowered by one,
                ' and a value reaching exactly 0 makes that term eligible in the next pass. Once
                ' both neighbours have been found, the GoTo starts a new pass and later labels are
                ' not scanned. Otherwise the scan finishes and the Do loop repeats anyway.
                IntOption41 = 0
                IntOption40 = 0
                For IntOption42 = 1 To IntOption72
                    If TextOption12 = Labels(IntOption42) Then
                        IntOption41 = 1
                        Assignments(IntOption42) = Assignments(IntOption42) - 1
                    End If
                    If TextOption11 = Labels(IntOption42) Then
                        IntOption40 = 1
                        Assignments(IntOption42) = Assignments(IntOption42) - 1
                    End If

                    If (IntOption41 + IntOption40) = 2 Then
                        GoTo DO_OVER_4
                    End If
                Next
            Loop
        End Sub

        Private Sub InitializeMatrices()
            ' Copies the upper triangle of Matrix04 into Matrix03. ComputeBlockPosition gives the
            ' storage indices IntOption52 and IntOption51 for each (row, column) pair, and only
            ' pairs with column >= row are visited.
            For _rowIndex = 1 To ColumnCount
                For IntOption53 = _rowIndex To ColumnCount
                    MatrixPrinter.ComputeBlockPosition(_rowIndex, IntOption53, IntOption52, IntOption51)
                    Matrix03(IntOption52, IntOption51) = Matrix04(IntOption52, IntOption51)
                Next
            Next

            IntArray13 = New Integer(IntOption72 + 1) {}
            SeriesArray02 = New Double(IntOption72) {}
            SeriesArray03 = New Double(_size) {}
            IntOption56 = 0
            ' SeriesArray02(0) holds the starting corner value. RealOption49 tracks the previous
            ' corner, so each term's figure is the drop caused by entering it after all earlier
            ' terms in index order.
            SeriesArray02(0) = Matrix04(IntOption60, IntOption59)
            RealOption49 = Matrix04(IntOption60, IntOption59)
            ' There are twenty accumulators. RealOption48 to RealOption39 sum the drops for each
            ' label group, and RealOption38 to RealOption29 count the terms in each group.
            RealOption48 = 0.0#
            RealOption47 = 0.0#
            RealOption46 = 0.0#
            RealOption45 = 0.0#
            RealOption44 = 0.0#
            RealOption43 = 0.0#
            RealOption42 = 0.0#
            RealOption41 = 0.0#
            RealOption40 = 0.0#
            RealOption39 = 0.0#
            RealOption38 = 0.0#
            RealOption37 = 0.0#
            RealOption36 = 0.0#
            RealOption35 = 0.0#
            RealOption34 = 0.0#
            RealOption33 = 0.0#
            RealOption32 = 0.0#
            RealOption31 = 0.0#
            RealOption30 = 0.0#
            RealOption29 = 0.0#

            For IntOption58 = 1 To IntOption72
                If Math.Abs(SeriesArray21(IntOption58)) < ReportSettings.Tolerance Then
                    SeriesArray21(IntOption58) = 0.0#
                End If
                ' Terms with any negative Assignments value are skipped, including those removed
                ' by ProcessCodes. InvertBasis is not undone here, so Matrix03 accumulates every
                ' entered term.
                If Assignments(IntOption58) > -1 Then
                    InvertBasis()
                    ' Example: a previous corner of 100 and a current one of 88 store 12. A drop
                    ' below Tolerance is stored as 0 in SeriesArray02, but the raw value still
                    ' goes into the group sum.
                    RealOption28 = RealOption49 - Matrix03(IntOption60, IntOption59)
                    SeriesArray02(IntOption58) = RealOption28
                    If RealOption28 < ReportSettings.Tolerance Then
                        SeriesArray02(IntOption58) = 0.0#
                    End If
                    TextOption07 = Labels(IntOption58)
                    If Left(TextOption07, 1) = StringTable2.GetText(413408) Then
                        RealOption48 += RealOption28
                        RealOption38 += 1
                    ElseIf Mid(TextOption07, 3, 1) = StringTable2.GetText(5584) Then
                        ' These labels are read as a digit index followed by a digit order, and
                        ' Val gives 0 for a non-digit. Order 1 also copies the term's
                        ' SeriesArray21 value into SeriesArray03 at that index.
                        IntOption38 = CInt(Val(Mid(TextOption07, 1, 1)))
                        IntOption37 = CInt(Val(Mid(TextOption07, 2, 1)))
                        Select Case IntOption37
                            Case 1
                                SeriesArray03(IntOption38) = SeriesArray21(IntOption58)
                                RealOption47 += RealOption28
                                RealOption37 += 1
                            Case 2
                                RealOption46 += RealOption28
                                RealOption36 += 1
                            Case Else
                                RealOption45 += RealOption28
                                RealOption35 += 1
                        End Select
                    Else
                        ' Characters two and four form a two-digit code; for example '1' and '2'
                        ' give 10 * 1 + 2 = 12. Codes 12 and 21 share one total, and codes not
                        ' listed add to no group.
                        IntOption37 = CInt(10.0# * Val(Mid(TextOption07, 2, 1)) + Val(Mid(TextOption07, 4, 1)))
                        Select Case IntOption37
                            Case 11
                                RealOption44 += RealOption28
                                RealOption34 += 1
                            Case 22
                                RealOption40 += RealOption28
                                RealOption30 += 1
                            Case 33
                                RealOption39 += RealOption28
                                RealOption29 += 1
                            Case 12, 21
                                RealOption43 += RealOption28
                                RealOption33 += 1
                            Case 13, 31
                                RealOption42 += RealOption28
                                RealOption32 += 1
                            Case 23, 32
                                RealOption41 += RealOption28
                                RealOption31 += 1
                        End Select
                    End If
                    RealOption49 = Matrix03(IntOption60, IntOption59)
                End If
            Next

            AppHelpers.Tick()
            For _rowIndex = 1 To ColumnCount
                For IntOption53 = _rowIndex To ColumnCount
                    MatrixPrinter.ComputeBlockPosition(_rowIndex, IntOption53, IntOption52, IntOption51)
                    ' Entries below Tolerance are set to zero before Matrix02 receives its copy of
                    ' the final state.
                    If Math.Abs(Matrix03(IntOption52, IntOption51)) < ReportSettings.Tolerance Then
                        Matrix03(IntOption52, IntOption51) = 0.0#
                    End If
                    Matrix02(IntOption52, IntOption51) = Matrix03(IntOption52, IntOption51)
                Next
            Next

            AppHelpers.Tick()
            _termSS = New Double(ColumnCount) {}
            ' After all terms have been entered, the corner value is the residual. Only the last
            ' slot of _termSS is set here.
            _termSS(ColumnCount) = Matrix03(IntOption60, IntOption59)
            _residualSS = Matrix03(IntOption60, IntOption59)
            If _residualSS < ReportSettings.Tolerance Then
                _residualSS = 0.0#
            End If
        End Sub
    End Class
End Namespace

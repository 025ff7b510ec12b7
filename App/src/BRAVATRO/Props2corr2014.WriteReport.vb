' Writes a results table into the shared _report from values that ColumnOptions must already hold
' before the call. WriteReport picks one of three branches by SamplingMethodCode. Each branch
' writes a header block only when at least one of its row flags is nonzero. That block sets the
' style, column tabs, an optional title, a line quoting a sample's Proportion, and three heading
' lines. The branch then writes one seven-column row per nonzero flag, an optional closing note,
' and the final commits. The rows are staged in the class-level _rowValues array, and the Case
' Else branch also overwrites the class members Tolerance and ReportTitle.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class Props2corr2014

#Region " AsyMP Output "

    ''' <summary>
    ''' Every branch follows the same order: header, then rows in a fixed code order, then the
    ''' closing note and commits. When all of a branch's flags are zero, nothing is written and
    ''' nothing is committed. Row columns 2 to 4 repeat the same Rho, Z and Difference values with
    ''' ValueFormat in every row. Only the label in column 1 and the statistic, probability and
    ''' decision in columns 5 to 7 change from row to row.
    ''' </summary>
    Private Sub WriteReport()

        ' Code 0 can give up to four rows and uses report style 11. Code 1 and every other code
        ' give up to two rows each and use style 9. For example, a code of 2 or -1 goes to Case
        ' Else.
        Select Case ColumnOptions.SamplingMethodCode
            Case 0
                ' The Or of the four flags is nonzero when at least one flag is nonzero. So one
                ' combined header covers every row this branch may write. For example, flags 0, 0,
                ' 1 and 0 give 1, and the header is written; all zeros give 0, and the branch
                ' writes nothing.
                If (ColumnOptions.PopulationSizeFirst Or ColumnOptions.LowerBoundFirst Or ColumnOptions.UpperBoundFirst Or ColumnOptions.PopulationSizeSecond) <> 0 Then
                    ReportSettings.LayoutSettings.ReportStyle = 11
                    _report.TitleRuler = _rulers(2)
                    ReportPrinter.PrintReport(_report)
                    ' The same ten values appear in all three branches, so the column layout
                    ' matches whichever sampling method is reported. A change here has to be
                    ' repeated in the other two branches to keep the reports aligned.
                    Dim bOrder As Double() = New Double() {0, 0.5, 2.4, 1, 1, 0.9, 0.9, 0.3, 0.7, 0.7}
                    ReportPrinter.ApplyPresetTabs(3, bOrder, _rulers(6))
                    ReportPrinter.ApplyTabsToSelection(_rulers(6), _report)
                    ReportPrinter.SetPosition(_report, 1, 1)
                    _report.FirstSectionTitle = 1
                    ReportPrinter.WriteTitle(StringTable2.GetText(1085417), 0, _report)
                    ReportPrinter.SetPosition(_report, 0, 0)
                    ' The header line joins two text pieces with FourthSample.Proportion, inserted
                    ' twice. The Commit right after it ends this cell before the heading records
                    ' begin.
                    ReportPrinter.WriteCell(StringTable2.GetText(1085526) & ColumnOptions.FourthSample.Proportion & StringTable2.GetText(1085555) & ColumnOptions.FourthSample.Proportion, 0, _report)
                    ReportPrinter.Commit(_report)
                    ReportPrinter.SetPosition(_report, 1, 1)

                    ' Each WriteRecord call passes seven text and number pairs, one per column,
                    ' and the three calls stack into a three-line column heading. The last column
                    ' of the third line prefixes AlphaLabel, so the heading reflects the current
                    ' alpha. These three calls are repeated verbatim in the other branches.
                    ReportPrinter.WriteRecord(StringTable2.GetText(1085594), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(271949), 0, StringTable2.GetText(1085613), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(713949), 0, _report)
                    ReportPrinter.WriteRecord(StringTable2.GetText(402948), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(530911), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(1057602), 0, _report)
                    ReportPrinter.WriteRecord(StringTable2.GetText(1085632), 0, StringTable2.GetText(1085651), 0, StringTable2.GetText(1085656), 0, StringTable2.GetText(1085661), 0, StringTable2.GetText(962841), 0, StringTable2.GetText(527484), 0, ColumnOptions.AlphaLabel & StringTable2.GetText(269294), 0, _report)
                    ReportPrinter.SetPosition(_report, 0, 0)
                End If

                ' Each row is guarded by its own flag, and the rows always appear in this code
                ' order, whatever order the flags were set in.
                If ColumnOptions.PopulationSizeFirst <> 0 Then
                    ' ReDim without Preserve makes a fresh eight-slot array, with slot 0 unused,
                    ' for every row. Without it, a row whose decision is skipped below would reuse
                    ' the previous row's decision text.
                    ReDim _rowValues(7)
                    _rowValues(1) = StringTable2.GetText(1085676)
                    _rowValues(2) = FormatHelpers.FormatNumber(ColumnOptions.Rho.Value, ColumnOptions.ValueFormat)
                    _rowValues(3) = FormatHelpers.FormatNumber(ColumnOptions.Z.Value, ColumnOptions.ValueFormat)
                    _rowValues(4) = FormatHelpers.FormatNumber(ColumnOptions.Difference.Value, ColumnOptions.ValueFormat)
                    _rowValues(5) = FormatHelpers.FormatNumber(ColumnOptions.SeventhSample.Statistic, ColumnOptions.StatFormat)
                    _rowValues(6) = FormatHelpers.FormatNumber(ColumnOptions.SeventhSample.PValue, ColumnOptions.ProbFormat)
                    ' This row takes its decision text ready-made from SeventhSample, while the
                    ' next three rows work theirs out against Alpha2.
                    _rowValues(7) = ColumnOptions.SeventhSample.Decision
                    ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
                End If
                ' This row reads Ts and Prob from SixthSample instead of Statistic and PValue.
                If ColumnOptions.LowerBoundFirst <> 0 Then
                    ReDim _rowValues(7)
                    _rowValues(1) = StringTable2.GetText(1085697)
                    _rowValues(2) = FormatHelpers.FormatNumber(ColumnOptions.Rho.Value, ColumnOptions.ValueFormat)
                    _rowValues(3) = FormatHelpers.FormatNumber(ColumnOptions.Z.Value, ColumnOptions.ValueFormat)
                    _rowValues(4) = FormatHelpers.FormatNumber(ColumnOptions.Difference.Value, ColumnOptions.ValueFormat)
                    _rowValues(5) = FormatHelpers.FormatNumber(ColumnOptions.SixthSample.Ts, ColumnOptions.StatFormat)
                    _rowValues(6) = FormatHelpers.FormatNumber(ColumnOptions.SixthSample.Prob, ColumnOptions.ProbFormat)
                    ' A probability equal to -1.7E+308 gets no decision, and column 7 stays empty
                    ' because of the ReDim above. The probability itself is still formatted into
                    ' column 6.
                    If ColumnOptions.SixthSample.Prob <> -1.7E+308 Then
                        ' The test is strict. With Alpha2 = 0.05, a Prob of 0.03 gets the first
                        ' decision text, while a Prob of exactly 0.05 gets the second.
                        If ColumnOptions.SixthSample.Prob < ColumnOptions.Alpha2 Then
                            _rowValues(7) = StringTable2.GetText(275725)
                        Else
                            _rowValues(7) = StringTable2.GetText(275732)
                        End If
                    End If
                    ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
                End If

                ' This row mirrors the previous one but reads FifthSample's Ts and Prob.
                If ColumnOptions.UpperBoundFirst <> 0 Then
                    ReDim _rowValues(7)
                    _rowValues(1) = StringTable2.GetText(1085712)
                    _rowValues(2) = FormatHelpers.FormatNumber(ColumnOptions.Rho.Value, ColumnOptions.ValueFormat)
                    _rowValues(3) = FormatHelpers.FormatNumber(ColumnOptions.Z.Value, ColumnOptions.ValueFormat)
                    _rowValues(4) = FormatHelpers.FormatNumber(ColumnOptions.Difference.Value, ColumnOptions.ValueFormat)
                    _rowValues(5) = FormatHelpers.FormatNumber(ColumnOptions.FifthSample.Ts, ColumnOptions.StatFormat)
                    _rowValues(6) = FormatHelpers.FormatNumber(ColumnOptions.FifthSample.Prob, ColumnOptions.ProbFormat)
                    If ColumnOptions.FifthSample.Prob <> -1.7E+308 Then
                        If ColumnOptions.FifthSample.Prob < ColumnOptions.Alpha2 Then
                            _rowValues(7) = StringTable2.GetText(275725)
                        Else
                            _rowValues(7) = StringTable2.GetText(275732)
                        End If
                    End If
                    ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
                End If

                ' This row uses ThirdSample's Statistic and PValue, with the same sentinel check
                ' and strict comparison against Alpha2 as the two rows above.
                If ColumnOptions.PopulationSizeSecond <> 0 Then
                    ReDim _rowValues(7)
                    _rowValues(1) = StringTable2.GetText(668072)
                    _rowValues(2) = FormatHelpers.FormatNumber(ColumnOptions.Rho.Value, ColumnOptions.ValueFormat)
                    _rowValues(3) = FormatHelpers.FormatNumber(ColumnOptions.Z.Value, ColumnOptions.ValueFormat)
                    _rowValues(4) = FormatHelpers.FormatNumber(ColumnOptions.Difference.Value, ColumnOptions.ValueFormat)
                    _rowValues(5) = FormatHelpers.FormatNumber(ColumnOptions.ThirdSample.Statistic, ColumnOptions.StatFormat)
                    _rowValues(6) = FormatHelpers.FormatNumber(ColumnOptions.ThirdSample.PValue, ColumnOptions.ProbFormat)
                    If ColumnOptions.ThirdSample.PValue <> -1.7E+308 Then
                        If ColumnOptions.ThirdSample.PValue < ColumnOptions.Alpha2 Then
                            _rowValues(7) = StringTable2.GetText(275725)
                        Else
                            _rowValues(7) = StringTable2.GetText(275732)
                        End If
                    End If
                    ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
                End If

                ' The closing note is written only with the first row's flag, even when other rows
                ' were written. The Commit before it separates the note from the table rows.
                If ColumnOptions.PopulationSizeFirst <> 0 Then
                    ReportPrinter.Commit(_report)
                    ReportPrinter.WriteCell(StringTable2.GetText(1085737), 0, _report)
                End If
                ' This uses the same flag test as the header, so every header written here is
                ' matched by these two closing commits, and nothing is committed when no header
                ' was written.
                If (ColumnOptions.PopulationSizeFirst Or ColumnOptions.LowerBoundFirst Or ColumnOptions.UpperBoundFirst Or ColumnOptions.PopulationSizeSecond) <> 0 Then
                    ReportPrinter.Commit(_report)
                    ReportPrinter.Commit(_report)
                End If


            ' This branch writes at most two rows. Both rows take their decisions directly from
            ' the sample objects instead of comparing against Alpha2.
            Case 1
                ' With both flags zero, no header, no rows and no commits are written for this
                ' code.
                If (ColumnOptions.LowerBoundSecond Or ColumnOptions.UpperBoundSecond) <> 0 Then
                    ReportSettings.LayoutSettings.ReportStyle = 9
                    _report.TitleRuler = _rulers(2)
                    ReportPrinter.PrintReport(_report)
                    Dim bOrder As Double() = New Double() {0, 0.5, 2.4, 1, 1, 0.9, 0.9, 0.3, 0.7, 0.7}
                    ReportPrinter.ApplyPresetTabs(3, bOrder, _rulers(6))
                    ReportPrinter.ApplyTabsToSelection(_rulers(6), _report)
                    ReportPrinter.SetPosition(_report, 1, 1)
                    _report.FirstSectionTitle = 1
                    ' ProcId values 339 and 350 share one title. Any other value writes no title,
                    ' but the rest of the header is still written.
                    Select Case ProcId
                        Case 339
                            ReportPrinter.WriteTitle(StringTable2.GetText(1085881), 0, _report)
                        Case 351
                            ReportPrinter.WriteTitle(StringTable2.GetText(1086002), 0, _report)
                        Case 349
                            ReportPrinter.WriteTitle(StringTable2.GetText(1086113), 0, _report)
                        Case 350
                            ReportPrinter.WriteTitle(StringTable2.GetText(1085881), 0, _report)
                    End Select

                    ReportPrinter.SetPosition(_report, 0, 0)
                    ' Unlike Case 0, the header line quotes SecondSample.Proportion, twice, with
                    ' this branch's own text pieces around it.
                    ReportPrinter.WriteCell(StringTable2.GetText(1086216) & ColumnOptions.SecondSample.Proportion & StringTable2.GetText(1086245) & ColumnOptions.SecondSample.Proportion, 0, _report)
                    ReportPrinter.Commit(_report)
                    ReportPrinter.SetPosition(_report, 1, 1)

                    ReportPrinter.WriteRecord(StringTable2.GetText(1085594), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(271949), 0, StringTable2.GetText(1085613), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(713949), 0, _report)
                    ReportPrinter.WriteRecord(StringTable2.GetText(402948), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(530911), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(1057602), 0, _report)
                    ReportPrinter.WriteRecord(StringTable2.GetText(1085632), 0, StringTable2.GetText(1085651), 0, StringTable2.GetText(1085656), 0, StringTable2.GetText(1085661), 0, StringTable2.GetText(962841), 0, StringTable2.GetText(527484), 0, ColumnOptions.AlphaLabel & StringTable2.GetText(269294), 0, _report)
                    ReportPrinter.SetPosition(_report, 0, 0)
                End If
                ' This row uses SecondSample's Statistic, PValue and Decision and reuses Case 0's
                ' label for its first row.
                If ColumnOptions.LowerBoundSecond <> 0 Then
                    ReDim _rowValues(7)
                    _rowValues(1) = StringTable2.GetText(1085676)
                    _rowValues(2) = FormatHelpers.FormatNumber(ColumnOptions.Rho.Value, ColumnOptions.ValueFormat)
                    _rowValues(3) = FormatHelpers.FormatNumber(ColumnOptions.Z.Value, ColumnOptions.ValueFormat)
                    _rowValues(4) = FormatHelpers.FormatNumber(ColumnOptions.Difference.Value, ColumnOptions.ValueFormat)
                    _rowValues(5) = FormatHelpers.FormatNumber(ColumnOptions.SecondSample.Statistic, ColumnOptions.StatFormat)
                    _rowValues(6) = FormatHelpers.FormatNumber(ColumnOptions.SecondSample.PValue, ColumnOptions.ProbFormat)
                    _rowValues(7) = ColumnOptions.SecondSample.Decision
                    ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)

                End If

                ' This row uses FourthSample, with the label Case 0 gives to its
                ' PopulationSizeSecond row.
                If ColumnOptions.UpperBoundSecond <> 0 Then
                    ReDim _rowValues(7)
                    _rowValues(1) = StringTable2.GetText(668072)
                    _rowValues(2) = FormatHelpers.FormatNumber(ColumnOptions.Rho.Value, ColumnOptions.ValueFormat)
                    _rowValues(3) = FormatHelpers.FormatNumber(ColumnOptions.Z.Value, ColumnOptions.ValueFormat)
                    _rowValues(4) = FormatHelpers.FormatNumber(ColumnOptions.Difference.Value, ColumnOptions.ValueFormat)
                    _rowValues(5) = FormatHelpers.FormatNumber(ColumnOptions.FourthSample.Statistic, ColumnOptions.StatFormat)
                    _rowValues(6) = FormatHelpers.FormatNumber(ColumnOptions.FourthSample.PValue, ColumnOptions.ProbFormat)
                    _rowValues(7) = ColumnOptions.FourthSample.Decision
                    ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)

                End If

                ' As in Case 0, the closing note depends only on the first flag of this branch.
                If ColumnOptions.LowerBoundSecond <> 0 Then
                    ReportPrinter.Commit(_report)
                    ReportPrinter.WriteCell(StringTable2.GetText(1085737), 0, _report)
                End If

                If (ColumnOptions.LowerBoundSecond Or ColumnOptions.UpperBoundSecond) <> 0 Then
                    ReportPrinter.Commit(_report)
                    ReportPrinter.Commit(_report)
                End If

            ' This branch takes its two rows from the same samples as Case 1, but it reports the
            ' complement of each PValue instead of the PValue itself. It also works out the
            ' decision from that complement.
            Case Else
                ' This header block matches Case 1's apart from the title texts and the two text
                ' pieces around SecondSample.Proportion.
                If (ColumnOptions.LowerBoundThird Or ColumnOptions.UpperBoundThird) <> 0 Then
                    ReportSettings.LayoutSettings.ReportStyle = 9
                    _report.TitleRuler = _rulers(2)
                    ReportPrinter.PrintReport(_report)
                    Dim bOrder As Double() = New Double() {0, 0.5, 2.4, 1, 1, 0.9, 0.9, 0.3, 0.7, 0.7}
                    ReportPrinter.ApplyPresetTabs(3, bOrder, _rulers(6))
                    ReportPrinter.ApplyTabsToSelection(_rulers(6), _report)
                    ReportPrinter.SetPosition(_report, 1, 1)
                    _report.FirstSectionTitle = 1
                    ' ProcId values 339 and 350 share one title here too. Any other value writes no
                    ' title.
                    Select Case ProcId
                        Case 339
                            ReportPrinter.WriteTitle(StringTable2.GetText(1086284), 0, _report)
                        Case 351
                            ReportPrinter.WriteTitle(StringTable2.GetText(1086405), 0, _report)
                        Case 349
                            ReportPrinter.WriteTitle(StringTable2.GetText(1086516), 0, _report)
                        Case 350
                            ReportPrinter.WriteTitle(StringTable2.GetText(1086284), 0, _report)
                    End Select
                    ReportPrinter.SetPosition(_report, 0, 0)
                    ReportPrinter.WriteCell(StringTable2.GetText(1086619) & ColumnOptions.SecondSample.Proportion & StringTable2.GetText(1086648) & ColumnOptions.SecondSample.Proportion, 0, _report)
                    ReportPrinter.Commit(_report)
                    ReportPrinter.SetPosition(_report, 1, 1)

                    ReportPrinter.WriteRecord(StringTable2.GetText(1085594), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(271949), 0, StringTable2.GetText(1085613), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(713949), 0, _report)
                    ReportPrinter.WriteRecord(StringTable2.GetText(402948), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(530911), 0, StringTable2.GetText(402948), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(1057602), 0, _report)
                    ReportPrinter.WriteRecord(StringTable2.GetText(1085632), 0, StringTable2.GetText(1085651), 0, StringTable2.GetText(1085656), 0, StringTable2.GetText(1085661), 0, StringTable2.GetText(962841), 0, StringTable2.GetText(527484), 0, ColumnOptions.AlphaLabel & StringTable2.GetText(269294), 0, _report)
                    ReportPrinter.SetPosition(_report, 0, 0)

                End If

                ' Tolerance and ReportTitle are class members, not locals. Each row overwrites
                ' them, and they keep the last row's values after the method returns. ReportTitle
                ' holds decision text here, not a title.
                If ColumnOptions.LowerBoundThird <> 0 Then
                    ' The sentinel passes straight through: Tolerance takes -1.7E+308 and the
                    ' decision is an empty string. No complement is taken, so 1 minus the sentinel
                    ' never reaches the report.
                    If ColumnOptions.SecondSample.PValue = -1.7E+308 Then
                        Tolerance = -1.7E+308
                        ReportTitle = System.String.Empty
                    Else
                        ' The complement is compared with Alpha2 using a strict less-than. For
                        ' example, a PValue of 0.98 gives 0.02, which is below 0.05, so the first
                        ' decision text is used. A PValue of 0.9 gives 0.1, so the second is used.
                        Tolerance = 1 - ColumnOptions.SecondSample.PValue
                        If Tolerance < ColumnOptions.Alpha2 Then
                            ReportTitle = StringTable2.GetText(275725)
                        Else
                            ReportTitle = StringTable2.GetText(275732)
                        End If
                    End If
                    ReDim _rowValues(7)
                    _rowValues(1) = StringTable2.GetText(1085676)
                    _rowValues(2) = FormatHelpers.FormatNumber(ColumnOptions.Rho.Value, ColumnOptions.ValueFormat)
                    _rowValues(3) = FormatHelpers.FormatNumber(ColumnOptions.Z.Value, ColumnOptions.ValueFormat)
                    _rowValues(4) = FormatHelpers.FormatNumber(ColumnOptions.Difference.Value, ColumnOptions.ValueFormat)
                    _rowValues(5) = FormatHelpers.FormatNumber(ColumnOptions.SecondSample.Statistic, ColumnOptions.StatFormat)
                    ' Column 6 shows the complement, or the sentinel, rather than
                    ' SecondSample.PValue. This keeps the printed probability consistent with the
                    ' decision in column 7.
                    _rowValues(6) = FormatHelpers.FormatNumber(Tolerance, ColumnOptions.ProbFormat)
                    _rowValues(7) = ReportTitle

                    ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)

                End If

                ' This row repeats the steps above for FourthSample. Tolerance and ReportTitle are
                ' overwritten again, so the values from the previous row are lost.
                If ColumnOptions.UpperBoundThird <> 0 Then
                    If ColumnOptions.FourthSample.PValue = -1.7E+308 Then
                        Tolerance = -1.7E+308
                        ReportTitle = System.String.Empty
                    Else
                        ' For example, a PValue of 0.96 gives a Tolerance of about 0.04, which is
                        ' below an Alpha2 of 0.05, so the first decision text is used.
                        Tolerance = 1 - ColumnOptions.FourthSample.PValue
                        If Tolerance < ColumnOptions.Alpha2 Then
                            ReportTitle = StringTable2.GetText(275725)
                        Else
                            ReportTitle = StringTable2.GetText(275732)
                        End If
                    End If

                    ReDim _rowValues(7)
                    _rowValues(1) = StringTable2.GetText(668072)
                    _rowValues(2) = FormatHelpers.FormatNumber(ColumnOptions.Rho.Value, ColumnOptions.ValueFormat)
                    _rowValues(3) = FormatHelpers.FormatNumber(ColumnOptions.Z.Value, ColumnOptions.ValueFormat)
                    _rowValues(4) = FormatHelpers.FormatNumber(ColumnOptions.Difference.Value, ColumnOptions.ValueFormat)
                    _rowValues(5) = FormatHelpers.FormatNumber(ColumnOptions.FourthSample.Statistic, ColumnOptions.StatFormat)
                    _rowValues(6) = FormatHelpers.FormatNumber(Tolerance, ColumnOptions.ProbFormat)
                    _rowValues(7) = ReportTitle
                    ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)

                End If


                ' Again, only the first flag of this branch adds the closing note after a Commit.
                If ColumnOptions.LowerBoundThird <> 0 Then
                    ReportPrinter.Commit(_report)
                    ReportPrinter.WriteCell(StringTable2.GetText(1085737), 0, _report)

                End If

                ' This matches the header test for this branch, so the two closing commits happen
                ' exactly when a header was written.
                If (ColumnOptions.LowerBoundThird Or ColumnOptions.UpperBoundThird) <> 0 Then
                    ReportPrinter.Commit(_report)
                    ReportPrinter.Commit(_report)
                End If

        End Select


    End Sub

#End Region


End Class
End Namespace

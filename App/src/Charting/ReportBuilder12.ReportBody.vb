' Writes a table of per-term results. WriteReportBody walks indexes 1 to IntOption72 and keeps
' only those whose Assignments entry is above -1. For each kept term it writes a header through
' WriteTitleBlock at the start of each page group, decodes the term's label with ParseLineCode,
' and passes the row to CalculateSqrtResults with either the error or the pure-error mean square
' and df. The methods share class fields: the loop counter IntOption103 is the input ParseLineCode
' reads, and TextOption04/TextOption05 are the outputs it leaves for the body. When IntOption106
' is nonzero, an equation string builds up in TextOption01 and is printed after the table.
' WriteSummaryBlock builds a separate two-row header in the same layout.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

    Private Sub ParseLineCode()

        ' Decodes Labels(IntOption103) into the row label TextOption05 and, when IntOption106 is
        ' nonzero, the equation label TextOption04 from TextArray11. A code that starts with the
        ' marker text holds a numeric index after its first character, looked up through
        ' _listedVars.
        If Left$(Labels(IntOption103), 1) = StringTable2.GetText(413408) Then
            ' Val reads every character after the first, so this form can carry a multi-digit
            ' index, unlike the one-character index in the other branches.
            IntOption104 = Val(Right$(Labels(IntOption103), Len(Labels(IntOption103)) - 1))
            TextOption05 = TextArray10(_listedVars(IntOption104))
            If IntOption106 Then
                TextOption04 = TextArray11(_listedVars(IntOption104))
            End If
        ElseIf Mid(Labels(IntOption103), 2, 3) = StringTable2.GetText(5766) Then
            ' Only character 1 is read, so through this path IntArray12 can only be indexed 0 to
            ' 9, and a non-digit gives Val = 0.
            IntOption104 = Val(Mid(Labels(IntOption103), 1, 1))
            TextOption05 = TextArray10(IntArray12(IntOption104))
            If IntOption106 Then
                TextOption04 = TextArray11(IntArray12(IntOption104))
            End If
        ElseIf Mid(Labels(IntOption103), 2, 3) = StringTable2.GetText(5817) Then
            IntOption104 = Val(Mid(Labels(IntOption103), 1, 1))
            TextOption05 = TextArray10(IntArray12(IntOption104))
            ' The same suffix is added to the equation label below, so the row label and the
            ' equation label stay in step.
            TextOption05 = TextOption05 & StringTable2.GetText(1174836)
            FormatHelpers.FormatLabel(TextOption05, StringTable2.GetText(50052))
            If IntOption106 Then
                TextOption04 = TextArray11(IntArray12(IntOption104))
                TextOption04 = TextOption04 & StringTable2.GetText(1174836)
                FormatHelpers.FormatLabel(TextOption04, StringTable2.GetText(50052))
            End If
        ElseIf Mid(Labels(IntOption103), 2, 3) = StringTable2.GetText(5837) Then
            IntOption104 = Val(Mid(Labels(IntOption103), 1, 1))
            TextOption05 = TextArray10(IntArray12(IntOption104))
            TextOption05 = TextOption05 & StringTable2.GetText(1174841)
            FormatHelpers.FormatLabel(TextOption05, StringTable2.GetText(50052))
            If IntOption106 Then
                TextOption04 = TextArray11(IntArray12(IntOption104))
                TextOption04 = TextOption04 & StringTable2.GetText(1174841)
                FormatHelpers.FormatLabel(TextOption04, StringTable2.GetText(50052))
            End If
        Else
            ' Two-factor form: characters 1 and 3 are the factor indexes, and characters 2 and 4
            ' are optional qualifiers. For example, a code whose first and third characters are
            ' "2" and "5" gives IntOption104 = 2 and IntOption38 = 5.
            IntOption104 = Val(Mid(Labels(IntOption103), 1, 1))
            IntOption38 = Val(Mid(Labels(IntOption103), 3, 1))
            TextOption03 = TextArray10(IntArray12(IntOption104))
            TextOption02 = TextArray10(IntArray12(IntOption38))
            ' A qualifier equal to the GetText(28068) text is left off, so the factor name stands
            ' alone.
            If Mid(Labels(IntOption103), 2, 1) <> StringTable2.GetText(28068) Then
                TextOption03 = TextOption03 & StringTable2.GetText(180183) & Mid(Labels(IntOption103), 2, 1)
            End If
            If Mid(Labels(IntOption103), 4, 1) <> StringTable2.GetText(28068) Then
                TextOption02 = TextOption02 & StringTable2.GetText(180183) & Mid(Labels(IntOption103), 4, 1)
            End If
            TextOption05 = TextOption03 & StringTable2.GetText(181313) & TextOption02
            FormatHelpers.FormatLabel(TextOption05, StringTable2.GetText(50052))
            If IntOption106 Then
                ' The equation labels repeat the same build from TextArray11, reusing the two
                ' indexes parsed above.
                TextOption03 = TextArray11(IntArray12(IntOption104))
                TextOption02 = TextArray11(IntArray12(IntOption38))
                If Mid(Labels(IntOption103), 2, 1) <> StringTable2.GetText(28068) Then
                    TextOption03 = TextOption03 & StringTable2.GetText(180183) & Mid(Labels(IntOption103), 2, 1)
                End If
                If Mid(Labels(IntOption103), 4, 1) <> StringTable2.GetText(28068) Then
                    TextOption02 = TextOption02 & StringTable2.GetText(180183) & Mid(Labels(IntOption103), 4, 1)
                End If
                TextOption04 = TextOption03 & StringTable2.GetText(181313) & TextOption02
                FormatHelpers.FormatLabel(TextOption04, StringTable2.GetText(50052))
            End If
        End If

    End Sub
    Private Sub WriteTitleBlock()

        ' Ruler 6 serves the title, ruler 1 the title line, ruler 7 the column headings and ruler
        ' 8 the data rows that follow. The rulers are applied in that order, so the caller's rows
        ' use ruler 8.
        ReportBlock.TitleRuler = _rulers(6)
        ReportPrinter.PrintReport(ReportBlock)
        ReportPrinter.ApplyTabsToSelection(_rulers(1), ReportBlock)
        ReportPrinter.SetPosition(ReportBlock, 1, 1)
        ' When IntOption04 is not 1, the title gets _messageTexts(10) appended after a separator
        ' text.
        If IntOption04 = 1 Then
            ReportPrinter.WriteTitle(_messageTexts(73), 0, ReportBlock)
        Else
            ReportPrinter.WriteTitle(_messageTexts(73) & StringTable2.GetText(50052) & _messageTexts(10), 0, ReportBlock)
        End If
        ReportPrinter.ApplyTabsToSelection(_rulers(7), ReportBlock)
        ReportBlock.Underline = True
        ReportPrinter.SetPosition(ReportBlock, 1, 0)

        ' Two heading rows of seven columns are written. This first row is underlined, and its
        ' blank cells leave room for headings that take only one line.
        ReportPrinter.WriteCell("", 0, "", 0, _messageTexts(51), 0, _messageTexts(69), 0, "", 0, _messageTexts(49), 0, _messageTexts(11), 0, ReportBlock)

        ReportPrinter.SetPosition(ReportBlock, 1, 1)
        ReportPrinter.WriteCell(_messageTexts(77), 0, _messageTexts(46), 0, _messageTexts(95), 0, _messageTexts(70), 0, _messageTexts(71), 0, _messageTexts(72), 0, _messageTexts(17), 0, ReportBlock)
        ReportPrinter.SetPosition(ReportBlock, 0, 0)
        ReportPrinter.ApplyTabsToSelection(_rulers(8), ReportBlock)

    End Sub

    Private Sub WriteReportBody()

        ' This mode with a zero _pureErrorDf has no rows to report, so not even the title is
        ' written.
        If IntOption04 = 2 And _pureErrorDf = 0 Then Exit Sub

        ' ReportStyle is 4, plus one for each assigned term, plus 2 when an equation is wanted.
        ' For example, three assigned terms with IntOption106 set give 4 + 3 + 2 = 9.
        ReportSettings.LayoutSettings.ReportStyle = 4
        For IntOption103 = 1 To IntOption72
            If Assignments(IntOption103) > -1 Then
                ReportSettings.LayoutSettings.ReportStyle = ReportSettings.LayoutSettings.ReportStyle + 1
            End If
        Next IntOption103
        If IntOption106 <> 0 Then ReportSettings.LayoutSettings.ReportStyle = ReportSettings.LayoutSettings.ReportStyle + 2

        ' IntOption03 = -1 marks that the row for series index 0 has not been written yet, so it
        ' is written only once, before the first assigned term.
        IntOption03 = -1

        ' IntOption18 counts the rows in the current page group. When it is 1, a fresh title block
        ' is written.
        IntOption18 = 0

        TextOption01 = ""
        ReportBlock.FirstSectionTitle = 1
        For IntOption103 = 1 To IntOption72
            If Assignments(IntOption103) > -1 Then

                IntOption18 = IntOption18 + 1
                If IntOption18 = 1 Then WriteTitleBlock()

                If IntOption03 = -1 Then
                    If IntOption106 Then
                        If IntOption91 = 2 Then
                            ' When IntOption91 = 2 the value goes through CSng, which trims the
                            ' displayed digits to single precision. The same applies to every term
                            ' added below.
                            TextOption01 = CSng(SeriesArray16(0))
                        Else
                            TextOption01 = SeriesArray16(0)
                        End If
                    End If

                    ' Passing -1 for the mean square and df marks this row as the constant row
                    ' rather than as a tested term.
                    CalculateSqrtResults(_messageTexts(12), SeriesArray16(0), _termSS(0), -1, -1, _totalSS, TextOption26, ReportBlock, IntOption91)
                    IntOption03 = 0
                End If

                ' ParseLineCode reads the current IntOption103 and refreshes TextOption05 and,
                ' when the equation is on, TextOption04 for this row.
                ParseLineCode()

                If IntOption106 <> 0 Then

                    ' This branch is reached only if the constant left TextOption01 empty.
                    ' Otherwise each term is appended to the constant already there.
                    If Len(TextOption01) = 0 Then
                        If IntOption91 = 2 Then
                            TextOption01 = CSng(SeriesArray16(IntOption103)) & StringTable2.GetText(181313) & TextOption04
                        Else
                            TextOption01 = SeriesArray16(IntOption103) & StringTable2.GetText(181313) & TextOption04
                        End If
                    Else
                        ' The GetText(181242) joiner is inserted only before non-negative values.
                        ' Negative values are appended without it.
                        If SeriesArray16(IntOption103) >= 0 Then
                            TextOption01 = TextOption01 & StringTable2.GetText(181242)
                        End If
                        If IntOption91 = 2 Then
                            TextOption01 = TextOption01 & CSng(SeriesArray16(IntOption103)) & StringTable2.GetText(181313) & TextOption04
                        Else
                            TextOption01 = TextOption01 & SeriesArray16(IntOption103) & StringTable2.GetText(181313) & TextOption04
                        End If
                        TextOption04 = ""
                    End If

                End If

                ' IntOption04 = 1 tests against the error mean square and df. Any other value uses
                ' the pure-error pair, which the early exit guarantees has a nonzero df.
                If IntOption04 = 1 Then
                    CalculateSqrtResults(TextOption05, _
                                         SeriesArray16(IntOption103), _termSS(IntOption103), _errorMS, _
                                         _errorDf, _totalSS, TextOption26, ReportBlock, IntOption91)
                Else
                    CalculateSqrtResults(TextOption05, _
                                         SeriesArray16(IntOption103), _termSS(IntOption103), _pureErrorMS, _
                                         _pureErrorDf, _totalSS, TextOption26, ReportBlock, IntOption91)
                End If
                ' Resetting the counter makes the next assigned term start a new group with its
                ' own title block. MaxCount therefore caps the rows per group.
                If IntOption18 = ReportSettings.LayoutSettings.MaxCount Or IntOption103 = IntOption72 Then IntOption18 = 0
            End If
        Next IntOption103

        ' Commit flushes the table before the equation lines, so the equation prints after the
        ' table.
        ReportPrinter.Commit(ReportBlock)

        If IntOption106 <> 0 Then
            ReportPrinter.WriteCell(StringTable2.GetText(527420), 0, ReportBlock)
            ReportPrinter.WriteCell(TextOption01, 0, ReportBlock)
            ReportPrinter.Commit(ReportBlock)
            ' TextOption01 is cleared so that the next report starts a new equation.
            TextOption01 = ""
        End If

    End Sub

    Private Sub WriteSummaryBlock()

        ReportBlock.TitleRuler = _rulers(6)
        ReportPrinter.PrintReport(ReportBlock)
        ReportPrinter.ApplyTabsToSelection(_rulers(1), ReportBlock)
        ReportPrinter.SetPosition(ReportBlock, 1, 1)

        ReportBlock.FirstSectionTitle = 1
        ' IntOption05 = 1 selects the _messageTexts(65) title. Any other value selects
        ' _messageTexts(91).
        If IntOption05 = 1 Then
            ReportPrinter.WriteTitle(_messageTexts(65), 0, ReportBlock)
        Else
            ReportPrinter.WriteTitle(_messageTexts(91), 0, ReportBlock)
        End If
        ReportPrinter.ApplyTabsToSelection(_rulers(7), ReportBlock)
        ' Unlike in WriteTitleBlock, the first heading row here is written without underline, and
        ' only the second row is underlined.
        ReportBlock.Underline = False

        ReportPrinter.WriteCell("", 0, "", 0, _messageTexts(67), 0, _messageTexts(4), 0, "", 0, _messageTexts(49), 0, _messageTexts(68), 0, ReportBlock)
        ReportBlock.Underline = True

        ReportPrinter.WriteCell(_messageTexts(66), 0, _messageTexts(46), 0, _messageTexts(45), 0, _messageTexts(47), 0, _messageTexts(48), 0, _messageTexts(72), 0, _messageTexts(17), 0, ReportBlock)
        ReportPrinter.SetPosition(ReportBlock, 0, 0)
        ReportPrinter.ApplyTabsToSelection(_rulers(8), ReportBlock)

    End Sub

End Class
End Namespace

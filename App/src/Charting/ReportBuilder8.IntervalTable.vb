' Writes an interval table into the shared Report. It sets the layout and rulers, prints three
' header rows, then writes one seven-column row each for StartRange, Bounds and DataRange. When
' both cells have summary entries and the footnote flag is set, it builds two notes from
' string-table fragments. It fills their tokens with counts, labels and formatted values and
' writes each note as a title section. FormatArgs and _footnotes are class-level arrays that are
' recreated before each row or note, and a final commit ends the output.
Namespace Charting
    Partial Friend NotInheritable Class ReportBuilder8
        Private Sub WriteIntervalTable()

            Report.FirstSectionTitle = 1
            ' Footnote mode gets a line spacing of 20 and otherwise 8. All of these settings are
            ' made before PrintReport is called.
            ReportSettings.LayoutSettings.LineSpacing = If(_footnoteFlag <> 0, 20, 8)
            Report.TitleRuler = _rulers(1)
            ReportPrinter.PrintReport(Report)
            ReportPrinter.ApplyTabsToSelection(_rulers(4), Report)
            ReportPrinter.SetPosition(Report, 1, 1)
            ReportPrinter.WriteLabel(StringTable2.GetText(769902), StringTable2.GetText(769902), 0, Report)
            ReportPrinter.SetPosition(Report, 1, 0)
            ' WriteCell takes a text and padding pair for each of seven columns, then the report.
            ' This first header row fills only the last two columns, each suffixed with Title.
            ReportPrinter.WriteCell("", 0, "", 0, "", 0, "", 0, "", 0, StringTable2.GetText(476727) & Title, 0, StringTable2.GetText(476798) & Title, 0, Report)
            ReportPrinter.WriteCell("", 0, StringTable2.GetText(756746), 0, StringTable2.GetText(127550), 0, StringTable2.GetText(530542), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(752663), 0, StringTable2.GetText(752663), 0, Report)
            ' The fourth heading places StartRange.Increment between two fragments, so the header
            ' shows the current increment.
            ReportPrinter.WriteCell(StringTable2.GetText(710065), 0, StringTable2.GetText(713192), 0, StringTable2.GetText(267634), 0, StringTable2.GetText(870502) & StartRange.Increment & StringTable2.GetText(36886), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, Report)
            ReportPrinter.SetPosition(Report, 0, 0)
            ReportPrinter.AddSection(126, 14, Direction, _sectionLists)

            ' New Object(7) gives indices 0 to 7. Index 0 is unused, and 1 to 7 map to the label,
            ' Floor, Ceiling, Span, RangeDelta, LowerBound and UpperBound. Each numeric column
            ' passes its own format argument to FormatNumber, and LowerBound and UpperBound share
            ' FactorName with Floor.
            FormatArgs = New Object(7) {}
            FormatArgs(1) = StringTable2.GetText(627054)
            FormatArgs(2) = FormatHelpers.FormatNumber(StartRange.Floor, FactorName)
            FormatArgs(3) = FormatHelpers.FormatNumber(StartRange.Ceiling, Footnote)
            FormatArgs(4) = FormatHelpers.FormatNumber(StartRange.Span, Caption)
            FormatArgs(5) = FormatHelpers.FormatNumber(StartRange.RangeDelta, GroupName)
            FormatArgs(6) = FormatHelpers.FormatNumber(StartRange.LowerBound, FactorName)
            FormatArgs(7) = FormatHelpers.FormatNumber(StartRange.UpperBound, FactorName)
            ' Only the label column gets zero padding; every numeric column uses Padding.
            ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), Padding, FormatArgs(3), Padding, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

            ' This row has the same layout as the StartRange row, with its values taken from
            ' Bounds.
            FormatArgs = New Object(7) {}
            FormatArgs(1) = StringTable2.GetText(738891)
            FormatArgs(2) = FormatHelpers.FormatNumber(Bounds.Floor, FactorName)
            FormatArgs(3) = FormatHelpers.FormatNumber(Bounds.Ceiling, Footnote)
            FormatArgs(4) = FormatHelpers.FormatNumber(Bounds.Span, Caption)
            FormatArgs(5) = FormatHelpers.FormatNumber(Bounds.RangeDelta, GroupName)
            FormatArgs(6) = FormatHelpers.FormatNumber(Bounds.LowerBound, FactorName)
            FormatArgs(7) = FormatHelpers.FormatNumber(Bounds.UpperBound, FactorName)
            ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), Padding, FormatArgs(3), Padding, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

            ' This row has the same layout again, with its values taken from DataRange.
            FormatArgs = New Object(7) {}
            FormatArgs(1) = StringTable2.GetText(870511)
            FormatArgs(2) = FormatHelpers.FormatNumber(DataRange.Floor, FactorName)
            FormatArgs(3) = FormatHelpers.FormatNumber(DataRange.Ceiling, Footnote)
            FormatArgs(4) = FormatHelpers.FormatNumber(DataRange.Span, Caption)
            FormatArgs(5) = FormatHelpers.FormatNumber(DataRange.RangeDelta, GroupName)
            FormatArgs(6) = FormatHelpers.FormatNumber(DataRange.LowerBound, FactorName)
            FormatArgs(7) = FormatHelpers.FormatNumber(DataRange.UpperBound, FactorName)
            ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), Padding, FormatArgs(3), Padding, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, FormatArgs(7), Padding, Report)

            ' And evaluates all three operands, so both Summary collections are read even when
            ' _footnoteFlag is zero. The notes appear only when each cell has at least one summary
            ' entry and the flag is nonzero.
            If Cells(1).Summary.Count > 0 And Cells(2).Summary.Count > 0 And _footnoteFlag <> 0 Then
                ' New String(1) gives two slots, but only index 1 is filled. WriteTitleSection
                ' receives 1, 1 alongside the array.
                _footnotes = New String(1) {}
                _footnotes(1) = StringTable2.GetText(870530)
                _footnotes(1) &= StringTable2.GetText(870712)
                _footnotes(1) &= StringTable2.GetText(870874)
                _footnotes(1) &= StringTable2.GetText(871016)
                _footnotes(1) &= StringTable2.GetText(871200)
                ' Each ReplaceToken works on the text produced by the step before it. The two
                ' count substitutions pass an extra argument, which later substitutions leave
                ' empty.
                _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(857432), CStr(Cells(1).Summary.Count), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(857441), CStr(Cells(2).Summary.Count), StringTable2.GetText(5584))
                ' For example, RangeDelta 0.5 with Scale 1 inserts the first phrase, and
                ' RangeDelta 1 or more inserts the second.
                If StartRange.RangeDelta < Scale Then
                    _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(531651), StringTable2.GetText(871223), "")
                Else
                    _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(531651), StringTable2.GetText(871230), "")
                End If
                _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(534027), FormatHelpers.FormatNumber(StartRange.RangeDelta, GroupName), "")
                _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(533850), FormatHelpers.FormatNumber(Scale, GroupName), "")
                ' The combined-label tokens are replaced before the single-label ones. Each order
                ' of the pair, Cells(1) then Cells(2) and the reverse, has its own token.
                _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(871245), Cells(1).Label & Cells(2).Label, "")
                _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(871254), Cells(2).Label & Cells(1).Label, "")
                _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(517437), Cells(1).Label, "")
                _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(355407), Cells(2).Label, "")
                ' This cross-pairs the means: the first value of cell 1 with the second value of
                ' cell 2. For example, means of 10 and 14 give 12, which is formatted with
                ' FactorName. The next token pairs the other two means.
                _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(862239), FormatHelpers.FormatNumber((Cells(1).Values(1).Mean + Cells(2).Values(2).Mean) / 2, FactorName), "")
                _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(862248), FormatHelpers.FormatNumber((Cells(1).Values(2).Mean + Cells(2).Values(1).Mean) / 2, FactorName), "")
                RulerReport2.WriteTitleSection(0, StringTable2.GetText(857477), 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)
                ' The first note is committed before _footnotes is rebuilt for the second.
                ReportPrinter.Commit(Report)

                ' The second note compares the Bounds and DataRange deltas with Scale. Each
                ' comparison chooses between the same two phrases by the same less-than test.
                _footnotes = New String(1) {}
                _footnotes(1) = StringTable2.GetText(871263)
                _footnotes(1) &= StringTable2.GetText(871451)
                _footnotes(1) &= StringTable2.GetText(871536)
                _footnotes(1) &= StringTable2.GetText(871730)
                If Bounds.RangeDelta < Scale Then
                    _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(871817), StringTable2.GetText(871826), "")
                Else
                    _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(871817), StringTable2.GetText(871843), "")
                End If
                _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(795410), FormatHelpers.FormatNumber(Bounds.RangeDelta, GroupName), "")
                If DataRange.RangeDelta < Scale Then
                    _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(871876), StringTable2.GetText(871826), "")
                Else
                    _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(871876), StringTable2.GetText(871843), "")
                End If
                _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(860097), FormatHelpers.FormatNumber(DataRange.RangeDelta, GroupName), "")
                _footnotes(1) = FormatHelpers.ReplaceToken(_footnotes(1), StringTable2.GetText(533850), FormatHelpers.FormatNumber(Scale, GroupName), "")
                ' This note is written with an empty title, unlike the first one.
                RulerReport2.WriteTitleSection(0, "", 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)
            End If
            ' This commit runs whether or not the notes were written, so the table is committed
            ' either way.
            ReportPrinter.Commit(Report)
        End Sub
    End Class
End Namespace

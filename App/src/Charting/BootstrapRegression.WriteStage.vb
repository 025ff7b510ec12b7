' Turns a section number into a fixed block of report text, with every line looked up in
' StringTable2 by numeric id and written in order through ReportPrinter. Before writing, each
' text-producing numbered case compares ReportSettings.LayoutSettings.CurrentCount plus a per-case
' reserve against MaxCount and calls PrintReport when the block would overflow. That check must
' come before the writes, because the counters are read only once and are not looked at again
' inside a case. Between groups of cells the cases call Commit, so the order of WriteCell and
' Commit calls decides where paragraphs break.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Module BootstrapRegression

    ''' <summary>
    ''' Writes the fixed text of the given report section through ReportPrinter into report. Each known section
    ''' first checks whether its lines fit in the space left, then writes its text. Commit calls
    ''' split the text into paragraphs. section is only read here, and report is passed unchanged to every
    ''' ReportPrinter call.
    ''' </summary>
    Public Sub WriteStage(ByRef section As Integer, ByRef report As PlotData.HeType)
        ' The Select has no range check. Values 1 to 21 write text, 22 to 25 do nothing, and every
        ' other value, including 0 and negatives, falls to Case Else.
        Select Case section
            Case 1
                ' The comparison is strict, so an exact fit does not print. With MaxCount 60, a
                ' CurrentCount of 57 gives 57+3=60 and writes in place, while 58 gives 61>60 and
                ' calls PrintReport first.
                If ReportSettings.LayoutSettings.CurrentCount + 3 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ReportPrinter.WriteCell((StringTable2.GetText(977561)), 0, report)
                ' Id 977791 is also the second cell of case 2, so changing that table entry
                ' changes both sections.
                ReportPrinter.WriteCell((StringTable2.GetText(977791)), 0, report)

            Case 2
                If ReportSettings.LayoutSettings.CurrentCount + 3 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ' Case 2 matches case 1 in reserve and second text, and differs only in its first
                ' id.
                ReportPrinter.WriteCell((StringTable2.GetText(977961)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(977791)), 0, report)

            Case 3
                If ReportSettings.LayoutSettings.CurrentCount + 3 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ReportPrinter.WriteCell((StringTable2.GetText(978173)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(978359)), 0, report)

            Case 4
                ' The reserve of 9 is higher than in case 8, which writes the same first four ids
                ' and reserves 6. Each case's number stands on its own and is not computed from
                ' the cells it writes.
                If ReportSettings.LayoutSettings.CurrentCount + 9 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ReportPrinter.WriteCell((StringTable2.GetText(978509)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(978705)), 0, report)
                ' This Commit separates the first pair of cells from the second. Moving it would
                ' merge or split paragraphs differently.
                Call ReportPrinter.Commit(report)
                ReportPrinter.WriteCell((StringTable2.GetText(978893)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(979095)), 0, report)
                Call ReportPrinter.Commit(report)
                ReportPrinter.WriteCell((StringTable2.GetText(979231)), 0, report)
                ' Case 4 ends on a WriteCell with no closing Commit, like cases 1 to 12 and 18.
                ' Cases 13 to 17 and 19 to 21 end with Commit.
                ReportPrinter.WriteCell((StringTable2.GetText(979433)), 0, report)

            Case 5
                If ReportSettings.LayoutSettings.CurrentCount + 7 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ReportPrinter.WriteCell((StringTable2.GetText(979478)), 0, report)
                ' This cell is a literal empty string rather than a table lookup. It is the only
                ' such cell in the method, so it is the one place where case 5's text does not
                ' come from StringTable2.
                ReportPrinter.WriteCell((""), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(979660)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(979870)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(980070)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(980260)), 0, report)

            Case 6
                If ReportSettings.LayoutSettings.CurrentCount + 6 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ' Case 6 writes three cells, commits, then writes a fourth that has no Commit
                ' after it.
                ReportPrinter.WriteCell((StringTable2.GetText(980335)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(980545)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(980759)), 0, report)
                Call ReportPrinter.Commit(report)
                ReportPrinter.WriteCell((StringTable2.GetText(980929)), 0, report)

            Case 7
                ' At 12, this is the largest reserve among cases 1 to 12. It is checked once for
                ' all seven cells and both Commits below.
                If ReportSettings.LayoutSettings.CurrentCount + 12 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ReportPrinter.WriteCell((StringTable2.GetText(981147)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(981357)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(981567)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(981751)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(981937)), 0, report)
                Call ReportPrinter.Commit(report)
                ReportPrinter.WriteCell((StringTable2.GetText(982131)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(982329)), 0, report)
                Call ReportPrinter.Commit(report)
                ReportPrinter.WriteCell((StringTable2.GetText(982499)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(982705)), 0, report)

            Case 8
                If ReportSettings.LayoutSettings.CurrentCount + 6 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ' Ids 978509 through 979095 are the same four as the start of case 4. Case 8 stops
                ' after the second pair and does not write case 4's third pair, 979231 and 979433.
                ReportPrinter.WriteCell((StringTable2.GetText(978509)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(978705)), 0, report)
                Call ReportPrinter.Commit(report)
                ReportPrinter.WriteCell((StringTable2.GetText(978893)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(979095)), 0, report)

            Case 9
                If ReportSettings.LayoutSettings.CurrentCount + 3 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ReportPrinter.WriteCell((StringTable2.GetText(982925)), 0, report)
                ' Id 983135 is shared with case 10. The two cases differ only in their first cell.
                ReportPrinter.WriteCell((StringTable2.GetText(983135)), 0, report)

            Case 10
                If ReportSettings.LayoutSettings.CurrentCount + 3 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ReportPrinter.WriteCell((StringTable2.GetText(983265)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(983135)), 0, report)

            Case 11
                ' The reserve of 4 covers three cells written back to back with no Commit between
                ' them.
                If ReportSettings.LayoutSettings.CurrentCount + 4 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ReportPrinter.WriteCell((StringTable2.GetText(983479)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(983699)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(983917)), 0, report)

            Case 12
                ' At 2, this is the smallest reserve in the method. Here it guards a single cell.
                If ReportSettings.LayoutSettings.CurrentCount + 2 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ReportPrinter.WriteCell((StringTable2.GetText(984117)), 0, report)

            Case 13
                If ReportSettings.LayoutSettings.CurrentCount + 10 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ' Id 17545 opens every case from 13 to 17 and from 19 to 21, and is set well apart
                ' from the other ids. Editing that entry changes the first cell of all eight
                ' sections.
                ReportPrinter.WriteCell((StringTable2.GetText(17545)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(984327)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(984507)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(984695)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(984871)), 0, report)
                Call ReportPrinter.Commit(report)
                ReportPrinter.WriteCell((StringTable2.GetText(984988)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(985178)), 0, report)
                ' This final Commit closes the second paragraph, so the next section's cells start
                ' fresh rather than joining this one.
                Call ReportPrinter.Commit(report)

            Case 14
                If ReportSettings.LayoutSettings.CurrentCount + 6 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ' Case 14 has one paragraph of four cells, checked against a reserve of 6.
                ReportPrinter.WriteCell((StringTable2.GetText(17545)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(985356)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(985554)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(985748)), 0, report)
                Call ReportPrinter.Commit(report)

            Case 15
                If ReportSettings.LayoutSettings.CurrentCount + 12 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ' Case 15 reserves 12 for two paragraphs of six and three cells, each closed by a
                ' Commit.
                ReportPrinter.WriteCell((StringTable2.GetText(17545)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(985918)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(986106)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(986296)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(986488)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(986662)), 0, report)
                Call ReportPrinter.Commit(report)
                ReportPrinter.WriteCell((StringTable2.GetText(986822)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(987010)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(987210)), 0, report)
                Call ReportPrinter.Commit(report)

            Case 16
                If ReportSettings.LayoutSettings.CurrentCount + 10 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ' Case 16 has two paragraphs of four and three cells under a reserve of 10.
                ReportPrinter.WriteCell((StringTable2.GetText(17545)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(987275)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(987431)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(987593)), 0, report)
                Call ReportPrinter.Commit(report)
                ReportPrinter.WriteCell((StringTable2.GetText(987700)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(987870)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(988040)), 0, report)
                Call ReportPrinter.Commit(report)

            Case 17
                ' A reserve of 20, matched only by case 20. If MaxCount is below 20, the
                ' comparison is true for any non-negative CurrentCount, so PrintReport is called
                ' on every entry to this case.
                If ReportSettings.LayoutSettings.CurrentCount + 20 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ReportPrinter.WriteCell((StringTable2.GetText(17545)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(988121)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(988293)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(988461)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(988580)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(988746)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(988912)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(989088)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(989278)), 0, report)
                ' The first of three paragraphs in case 17 holds nine cells. The later two hold
                ' four and three.
                Call ReportPrinter.Commit(report)
                ReportPrinter.WriteCell((StringTable2.GetText(989319)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(989402)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(989584)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(989778)), 0, report)
                Call ReportPrinter.Commit(report)
                ReportPrinter.WriteCell((StringTable2.GetText(989966)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(989995)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(990177)), 0, report)
                Call ReportPrinter.Commit(report)

            Case 18
                If ReportSettings.LayoutSettings.CurrentCount + 3 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ' Case 18 uses neither the 17545 opening cell nor a Commit, so it follows the
                ' pattern of cases 1 to 12.
                ReportPrinter.WriteCell((StringTable2.GetText(990222)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(990380)), 0, report)

            Case 19
                If ReportSettings.LayoutSettings.CurrentCount + 7 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ' Case 19 writes one paragraph of five cells under a reserve of 7.
                ReportPrinter.WriteCell((StringTable2.GetText(17545)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(990443)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(990617)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(990791)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(990961)), 0, report)
                Call ReportPrinter.Commit(report)

            Case 20
                If ReportSettings.LayoutSettings.CurrentCount + 20 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ' Case 20 writes four paragraphs of four, five, four and two cells. This is the
                ' most Commit calls of any case, all under the single reserve check above.
                ReportPrinter.WriteCell((StringTable2.GetText(17545)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(990992)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(991182)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(991372)), 0, report)
                Call ReportPrinter.Commit(report)
                ReportPrinter.WriteCell((StringTable2.GetText(991457)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(991645)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(991829)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(992003)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(992185)), 0, report)
                Call ReportPrinter.Commit(report)
                ReportPrinter.WriteCell((StringTable2.GetText(992288)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(992464)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(992632)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(992810)), 0, report)
                Call ReportPrinter.Commit(report)
                ReportPrinter.WriteCell((StringTable2.GetText(992917)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(993099)), 0, report)
                Call ReportPrinter.Commit(report)

            Case 21
                If ReportSettings.LayoutSettings.CurrentCount + 6 > ReportSettings.LayoutSettings.MaxCount Then ReportPrinter.PrintReport(report)
                ' Case 21 writes one paragraph of four cells under a reserve of 6.
                ReportPrinter.WriteCell((StringTable2.GetText(17545)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(993239)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(993423)), 0, report)
                ReportPrinter.WriteCell((StringTable2.GetText(993607)), 0, report)
                Call ReportPrinter.Commit(report)

            ' Cases 22 to 25 are listed so they do not reach Case Else. They write nothing, run no
            ' space check and never call PrintReport.
            Case 22

            Case 23

            Case 24

            Case 25

            Case Else
                ' The fallback writes a single cell, id 50052, without the space check the
                ' numbered cases run, so it can land past MaxCount. For example, section 0 or 26
                ' reaches this line.
                ReportPrinter.WriteCell((StringTable2.GetText(50052)), 0, report)
        End Select
    End Sub


End Module
End Namespace

' Writes the title and the heading rows of one numbered results table in a regression report,
' sending all text to ReportPrinter through the shared RepHe header state. Only mode 1 of Nmtd
' does any work. The table number tbnum picks a title from head() and the tab ruler from Rult()
' that sets the column count. Heading cells mix StringTable2 texts with variable labels from
' c.Collab and the c.AlphaCL text. The calls run in a fixed order: title ruler, print, title tabs,
' position, title, column tabs, position, heading rows, and then a position reset.
Namespace Charting
Module BootstrapRegression

    ''' <summary>
    ''' Nmtd is passed ByRef and is overwritten in mode 1 with the head() index, so the caller gets
    ''' that index back instead of 1. Rult must reach index 16, and head must cover every index the
    ''' lookup field can yield.
    ''' </summary>
    Public Sub FillRulerTable(ByRef Nmtd As Integer, ByRef tbnum As Integer, ByRef c As DemingModel.LinRegType, ByRef Rult() As PlotData.RulerType, ByRef RepHe As PlotData.HeType, ByRef head() As String)

        ' StAr and NStr are used only by table 12, to pack its optional column labels.
        Dim NStr As Integer, StAr() As String
        Select Case Nmtd

            ' Mode 1 is the only handled value; any other Nmtd returns without touching the
            ' report.
            Case 1
                ' RepHe.TitleRuler is set from Rult(6) before PrintReport receives RepHe.
                RepHe.TitleRuler = Rult(6) : AppHelpers.Tick()
                ReportPrinter.PrintReport(RepHe)
                ' The title is laid out under the Rult(1) tabs. The column ruler is applied only
                ' after WriteTitle, so the title line keeps these tabs.
                ReportPrinter.ApplyTabsToSelection(Rult(1), RepHe)
                ReportPrinter.SetPosition(RepHe, 1, 1)
                ' Each table has a 3-character field in text 995827. For example, tbnum 1 reads
                ' characters 1-3 and tbnum 4 reads 10-12, since 3*4-2 = 10. Val turns the field
                ' into a number and CInt converts it to an integer; a blank or non-numeric field
                ' gives 0, which selects head(0).
                Nmtd = CInt(Val(Mid(StringTable2.GetText(995827), 3 * tbnum - 2, 3)))
                ReportPrinter.WriteTitle(head(Nmtd), 0, RepHe)
                ' The ruler matches the cells each heading row writes below: eight for tables 6 to
                ' 8, five for tables 13 and 14, and seven for the rest, with table 5 writing six
                ' when c.NoInt is nonzero. A tbnum outside 1 to 14 gets no column ruler.
                Select Case tbnum
                    Case 1, 2, 3, 4, 5, 9, 10, 11, 12
                        ReportPrinter.ApplyTabsToSelection(Rult(9), RepHe)
                    Case 6, 7, 8
                        ReportPrinter.ApplyTabsToSelection(Rult(3), RepHe)
                    Case 13, 14
                        ReportPrinter.ApplyTabsToSelection(Rult(16), RepHe)
                End Select
                ReportPrinter.SetPosition(RepHe, 1, 1)
                ' Each case writes two or three heading rows. Each WriteCell call takes
                ' text/number pairs, all numbers 0 here, followed by RepHe.
                Select Case tbnum
                    Case 1
                        ' The last two cells both wrap c.AlphaCL between text 29083 and a
                        ' different leading text (476727, then 476798), so the paired columns get
                        ' matching headings.
                        ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(529163), 0, StringTable2.GetText(127550), 0, StringTable2.GetText(476727) & c.AlphaCL & StringTable2.GetText(29083), 0, StringTable2.GetText(476798) & c.AlphaCL & StringTable2.GetText(29083), 0, RepHe)
                        ' c.Collab(c.Yp) is repeated so that both the third and fourth columns
                        ' carry that label.
                        ReportPrinter.WriteCell("", 0, c.Collab(c.Xp), 0, c.Collab(c.Yp), 0, c.Collab(c.Yp), 0, StringTable2.GetText(267634), 0, StringTable2.GetText(759378), 0, StringTable2.GetText(759378), 0, RepHe)
                        ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(834625), 0, StringTable2.GetText(961063), 0, StringTable2.GetText(995912), 0, StringTable2.GetText(995929), 0, StringTable2.GetText(995944), 0, StringTable2.GetText(995944), 0, RepHe)
                    Case 2
                        ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(529163), 0, StringTable2.GetText(127550), 0, StringTable2.GetText(476727) & c.AlphaCL & StringTable2.GetText(29083), 0, StringTable2.GetText(476798) & c.AlphaCL & StringTable2.GetText(29083), 0, RepHe)
                        ' Table 2 differs from table 1 only in the text under the paired columns
                        ' (600746 here, 759378 there) and in the last two cells of the third row.
                        ReportPrinter.WriteCell("", 0, c.Collab(c.Xp), 0, c.Collab(c.Yp), 0, c.Collab(c.Yp), 0, StringTable2.GetText(267634), 0, StringTable2.GetText(600746), 0, StringTable2.GetText(600746), 0, RepHe)
                        ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(834625), 0, StringTable2.GetText(961063), 0, StringTable2.GetText(995912), 0, StringTable2.GetText(995929), 0, StringTable2.GetText(995967), 0, StringTable2.GetText(995967), 0, RepHe)
                    Case 3
                        ' Empty strings leave those columns without heading text on this row while
                        ' keeping the cell count at seven.
                        ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(529163), 0, "", 0, "", 0, StringTable2.GetText(528616), 0, RepHe)
                        ReportPrinter.WriteCell("", 0, c.Collab(c.Xp), 0, c.Collab(c.Yp), 0, c.Collab(c.Yp), 0, "", 0, StringTable2.GetText(740501), 0, StringTable2.GetText(100709), 0, RepHe)
                        ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(834625), 0, StringTable2.GetText(961063), 0, StringTable2.GetText(995912), 0, StringTable2.GetText(57005), 0, StringTable2.GetText(57005), 0, StringTable2.GetText(267634), 0, RepHe)
                    Case 4
                        ' Table 4 writes only two heading rows, and c.Xp's label is its only
                        ' variable label.
                        ReportPrinter.WriteCell("", 0, c.Collab(c.Xp), 0, "", 0, "", 0, StringTable2.GetText(774358), 0, "", 0, "", 0, RepHe)
                        ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(834625), 0, StringTable2.GetText(57005), 0, StringTable2.GetText(602536), 0, StringTable2.GetText(774365), 0, StringTable2.GetText(597569), 0, StringTable2.GetText(774382), 0, RepHe)
                    Case 5
                        ' With c.NoInt = 0, seven cells are written, including heading 995992. Any
                        ' other value drops that heading and writes six, one fewer than the other
                        ' Rult(9) tables.
                        If c.NoInt = 0 Then
                            ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(602536), 0, StringTable2.GetText(602553), 0, StringTable2.GetText(597569), 0, StringTable2.GetText(597526), 0, StringTable2.GetText(995992), 0, StringTable2.GetText(996013), 0, RepHe)
                        Else
                            ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(602536), 0, StringTable2.GetText(602553), 0, StringTable2.GetText(597569), 0, StringTable2.GetText(597526), 0, StringTable2.GetText(996013), 0, RepHe)
                        End If
                    ' Tables 6 to 8 place empty cells between the headed ones across eight
                    ' columns, and table 6's first row is entirely blank.
                    Case 6
                        ReportPrinter.WriteCell("", 0, "", 0, "", 0, "", 0, "", 0, "", 0, "", 0, "", 0, RepHe)
                        ReportPrinter.WriteCell("", 0, c.Collab(c.Xp), 0, "", 0, "", 0, StringTable2.GetText(740501), 0, "", 0, "", 0, "", 0, RepHe)
                        ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(834625), 0, StringTable2.GetText(57005), 0, "", 0, StringTable2.GetText(57005), 0, "", 0, StringTable2.GetText(602536), 0, "", 0, RepHe)
                    Case 7
                        ReportPrinter.WriteCell("", 0, c.Collab(c.Xp), 0, "", 0, "", 0, "", 0, "", 0, "", 0, "", 0, RepHe)
                        ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(834625), 0, StringTable2.GetText(602553), 0, "", 0, StringTable2.GetText(597569), 0, "", 0, StringTable2.GetText(996013), 0, "", 0, RepHe)
                    Case 8
                        ReportPrinter.WriteCell("", 0, "", 0, "", 0, "", 0, "", 0, "", 0, StringTable2.GetText(774358), 0, "", 0, RepHe)
                        ReportPrinter.WriteCell("", 0, c.Collab(c.Xp), 0, StringTable2.GetText(602536), 0, "", 0, StringTable2.GetText(996034), 0, "", 0, StringTable2.GetText(774365), 0, "", 0, RepHe)
                        ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(834625), 0, StringTable2.GetText(996049), 0, "", 0, StringTable2.GetText(996068), 0, "", 0, StringTable2.GetText(996091), 0, "", 0, RepHe)
                    ' Tables 9 and 10 put c.Yp's label before c.Xp's, the reverse of the order
                    ' used by tables 1 to 3 and 11 to 14.
                    Case 9
                        ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(529163), 0, "", 0, StringTable2.GetText(476727) & c.AlphaCL & StringTable2.GetText(29083), 0, StringTable2.GetText(476798) & c.AlphaCL & StringTable2.GetText(29083), 0, RepHe)
                        ReportPrinter.WriteCell("", 0, c.Collab(c.Yp), 0, c.Collab(c.Xp), 0, c.Collab(c.Xp), 0, "", 0, StringTable2.GetText(759378), 0, StringTable2.GetText(759378), 0, RepHe)
                        ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(961063), 0, StringTable2.GetText(834625), 0, StringTable2.GetText(996112), 0, StringTable2.GetText(996129), 0, StringTable2.GetText(996146), 0, StringTable2.GetText(996146), 0, RepHe)
                    Case 10
                        ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(529163), 0, "", 0, StringTable2.GetText(476727) & c.AlphaCL & StringTable2.GetText(29083), 0, StringTable2.GetText(476798) & c.AlphaCL & StringTable2.GetText(29083), 0, RepHe)
                        ReportPrinter.WriteCell("", 0, c.Collab(c.Yp), 0, c.Collab(c.Xp), 0, c.Collab(c.Xp), 0, "", 0, StringTable2.GetText(600746), 0, StringTable2.GetText(600746), 0, RepHe)
                        ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(961063), 0, StringTable2.GetText(834625), 0, StringTable2.GetText(996112), 0, StringTable2.GetText(996129), 0, StringTable2.GetText(996169), 0, StringTable2.GetText(996169), 0, RepHe)
                    Case 11
                        ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(529163), 0, StringTable2.GetText(127550), 0, StringTable2.GetText(476727) & c.AlphaCL & StringTable2.GetText(29083), 0, StringTable2.GetText(476798) & c.AlphaCL & StringTable2.GetText(29083), 0, RepHe)
                        ReportPrinter.WriteCell("", 0, c.Collab(c.Xp), 0, c.Collab(c.Yp), 0, c.Collab(c.Yp), 0, StringTable2.GetText(267634), 0, StringTable2.GetText(996194), 0, StringTable2.GetText(996194), 0, RepHe)
                        ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(834625), 0, StringTable2.GetText(961063), 0, StringTable2.GetText(995912), 0, StringTable2.GetText(995929), 0, StringTable2.GetText(995944), 0, StringTable2.GetText(995944), 0, RepHe)
                    Case 12
                        ' StAr gets indices 0 to 8 and is filled from index 1. Index 0 and any
                        ' slot left unfilled stay Nothing and are passed to WriteCell as they are.
                        ReDim StAr(8)
                        NStr = 0
                        ' NStr moves forward by 2 only in the c.WP block, so FP's pair lands in
                        ' slots 3-4 when WP is positive and in slots 1-2 otherwise. For example,
                        ' WP = 0 and FP = 2 give StAr(1) = c.Collab(2) and StAr(2) = text 996232,
                        ' while StAr(3) and StAr(4) stay Nothing.
                        If c.WP > 0 Then
                            StAr(NStr + 1) = c.Collab(c.WP)
                            StAr(NStr + 2) = StringTable2.GetText(996215)
                            NStr = NStr + 2
                        End If
                        If c.FP > 0 Then
                            StAr(NStr + 1) = c.Collab(c.FP)
                            StAr(NStr + 2) = StringTable2.GetText(996232)
                        End If
                        ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(529163), 0, "", 0, "", 0, "", 0, RepHe)
                        ' Row two takes StAr(1) and StAr(3), and row three takes StAr(2) and
                        ' StAr(4), so each variable label sits above its paired table text.
                        ReportPrinter.WriteCell("", 0, c.Collab(c.Xp), 0, c.Collab(c.Yp), 0, c.Collab(c.Yp), 0, "", 0, StAr(1), 0, StAr(3), 0, RepHe)
                        ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(834625), 0, StringTable2.GetText(961063), 0, StringTable2.GetText(995912), 0, StringTable2.GetText(57005), 0, StAr(2), 0, StAr(4), 0, RepHe)
                    ' Tables 13 and 14 drop the leading empty cell and use five columns to fit the
                    ' Rult(16) ruler.
                    Case 13
                        ReportPrinter.WriteCell("", 0, StringTable2.GetText(529163), 0, StringTable2.GetText(127550), 0, StringTable2.GetText(476727) & c.AlphaCL & StringTable2.GetText(29083), 0, StringTable2.GetText(476798) & c.AlphaCL & StringTable2.GetText(29083), 0, RepHe)
                        ReportPrinter.WriteCell(c.Collab(c.Xp), 0, c.Collab(c.Yp), 0, StringTable2.GetText(267634), 0, StringTable2.GetText(752663), 0, StringTable2.GetText(752663), 0, RepHe)
                        ReportPrinter.WriteCell(StringTable2.GetText(834625), 0, StringTable2.GetText(995912), 0, StringTable2.GetText(995929), 0, StringTable2.GetText(995967), 0, StringTable2.GetText(995967), 0, RepHe)
                    Case 14
                        ReportPrinter.WriteCell("", 0, StringTable2.GetText(529163), 0, StringTable2.GetText(127550), 0, StringTable2.GetText(476727) & c.AlphaCL & StringTable2.GetText(29083), 0, StringTable2.GetText(476798) & c.AlphaCL & StringTable2.GetText(29083), 0, RepHe)
                        ReportPrinter.WriteCell(c.Collab(c.Xp), 0, c.Collab(c.Yp), 0, StringTable2.GetText(267634), 0, StringTable2.GetText(600746), 0, StringTable2.GetText(600746), 0, RepHe)
                        ReportPrinter.WriteCell(StringTable2.GetText(834625), 0, StringTable2.GetText(995912), 0, StringTable2.GetText(995929), 0, StringTable2.GetText(995967), 0, StringTable2.GetText(995967), 0, RepHe)
                End Select
                ' The position is reset to (0, 0) after the heading rows. The reset also runs for
                ' a tbnum that matched no heading case.
                ReportPrinter.SetPosition(RepHe, 0, 0)
        End Select

    End Sub

End Module
End Namespace

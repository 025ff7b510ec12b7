' Builds a report section header by picking StringTable2 texts through the integer selectors and
' writing them as cells into he via ReportPrinter. Control runs top to bottom in one pass. It
' positions at 0,0, writes the heading line, the title line and an optional note, then commits.
' Next it applies one of two tab rulers, writes the row block from 1,1 and returns to 0,0.
' s1Common is chosen together with the heading but used only inside the row block, so the
' layoutMode selection must run before the rows are written. State shared between steps lives in
' local strings and in he, which is passed ByRef.
Namespace Charting
Partial Module ReportWriter3

    ''' <summary>
    ''' Writes two heading lines, an optional note and the tab ruler, then the labelled rows. It
    ''' writes everything through he, starting at and returning to position 0,0. Of the
    ''' parameters, p1 appears only in the last row and p3 only when sectionType is 3.
    ''' </summary>
    Private Sub WriteRulerHeader(ByVal sectionType As Integer, ByVal titleType As Integer, _
                                 ByVal scale As Double, _
                                 ByVal layoutMode As Integer, _
                                 ByVal symbolSet As Integer, _
                                 ByVal rulerType As Integer, _
                                 ByVal reserved As Integer, _
                                 ByVal p1 As String, ByVal p2 As String, ByVal p3 As String, _
                                 ByVal noteType As Integer, _
                                 ByRef he As PlotData.HeType)

        Dim position2 As String
        Dim s2Common As String
        ' SetTabStopsWider fills this ruler, which is then handed to ApplyTabsToSelection; only
        ' rulerType 0 or 1 sets its stops before it is applied.
        Dim datRuler As PlotData.RulerType
        Dim s1Common As String
        Dim nRow As Integer = 0
        Dim nCol As Integer = 0

        ' Writing starts at row 0, column 0, and the method returns to this same origin at its
        ' end.
        ReportPrinter.SetPosition(he, nRow, nCol)
        ' layoutMode picks one family of keys for both s1Common and s2Common, and sectionType
        ' picks the heading within that family. For sectionType 0 to 2 the heading places p2 twice
        ' between two fixed pieces. For 3 it places p2 then p3 and closes with key 1095240, which
        ' all three layouts share.
        Select Case layoutMode
            Case 0
                s1Common = StringTable2.GetText(1085661)
                Select Case sectionType
                    Case 0
                        s2Common = StringTable2.GetText(1086216) & p2 & StringTable2.GetText(1086245) & p2
                    Case 1
                        s2Common = StringTable2.GetText(1086619) & p2 & StringTable2.GetText(1086648) & p2
                    Case 2
                        s2Common = StringTable2.GetText(1085526) & p2 & StringTable2.GetText(1085555) & p2
                    Case 3
                        s2Common = StringTable2.GetText(1095211) & p2 & StringTable2.GetText(1092951) & _
                            p3 & StringTable2.GetText(1095240)
                End Select
            Case 1
                s1Common = StringTable2.GetText(1086960)
                Select Case sectionType
                    Case 0
                        s2Common = StringTable2.GetText(1087752) & p2 & StringTable2.GetText(1087777) & p2
                    Case 1
                        s2Common = StringTable2.GetText(1088099) & p2 & StringTable2.GetText(1088124) & p2
                    Case 2
                        s2Common = StringTable2.GetText(1087280) & p2 & StringTable2.GetText(1087305) & p2
                    Case 3
                        s2Common = StringTable2.GetText(1095281) & p2 & StringTable2.GetText(1095306) & _
                            p3 & StringTable2.GetText(1095240)
                End Select
            Case 2
                s1Common = StringTable2.GetText(1088159)
                Select Case sectionType
                    Case 0
                        s2Common = StringTable2.GetText(1095331) & p2 & StringTable2.GetText(1095356) & p2
                    Case 1
                        s2Common = StringTable2.GetText(1095391) & p2 & StringTable2.GetText(1095416) & p2
                    Case 2
                        s2Common = StringTable2.GetText(1095451) & p2 & StringTable2.GetText(1095476) & p2
                    Case 3
                        s2Common = StringTable2.GetText(1095511) & p2 & StringTable2.GetText(1095536) & _
                            p3 & StringTable2.GetText(1095240)
                End Select
        End Select
        ' The heading goes out as one cell at the current position; the 0 after each text is
        ' passed with every cell this method writes.
        ReportPrinter.WriteCell(s2Common, 0, he)

        ' titleType picks the second heading line, and the values with texts are 0, 1, 3 and 4.
        Select Case titleType
            Case 0
                position2 = StringTable2.GetText(1094855)
            Case 1
                position2 = StringTable2.GetText(1094932)
            Case 3
                position2 = StringTable2.GetText(1095023)
            Case 4
                position2 = StringTable2.GetText(1095116)
        End Select
        ReportPrinter.WriteCell(position2, 0, he)

        ' With noteType 0 nothing is written, so the ruler follows the title directly; 1 to 3 each
        ' write one fixed note line.
        Select Case noteType
            Case 0

            Case 1
                ReportPrinter.WriteCell(StringTable2.GetText(1095561), 0, he)
            Case 2
                ReportPrinter.WriteCell(StringTable2.GetText(1095608), 0, he)
            Case 3
                ReportPrinter.WriteCell(StringTable2.GetText(1095647), 0, he)
        End Select

        ' Commit runs once, between the heading lines and the ruler.
        ReportPrinter.Commit(he)

        'insertamos la regla
        Select Case rulerType
            Case 0
                ' Each ruler declares 9 stops, matched by nine positions and nine trailing 1
                ' values, one per stop. Ruler 0 puts its second stop at 2.7, while ruler 1 puts it
                ' at 2.2 and spaces stops 3 to 7 evenly 0.8 apart: 3.0, 3.8, 4.6, 5.4, 6.2.
                ReportPrinter.SetTabStopsWider(datRuler, 9L, 0.5, 2.7, _
                                               3.4, 4.25, 5.15, 5.9, 6.95, 7.2, 7.3, _
                                               1, 1, 1, 1, 1, 1, 1, 1, 1)
            Case 1
                ReportPrinter.SetTabStopsWider(datRuler, 9L, 0.5, 2.2, _
                                               3.0, 3.8, 4.6, 5.4, 6.2, 7.2, 7.4, _
                                               1, 1, 1, 1, 1, 1, 1, 1, 1)
        End Select
        ' The ruler is applied to the current selection in he before any row is written, so the
        ' rows below line up on these stops.
        ReportPrinter.ApplyTabsToSelection(datRuler, he)

        nCol = 1
        nRow = 1
        ' Rows are written from position 1,1, one step down and across from the heading origin.
        ReportPrinter.SetPosition(he, nCol, nRow)
        ' sectionType 3 writes three rows of eight cells; any other value writes two rows of seven
        ' cells whose symbol cells come from symbolSet.
        Select Case sectionType
            Case 3
                ReportPrinter.WriteCell(StringTable2.GetText(529827), 0, _
                          StringTable2.GetText(271949), 0, _
                          StringTable2.GetText(847491), 0, _
                          StringTable2.GetText(83975), 0, _
                          StringTable2.GetText(847510), 0, _
                          StringTable2.GetText(84038), 0, _
                          StringTable2.GetText(620643), 0, _
                          StringTable2.GetText(1095710), 0, _
                          he)
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, _
                          StringTable2.GetText(271949), 0, _
                          StringTable2.GetText(1085613), 0, _
                          StringTable2.GetText(803040), 0, _
                          StringTable2.GetText(1085613), 0, _
                          StringTable2.GetText(803040), 0, _
                          StringTable2.GetText(1071172), 0, _
                          StringTable2.GetText(856468), 0, _
                          he)
                ' The closing row reuses s1Common from the layout selection as its second cell and
                ' ends with p1 wrapped between keys 813061 and 269294.
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, _
                          s1Common, 0, _
                          StringTable2.GetText(402948), 0, _
                          StringTable2.GetText(527484), 0, _
                          StringTable2.GetText(402948), 0, _
                          StringTable2.GetText(527484), 0, _
                          StringTable2.GetText(1071232), 0, _
                          StringTable2.GetText(813061) & p1 & StringTable2.GetText(269294), 0, _
                          he)

            Case Else
                Dim simbolo1 As String
                Dim simbolo2 As String
                ' symbolSet pairs simbolo1 for the upper row with simbolo2 for the lower row; sets
                ' 1 and 3 share simbolo2 key 402948, which the sectionType 3 rows also use.
                Select Case symbolSet
                    Case 0
                        simbolo1 = StringTable2.GetText(403633)
                        simbolo2 = StringTable2.GetText(1009685)
                    Case 1
                        simbolo1 = StringTable2.GetText(423462)
                        simbolo2 = StringTable2.GetText(402948)
                    Case 3
                        simbolo1 = StringTable2.GetText(1085613)
                        simbolo2 = StringTable2.GetText(402948)
                End Select

                ' The second and third cells both use key 118599, so the upper row repeats that
                ' text side by side.
                ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, _
                          StringTable2.GetText(118599), 0, _
                          StringTable2.GetText(118599), 0, _
                          StringTable2.GetText(271949), 0, _
                          simbolo1, 0, _
                          StringTable2.GetText(803040), 0, _
                          StringTable2.GetText(710204), 0, _
                          he)

                ' Here s1Common sits in the fourth cell rather than the second, and the last cell
                ' wraps p1 in the same two pieces as the sectionType 3 closing row.
                ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, _
                          StringTable2.GetText(1085651), 0, _
                          StringTable2.GetText(1085656), 0, _
                          s1Common, 0, _
                          simbolo2, 0, _
                          StringTable2.GetText(527484), 0, _
                          StringTable2.GetText(813061) & p1 & StringTable2.GetText(269294), 0, _
                          he)

        End Select
        nCol = 0
        nRow = 0
        ' Restores position 0,0 so he is left at the origin the method started from.
        ReportPrinter.SetPosition(he, nCol, nRow)

    End Sub

End Module
End Namespace

' Builds the control-limit part of a chart report by driving ReportPrinter through a repeated
' cycle of choosing a tab ruler, setting a position, writing a titled label, adding a section,
' writing cells and committing. It first picks between two sets of limit arrays according to
' _chartParams.RangeChart and clamps the lower limit at zero. It then writes three sections whose
' labels end with XAxisLabel. ReferenceGroup and ReferenceCount decide which table cells are
' written and which row carries an extra marker text. The fields Footnote, ConfidenceLevel, PValue
' and FileName are shared with the rest of the class and are overwritten here as working values.
Namespace Charting
    Partial Friend NotInheritable Class ChartParameters

        ''' <summary>
        ''' Writes the control-limit section of the report: sample counts, estimates, limits, means
        ''' and notes. Every value comes from row SegmentIndex of its table, so that index must be
        ''' valid in all of them.
        ''' </summary>
        Private Sub BuildRangeSection()
            ' RangeChart 0 selects the rbar lower and upper arrays, and any other value selects
            ' the sbar arrays, each with its own footnote text. The lower bound lands in
            ' ConfidenceLevel and the upper bound in PValue, and both are written on one row
            ' further down.
            If _chartParams.RangeChart = 0 Then
                Footnote = StringTable2.GetText(179036)
                ConfidenceLevel = _chartParams.rbarLow(SegmentIndex)
                PValue = _chartParams.rbarUp(SegmentIndex)
            Else
                Footnote = StringTable2.GetText(413402)
                ConfidenceLevel = _chartParams.sbarLow(SegmentIndex)
                PValue = _chartParams.sbarUp(SegmentIndex)
            End If
            ' Only the lower bound is clamped, so a value of -0.4 is printed as 0 while the upper
            ' bound is printed unchanged.
            If ConfidenceLevel < 0 Then
                ConfidenceLevel = 0
            End If

            ReportSettings.LayoutSettings.ReportStyle = 25
            Call RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(20))

            ' TitleRuler is assigned before PrintReport is called, so that call receives ruler 6
            ' rather than whatever an earlier section left in ReferenceType.
            ReferenceType.TitleRuler = _rulers(6)
            Call ReportPrinter.PrintReport(ReferenceType)
            Call ReportPrinter.ApplyTabsToSelection(_rulers(1), ReferenceType)
            Call AppHelpers.Tick()

            ' Every section follows the same order: position (1,1), FirstSectionTitle = 1, a label
            ' whose two text arguments are identical, AddSection, a ruler, then position (0,0) for
            ' value rows and a Commit to close.
            Call ReportPrinter.SetPosition(ReferenceType, 1, 1)
            ReferenceType.FirstSectionTitle = 1
            Call ReportPrinter.WriteLabel(StringTable2.GetText(972129) & XAxisLabel, StringTable2.GetText(972129) & XAxisLabel, 0, ReferenceType)

            Call ReportPrinter.AddSection(124, 20, SectionIndex, SectionLists)
            Call ReportPrinter.ApplyTabsToSelection(_rulers(2), ReferenceType)

            Call ReportPrinter.SetPosition(ReferenceType, 0, 0)
            ' Numeric cells are each followed by Iterations as their second argument, while text
            ' cells are followed by 0, and that pattern holds for every WriteCell call below.
            Call ReportPrinter.WriteCell(StringTable2.GetText(874858), 0, CumulativeCounts(SegmentIndex), Iterations, ReferenceType)
            Call ReportPrinter.Commit(ReferenceType)

            Call ReportPrinter.ApplyTabsToSelection(_rulers(10), ReferenceType)
            Call ReportPrinter.SetPosition(ReferenceType, 1, 1)
            Call ReportPrinter.WriteCell(StringTable2.GetText(972213), 0, StringTable2.GetText(725179), 0, ReferenceType)

            Call ReportPrinter.SetPosition(ReferenceType, 0, 0)
            ' With ReferenceGroup 0, ReferenceCount 2 shows CovarianceMatrix column 1 and any
            ' other count shows _altMeanTable column 3. Group 1 lets RangeChart choose between
            ' CovarianceMatrix column 1 and _altMeanTable column 1. For example, group 1 with
            ' RangeChart 1 prints _altMeanTable(SegmentIndex, 1).
            Select Case ReferenceGroup
                Case 0
                    If ReferenceCount = 2 Then
                        Call ReportPrinter.WriteCell(StringTable2.GetText(875185), 0, CovarianceMatrix(SegmentIndex, 1), Iterations, ReferenceType)
                    Else
                        Call ReportPrinter.WriteCell(StringTable2.GetText(875196), 0, _altMeanTable(SegmentIndex, 3), Iterations, ReferenceType)
                    End If
                Case 1
                    If _chartParams.RangeChart = 0 Then
                        Call ReportPrinter.WriteCell(StringTable2.GetText(875185), 0, CovarianceMatrix(SegmentIndex, 1), Iterations, ReferenceType)
                    Else
                        Call ReportPrinter.WriteCell(StringTable2.GetText(972236), 0, _altMeanTable(SegmentIndex, 1), Iterations, ReferenceType)
                    End If
                ' Every other group value, including 2, 3 and negative values, prints _sigmaTable
                ' column 0 first and then column 0 of CovarianceMatrix or _altMeanTable, depending
                ' on RangeChart.
                Case Else
                    Call ReportPrinter.WriteCell(StringTable2.GetText(972283), 0, _sigmaTable(SegmentIndex, 0), Iterations, ReferenceType)
                    If _chartParams.RangeChart = 0 Then
                        Call ReportPrinter.WriteCell(StringTable2.GetText(972342), 0, CovarianceMatrix(SegmentIndex, 0), Iterations, ReferenceType)
                    Else
                        Call ReportPrinter.WriteCell(StringTable2.GetText(972381), 0, _altMeanTable(SegmentIndex, 0), Iterations, ReferenceType)
                    End If
            End Select
            Call ReportPrinter.Commit(ReferenceType)

            Call ReportPrinter.SetPosition(ReferenceType, 1, 1)
            ReferenceType.FirstSectionTitle = 1
            Call ReportPrinter.WriteLabel(StringTable2.GetText(972420) & XAxisLabel, StringTable2.GetText(972420) & XAxisLabel, 0, ReferenceType)

            Call ReportPrinter.AddSection(124, 20, SectionIndex, SectionLists)
            Call ReportPrinter.ApplyTabsToSelection(_rulers(9), ReferenceType)

            Call ReportPrinter.SetPosition(ReferenceType, 0, 0)
            ' The BinIndices entry for this segment is placed between two text pieces to form a
            ' single text cell.
            Call ReportPrinter.WriteCell(StringTable2.GetText(1132165) & BinIndices(SegmentIndex) & StringTable2.GetText(172067), 0, ReferenceType)

            Call ReportPrinter.SetPosition(ReferenceType, 1, 1)
            Call ReportPrinter.Commit(ReferenceType)
            ' Underline is set to -1 before the header cells and is never set back in this method.
            ReferenceType.Underline = -1
            Call ReportPrinter.WriteCell("", 0, StringTable2.GetText(972479), 0, ReferenceType)
            Call ReportPrinter.WriteCell(StringTable2.GetText(972530), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, ReferenceType)

            Call ReportPrinter.SetPosition(ReferenceType, 0, 0)
            ' This row holds the footnote chosen at the start, the clamped lower bound and the
            ' upper bound.
            Call ReportPrinter.WriteCell(Footnote, 0, ConfidenceLevel, Iterations, PValue, Iterations, ReferenceType)
            Call ReportPrinter.Commit(ReferenceType)
            Call AppHelpers.Tick()

            Call ReportPrinter.ApplyTabsToSelection(_rulers(11), ReferenceType)
            Call ReportPrinter.SetPosition(ReferenceType, 1, 1)
            ReferenceType.FirstSectionTitle = 1
            Call ReportPrinter.WriteLabel(StringTable2.GetText(820368) & XAxisLabel, StringTable2.GetText(820368) & XAxisLabel, 0, ReferenceType)

            ' This section uses the arguments 125 and 25, whereas the two earlier sections use 124
            ' and 20.
            Call ReportPrinter.AddSection(125, 25, SectionIndex, SectionLists)

            Call ReportPrinter.Commit(ReferenceType)
            ReferenceType.Underline = -1
            Call ReportPrinter.WriteCell(StringTable2.GetText(11506), 0, StringTable2.GetText(756746), 0, StringTable2.GetText(756746), 0, ReferenceType)
            Call ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(755524), 0, ReferenceType)

            Call ReportPrinter.SetPosition(ReferenceType, 0, 0)
            ' FileName acts as a marker suffix here. GetText(181313) is appended to the first row
            ' when ReferenceCount is 2, to the second when it is 3 and to the third when it is 1,
            ' and to no row for any other count.
            If ReferenceCount = 2 Then
                FileName = StringTable2.GetText(181313)
            Else
                FileName = ""
            End If
            ' Each row pairs a column of CovarianceMatrix or _altMeanTable with the same column of
            ' _sigmaTable. All values come from row SegmentIndex.
            Call ReportPrinter.WriteCell(StringTable2.GetText(820417) & FileName, 0, CovarianceMatrix(SegmentIndex, 2), Iterations, _sigmaTable(SegmentIndex, 2), Iterations, ReferenceType)

            If ReferenceCount = 3 Then
                FileName = StringTable2.GetText(181313)
            Else
                FileName = ""
            End If
            Call ReportPrinter.WriteCell(StringTable2.GetText(820446) & FileName, 0, _altMeanTable(SegmentIndex, 3), Iterations, _sigmaTable(SegmentIndex, 3), Iterations, ReferenceType)

            If ReferenceCount = 1 Then
                FileName = StringTable2.GetText(181313)
            Else
                FileName = ""
            End If
            Call ReportPrinter.WriteCell(StringTable2.GetText(820501) & FileName, 0, _altMeanTable(SegmentIndex, 1), Iterations, _sigmaTable(SegmentIndex, 1), Iterations, ReferenceType)
            Call ReportPrinter.Commit(ReferenceType)

            ' The header for this extra block appends FileName, which still holds the result of
            ' the ReferenceCount = 1 test. As a result, the marker appears in this block only when
            ' ReferenceCount is 1.
            If ReferenceGroup = 2 Or ReferenceGroup = 3 Then
                Call ReportPrinter.SetPosition(ReferenceType, 1, 1)
                Call ReportPrinter.WriteCell(StringTable2.GetText(823101), 0, StringTable2.GetText(820887), 0, StringTable2.GetText(820887), 0, ReferenceType)
                Call ReportPrinter.WriteCell(StringTable2.GetText(972594), 0, StringTable2.GetText(875185) & FileName, 0, StringTable2.GetText(875196) & FileName, 0, ReferenceType)

                Call ReportPrinter.SetPosition(ReferenceType, 0, 0)
                Call ReportPrinter.WriteCell(_sigmaTable(SegmentIndex, 0), Iterations, CovarianceMatrix(SegmentIndex, 0), Iterations, _altMeanTable(SegmentIndex, 0), Iterations, ReferenceType)
                Call ReportPrinter.Commit(ReferenceType)
            End If

            ' A closing text cell is followed by two Commit calls, which end this method's output.
            Call ReportPrinter.WriteCell(StringTable2.GetText(820583), 0, ReferenceType)
            Call ReportPrinter.Commit(ReferenceType)
            Call ReportPrinter.Commit(ReferenceType)

        End Sub

    End Class
End Namespace

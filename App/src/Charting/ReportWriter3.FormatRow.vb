' Builds one row of a two-proportion test report and writes it into doc. The two proportions are
' formatted first, and a third column is computed from measure as a difference, a ratio or an odds
' ratio. The document is then positioned and given the ruler's tabs, and rowType picks the layout
' and the source of the test columns. Row types -100 to -102 read from input.ExactTest, a fixed
' set of row types shows two statistic/probability pairs plus an overall probability, and all
' others show one statistic, probability and decision. Each decision comes from comparing a
' probability with input.Alpha.
Namespace Charting
Partial Module ReportWriter3


    ''' <summary>
    ''' text is passed by reference to every WriteCell call. For row types other than -100 to -102,
    ''' rowType is used directly as an index into input.Hypotheses, so it must be a valid index
    ''' there.
    ''' </summary>
    Public Sub FormatRow(ByRef text As String, ByVal rowType As Integer, ByVal measure As Integer, ByRef input As Statistics.AnalysisInput, ByRef doc As PlotData.HeType)
        Dim unitsLabel As String = ""
        ' Indices 0 to 3 exist, but only 1 to 3 are filled: the two proportions and the computed
        ' measure.
        Dim cells(3) As Object
        cells(1) = FormatHelpers.FormatNumber(input.Proportion1, input.ProportionFormat)
        cells(2) = FormatHelpers.FormatNumber(input.Proportion2, input.ProportionFormat)
        ' Row types not listed in any case leave unitsLabel as an empty string.
        Select Case rowType
            Case 1, 2, 3, 6, 7, 8, 13, 14, 15, 24, 25, 26, 27, 28, 29, 33, 34, 37, 38, 41, 42, 45, 49, 50, 51, 52, 53, 54, 55, 56, 57, 58, 59, 60, 73, 74, 81, 82, 83, 84, 85, 86, 133, 134, 137, 138, 150, 151, 153, 154, 156, 157, 159, 160, 183, 184, 185, 186
                unitsLabel = StringTable2.GetText(337202)
            Case 4, 5, 9
                unitsLabel = StringTable2.GetText(1090045)
            Case -102, -101, -100, 16, 17, 18, 19, 20, 30, 31, 32
                unitsLabel = StringTable2.GetText(423663)
            Case 21, 22, 23, 35, 36, 39, 40, 43, 44, 47, 61, 62, 63, 64, 65, 66, 67, 68, 69, 70, 71, 72, 75, 76, 91, 92, 93, 94, 95, 96, 135, 136, 139, 140, 161, 162, 163, 164, 165, 166, 167, 168, 193, 194, 195, 196
                unitsLabel = StringTable2.GetText(1090014)
        End Select
        Dim difference As Double
        Dim ratio As Double
        Dim oddsRatio As Double
        ' Only measure values 0, 1 and 2 fill cells(3). Any other value leaves it Nothing, and it
        ' is still passed to WriteCell.
        Select Case measure
            Case 0
                ' The result starts at -1.7E+308 and keeps that value when either proportion is
                ' negative; it is then formatted as it stands. For example, 0.6 and 0.4 give 0.2.
                difference = -1.7E+308
                If (input.Proportion1 >= 0 And input.Proportion2 >= 0) Then difference = input.Proportion1 - input.Proportion2
                cells(3) = FormatHelpers.FormatNumber(difference, input.ProportionFormat)
            Case 1
                ratio = -1.7E+308
                ' Proportion2 must be strictly positive so the division never divides by zero. For
                ' example, 0.6 / 0.4 gives 1.5.
                If (input.Proportion1 >= 0 And input.Proportion2 > 0) Then ratio = input.Proportion1 / input.Proportion2
                cells(3) = FormatHelpers.FormatNumber(ratio, input.RatioFormat)
            Case 2
                oddsRatio = -1.7E+308
                ' Only the denominator cells are required to be positive, so a zero Cell11 or
                ' Cell22 yields 0 rather than the marker value. For example, 10 * 20 / (5 * 8)
                ' gives 5.
                If (input.Cell12 > 0 And input.Cell21 > 0) Then oddsRatio = input.Cell11 * input.Cell22 / (input.Cell12 * input.Cell21)
                cells(3) = FormatHelpers.FormatNumber(oddsRatio, input.RatioFormat)
        End Select
        Dim statText As String = ""
        Dim probText As String = ""
        Dim decisionText As String = ""

        ' The position is reset and the ruler's tabs are applied before any WriteCell, so the
        ' row's columns line up with the ruler.
        ReportPrinter.SetPosition(doc, 0, 0)
        ReportPrinter.ApplyTabsToSelection(input.Ruler, doc)
        Select Case rowType
            ' The three exact-test cases are identical except that they use Statistic1, Statistic2
            ' and Statistic3 respectively.
            Case -100
                Dim blankLabel As String = ""
                Dim rejectLabel As String = StringTable2.GetText(275725)
                Dim acceptLabel As String = StringTable2.GetText(275732)
                statText = ""
                Dim exactDifference As Double = -1.7E+308
                If (input.ExactTest.Proportion1 >= 0 And input.ExactTest.Proportion2 >= 0) Then exactDifference = input.ExactTest.Proportion1 - input.ExactTest.Proportion2
                ' When Status is 1, the statistic, probability and decision stay empty, and the
                ' row shows only the proportions and the computed measure.
                If input.ExactTest.Status <> 1 Then
                    ResolveLabels(0, input.ExactTest.Statistic1, input.Alpha, input.StatisticFormat, input.ProbabilityFormat, blankLabel, rejectLabel, acceptLabel, statText, probText, decisionText)
                    statText = FormatHelpers.FormatNumber(input.ExactTest.Statistic1, input.StatisticFormat)
                End If
                ReportPrinter.WriteCell(text, 0, cells(1), 0, cells(2), 0, cells(3), 0, statText, 0, probText, 0, decisionText, 0, doc)
            Case -101
                Dim blankLabel As String = ""
                Dim rejectLabel As String = StringTable2.GetText(275725)
                Dim acceptLabel As String = StringTable2.GetText(275732)
                statText = ""
                Dim exactDifference As Double = -1.7E+308
                If (input.ExactTest.Proportion1 >= 0 And input.ExactTest.Proportion2 >= 0) Then exactDifference = input.ExactTest.Proportion1 - input.ExactTest.Proportion2
                If input.ExactTest.Status <> 1 Then
                    ResolveLabels(0, input.ExactTest.Statistic2, input.Alpha, input.StatisticFormat, input.ProbabilityFormat, blankLabel, rejectLabel, acceptLabel, statText, probText, decisionText)
                    statText = FormatHelpers.FormatNumber(input.ExactTest.Statistic2, input.StatisticFormat)
                End If
                ReportPrinter.WriteCell(text, 0, cells(1), 0, cells(2), 0, cells(3), 0, statText, 0, probText, 0, decisionText, 0, doc)
            Case -102
                Dim blankLabel As String = ""
                Dim rejectLabel As String = StringTable2.GetText(275725)
                Dim acceptLabel As String = StringTable2.GetText(275732)
                statText = ""
                Dim exactDifference As Double = -1.7E+308
                If (input.ExactTest.Proportion1 >= 0 And input.ExactTest.Proportion2 >= 0) Then exactDifference = input.ExactTest.Proportion1 - input.ExactTest.Proportion2
                If input.ExactTest.Status <> 1 Then
                    ResolveLabels(0, input.ExactTest.Statistic3, input.Alpha, input.StatisticFormat, input.ProbabilityFormat, blankLabel, rejectLabel, acceptLabel, statText, probText, decisionText)
                    statText = FormatHelpers.FormatNumber(input.ExactTest.Statistic3, input.StatisticFormat)
                End If
                ReportPrinter.WriteCell(text, 0, cells(1), 0, cells(2), 0, cells(3), 0, statText, 0, probText, 0, decisionText, 0, doc)
            Case Else
                ' These row types use a different column order: the computed measure, two
                ' statistic/probability pairs, the overall probability and the decision. The two
                ' proportions are not written.
                If rowType = 45 OrElse rowType = 46 OrElse rowType = 47 OrElse rowType = 48 OrElse rowType = 73 OrElse rowType = 74 OrElse rowType = 75 OrElse rowType = 76 OrElse rowType = 77 OrElse rowType = 78 OrElse rowType = 79 OrElse rowType = 80 OrElse rowType = 87 OrElse rowType = 88 OrElse rowType = 89 OrElse rowType = 90 Then
                    decisionText = ""
                    Dim mainStatText As String = ""
                    Dim stat1Text As String = ""
                    Dim stat2Text As String = ""
                    Dim prob1Text As String = ""
                    Dim prob2Text As String = ""
                    Dim mainProbText As String = ""
                    ' Each pair is filled only when its probability is strictly above zero and its
                    ' statistic differs from -1.7E+308; otherwise both of its columns stay empty.
                    If (input.Hypotheses(rowType).Prob1 > 0 And input.Hypotheses(rowType).TS1 <> -1.7E+308) Then
                        stat1Text = FormatHelpers.FormatNumber(input.Hypotheses(rowType).TS1, input.StatisticFormat)
                        prob1Text = FormatHelpers.FormatNumber(input.Hypotheses(rowType).Prob1, input.ProbabilityFormat)
                    End If
                    If (input.Hypotheses(rowType).Prob2 > 0 And input.Hypotheses(rowType).TS2 <> -1.7E+308) Then
                        stat2Text = FormatHelpers.FormatNumber(input.Hypotheses(rowType).TS2, input.StatisticFormat)
                        prob2Text = FormatHelpers.FormatNumber(input.Hypotheses(rowType).Prob2, input.ProbabilityFormat)
                    End If
                    If (input.Hypotheses(rowType).Prob > 0 And input.Hypotheses(rowType).Ts <> -1.7E+308) Then
                        mainStatText = FormatHelpers.FormatNumber(input.Hypotheses(rowType).Ts, input.StatisticFormat)
                        mainProbText = FormatHelpers.FormatNumber(input.Hypotheses(rowType).Prob, input.ProbabilityFormat)
                        ' A probability at or below Alpha selects text 275725, and any higher
                        ' probability selects 275732. For example, with Alpha 0.05, a probability
                        ' of 0.03 selects 275725.
                        If (input.Hypotheses(rowType).Prob <= input.Alpha) Then
                            decisionText = StringTable2.GetText(275725)
                        Else
                            decisionText = StringTable2.GetText(275732)
                        End If
                    End If
                    ReportPrinter.WriteCell(text, 0, cells(3), 0, stat1Text, 0, prob1Text, 0, stat2Text, 0, prob2Text, 0, mainProbText, 0, decisionText, 0, doc)
                Else
                    ' Unlike the paired branch, a probability of exactly zero is accepted here,
                    ' because the check is >= 0.
                    If input.Hypotheses(rowType).Prob >= 0 And input.Hypotheses(rowType).Ts <> -1.7E+308 Then
                        statText = FormatHelpers.FormatNumber(input.Hypotheses(rowType).Ts, input.StatisticFormat)
                        probText = FormatHelpers.FormatNumber(input.Hypotheses(rowType).Prob, input.ProbabilityFormat)
                        If (input.Hypotheses(rowType).Prob <= input.Alpha) Then
                            decisionText = StringTable2.GetText(275725)
                        Else
                            decisionText = StringTable2.GetText(275732)
                        End If
                    End If
                    ' This is the standard layout: both proportions, the measure, and then the
                    ' statistic, probability and decision, which stay empty when the check above
                    ' fails.
                    ReportPrinter.WriteCell(text, 0, cells(1), 0, cells(2), 0, cells(3), 0, statText, 0, probText, 0, decisionText, 0, doc)
                End If
        End Select
    End Sub
End Module
End Namespace

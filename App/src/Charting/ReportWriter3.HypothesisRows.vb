' Formats rows of a hypothesis-test report and searches for a confidence interval. Each Write…Row
' routine derives a ratio, odds ratio or difference from two inputs, using -1.7E+308 as the marker
' for an undefined value, and formats that value with the statistic and probability held in a
' HypoType. It picks rejectText when the probability is at or below alpha and hands all texts to
' ReportPrinter.WriteCell as text/0 pairs ending with he. The MaxN routines add three note lines
' when their flag is set. ScanScoreBounds runs two grid-refining passes over delta through
' ScoreEvaluator.Evaluate and stores the lower bound, then the upper bound, in score.CI.
Namespace Charting
Partial Module ReportWriter3


    ''' <summary>
    ''' Writes a seven-column row: label, both inputs in valueFormat, their ratio in ratioFormat,
    ''' then the statistic, the probability and the decision.
    ''' </summary>
    Public Sub WriteRatioRow(ByRef label As String, ByRef value1 As Double, ByRef value2 As Double, ByRef hypo As StatisticalRecords.HypoType, ByRef alpha As Double, ByRef tsFormat As String, ByRef probFormat As String, ByRef valueFormat As String, ByRef ratioFormat As String, ByRef he As PlotData.HeType)

        Dim cells() As Object
        Dim probText As String
        Dim Value As Double

        ' The ratio is taken only for a nonnegative numerator and a positive denominator, so 6 and
        ' 4 give 1.5. A zero or negative denominator yields the marker instead of a division.
        If (value1 >= 0.0# And value2 > 0.0#) Then
            Value = value1 / value2
        Else
            Value = -1.7E+308
        End If


        Dim rejectText As String = StringTable2.GetText(275725)
        Dim acceptText As String = StringTable2.GetText(275732)

        ' Index 0 of cells is never filled; the three columns go in slots 1 to 3.
        ReDim cells(3)

        cells(1) = FormatHelpers.FormatNumber(value1, valueFormat)
        cells(2) = FormatHelpers.FormatNumber(value2, valueFormat)
        cells(3) = FormatHelpers.FormatNumber(Value, ratioFormat)

        Dim tsText, decisionText As String

        ' A negative probability or a statistic equal to the marker means there is no test result,
        ' so the statistic, probability and decision cells are written blank rather than
        ' formatted.
        If (hypo.Prob < 0.0# Or hypo.Ts = -1.7E+308) Then
            tsText = ""
            probText = ""
            decisionText = ""
        Else
            tsText = FormatHelpers.FormatNumber(hypo.Ts, tsFormat)
            probText = FormatHelpers.FormatNumber(hypo.Prob, probFormat)

            ' The comparison is inclusive: with alpha 0.05, a probability of exactly 0.05 selects
            ' rejectText.
            If (hypo.Prob <= alpha) Then
                decisionText = rejectText
            Else
                decisionText = acceptText
            End If
        End If


        ' Each text argument is followed by a 0, and he comes last; every Write…Row routine in
        ' this module calls WriteCell the same way.
        ReportPrinter.WriteCell(label, 0, cells(1), 0, cells(2), 0, cells(3), 0, tsText, 0, probText, 0, decisionText, 0, he)

    End Sub


    ''' <summary>
    ''' Builds the same row as WriteRatioRow, but from two proportions: p1 and p2 are printed with
    ''' propFormat, followed by their odds ratio.
    ''' </summary>
    Public Sub WriteOddsRatioRow(ByRef label As String, ByRef count1 As Integer, ByRef count2 As Integer, ByRef p1 As Double, ByRef p2 As Double, ByRef hypo As StatisticalRecords.HypoType, ByRef alpha As Double, ByRef tsFormat As String, ByRef probFormat As String, ByRef propFormat As String, ByRef ratioFormat As String, ByRef he As PlotData.HeType)
        Dim Value As Double
        ' Both proportions must lie strictly between 0 and 1 so that no odds has a zero numerator
        ' or denominator. For example, p1 0.5 and p2 0.25 give odds of 1 and 1/3, a ratio of 3. A
        ' proportion of exactly 0 or 1 gives the marker.
        If (p1 > 0.0# And p1 < 1.0# And p2 > 0.0# And p2 < 1.0#) Then
            Value = ((p1 / (1.0# - p1)) / (p2 / (1.0# - p2)))
        Else
            Value = -1.7E+308
        End If

        Dim cells() As Object
        Dim probText As String
        Dim rejectText As String = StringTable2.GetText(275725)
        Dim acceptText As String = StringTable2.GetText(275732)
        ReDim cells(3)


        cells(1) = FormatHelpers.FormatNumber(p1, propFormat)
        cells(2) = FormatHelpers.FormatNumber(p2, propFormat)
        cells(3) = FormatHelpers.FormatNumber(Value, ratioFormat)



        Dim decisionText, tsText As String

        If (hypo.Prob < 0.0# Or hypo.Ts = -1.7E+308) Then
            tsText = ""
            probText = ""
            decisionText = ""
        Else
            tsText = FormatHelpers.FormatNumber(hypo.Ts, tsFormat)
            probText = FormatHelpers.FormatNumber(hypo.Prob, probFormat)
            If (hypo.Prob <= alpha) Then
                decisionText = rejectText
            Else
                decisionText = acceptText
            End If
        End If


        ReportPrinter.WriteCell(label, 0, cells(1), 0, cells(2), 0, cells(3), 0, tsText, 0, probText, 0, decisionText, 0, he)

    End Sub

    ''' <summary>
    ''' Same row and odds-ratio rule as WriteOddsRatioRow, but the proportions arrive as value1 and
    ''' value2 and are printed with valueFormat.
    ''' </summary>
    Public Sub WriteOddsRatioSummary(ByRef label As String, ByRef value1 As Double, ByRef value2 As Double, ByRef hypo As StatisticalRecords.HypoType, ByRef alpha As Double, ByRef tsFormat As String, ByRef probFormat As String, ByRef valueFormat As String, ByRef ratioFormat As String, ByRef he As PlotData.HeType)

        Dim Value As Double
        If (value1 > 0.0# And value1 < 1.0# And value2 > 0.0# And value2 < 1.0#) Then
            Value = ((value1 / (1.0# - value1)) / (value2 / (1.0# - value2)))
        Else
            Value = -1.7E+308
        End If

        Dim cells() As Object
        Dim probText As String

        Dim rejectText As String = StringTable2.GetText(275725)
        Dim acceptText As String = StringTable2.GetText(275732)

        ReDim cells(3)

        cells(1) = FormatHelpers.FormatNumber(value1, valueFormat)
        cells(2) = FormatHelpers.FormatNumber(value2, valueFormat)
        cells(3) = FormatHelpers.FormatNumber(Value, ratioFormat)

        Dim tsText, decisionText As String

        If (hypo.Prob < 0.0# Or hypo.Ts = -1.7E+308) Then
            tsText = ""
            probText = ""
            decisionText = ""
        Else
            tsText = FormatHelpers.FormatNumber(hypo.Ts, tsFormat)
            probText = FormatHelpers.FormatNumber(hypo.Prob, probFormat)

            If (hypo.Prob <= alpha) Then
                decisionText = rejectText
            Else
                decisionText = acceptText
            End If
        End If


        ReportPrinter.WriteCell(label, 0, cells(1), 0, cells(2), 0, cells(3), 0, tsText, 0, probText, 0, decisionText, 0, he)
    End Sub

    ''' <summary>
    ''' Writes one value column and then two component test results, followed by the overall
    ''' probability and decision.
    ''' </summary>
    Public Sub WriteDifferenceRow(ByRef label As String, ByRef value1 As Double, ByRef value2 As Double, ByRef hypo As StatisticalRecords.HypoType, ByRef alpha As Double, ByRef tsFormat As String, ByRef probFormat As String, ByRef valueFormat As String, ByRef he As PlotData.HeType)

        Dim probText, prob1Text, prob2Text As String
        Dim Value As Double
        ' The difference is taken only when both inputs are nonnegative, so 0.7 and 0.4 give 0.3.
        ' Because a valid difference can itself be negative, only the marker value signals that it
        ' is undefined.
        If (value1 >= 0.0# And value2 >= 0.0#) Then
            Value = value1 - value2
        Else
            Value = -1.7E+308
        End If

        Dim rejectText As String = StringTable2.GetText(275725)
        Dim acceptText As String = StringTable2.GetText(275732)

        Dim decisionText, tsText, ts1Text, ts2Text As String

        ' Each of the three results is blanked independently, so a missing first component leaves
        ' the second component and the decision intact.
        If (hypo.Prob1 < 0.0# Or hypo.TS1 = -1.7E+308) Then
            ts1Text = ""
            prob1Text = ""
        Else
            ts1Text = FormatHelpers.FormatNumber(hypo.TS1, tsFormat)
            prob1Text = FormatHelpers.FormatNumber(hypo.Prob1, probFormat)
        End If

        If (hypo.Prob2 < 0.0# Or hypo.TS2 = -1.7E+308) Then
            ts2Text = ""
            prob2Text = ""
        Else
            ts2Text = FormatHelpers.FormatNumber(hypo.TS2, tsFormat)
            prob2Text = FormatHelpers.FormatNumber(hypo.Prob2, probFormat)
        End If


        ' Only the overall Prob is compared with alpha; Prob1 and Prob2 are shown but never drive
        ' the decision.
        If (hypo.Prob < 0.0# Or hypo.Ts = -1.7E+308) Then
            tsText = ""
            probText = ""
            decisionText = ""
        Else
            tsText = FormatHelpers.FormatNumber(hypo.Ts, tsFormat)
            probText = FormatHelpers.FormatNumber(hypo.Prob, probFormat)
            If (hypo.Prob <= alpha) Then
                decisionText = rejectText
            Else
                decisionText = acceptText
            End If
        End If


        ' After the value and the two component pairs, the row carries probText and decisionText.
        ReportPrinter.WriteCell(label, 0, FormatHelpers.FormatNumber(Value, valueFormat), 0, ts1Text, 0, prob1Text, 0, ts2Text, 0, prob2Text, 0, probText, 0, decisionText, 0, he)


    End Sub

    ''' <summary>
    ''' Same layout as WriteDifferenceRow, but the first column is value1/value2 in ratioFormat,
    ''' under the same guard as WriteRatioRow.
    ''' </summary>
    Public Sub WriteRatioPairRow(ByRef label As String, ByRef value1 As Double, ByRef value2 As Double, ByRef hypo As StatisticalRecords.HypoType, ByRef alpha As Double, ByRef tsFormat As String, ByRef probFormat As String, ByRef valueFormat As String, ByRef ratioFormat As String, ByRef he As PlotData.HeType)

        Dim probText, prob1Text, prob2Text As String
        Dim Value As Double

        If (value1 >= 0.0# And value2 > 0.0#) Then
            Value = value1 / value2
        Else
            Value = -1.7E+308
        End If


        Dim rejectText As String = StringTable2.GetText(275725)
        Dim acceptText As String = StringTable2.GetText(275732)


        Dim decisionText, tsText, ts1Text, ts2Text As String

        If (hypo.Prob1 < 0.0# Or hypo.TS1 = -1.7E+308) Then
            ts1Text = ""
            prob1Text = ""
        Else

            ts1Text = FormatHelpers.FormatNumber(hypo.TS1, tsFormat)
            prob1Text = FormatHelpers.FormatNumber(hypo.Prob1, probFormat)
        End If

        If (hypo.Prob2 < 0.0# Or hypo.TS2 = -1.7E+308) Then
            ts2Text = ""
            prob2Text = ""
        Else
            ts2Text = FormatHelpers.FormatNumber(hypo.TS2, tsFormat)
            prob2Text = FormatHelpers.FormatNumber(hypo.Prob2, probFormat)
        End If


        If (hypo.Prob < 0.0# Or hypo.Ts = -1.7E+308) Then
            tsText = ""
            probText = ""
            decisionText = ""
        Else
            tsText = FormatHelpers.FormatNumber(hypo.Ts, tsFormat)
            probText = FormatHelpers.FormatNumber(hypo.Prob, probFormat)

            If (hypo.Prob <= alpha) Then
                decisionText = rejectText
            Else
                decisionText = acceptText
            End If
        End If

        ReportPrinter.WriteCell(label, 0, FormatHelpers.FormatNumber(Value, ratioFormat), 0, ts1Text, 0, prob1Text, 0, ts2Text, 0, prob2Text, 0, probText, 0, decisionText, 0, he)

    End Sub

    ''' <summary>
    ''' Same layout as WriteRatioPairRow, but the first column is the odds ratio of two proportions
    ''' strictly inside 0 and 1.
    ''' </summary>
    Public Sub WriteOddsRatioPairRow(ByRef label As String, ByRef value1 As Double, ByRef value2 As Double, ByRef hypo As StatisticalRecords.HypoType, ByRef alpha As Double, ByRef tsFormat As String, ByRef probFormat As String, ByRef valueFormat As String, ByRef ratioFormat As String, ByRef he As PlotData.HeType)

        Dim Value As Double

        If (value1 > 0.0# And value1 < 1.0# And value2 > 0.0# And value2 < 1.0#) Then
            Value = (value1 / (1.0# - value1)) / (value2 / (1.0# - value2))
        Else
            Value = -1.7E+308
        End If


        Dim probText, prob1Text, prob2Text As String
        Dim rejectText As String = StringTable2.GetText(275725)
        Dim acceptText As String = StringTable2.GetText(275732)

        Dim decisionText, tsText, ts1Text, ts2Text As String

        If (hypo.Prob1 < 0.0# Or hypo.TS1 = -1.7E+308) Then
            ts1Text = ""
            prob1Text = ""
        Else
            ts1Text = FormatHelpers.FormatNumber(hypo.TS1, tsFormat)
            prob1Text = FormatHelpers.FormatNumber(hypo.Prob1, probFormat)
        End If

        If (hypo.Prob2 < 0.0# Or hypo.TS2 = -1.7E+308) Then
            ts2Text = ""
            prob2Text = ""
        Else

            ts2Text = FormatHelpers.FormatNumber(hypo.TS2, tsFormat)
            prob2Text = FormatHelpers.FormatNumber(hypo.Prob2, probFormat)
        End If


        If (hypo.Prob < 0.0# Or hypo.Ts = -1.7E+308) Then
            tsText = ""
            probText = ""
            decisionText = ""
        Else
            tsText = FormatHelpers.FormatNumber(hypo.Ts, tsFormat)
            probText = FormatHelpers.FormatNumber(hypo.Prob, probFormat)

            If (hypo.Prob <= alpha) Then
                decisionText = rejectText
            Else
                decisionText = acceptText
            End If
        End If


        ReportPrinter.WriteCell(label, 0, FormatHelpers.FormatNumber(Value, ratioFormat), 0, ts1Text, 0, prob1Text, 0, ts2Text, 0, prob2Text, 0, probText, 0, decisionText, 0, he)
    End Sub

    ''' <summary>
    ''' Writes nothing unless MaxNFlag is nonzero. Otherwise three lines go out in order: one built
    ''' around the variable number, one around PrimaryLimits.MaxN, and one fixed line.
    ''' </summary>
    Public Sub WriteMaxNNotes(ByRef input As Statistics.AnalysisInput, ByRef he As PlotData.HeType)

        If (input.MaxNFlag <> 0) Then


            Dim note1 As String = StringTable2.GetText(1125852) & input.Variable.Number.ToString() & StringTable2.GetText(1126050)
            Dim note2 As String = StringTable2.GetText(1126071) & input.PrimaryLimits.MaxN & StringTable2.GetText(1126134)
            Dim note3 As String = StringTable2.GetText(1126278)


            ReportPrinter.WriteText(note1, 0, he)
            ReportPrinter.WriteText(note2, 0, he)

            ReportPrinter.WriteText(note3, 0, he)

        End If
    End Sub
    ''' <summary>
    ''' Mirror of WriteMaxNNotes, driven by SecondaryMaxNFlag and SecondaryLimits.MaxN and using its
    ''' own text entries.
    ''' </summary>
    Public Sub WriteSecondaryMaxNNotes(ByRef input As Statistics.AnalysisInput, ByRef he As PlotData.HeType)

        If (input.SecondaryMaxNFlag <> 0) Then


            Dim note1 As String = StringTable2.GetText(1126323) & input.Variable.Number.ToString() & StringTable2.GetText(36886)
            Dim note2 As String = StringTable2.GetText(1126533) & input.SecondaryLimits.MaxN & StringTable2.GetText(1126614)
            Dim note3 As String = StringTable2.GetText(1126739)


            ReportPrinter.WriteText(note1, 0, he)
            ReportPrinter.WriteText(note2, 0, he)
            ReportPrinter.WriteText(note3, 0, he)


        End If

    End Sub

    ''' <summary>
    ''' Scans delta on a grid, evaluating each point with ScoreEvaluator.Evaluate, and repeatedly
    ''' narrows the grid around the boundary between rejected points (prob at or below Alpha) and
    ''' accepted ones. Progress text is appended to the panel's notes box.
    ''' </summary>
    Public Sub ScanScoreBounds(ByRef score As StatTypes.P2ScoreType, ByVal panel As BRAVATRO.PanelFrm)

        Dim stat As Double
        Dim prob As Double
        Dim delta As Double
        Dim deltas() As Double


        Dim endValue As Double
        Dim rangeA As Double
        Dim startValue As Double
        Dim rangeB As Double
        Dim pass As Integer
        Dim stepIndex As Integer
        Dim stepSize As Double

        Dim binCount As Integer
        Dim count As Integer
        Dim k As Integer
        Dim bin As Integer

        Dim bound As Double
        Dim foundFlag As Integer


        ' Sizes the per-pass buffers. A pass records at most NumBins points for each of NumSteps
        ' steps, so this leaves spare slots. The count is reset only per pass, so points from
        ' every step of a pass accumulate here.
        Dim maxCount As Integer = (score.NumBins + 4) * score.NumSteps

        ' These fields are reset before the table is completed and scanned.
        score.T.Measure01 = 0
        score.TType = 0
        score.NFlag = 0

        TableUtil.CompleteTable(score.T)

        Dim minProb As Double
        Dim bestProb As Double
        Dim maxProb As Double
        Dim highLimit As Double
        Dim lowLimit As Double
        Dim lowArg As Double
        Dim highArg As Double
        Dim probs() As Double
        Dim side As Integer = 0

        ' Pass 1 starts on the span between just above -1 and the estimate Measure18 - Measure19,
        ' which is also stored as CI.Value.
        rangeB = -0.9999999999
        rangeA = score.T.Measure18 - score.T.Measure19


        score.CI.Value = rangeA
        pass = 1

        ' Each iteration is one pass: side 0 finds the lower bound and side 1 the upper bound. The
        ' Select at the bottom leaves through Exit Sub after the second pass.
        Do
            ReDim deltas(maxCount)
            ReDim probs(maxCount)

            count = 0
            maxProb = 0.0#

            ' bound starts at the far end of the delta range and keeps that value if no point is
            ' ever rejected.
            If (side = 0) Then
                bound = -1.0#
            Else
                bound = 1.0#
            End If
            minProb = 1.0E-10

            For stepIndex = 1 To score.NumSteps

                ' Side 0 walks upward from the LimitValue end to the Larger end; side 1 starts at
                ' the Larger end and uses a negative step. NumBins points cover the span
                ' inclusively, so a span of -1 to 0.2 with 13 bins gives a step of 0.1.
                If (side = 0) Then
                    startValue = MathHelper.LimitValue(rangeA, rangeB)
                    endValue = MathHelper.Larger(rangeA, rangeB)
                    stepSize = Math.Abs(endValue - startValue) / (score.NumBins - 1.0#)
                Else
                    endValue = MathHelper.LimitValue(rangeA, rangeB)
                    startValue = MathHelper.Larger(rangeA, rangeB)
                    stepSize = ((-Math.Abs((endValue - startValue))) / (score.NumBins - 1.0#))
                End If

                binCount = 0
                foundFlag = 0
                ' Starting one step early lets the first increment land exactly on startValue.
                delta = startValue - stepSize

                For bin = 1 To score.NumBins

                    delta = delta + stepSize
                    binCount = binCount + 1
                    RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(1127200) & CStr(side) & StringTable2.GetText(1127213) & CStr(stepIndex) & StringTable2.GetText(1127226) & CStr(binCount))

                    ' Tick runs every 20 bins and once more after each step.
                    If (binCount Mod 20 = 0) Then
                        AppHelpers.Tick()
                    End If

                    lowLimit = MathHelper.Larger(0.0#, -(delta))
                    highLimit = MathHelper.LimitValue(1.0#, (1.0# - delta))

                    Select Case side
                        Case 0
                            lowArg = lowLimit
                            highArg = highLimit
                        Case Else
                            lowArg = lowLimit
                            highArg = highLimit
                    End Select

                    ' Only prob is used by the search below. Every evaluated delta and its prob
                    ' are recorded for the analysis done after each step.
                    ScoreEvaluator.Evaluate(delta, score, lowArg, highArg, stat, prob)

                    count = count + 1
                    deltas(count) = delta
                    probs(count) = prob

                    ' A probability below 1e-8 counts as negligible. Once a rejected point has
                    ' been kept in this step, such a point moves rangeA to the current delta;
                    ' otherwise it is ignored.
                    If (prob < 1.0E-08) Then
                        If (foundFlag = 1) Then
                            rangeA = delta
                        End If
                    Else
                        ' The first point with prob above Alpha ends this step's scan, since the
                        ' accepted region has been reached.
                        If Not ((prob <= score.Alpha)) Then
                            Exit For
                        End If

                        ' Keeps the rejected point with the highest prob seen in the pass, saving
                        ' it in score.Delta and score.RSum; maxProb is reset only per pass.
                        If (prob > maxProb) Then
                            foundFlag = 1
                            bound = delta
                            maxProb = prob
                            score.Delta = delta
                            score.RSum = maxProb
                        End If
                    End If

                Next

                ' On side 0, rangeA becomes the smallest recorded delta with prob above Alpha (1
                ' if there is none). bound becomes the rejected delta at or below it with the
                ' highest prob, and the next step spans from two steps below bound up to rangeA.
                ' For example, a step of 0.1, a first accepted point at -0.3 and a best rejected
                ' point at -0.4 give a span of -0.6 to -0.3.
                If (side = 0) Then
                    rangeA = 1.0#

                    For k = 1 To count
                        If (probs(k) > score.Alpha AndAlso rangeA > deltas(k)) Then
                            rangeA = deltas(k)
                        End If
                    Next

                    bestProb = 0.0#
                    For k = 1 To count
                        If deltas(k) <= rangeA AndAlso probs(k) <= score.Alpha AndAlso probs(k) > bestProb Then
                            bestProb = probs(k)
                            bound = deltas(k)
                        End If
                    Next

                    rangeB = bound - 2.0# * stepSize
                Else
                    ' Side 1 mirrors this: rangeB becomes the largest delta with prob above Alpha
                    ' (-1 if there is none), and bound the best rejected delta at or above it.
                    ' Since stepSize is negative here, rangeA lands two steps above bound, so
                    ' bound 0.5 with a step of -0.1 gives 0.7.
                    rangeB = -1.0#

                    For k = 1 To count
                        If probs(k) > score.Alpha AndAlso rangeB < deltas(k) Then
                            rangeB = deltas(k)
                        End If
                    Next

                    bestProb = 0.0#
                    For k = 1 To count
                        If deltas(k) >= rangeB AndAlso probs(k) <= score.Alpha AndAlso probs(k) > bestProb Then
                            bestProb = probs(k)
                            bound = deltas(k)
                        End If
                    Next

                    rangeA = bound - 2.0# * stepSize
                End If

                AppHelpers.Tick()
            Next

            ' After pass 1 the lower bound is stored and pass 2 is set up on the span from the
            ' estimate to just below 1, scanning downward.
            Select Case pass
                Case 1
                    score.CI.Lower = bound
                    rangeB = score.T.Measure18 - score.T.Measure19
                    rangeA = 0.9999999999
                    side = 1
                    pass = 2
                Case Else
                    score.CI.Upper = bound
                    Exit Sub
            End Select
        Loop
    End Sub
End Module
End Namespace

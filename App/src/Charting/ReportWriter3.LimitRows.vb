' Writes rows of a statistics report into a PlotData.HeType target through
' ReportPrinter.WriteCell, building each row as an Object array whose slots from 1 upward hold a
' label and numbers formatted by FormatHelpers.FormatNumber. WriteConstraintBlock and
' WriteConstraintBlockCopy emit three rows from a Statistics.AnalysisInput: one row per group,
' then a difference row that adds the lower and upper values of a ConLimType. The limit-row
' writers emit one row holding two values, the ConLimType value and limits, and the span between
' the limits. The hypothesis writers emit one row holding two values, their difference or ratio,
' and a test statistic, probability and decision text chosen by comparing the probability with
' alpha. The methods share no state, and each result depends only on its arguments.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Module ReportWriter3
    ''' <summary>
    ''' Writes three rows in a fixed order: group 1, then group 2, then the difference row with the
    ''' limits appended.
    ''' </summary>
    Public Sub WriteConstraintBlock(ByVal limits As EquivalenceTests.ConLimType, ByVal analysis As Statistics.AnalysisInput, ByVal columnWidth As Integer, ByRef target As PlotData.HeType)
        ' Slot 0 is never filled, and only indices 1 to 5 are passed to WriteCell.
        Dim cells(5) As Object
        cells(1) = analysis.Group1Label
        cells(2) = FormatHelpers.FormatNumber(analysis.Group1Stat1, analysis.StatFormat)
        cells(3) = FormatHelpers.FormatNumber(analysis.Group1Stat2, analysis.StatFormat)
        cells(4) = FormatHelpers.FormatNumber(analysis.Group1Stat3, analysis.StatFormat)
        cells(5) = FormatHelpers.FormatNumber(analysis.Group1Mean, analysis.MeanFormat)
        ' The label cell is given width 0, while each of the four numeric cells uses columnWidth.
        ReportPrinter.WriteCell(cells(1), 0, cells(2), columnWidth, cells(3), columnWidth, cells(4), columnWidth, cells(5), columnWidth, target)

        ' ReDim without Preserve creates a fresh array, so no value from the group 1 row carries
        ' into this row.
        ReDim cells(5)
        cells(1) = analysis.Group2Label
        cells(2) = FormatHelpers.FormatNumber(analysis.Group2Stat1, analysis.StatFormat)
        cells(3) = FormatHelpers.FormatNumber(analysis.Group2Stat2, analysis.StatFormat)
        cells(4) = FormatHelpers.FormatNumber(analysis.Group2Stat3, analysis.StatFormat)
        cells(5) = FormatHelpers.FormatNumber(analysis.Group2Mean, analysis.MeanFormat)
        ReportPrinter.WriteCell(cells(1), 0, cells(2), columnWidth, cells(3), columnWidth, cells(4), columnWidth, cells(5), columnWidth, target)

        ' The difference row needs two extra slots for the limits, so the array grows to index 7.
        ReDim cells(7)
        ' This row's label comes from the string table by key, not from the analysis input.
        cells(1) = StringTable2.GetText(530911)
        cells(2) = FormatHelpers.FormatNumber(analysis.DiffStat1, analysis.StatFormat)
        cells(3) = FormatHelpers.FormatNumber(analysis.DiffStat2, analysis.StatFormat)
        cells(4) = FormatHelpers.FormatNumber(analysis.DiffStat3, analysis.StatFormat)
        ' The mean difference is computed here rather than read from the input. For example, means
        ' of 12.5 and 10 give 2.5, formatted with MeanFormat like the two limits.
        cells(5) = FormatHelpers.FormatNumber(analysis.Group1Mean - analysis.Group2Mean, analysis.MeanFormat)
        cells(6) = FormatHelpers.FormatNumber(limits.Lower, analysis.MeanFormat)
        cells(7) = FormatHelpers.FormatNumber(limits.Upper, analysis.MeanFormat)
        ReportPrinter.WriteCell(cells(1), 0, cells(2), columnWidth, cells(3), columnWidth, cells(4), columnWidth, cells(5), columnWidth, cells(6), columnWidth, cells(7), columnWidth, target)

    End Sub

    ''' <summary>
    ''' Builds the same three rows as WriteConstraintBlock, using identical formats, widths and
    ''' order.
    ''' </summary>
    Public Sub WriteConstraintBlockCopy(ByVal limits As EquivalenceTests.ConLimType, ByVal analysis As Statistics.AnalysisInput, ByVal columnWidth As Integer, ByRef target As PlotData.HeType)
        Dim cells(5) As Object
        cells(1) = analysis.Group1Label
        cells(2) = FormatHelpers.FormatNumber(analysis.Group1Stat1, analysis.StatFormat)
        cells(3) = FormatHelpers.FormatNumber(analysis.Group1Stat2, analysis.StatFormat)
        cells(4) = FormatHelpers.FormatNumber(analysis.Group1Stat3, analysis.StatFormat)
        cells(5) = FormatHelpers.FormatNumber(analysis.Group1Mean, analysis.MeanFormat)
        ReportPrinter.WriteCell(cells(1), 0, cells(2), columnWidth, cells(3), columnWidth, cells(4), columnWidth, cells(5), columnWidth, target)

        ReDim cells(5)
        cells(1) = analysis.Group2Label
        cells(2) = FormatHelpers.FormatNumber(analysis.Group2Stat1, analysis.StatFormat)
        cells(3) = FormatHelpers.FormatNumber(analysis.Group2Stat2, analysis.StatFormat)
        cells(4) = FormatHelpers.FormatNumber(analysis.Group2Stat3, analysis.StatFormat)
        cells(5) = FormatHelpers.FormatNumber(analysis.Group2Mean, analysis.MeanFormat)
        ReportPrinter.WriteCell(cells(1), 0, cells(2), columnWidth, cells(3), columnWidth, cells(4), columnWidth, cells(5), columnWidth, target)

        ReDim cells(7)
        cells(1) = StringTable2.GetText(530911)
        cells(2) = FormatHelpers.FormatNumber(analysis.DiffStat1, analysis.StatFormat)
        cells(3) = FormatHelpers.FormatNumber(analysis.DiffStat2, analysis.StatFormat)
        cells(4) = FormatHelpers.FormatNumber(analysis.DiffStat3, analysis.StatFormat)
        cells(5) = FormatHelpers.FormatNumber(analysis.Group1Mean - analysis.Group2Mean, analysis.MeanFormat)
        cells(6) = FormatHelpers.FormatNumber(limits.Lower, analysis.MeanFormat)
        cells(7) = FormatHelpers.FormatNumber(limits.Upper, analysis.MeanFormat)
        ReportPrinter.WriteCell(cells(1), 0, cells(2), columnWidth, cells(3), columnWidth, cells(4), columnWidth, cells(5), columnWidth, cells(6), columnWidth, cells(7), columnWidth, target)

    End Sub

    ''' <summary>
    ''' Writes one row with the label, two values, the ConLimType value, its lower and upper limits,
    ''' and the span between them, all formatted with numberFormat.
    ''' </summary>
    Public Sub WriteLimitRow(ByRef label As String, ByRef limits As EquivalenceTests.ConLimType, ByRef value1 As Double, ByRef value2 As Double, ByRef numberFormat As String, ByRef columnWidth As Integer, ByRef target As PlotData.HeType)
        Dim cells(7) As Object
        cells(1) = label
        Dim r1 As Double
        ' Display confidence interval
        cells(2) = FormatHelpers.FormatNumber(value1, numberFormat)
        cells(3) = FormatHelpers.FormatNumber(value2, numberFormat)
        cells(4) = FormatHelpers.FormatNumber(limits.Value, numberFormat)
        cells(5) = FormatHelpers.FormatNumber(limits.Lower, numberFormat)
        cells(6) = FormatHelpers.FormatNumber(limits.Upper, numberFormat)
        ' The span is computed only when neither limit equals -1.7E+308. Otherwise cells(7) stays
        ' Nothing and is passed to WriteCell that way.
        If (limits.Lower <> -1.7E+308) And
                (limits.Upper <> -1.7E+308) Then
            ' For example, Lower 1.2 and Upper 3.5 give a span of 2.3.
            r1 = limits.Upper - limits.Lower
            cells(7) = FormatHelpers.FormatNumber(r1, numberFormat)
        End If
        ReportPrinter.SetPosition(target, 0, 0)
        ' Both the label and cells(2) are given width 0, and the remaining five cells use
        ' columnWidth.
        ReportPrinter.WriteCell(cells(1), 0, cells(2), 0, cells(3), columnWidth, cells(4), columnWidth, cells(5), columnWidth, cells(6), columnWidth, cells(7), columnWidth, target)
    End Sub


    ''' <summary>
    ''' Same row as WriteLimitRow, except that the two values use valueFormat while the ConLimType
    ''' value, limits and span use limitFormat.
    ''' </summary>
    Public Sub WriteLimitRowByIndex(ByRef label As String, ByRef limits As EquivalenceTests.ConLimType, ByRef value1 As Double, ByRef value2 As Double, ByRef valueFormat As String, ByRef limitFormat As String, ByRef columnWidth As Integer, ByRef target As PlotData.HeType)
        Dim cells(7) As Object
        cells(1) = label
        Dim r1 As Double
        ' Display confidence interval
        cells(2) = FormatHelpers.FormatNumber(value1, valueFormat)
        cells(3) = FormatHelpers.FormatNumber(value2, valueFormat)
        cells(4) = FormatHelpers.FormatNumber(limits.Value, limitFormat)
        cells(5) = FormatHelpers.FormatNumber(limits.Lower, limitFormat)
        cells(6) = FormatHelpers.FormatNumber(limits.Upper, limitFormat)
        ' As in WriteLimitRow, a limit equal to -1.7E+308 leaves the span cell as Nothing.
        If (limits.Lower <> -1.7E+308) And
                (limits.Upper <> -1.7E+308) Then
            r1 = limits.Upper - limits.Lower
            cells(7) = FormatHelpers.FormatNumber(r1, limitFormat)
        End If
        ReportPrinter.SetPosition(target, 0, 0)
        ReportPrinter.WriteCell(cells(1), 0, cells(2), 0, cells(3), columnWidth, cells(4), columnWidth, cells(5), columnWidth, cells(6), columnWidth, cells(7), columnWidth, target)

    End Sub


    ''' <summary>
    ''' Writes one row holding two values, their difference, and the hypothesis statistic,
    ''' probability and decision text. Every cell is passed with width 0.
    ''' </summary>
    Public Sub WriteHypothesisRow(ByRef label As String, ByRef value1 As Double, ByRef value2 As Double, ByRef hypothesis As StatisticalRecords.HypoType, ByRef alpha As Double, ByRef statFormat As String, ByRef probFormat As String, ByRef valueFormat As String, ByRef target As PlotData.HeType)
        Dim probText As String
        Dim difference As Double
        ' Calculate chi-square as difference of the two and display each
        ' of the three chi-squares
        If value1 >= 0 And value2 >= 0 Then
            difference = (value1 - value2)
        Else
            difference = -1.7E+308
        End If
        ' Both texts are fetched on every call, before the code knows which one the row needs.
        Dim rejectText As String = StringTable2.GetText(275725)
        Dim acceptText As String = StringTable2.GetText(275732)
        Dim cells(3) As Object
        Dim decisionText, statText As String
        cells(1) = FormatHelpers.FormatNumber(value1, valueFormat)
        cells(2) = FormatHelpers.FormatNumber(value2, valueFormat)
        cells(3) = FormatHelpers.FormatNumber(difference, valueFormat)
        ' A negative Prob or a Ts of -1.7E+308 blanks the statistic, probability and decision
        ' together, so a row never shows a decision without its numbers.
        If hypothesis.Prob < 0 Or hypothesis.Ts = -1.7E+308 Then
            statText = ""
            probText = ""
            decisionText = ""
        Else
            statText = FormatHelpers.FormatNumber(hypothesis.Ts, statFormat)
            probText = FormatHelpers.FormatNumber(hypothesis.Prob, probFormat)
            ' The comparison is inclusive. With alpha 0.05, a Prob of 0.05 selects rejectText and
            ' a Prob of 0.051 selects acceptText.
            If hypothesis.Prob <= alpha Then
                decisionText = rejectText
            Else
                decisionText = acceptText
            End If
        End If

        ReportPrinter.WriteCell(label, 0, cells(1), 0, cells(2), 0, cells(3), 0, statText, 0, probText, 0, decisionText, 0, target)
    End Sub

    ''' <summary>
    ''' Same layout as WriteHypothesisRow, but the third cell holds value1 divided by value2 instead
    ''' of their difference.
    ''' </summary>
    Public Sub WriteHypothesisRatioRow(ByRef label As String, ByRef count1 As Integer, ByRef count2 As Integer, ByRef value1 As Double, ByRef value2 As Double, ByRef hypothesis As StatisticalRecords.HypoType, ByRef alpha As Double, ByRef statFormat As String, ByRef probFormat As String, ByRef valueFormat As String, ByRef ratioFormat As String, ByRef target As PlotData.HeType)

        Dim probText As String
        Dim ratio As Double

        ' value2 must be strictly positive, which rules out dividing by zero. For example, 6 and 4
        ' give 1.5, while a value2 of 0 stores -1.7E+308.
        If value1 >= 0 And value2 > 0 Then
            ratio = value1 / value2
        Else
            ratio = -1.7E+308
        End If
        Dim rejectText As String = StringTable2.GetText(275725)
        Dim acceptText As String = StringTable2.GetText(275732)
        Dim cells(3) As Object
        Dim decisionText, statText As String
        cells(1) = FormatHelpers.FormatNumber(value1, valueFormat)
        cells(2) = FormatHelpers.FormatNumber(value2, valueFormat)
        ' The ratio uses ratioFormat, separate from the valueFormat used for the two values.
        cells(3) = FormatHelpers.FormatNumber(ratio, ratioFormat)
        ' Uses the same blanking rule and inclusive alpha test as WriteHypothesisRow.
        If hypothesis.Prob < 0 Or hypothesis.Ts = -1.7E+308 Then
            statText = ""
            probText = ""
            decisionText = ""
        Else
            statText = FormatHelpers.FormatNumber(hypothesis.Ts, statFormat)
            probText = FormatHelpers.FormatNumber(hypothesis.Prob, probFormat)
            If hypothesis.Prob <= alpha Then
                decisionText = rejectText
            Else
                decisionText = acceptText
            End If
        End If
        ' Writes the label followed by six cells, all with width 0.
        ReportPrinter.WriteCell(label, 0, cells(1), 0, cells(2), 0, cells(3), 0, statText, 0, probText, 0, decisionText, 0, target)

    End Sub

End Module
End Namespace

' Builds the statistical tables of the report into the shared ReportBlock, with
' WriteReportSections as the driver that picks each section from its IntOption flags and calls the
' writers in order. The writers take no parameters and instead read mode fields, IntOption02 and
' IntOption05, that the driver sets just before each call. Each table is written once against the
' error mean square and df, then again against the pure-error pair unless _pureErrorDf is zero.
' Every data row goes through CalculateResults with a label, a sum of squares, its df, a
' denominator pair and _totalSS, and each table ends with an optional TextOption06 note and a
' Commit.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

    ''' <summary>
    ''' Writes the condition rows as one table. It is called twice, with IntOption05 set to 1 and
    ''' then 2, and the second pass is skipped when _pureErrorDf is zero.
    ''' </summary>
    Private Sub WriteItemRows()

        '********************************************************************
        '*  Write out the Conditions N -- Last(N)


        'Return if nothing on.
        If IntOption05 = 2 And _pureErrorDf = 0.0 Then
            Return
        End If
        ' ReportStyle is 7 plus one per listed variable; for example, _size = 3 gives 10.
        ReportSettings.LayoutSettings.ReportStyle = 7 + _size


        WriteSummaryBlock()

        ' This row appears only when _listedCount is positive, and uses RealOption48 and
        ' RealOption38 as its sum of squares and df, the same pair WriteDetailFields uses for its
        ' first row.
        If _listedCount > 0 Then
            ' Mode 1 pairs _errorMS with _errorDf. Mode 2 pairs _pureErrorMS with
            ' _pureErrorDf. WriteHeaderBlock uses the same pairing.
            If IntOption05 = 1 Then
                CalculateResults(_messageTexts(8), RealOption48, RealOption38, _errorMS, _errorDf, _totalSS, ReportBlock, IntOption91)
            Else
                CalculateResults(_messageTexts(8), RealOption48, RealOption38, _pureErrorMS, _pureErrorDf, _totalSS, ReportBlock, IntOption91)
            End If
        End If

        ' One row per listed variable from 1 to _size. The label goes through IntArray12 to pick a
        ' TextArray10 entry, while the SS and df arrays are read by loop position. When _size is
        ' 0, no variable rows are written.
        For IntOption103 = 1 To _size
            If IntOption05 = 1 Then
                CalculateResults(TextArray10(IntArray12(IntOption103)), _variableSS(IntOption103), _variableDf(IntOption103), _errorMS, _errorDf, _totalSS, ReportBlock, IntOption91)
            Else
                CalculateResults(TextArray10(IntArray12(IntOption103)), _variableSS(IntOption103), _variableDf(IntOption103), _pureErrorMS, _pureErrorDf, _totalSS, ReportBlock, IntOption91)
            End If
        Next IntOption103

        ' The residual row passes -1.0 in both denominator slots and uses _errorDf in either mode.
        CalculateResults(_messageTexts(61), _residualSS, _errorDf, -1.0, -1.0, _totalSS, ReportBlock, IntOption91)

        ' The two extra rows appear only when _pureErrorDf is positive. The row below passes -2.0
        ' and -1.0, which differs from the -1.0 pair above.
        If _pureErrorDf > 0.0 Then
            CalculateResults(StringTable2.GetText(50052) & _messageTexts(62), _lackOfFitSS, _lackOfFitDf, _pureErrorMS, _pureErrorDf, _totalSS, ReportBlock, IntOption91)
            CalculateResults(StringTable2.GetText(50052) & _messageTexts(63), _pureErrorSS, _pureErrorDf, -2.0, -1.0, _totalSS, ReportBlock, IntOption91)
        End If

        ' An empty TextOption06 adds no note row.
        If TextOption06 <> "" Then
            ReportPrinter.WriteCell(TextOption06, 0, ReportBlock)
        End If
        ' Commit is the last step, after every row and the note are in ReportBlock.
        ReportPrinter.Commit(ReportBlock)

    End Sub

    ''' <summary>
    ''' Writes the heading and the two-line column header of the sample statistics table; only
    ''' WriteHeaderBlock calls it, after IntOption02 is set.
    ''' </summary>
    Private Sub WriteTitleSection()

        '*******************************************************************
        '     Write out the Chi2 section


        ReportBlock.TitleRuler = _rulers(6)


        ' The title ruler is assigned before PrintReport, and AppHelpers.Tick runs before anything
        ' new is written.
        ReportPrinter.PrintReport(ReportBlock)
        AppHelpers.Tick()
        ReportPrinter.ApplyTabsToSelection(_rulers(1), ReportBlock)
        ' Underline and Bold take -1 to turn on and 0 to turn off, as the pairs below show; both
        ' stay on for the title line.
        ReportBlock.Underline = -1
        ReportBlock.Bold = -1
        ReportBlock.FirstSectionTitle = 1


        ' Mode 1 shows _messageTexts(64) alone, while mode 2 appends the StringTable2 text and
        ' _messageTexts(10).
        If IntOption02 = 1 Then
            ReportPrinter.WriteTitle(_messageTexts(64), 0, ReportBlock)
        Else
            ReportPrinter.WriteTitle(_messageTexts(64) & StringTable2.GetText(50052) & _messageTexts(10), 0, ReportBlock)
        End If

        ReportPrinter.ApplyTabsToSelection(_rulers(7), ReportBlock)
        ReportBlock.Underline = 0


        ' Each WriteCell takes seven text-and-number pairs, one per column of ruler 7. The first
        ' header line leaves columns 1, 2 and 5 blank and is not underlined; the second is.
        ReportPrinter.WriteCell("", 0, "", 0, _messageTexts(44), 0, _messageTexts(4), 0, "", 0, _messageTexts(49), 0, _messageTexts(50), 0, ReportBlock)
        ReportBlock.Underline = -1

        ReportPrinter.WriteCell(_messageTexts(9), 0, _messageTexts(46), 0, _messageTexts(45), 0, _messageTexts(47), 0, _messageTexts(48), 0, _messageTexts(72), 0, _messageTexts(17), 0, ReportBlock)
        ReportBlock.Underline = 0
        ReportBlock.Bold = 0

        ' Ruler 8 stays in place for the data rows that CalculateResults writes after this
        ' returns.
        ReportPrinter.ApplyTabsToSelection(_rulers(8), ReportBlock)

    End Sub

    Private Sub WriteHeaderBlock()

        '*******************************************************************
        '     Write out the Sample Statistics section


        'Return if nothing on.
        If IntOption02 = 2 And _pureErrorDf = 0.0 Then
            Return
        End If

        ' ReportStyle starts at 8 and gains one for each positive df among RealOption29 to
        ' RealOption37, so it ranges from 8 to 17; for example, three positive values give 11.
        ReportSettings.LayoutSettings.ReportStyle = 8     'only usually 7 rows

        If RealOption37 > 0.0 Then ReportSettings.LayoutSettings.ReportStyle += 1
        If RealOption36 > 0.0 Then ReportSettings.LayoutSettings.ReportStyle += 1
        If RealOption35 > 0.0 Then ReportSettings.LayoutSettings.ReportStyle += 1
        If RealOption34 > 0.0 Then ReportSettings.LayoutSettings.ReportStyle += 1
        If RealOption33 > 0.0 Then ReportSettings.LayoutSettings.ReportStyle += 1
        If RealOption30 > 0.0 Then ReportSettings.LayoutSettings.ReportStyle += 1
        If RealOption32 > 0.0 Then ReportSettings.LayoutSettings.ReportStyle += 1
        If RealOption31 > 0.0 Then ReportSettings.LayoutSettings.ReportStyle += 1
        If RealOption29 > 0.0 Then ReportSettings.LayoutSettings.ReportStyle += 1

        WriteTitleSection()

        If IntOption02 = 1 Then
            CalculateResults(_messageTexts(51), _modelSS, _modelDf, _errorMS, _errorDf, _totalSS, ReportBlock, IntOption91)
            ' RealOption02 and RealOption01 carry the chosen denominator df and mean square into
            ' WriteDetailFields, which reads them instead of taking parameters, so they must be
            ' set before that call.
            RealOption02 = _errorDf
            RealOption01 = _errorMS
            WriteDetailFields()
        Else
            CalculateResults(_messageTexts(51), _modelSS, _modelDf, _pureErrorMS, _pureErrorDf, _totalSS, ReportBlock, IntOption91)
            RealOption02 = _pureErrorDf
            RealOption01 = _pureErrorMS
            WriteDetailFields()
        End If

        ' Lack of fit is tested against pure error in both modes, and the pure-error row passes
        ' -2.0 and -1.0 in the denominator slots.
        If _pureErrorDf > 0.0 Then
            CalculateResults(StringTable2.GetText(50052) & _messageTexts(62), _lackOfFitSS, _lackOfFitDf, _pureErrorMS, _pureErrorDf, _totalSS, ReportBlock, IntOption91)
            CalculateResults(StringTable2.GetText(50052) & _messageTexts(63), _pureErrorSS, _pureErrorDf, -2.0, -1.0, _totalSS, ReportBlock, IntOption91)
        End If

        If TextOption06 <> "" Then
            ReportPrinter.WriteCell(TextOption06, 0, ReportBlock)
        End If
        ReportPrinter.Commit(ReportBlock)

    End Sub

    ''' <summary>
    ''' Writes the component rows of the sample statistics table, each against the RealOption01 and
    ''' RealOption02 pair that WriteHeaderBlock sets just before calling.
    ''' </summary>
    Private Sub WriteDetailFields()

        'Write out the quartiles N mean median SD Min Max
        If _listedCount > 0 Then CalculateResults(StringTable2.GetText(50052) & _messageTexts(8), RealOption48, RealOption38, RealOption01, RealOption02, _totalSS, ReportBlock, IntOption91)
        ' Each of these nine rows pairs a sum of squares from RealOption39 to RealOption47 with
        ' the df of the same last digit from RealOption29 to RealOption37, for example
        ' RealOption40 with RealOption30. The rows are written whether or not the df is positive.
        CalculateResults(StringTable2.GetText(50052) & _messageTexts(52), RealOption47, RealOption37, RealOption01, RealOption02, _totalSS, ReportBlock, IntOption91)
        CalculateResults(StringTable2.GetText(50052) & _messageTexts(53), RealOption46, RealOption36, RealOption01, RealOption02, _totalSS, ReportBlock, IntOption91)
        CalculateResults(StringTable2.GetText(50052) & _messageTexts(60), RealOption45, RealOption35, RealOption01, RealOption02, _totalSS, ReportBlock, IntOption91)
        CalculateResults(StringTable2.GetText(50052) & _messageTexts(54), RealOption44, RealOption34, RealOption01, RealOption02, _totalSS, ReportBlock, IntOption91)
        CalculateResults(StringTable2.GetText(50052) & _messageTexts(55), RealOption43, RealOption33, RealOption01, RealOption02, _totalSS, ReportBlock, IntOption91)
        CalculateResults(StringTable2.GetText(50052) & _messageTexts(57), RealOption40, RealOption30, RealOption01, RealOption02, _totalSS, ReportBlock, IntOption91)
        CalculateResults(StringTable2.GetText(50052) & _messageTexts(56), RealOption42, RealOption32, RealOption01, RealOption02, _totalSS, ReportBlock, IntOption91)
        CalculateResults(StringTable2.GetText(50052) & _messageTexts(58), RealOption41, RealOption31, RealOption01, RealOption02, _totalSS, ReportBlock, IntOption91)
        CalculateResults(StringTable2.GetText(50052) & _messageTexts(59), RealOption39, RealOption29, RealOption01, RealOption02, _totalSS, ReportBlock, IntOption91)
        ' The residual row closes the list with -1.0 in both denominator slots and always uses
        ' _errorDf, even in mode 2.
        CalculateResults(_messageTexts(61), _residualSS, _errorDf, -1.0, -1.0, _totalSS, ReportBlock, IntOption91)

    End Sub

    ''' <summary>
    ''' Writes every enabled section in a fixed order, each gated by its own IntOption flag.
    ''' </summary>
    Private Sub WriteReportSections()

        '*********************************************************************
        '   Write out the reports


        '******************************************************************
        '   Write out the Data Summary


        WriteSummary()  'WriteSummary

        '******************************************************************
        '   Write out the Descriptive Statistics Report


        If IntOption97 <> 0 Then WriteDataRows()
        If IntOption96 <> 0 Then WriteDetailSheet( )

        '******************************************************************
        '   Write out the Chi2 Test Report


        If IntOption95 <> 0 Then
            ' L7 and L8 go to AddSection together with IntOption110 and SectionListArray; the
            ' signed-rank section below passes a different pair.
            Dim L7 As Integer = 90, L8 As Integer = 65

            ReportPrinter.AddSection(L7, L8, IntOption110, SectionListArray)
            ' The mode flag is a field read inside the writers, so it must be set before each
            ' call. Both header passes run before both item-row passes.
            IntOption02 = 1
            WriteHeaderBlock(           ) ' Sample stats
            IntOption02 = 2
            WriteHeaderBlock(           ) ' Sample stats
            IntOption05 = 1
            WriteItemRows(           ) ' Chi2 conditions
            IntOption05 = 2
            WriteItemRows(           ) ' Chi2 conditions
        End If

        '******************************************************************
        '   Write out the Signed-Rank Test Report


        If IntOption94 <> 0 Then
            Dim L7 As Integer = 92, L8 As Integer = 73

            ReportPrinter.AddSection(L7, L8, IntOption110, SectionListArray)
            ' IntOption04 selects the pass for WriteReportBody in the same way that IntOption02
            ' does for WriteHeaderBlock.
            IntOption04 = 1
            WriteReportBody(           ) ' Sample statistics
            IntOption04 = 2
            WriteReportBody(           ) ' Sample statistics
        End If

        '******************************************************************
        '   Write out the Equivalence Test Report


        If IntOption93 <> 0 Then WriteFrontPage()

        '******************************************************************
        '   Write out the Assumption Report


        If IntOption92 <> 0 Then WriteReport()

        '******************************************************************
        '   Write out the Cumulative Report


        If IntOption112 > 0 Then
            ' FirstSectionTitle is set to 1 before WriteSections, as WriteTitleSection does before
            ' its title.
            ReportBlock.FirstSectionTitle = 1
            ReportPrinter.WriteSections(IntOption112, _messageTexts(86), 86, 87, 10, TextArray09, IntOption110, _messageTexts, _rulers, SectionListArray, ReportBlock)
        End If

    End Sub

End Class
End Namespace

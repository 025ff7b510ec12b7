' Writes the per-group sections of a Deming regression report into the shared Document through
' ReportPrinter. Each routine sets a report style, writes a title line that names the group only
' when there is more than one grouping level, then writes tabbed seven-column records built in the
' shared _rowValues array. WriteRegressionGroupHeader prints a table for elements 0 and 1 of the
' group's estimates, WriteGroupTitle2 prints a short heading, and WriteGroupRows prints one record
' per observation.
Option Strict Off
Option Explicit On

Namespace Charting
    Partial Friend NotInheritable Class DemingReportWriter

        ''' <summary>
        ''' Writes three header records, then for each of elements 0 and 1 a value row followed by a
        ''' label-only row. Group indexes both _regression.Group and _regression.GroupingLabels.
        ''' </summary>
        Private Sub WriteRegressionGroupHeader(ByVal Group As Integer)
            Dim TextLine As String

            ReportSettings.LayoutSettings.ReportStyle = 12
            Document.TitleRuler = _rulers(1)
            ReportPrinter.PrintReport(Document)
            Call ReportPrinter.SetPosition(Document, 1, 1)
            ReportPrinter.ApplyTabsToSelection(_rulers(4), Document)
            Document.FirstSectionTitle = 1

            'Now add the subtitle line if there are any grouping variables
            TextLine = StringTable2.GetText(652562)
            ' With zero or one grouping level the title stays unchanged; otherwise the separator
            ' and this group's decoded label are appended.
            If (_regression.NumGroupingLevels <= 1) Then
                TextLine += ""
            Else
                TextLine += StringTable2.GetText(819999) & _groupSeparator & StringTable2.GetText(519221) & FormatHelpers.VBStrDecode(_regression.GroupingLabels(Group), False)
            End If

            ReportPrinter.WriteTitledLine(TextLine, 0, Document)

            ReportPrinter.ApplyTabsToSelection(_rulers(4), Document)
            Call ReportPrinter.SetPosition(Document, 1, 0)

            ReportPrinter.WriteRecord(StringTable2.GetText(529827), 0, StringTable2.GetText(803010), 0, StringTable2.GetText(652417), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(403633), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(803010), 0, Document)
            ReportPrinter.WriteRecord(StringTable2.GetText(529827), 0, StringTable2.GetText(710065), 0, StringTable2.GetText(804287), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(403633), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(710204), 0, Document)
            ' The last header column puts Alpha_Test between two fixed texts; CStr follows the
            ' current culture, so 0.05 may appear as "0,05".
            ReportPrinter.WriteRecord(StringTable2.GetText(256984), 0, StringTable2.GetText(887232), 0, StringTable2.GetText(804306), 0, StringTable2.GetText(527415), 0, StringTable2.GetText(887251), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(813061) & CStr(_regression.Alpha_Test) & StringTable2.GetText(269294), 0, Document)

            Call ReportPrinter.SetPosition(Document, 0, 0)
            ' The first block reads element 0 of Beta, BetaSE, TStat and PValue; the second block
            ' reads element 1.
            With _regression.Group(Group)
                ' ReDim without Preserve resets all eight slots (0 to 7); only slots 1 to 7 are
                ' passed to WriteRecord.
                ReDim _rowValues(7)

                _rowValues(1) = StringTable2.GetText(887274)
                _rowValues(2) = FormatHelpers.FormatNumber(.Beta(0), _numberFormat.Beta)
                _rowValues(3) = FormatHelpers.FormatNumber(.BetaSE(0), _numberFormat.SD)
                _rowValues(4) = .DF
                _rowValues(5) = FormatHelpers.FormatNumber(.TStat(0), _numberFormat.TS)
                _rowValues(6) = FormatHelpers.FormatNumber(.PValue(0), _numberFormat.Prob)
                ' The comparison is strict: a PValue of 0.03 against Alpha_Test 0.05 selects the
                ' first text, but a PValue exactly 0.05 selects the second.
                _rowValues(7) = If(.PValue(0) < _regression.Alpha_Test, StringTable2.GetText(275725), StringTable2.GetText(275732))

                ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), ResidualFlag, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, Document)
                ' Clearing here means the next record carries only its new label in column 1, with
                ' columns 2 to 7 empty instead of repeating this row's numbers.
                ReDim _rowValues(7)

                _rowValues(1) = StringTable2.GetText(887309)

                ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), ResidualFlag, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, Document)
                Call ReportPrinter.Head_Section(Document)

                _rowValues(1) = StringTable2.GetText(887336)
                _rowValues(2) = FormatHelpers.FormatNumber(.Beta(1), _numberFormat.Beta)
                _rowValues(3) = FormatHelpers.FormatNumber(.BetaSE(1), _numberFormat.SD)
                _rowValues(4) = .DF
                _rowValues(5) = FormatHelpers.FormatNumber(.TStat(1), _numberFormat.TS)
                _rowValues(6) = FormatHelpers.FormatNumber(.PValue(1), _numberFormat.Prob)
                _rowValues(7) = If(.PValue(1) < _regression.Alpha_Test, StringTable2.GetText(275725), StringTable2.GetText(275732))

                ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), ResidualFlag, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, Document)
                ReDim _rowValues(7)

                _rowValues(1) = StringTable2.GetText(887391)

                ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), ResidualFlag, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, Document)
            End With

            Call ReportPrinter.Head_Section(Document)

            Call ReportPrinter.Head_Section(Document)
        End Sub

        ''' <summary>
        ''' Uses the same conditional title as WriteRegressionGroupHeader, but with style 3 and
        ''' _rulers(2), followed by one single-column record between section breaks.
        ''' </summary>
        Private Sub WriteGroupTitle2(ByVal Group As Integer)
            Dim TextLine As String

            ReportSettings.LayoutSettings.ReportStyle = 3
            Document.TitleRuler = _rulers(1)
            ReportPrinter.PrintReport(Document)
            Call ReportPrinter.SetPosition(Document, 1, 1)
            ReportPrinter.ApplyTabsToSelection(_rulers(2), Document)
            Document.FirstSectionTitle = 1

            'Now add the subtitle line if there are any grouping variables
            TextLine = StringTable2.GetText(529888)
            If (_regression.NumGroupingLevels <= 1) Then
                TextLine += ""
            Else
                TextLine += StringTable2.GetText(819999) & _groupSeparator & StringTable2.GetText(519221) & FormatHelpers.VBStrDecode(_regression.GroupingLabels(Group), False)
            End If

            ReportPrinter.WriteTitledLine(TextLine, 0, Document)

            Call ReportPrinter.SetPosition(Document, 0, 0)

            Call ReportPrinter.Head_Section(Document)

            ReportPrinter.WriteRecord(StringTable2.GetText(887438), 0, Document)

            Call ReportPrinter.Head_Section(Document)

            Call ReportPrinter.Head_Section(Document)

        End Sub


        Private Sub WriteGroupRows(ByVal Group As Integer)
            Dim J As Integer

            ' Large groups produce no output at all, not even a header: with N = 500 and PageLimit
            ' = 200 the routine returns here. N equal to PageLimit still prints.
            If _regression.Group(Group).N > ReportSettings.PageLimit Then Exit Sub

            ReportSettings.LayoutSettings.ReportStyle = 10


            Document.FirstSectionTitle = 1

            ' Called again inside the loop once the layout's count passes its maximum, so each
            ' continuation starts with column headings.
            Call WriteCoefficientHeader(Group)

            ' Allocated once, outside the loop. In an unweighted fit column 7 is never assigned
            ' and stays empty for every row. In a weighted fit each row overwrites it.
            ReDim _rowValues(7)

            ' Observations are indexed 1 to N; with N = 0 only the header and the closing breaks
            ' are written.
            For J = 1 To _regression.Group(Group).N

                ' The header repeats only after CurrentCount exceeds MaxCount: with MaxCount 40 it
                ' repeats at 41, not at 40.
                If ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount Then
                    Call WriteCoefficientHeader(Group)

                End If

                _rowValues(1) = _regression.Group(Group).Row(J)
                _rowValues(2) = FormatHelpers.FormatNumber(_regression.Group(Group).XData(J), _numberFormat.Mean)
                _rowValues(3) = FormatHelpers.FormatNumber(_regression.Group(Group).YData(J), _numberFormat.Mean)
                _rowValues(4) = FormatHelpers.FormatNumber(_regression.Group(Group).Xhat(J), _numberFormat.Predicted)
                _rowValues(5) = FormatHelpers.FormatNumber(_regression.Group(Group).Yhat(J), _numberFormat.Predicted)
                _rowValues(6) = FormatHelpers.FormatNumber(_regression.Group(Group).YPred_Data(J), _numberFormat.Predicted)
                If _regression.Reg_Type = DemingModel.RegressionKind.Weighted Then
                    _rowValues(7) = FormatHelpers.FormatNumber(_regression.Group(Group).Weights(J), _numberFormat.Prop)

                End If
                ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), ResidualFlag, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, Document)

            Next J

            ' Two section breaks close the listing, the same way WriteRegressionGroupHeader ends.
            Call ReportPrinter.Head_Section(Document)

            Call ReportPrinter.Head_Section(Document)
        End Sub

    End Class
End Namespace

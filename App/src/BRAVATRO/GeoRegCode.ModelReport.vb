' Writes two sections of a regression summary report: a table of model terms with their
' log-likelihoods and fractions of likelihood gain, and a table of the stepwise addition and
' deletion steps. Both routines page the same way: _rowsOnPage counts rows written since the last
' header, and whenever it is zero a new header with column titles is printed before the row. Each
' row is built in the shared _rowValues array and passed to ReportPrinter.WriteCell. Each section
' is closed with PrintCard after its last row.
Imports System.Math
Imports Charting
Imports Charting.PlotData

Namespace BRAVATRO
    Partial Public NotInheritable Class GeoRegCode

        ''' <summary>
        ''' Writes NumTerms + 2 rows. Row 1 is the intercept row when Intercept = 1, and otherwise
        ''' it is an ordinary term. The rows up to NumTerms are single terms, row NumTerms + 1 is
        ''' the fitted model using SubModel.NumActiveXs as its df, and the last row is the maximum
        ''' with SumWeights and a fixed fraction of 1. Ru.R2 is stored back into the caller's
        ''' structure through ByRef.
        ''' </summary>
        Private Sub WriteModelReport(ByRef Ru As GeoRegSumType, ByRef SubModel As GeoSubModelType)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' This routine prints the model terms section of the table
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            Dim i As Integer
            Dim jCol() As Integer
            Dim colRuler As RulerType
            Dim width() As Double
            Dim rr As Double

            ReportPrinter.AddSection(37, 37, SectionCount, _sectionLists)
            ReportSettings.LayoutSettings.ReportStyle = 7 + Ru.Mdl.NumTerms

            _rowsOnPage = 0

            ' R2 is the share of the gap from LogLike0 to LogLikeMax that the fitted model closes.
            ' For example, LogLike0 = -100, LogLike = -60 and LogLikeMax = -20 give 40 / 80 = 0.5.
            ' A model that does not beat LogLike0 gets 0.
            If (Ru.LogLike0 < Ru.LogLike) Then
                Ru.R2 = Abs(Ru.LogLike0 - Ru.LogLike) / Abs(Ru.LogLikeMax - Ru.LogLike0)
            Else
                Ru.R2 = 0
            End If

            _header.FirstSectionTitle = 1
            For i = 1 To Ru.Mdl.NumTerms + 2
                If (_rowsOnPage = 0) Then
                    _header.TitleRuler = _rulers(1)
                    ReportPrinter.PrintReport(_header)

                    jCol = New Integer() {0, 1, 1, 1, 1, 1, 1, 1, 1, 1}
                    ' These are the column widths for the term table, with index 0 matching the
                    ' unused slot 0 of the one-based _rowValues. ApplyPresetTabs turns them into
                    ' colRuler, which is then applied to the header.
                    Dim tw() As Double = {0, 0.5, 1.9, 1.2, 1.2, 1.2, 1, 0.8, 0.8, 0.8}
                    width = tw

                    Call ReportPrinter.ApplyPresetTabs(0, width, colRuler)
                    Call ReportPrinter.ApplyTabsToSelection(colRuler, _header)

                    ReportPrinter.SetPosition(_header, 1, 1)
                    ReportPrinter.WriteTitle(StringTable2.GetText(777511), 0, _header)
                    ReportPrinter.SetPosition(_header, 1, 1)
                    ReportPrinter.WriteCell(StringTable2.GetText(505257), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(812009), 0, StringTable2.GetText(961833), 0, StringTable2.GetText(961850), 0, _header)
                    ReportPrinter.WriteCell(StringTable2.GetText(527420), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(961879), 0, StringTable2.GetText(961879), 0, StringTable2.GetText(961879), 0, _header)
                    ReportPrinter.WriteCell(StringTable2.GetText(802857), 0, StringTable2.GetText(527415), 0, StringTable2.GetText(961904), 0, StringTable2.GetText(961904), 0, StringTable2.GetText(961925), 0, _header)

                    ReportPrinter.SetPosition(_header, 0, 0)
                End If

                _rowsOnPage = _rowsOnPage + 1
                ' ReDim without Preserve resets every cell to its default on each row, so any
                ' column a branch leaves unset prints empty. The intercept row, for example,
                ' leaves columns 4 and 5 unset.
                ReDim _rowValues(9)

                If ((i = 1) And (Ru.Mdl.Intercept = 1)) Then
                    _currentDf = Ru.Mdl.Terms(i).NumDF

                    _rowValues(1) = StringTable2.GetText(961595)
                    _rowValues(2) = _currentDf
                    _rowValues(3) = FormatHelpers.FormatNumber(Ru.LogLike0, _formatStrings(6))
                ElseIf i = Ru.Mdl.NumTerms + 2 Then
                    _rowValues(1) = StringTable2.GetText(961948)
                    _rowValues(2) = Ru.SumWeights
                    _rowValues(3) = FormatHelpers.FormatNumber(Ru.LogLikeMax, _formatStrings(6))
                    _rowValues(5) = FormatHelpers.FormatNumber(1.0, _formatStrings(13))
                ElseIf i = Ru.Mdl.NumTerms + 1 Then
                    _rowValues(1) = StringTable2.GetText(961624)
                    _currentDf = SubModel.NumActiveXs
                    _rowValues(2) = _currentDf
                    _rowValues(3) = FormatHelpers.FormatNumber(Ru.LogLike, _formatStrings(6))
                    _rowValues(5) = FormatHelpers.FormatNumber(Ru.R2, _formatStrings(13))
                Else
                    _currentDf = Ru.Mdl.Terms(i).NumDF

                    _rowValues(1) = Ru.Mdl.Terms(i).NameCase
                    _rowValues(2) = _currentDf
                    _rowValues(3) = FormatHelpers.FormatNumber(Ru.Mdl.Terms(i).LogLike, _formatStrings(6))
                    ' rr is the term's own fraction of the gap, and column 5 shows what the full
                    ' model adds beyond it. With the numbers above and a term LogLike of -80, rr =
                    ' 20 / 80 = 0.25 and column 5 = 0.5 - 0.25 = 0.25. A term not above LogLike0
                    ' leaves both columns blank.
                    If (Ru.LogLike0 < Ru.Mdl.Terms(i).LogLike) Then
                        rr = Abs(Ru.LogLike0 - Ru.Mdl.Terms(i).LogLike) / Abs(Ru.LogLikeMax - Ru.LogLike0)
                        _rowValues(4) = FormatHelpers.FormatNumber(rr, _formatStrings(13))
                        _rowValues(5) = FormatHelpers.FormatNumber(Ru.R2 - rr, _formatStrings(13))
                    Else
                        rr = -1.7E+308
                    End If
                End If

                ' A name longer than SkipChars is written on its own line, and its numbers go on
                ' the next line behind an empty first cell. Shorter names share one line with
                ' their numbers.
                If ((Len(_rowValues(1)) > Ru.SkipChars)) Then
                    ReportPrinter.WriteCell(_rowValues(1), 0, _header)
                    ReportPrinter.WriteCell("", 0, _rowValues(2), 0, _rowValues(3), _columnGap, _rowValues(4), _columnGap, _rowValues(5), _columnGap, _rowValues(6), _columnGap, _header)
                Else
                    ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), _columnGap, _rowValues(3), _columnGap, _rowValues(4), _columnGap, _rowValues(5), _columnGap, _rowValues(6), _columnGap, _header)
                End If

                ' The counter is reset only while rows remain, so a full page ending the table
                ' is not followed by headers alone.
                If ((_rowsOnPage = ReportSettings.LayoutSettings.MaxCount) And (i < Ru.Mdl.NumTerms + 2)) Then
                    _rowsOnPage = 0
                End If

            Next i
            ' For a model without an intercept, the pending output is committed first, and then a
            ' single note line is added below the table.
            If (Ru.Mdl.Intercept = 0) Then
                ReportPrinter.Commit(_header)

                _rowValues(1) = StringTable2.GetText(961975)
                ReportPrinter.WriteCell(_rowValues(1), 0, _header)
            End If
            ReportPrinter.PrintCard(_header)
        End Sub

        ''' <summary>
        ''' Lists steps 1 through _numSubTerms from _detailSteps, using the same paging scheme as
        ''' the term table. Each row shows the step number, the kind of step, the term count, MX,
        ''' the log-likelihood, the fraction of gain and the term names involved.
        ''' </summary>
        Private Sub WriteSubModelReport(ByRef Ru As GeoRegSumType)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'This routine prints the deletion/addition sums of squares
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            ReportSettings.LayoutSettings.ReportStyle = 7 + _numSubTerms
            _rowsOnPage = 0

            Dim i As Integer
            Dim R2 As Double

            ReportPrinter.AddSection(15, 15, SectionCount, _sectionLists)
            _header.FirstSectionTitle = 1
            For i = 1 To _numSubTerms
                If _rowsOnPage = 0 Then
                    _header.TitleRuler = _rulers(1)
                    ReportPrinter.PrintReport(_header)
                    AppHelpers.Tick()

                    ' The title is laid out with ruler 1, and then ruler 10 is applied for the two
                    ' lines of column titles and the data rows.
                    Call ReportPrinter.ApplyTabsToSelection(_rulers(1), _header)

                    ReportPrinter.SetPosition(_header, 1, 1)
                    ReportPrinter.WriteTitle(StringTable2.GetText(777643), 0, _header)
                    ReportPrinter.Commit(_header)
                    ReportPrinter.ApplyTabsToSelection(_rulers(10), _header)

                    ReportPrinter.WriteCell("", 0, "", 0, StringTable2.GetText(722071), 0, StringTable2.GetText(722071), 0, StringTable2.GetText(755327), 0, StringTable2.GetText(962109), 0, StringTable2.GetText(529864), 0, StringTable2.GetText(529864), 0, _header)
                    ReportPrinter.WriteCell(StringTable2.GetText(717013), 0, StringTable2.GetText(742917), 0, StringTable2.GetText(847084), 0, StringTable2.GetText(847095), 0, StringTable2.GetText(755334), 0, StringTable2.GetText(530627), 0, StringTable2.GetText(742992), 0, StringTable2.GetText(743007), 0, _header)

                    ReportPrinter.SetPosition(_header, 0, 0)
                End If
                _rowsOnPage = _rowsOnPage + 1
                ReDim _rowValues(8)

                If (i <> 0) Then ' a step 0 was added for labels but is not printed
                    _rowValues(1) = i

                    ' Action 1 selects one kind of step label, and any other value selects the
                    ' second label and also fills the second term column.
                    If _detailSteps(i).Action = 1 Then
                        _rowValues(2) = StringTable2.GetText(325104)
                    Else
                        _rowValues(2) = StringTable2.GetText(847102)
                    End If

                    _rowValues(3) = _detailSteps(i).NumTerms
                    _rowValues(4) = _detailSteps(i).MX
                    _rowValues(5) = FormatHelpers.FormatNumber(_detailSteps(i).LogLike, _formatStrings(6))

                    ' Without an intercept, the placeholder value stays in R2 and is passed on to
                    ' formatting. With an intercept and no gap between LogLike0 and LogLikeMax, R2
                    ' is 0.
                    R2 = -1.7E+308
                    If (Ru.Mdl.Intercept = 1) Then

                        If (Ru.LogLikeMax > Ru.LogLike0) Then

                            ' Note that the change in R2 can be negative
                            R2 = (_detailSteps(i).LogLike - Ru.LogLike0) / (Ru.LogLikeMax - Ru.LogLike0)

                        Else

                            R2 = 0

                        End If

                    End If

                    _rowValues(6) = FormatHelpers.FormatNumber(R2, _formatStrings(13))

                    ' Varin and VarOut are indexes into Ru.Mdl.Terms, so they must lie within that
                    ' array.
                    _rowValues(7) = Ru.Mdl.Terms(_detailSteps(i).Varin).NameCase

                    ' For Action 1, column 8 keeps the empty default set by the ReDim above.
                    If Not (_detailSteps(i).Action = 1) Then
                        _rowValues(8) = Ru.Mdl.Terms(_detailSteps(i).VarOut).NameCase ' An outputed cell
                    End If

                End If

                ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), _columnGap, _rowValues(4), _columnGap, _rowValues(5), 0, _rowValues(6), _columnGap, _rowValues(7), 0, _rowValues(8), 0, _header)

                ' Unlike the term table, the counter is also reset on the last step, so
                ' _rowsOnPage is left at zero when the loop ends.
                If (_rowsOnPage = ReportSettings.LayoutSettings.MaxCount) Or (i = _numSubTerms) Then
                    _rowsOnPage = 0

                End If

            Next i

            ReportPrinter.PrintCard(_header)
        End Sub

    End Class
End Namespace

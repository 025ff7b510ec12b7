' Writes two tables of a fitted regression model to the report through ReportPrinter. The first
' gives each active predictor's estimate, its exponential and a confidence interval built from the
' inverse Hessian diagonal. The second gives likelihood-ratio chi-square statistics and p-values
' per model term. Both share paging state: when _rowsOnPage is 0, the next row first prints the
' page title and column headings again. The value -1.7E+308 serves as the missing-value marker,
' both when tested and when passed to FormatNumber. Each table is opened with AddSection and
' closed with Commit, a footer line and AddHePage.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class GeoRegCode
    ''' <summary>
    ''' Row buffer shared by both tables. It is re-dimensioned for every row, and the cells are
    ''' filled from index 1, so element 0 is not used.
    ''' </summary>
    Private _rowValues As Object()

    ''' <summary>
    ''' Prints one row per active predictor index, from LeftObs up to NumActiveXs. It reads Beta and
    ''' HessInv from the submodel, and ZAlpha, CcStr and SkipChars from the summary.
    ''' </summary>
    Private Sub WriteCoefficients(ByRef LcbcAll As GeoRegSumType, ByRef LcbPmc As GeoSubModelType)
        Dim LeftObs, i As Integer
        Dim ColumnIndexes As Integer()
        Dim ColumnRuler As PlotData.RulerType
        Dim Heights As Double()
        Dim Vij, BiLeft, BiRite As Double

        ' The report style number grows with the predictor count, for example 10 for three active
        ' predictors.
        ReportSettings.LayoutSettings.ReportStyle = 7 + LcbPmc.NumActiveXs
        _rowsOnPage = 0
        ReportPrinter.AddSection(7, 7, SectionCount, _sectionLists)

        ' Sentence and column format section
        _header.FirstSectionTitle = 1
        ' With the intercept flag set to 1, coefficient 1 is skipped. For example, NumActiveXs = 4
        ' gives rows for indexes 2, 3 and 4 only.
        LeftObs = 1
        If LcbcAll.Mdl.Intercept = 1 Then LeftObs = 2

        For i = LeftObs To LcbPmc.NumActiveXs
            ' True on the first row and after a page reset, so every page starts with its own
            ' title and three heading lines.
            If _rowsOnPage = 0 Then
                _header.TitleRuler = _rulers(1)
                ReportPrinter.PrintReport(_header)
                AppHelpers.Tick()
                ReportPrinter.ApplyTabsToSelection(_rulers(1), _header)
                ReportPrinter.SetPosition(_header, 1, 1)

                ReportPrinter.WriteTitle(StringTable2.GetText(961454), 0, _header)
                ReportPrinter.Commit(_header)
                ' Nine tab entries, paired index by index with ColumnIndexes, from which
                ' ApplyAlignedTabs lays out ColumnRuler for the data rows.
                Heights = {0, 0.5, 2.1, 1.2, 1.2, 1.2, 1.1, 1.1, 0.4}
                ColumnIndexes = {0, 1, 1, 1, 1, 1, 1, 1, 1}
                ReportPrinter.ApplyAlignedTabs(ColumnRuler, _columnGap, Heights, ColumnIndexes)
                ReportPrinter.ApplyTabsToSelection(ColumnRuler, _header)

                ' CcStr is inserted into the two interval-limit column titles.
                ReportPrinter.WriteCell(StringTable2.GetText(403633), 0, StringTable2.GetText(530487), 0, StringTable2.GetText(961477), 0, StringTable2.GetText(476727) & LcbcAll.CcStr & StringTable2.GetText(29083), 0, StringTable2.GetText(476798) & LcbcAll.CcStr & StringTable2.GetText(29083), 0, _header)
                ReportPrinter.WriteCell(StringTable2.GetText(527171), 0, StringTable2.GetText(527849), 0, StringTable2.GetText(847241), 0, StringTable2.GetText(752663), 0, StringTable2.GetText(752663), 0, _header)
                ReportPrinter.WriteCell(StringTable2.GetText(847260), 0, StringTable2.GetText(847283), 0, StringTable2.GetText(847338), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, _header)

                ReportPrinter.SetPosition(_header, 0, 0)

            End If
            _rowsOnPage = _rowsOnPage + 1
            ' Reallocating clears the previous row's values before the cells are filled again.
            ReDim _rowValues(5)

            Select Case i
                Case 0
                    _rowValues(1) = StringTable2.GetText(540407)
                Case Else
                    _rowValues(1) = LcbcAll.Mdl.DF(LcbPmc.IXD(i)).Label
            End Select

            _rowValues(2) = FormatHelpers.FormatNumber(LcbPmc.Beta(i), _formatStrings(1))

            ' A coefficient above 100 is not exponentiated; the exponential and both limits get
            ' the missing marker.
            If LcbPmc.Beta(i) > 100 Then
                _rowValues(3) = -1.7E+308
                _rowValues(4) = -1.7E+308
                _rowValues(5) = -1.7E+308
            Else
                _rowValues(3) = FormatHelpers.FormatNumber(System.Math.Exp(LcbPmc.Beta(i)), _formatStrings(14))

                ' The diagonal entry of HessInv is the variance, and its square root is the
                ' standard error. For example, Beta = 0.5, variance 0.04 and ZAlpha 1.96 give
                ' 0.108 to 0.892, which exponentiate to about 1.114 and 2.440.
                Vij = LcbPmc.HessInv(i, i)
                ' A zero or negative variance has no real square root, so both limits are marked
                ' missing.
                If Vij > 0 Then
                    Vij = System.Math.Sqrt(Vij)
                    BiLeft = LcbPmc.Beta(i) - LcbcAll.ZAlpha * Vij
                    BiRite = LcbPmc.Beta(i) + LcbcAll.ZAlpha * Vij
                    ' Each limit is capped on its own, so one can be shown while the other is
                    ' marked missing.
                    If BiLeft < 100.0# Then
                        BiLeft = System.Math.Exp(BiLeft)
                    Else
                        BiLeft = -1.7E+308
                    End If
                    If BiRite < 100.0# Then
                        BiRite = System.Math.Exp(BiRite)
                    Else
                        BiRite = -1.7E+308
                    End If
                    _rowValues(4) = FormatHelpers.FormatNumber(BiLeft, _formatStrings(14))
                    _rowValues(5) = FormatHelpers.FormatNumber(BiRite, _formatStrings(14))
                Else
                    _rowValues(4) = -1.7E+308
                    _rowValues(5) = -1.7E+308
                End If
            End If
            ' A label longer than SkipChars goes on its own line, and the numbers follow on the
            ' next line under an empty first cell.
            If Len(_rowValues(1)) > LcbcAll.SkipChars Then
                ReportPrinter.WriteCell(_rowValues(1), 0, _header)
                ReportPrinter.WriteCell("", 0, _rowValues(2), _columnGap, _rowValues(3), _columnGap, _rowValues(4), _columnGap, _rowValues(5), _columnGap, _header)
            Else
                ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), _columnGap, _rowValues(3), _columnGap, _rowValues(4), _columnGap, _rowValues(5), _columnGap, _header)
            End If
            ' Resetting the counter forces fresh headings on the next iteration once MaxCount rows
            ' are on the page.
            If _rowsOnPage = ReportSettings.LayoutSettings.MaxCount Or i = LcbPmc.NumActiveXs Then
                _rowsOnPage = 0
            End If
        Next i

        ' Closes the table and writes the footer line before the page is added.
        ReportPrinter.Commit(_header)
        ReportPrinter.WriteCell(StringTable2.GetText(961496), 0, _header)
        ReportPrinter.AddHePage(_header)

    End Sub

    ''' <summary>
    ''' Prints NumTerms + 1 rows: an overall row first when the intercept flag is 1, one row per
    ''' remaining term, and a final total row.
    ''' </summary>
    Private Sub WriteTermTests(ByRef LcbcAll As GeoRegSumType, ByRef LcbPmc As GeoSubModelType)
        Dim i As Integer
        Dim ChiSq, TempChiSq, PVal As Double

        ReportPrinter.AddSection(36, 36, SectionCount, _sectionLists)
        ReportSettings.LayoutSettings.ReportStyle = 7 + LcbcAll.Mdl.NumTerms
        _rowsOnPage = 0

        ' Sentence and column format section
        _header.FirstSectionTitle = 1
        ' The extra last index has no term behind it and reports the full model instead.
        For i = 1 To LcbcAll.Mdl.NumTerms + 1
            If _rowsOnPage = 0 Then
                _header.TitleRuler = _rulers(13)
                ReportPrinter.PrintReport(_header)
                ReportPrinter.ApplyTabsToSelection(_rulers(13), _header)
                ReportPrinter.SetPosition(_header, 1, 1)
                ReportPrinter.WriteTitle(StringTable2.GetText(605982), 0, _header)
                ReportPrinter.SetPosition(_header, 1, 1)
                ReportPrinter.WriteCell(StringTable2.GetText(505257), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(530369), 0, StringTable2.GetText(846660), 0, StringTable2.GetText(530510), 0, _header)
                ReportPrinter.WriteCell(StringTable2.GetText(505257), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(530369), 0, StringTable2.GetText(855420), 0, StringTable2.GetText(530510), 0, _header)
                ReportPrinter.WriteCell(StringTable2.GetText(527420), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(530369), 0, StringTable2.GetText(846791), 0, StringTable2.GetText(530510), 0, _header)
                ReportPrinter.WriteCell(StringTable2.GetText(802857), 0, StringTable2.GetText(527415), 0, StringTable2.GetText(846361), 0, StringTable2.GetText(846827), 0, StringTable2.GetText(529873), 0, _header)
                ReportPrinter.SetPosition(_header, 0, 0)

            End If
            _rowsOnPage = _rowsOnPage + 1
            ReDim _rowValues(6)

            ' The overall statistic is 2 × (LogLikeMax − LogLike0); for example, −100 and −120
            ' give 40. It is computed only when neither value is the missing marker. Without an
            ' intercept, index 1 is handled as an ordinary term.
            If i = 1 And LcbcAll.Mdl.Intercept = 1 Then
                _currentDf = LcbcAll.Mdl.Terms(i).NumDF
                _rowValues(1) = StringTable2.GetText(961595)
                _rowValues(2) = _currentDf
                ChiSq = -1.7E+308
                If LcbcAll.LogLikeMax <> -1.7E+308 And LcbcAll.LogLike0 <> -1.7E+308 Then ChiSq = 2 * (LcbcAll.LogLikeMax - LcbcAll.LogLike0)
                _rowValues(3) = FormatHelpers.FormatNumber(ChiSq, _formatStrings(10))
            ElseIf i = LcbcAll.Mdl.NumTerms + 1 Then
                _rowValues(1) = StringTable2.GetText(961624)
                _currentDf = LcbPmc.NumActiveXs
                _rowValues(2) = _currentDf
                ChiSq = -1.7E+308
                If LcbcAll.LogLikeMax <> -1.7E+308 And LcbcAll.LogLike <> -1.7E+308 Then ChiSq = 2 * (LcbcAll.LogLikeMax - LcbcAll.LogLike)
                _rowValues(3) = FormatHelpers.FormatNumber(ChiSq, _formatStrings(10))
            Else
                ' Column 3 compares LogLikeMax with the term's own log-likelihood. Column 4 is
                ' twice the absolute gap between the term's log-likelihood and the model LogLike,
                ' so its sign does not matter.
                _currentDf = LcbcAll.Mdl.Terms(i).NumDF
                _rowValues(1) = LcbcAll.Mdl.Terms(i).NameCase
                _rowValues(2) = _currentDf
                TempChiSq = -1.7E+308
                If LcbcAll.LogLikeMax <> -1.7E+308 And LcbcAll.Mdl.Terms(i).LogLike <> -1.7E+308 Then TempChiSq = 2 * (LcbcAll.LogLikeMax - LcbcAll.Mdl.Terms(i).LogLike)
                _rowValues(3) = FormatHelpers.FormatNumber(TempChiSq, _formatStrings(10))
                ChiSq = -1.7E+308
                PVal = -1.7E+308
                If LcbcAll.Mdl.Terms(i).LogLike <> -1.7E+308 And LcbcAll.LogLike <> -1.7E+308 Then
                    ChiSq = 2 * System.Math.Abs(LcbcAll.Mdl.Terms(i).LogLike - LcbcAll.LogLike)

                    ' The p-value is 1 minus the MathHelper2.Evaluate result for the statistic at
                    ' the term's degrees of freedom. It stays missing when either log-likelihood
                    ' is missing.
                    PVal = 1 - MathHelper2.Evaluate(ChiSq, _currentDf)
                End If

                _rowValues(4) = FormatHelpers.FormatNumber(ChiSq, _formatStrings(3))
                _rowValues(5) = FormatHelpers.FormatNumber(PVal, _formatStrings(5))
            End If
            ' The same long-label split as in the coefficient table, here with six cells per row.
            If Len(_rowValues(1)) > LcbcAll.SkipChars Then
                ReportPrinter.WriteCell(_rowValues(1), 0, _header)
                ReportPrinter.WriteCell("", 0, _rowValues(2), 0, _rowValues(3), _columnGap, _rowValues(4), _columnGap, _rowValues(5), _columnGap, _rowValues(6), _columnGap, _header)
            Else
                ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), _columnGap, _rowValues(3), _columnGap, _rowValues(4), _columnGap, _rowValues(5), _columnGap, _rowValues(6), _columnGap, _header)
            End If
            ' The i <= NumTerms test keeps a page full exactly at the total row from resetting, so
            ' no headings are printed after the last row.
            If _rowsOnPage = ReportSettings.LayoutSettings.MaxCount And i <= LcbcAll.Mdl.NumTerms Then
                _rowsOnPage = 0
            End If
        Next i
        ReportPrinter.Commit(_header)
        ' The row buffer is reused to hold the footer text.
        _rowValues(1) = StringTable2.GetText(961649)
        ReportPrinter.WriteCell(_rowValues(1), 0, _header)
        ReportPrinter.AddHePage(_header)
    End Sub
End Class
End Namespace

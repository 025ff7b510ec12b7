' Writes three report sections for a fitted model held in D and MP: a subset selection table of
' log-likelihood statistics per model size, the fitted equation as text, and a coefficient table
' with standard errors, test values and confidence limits. Each method sets
' ReportSettings.LayoutSettings.ReportStyle, then drives ReportPrinter through the same sequence
' on _header: PrintReport, apply ruler tabs, SetPosition, WriteTitle, Commit, WriteCell rows, and
' finally OutAnswerRow. The two tables share the class fields _rowsOnPage, _rowValues, _rulers,
' _formatStrings and _columnGap. _rowsOnPage counts rows on the current page, and a fresh page
' header is printed whenever it is zero. Whether D.Mdl.Intercept is 1 decides which statistics get
' computed.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class GeoRegCode

    ''' <summary>
    ''' Prints one row per subset size JBig from SubsetSums. It stops after row D.SSMaxVars, or
    ''' earlier at the row equal to MP.NumActiveXs, and repeats the column header every
    ''' ReportSettings.LayoutSettings.MaxCount rows.
    ''' </summary>
    Private Sub WriteSubsetTable( _
        ByRef D As GeoRegSumType, _
        ByRef MP As GeoSubModelType)

        'This subroutine generates the subset selection table.

        ReportSettings.LayoutSettings.ReportStyle = 9 + MP.NumActiveXs
        _rowsOnPage = 0
        Dim IS1, JBig As Integer
        Dim LoR, AicVal, FStat As Double

        Call ReportPrinter.AddSection(6, 6, SectionCount, _sectionLists)
        _header.FirstSectionTitle = 1
        ' IS1 is the first row that gets the columns 4 and 5 statistics. With an intercept, row 1
        ' leaves them empty; without one, every row fills them.
        IS1 = 2
        If D.Mdl.Intercept = 0 Then IS1 = 1
        For JBig = 1 To D.SSMaxVars
            ' The counter is zero on the first row and again after each full page, so the title
            ' and the two header lines are reprinted at the top of every page.
            If _rowsOnPage = 0 Then
                _header.TitleRuler = _rulers(1)
                Call ReportPrinter.PrintReport(_header)
                Call AppHelpers.Tick()
                Call ReportPrinter.ApplyTabsToSelection(_rulers(1), _header)
                Call ReportPrinter.SetPosition(_header, 1, 1)
                Call ReportPrinter.WriteTitle(StringTable2.GetText(777739), 0, _header)
                Call ReportPrinter.Commit(_header)
                Call ReportPrinter.ApplyTabsToSelection(_rulers(8), _header)
                Call ReportPrinter.WriteCell(StringTable2.GetText(752888), 0, StringTable2.GetText(755327), 0, _
                    StringTable2.GetText(962109), 0, "", 0, "", 0, _header)
                Call ReportPrinter.WriteCell(StringTable2.GetText(847084), 0, StringTable2.GetText(755334), 0, _
                    StringTable2.GetText(530627), 0, StringTable2.GetText(846361), 0, StringTable2.GetText(962124), 0, _header)
                Call ReportPrinter.SetPosition(_header, 0, 0)
            End If
            _rowsOnPage = _rowsOnPage + 1
            ' ReDim without Preserve clears the previous row's values, so cells 4 and 5 skipped
            ' below do not reprint stale numbers.
            ReDim _rowValues(7)
            _rowValues(1) = JBig
            _rowValues(2) = FormatHelpers.FormatNumber(SubsetSums(JBig).LogLike, _formatStrings(6))
            ' A value near the lowest Double is kept here whenever the ratio is not computed,
            ' which happens when there is no intercept.
            LoR = -1.7E+308
            If D.Mdl.Intercept = 1 Then
                ' The ratio places the subset's log-likelihood between D.LogLike0 and
                ' D.LogLikeMax. For example, LogLike0 = -100, LogLikeMax = -60 and LogLike = -70
                ' give 30 / 40 = 0.75.
                LoR = (SubsetSums(JBig).LogLike - D.LogLike0) / (D.LogLikeMax - D.LogLike0)
            End If
            _rowValues(3) = FormatHelpers.FormatNumber(LoR, _formatStrings(13))
            If JBig >= IS1 Then
                ' Twice the log-likelihood gap to the maximum. For example, -60 and -70 give 20.
                FStat = 2 * (D.LogLikeMax - SubsetSums(JBig).LogLike)
                ' For example, LogLike = -70 with NumXs = 3 gives -2 * (-73) = 146.
                AicVal = -2 * (SubsetSums(JBig).LogLike - SubsetSums(JBig).NumXs)
                _rowValues(4) = FormatHelpers.FormatNumber(FStat, _formatStrings(10))
                _rowValues(5) = FormatHelpers.FormatNumber(AicVal, _formatStrings(11))
            End If
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), _columnGap, _rowValues(3), _columnGap, _
                _rowValues(4), _columnGap, _rowValues(5), _columnGap, _header)
            ' Resetting to zero makes the next row start a new page with its header.
            If _rowsOnPage = ReportSettings.LayoutSettings.MaxCount Then _rowsOnPage = 0
            If JBig = MP.NumActiveXs Then Exit For
        Next JBig
        ' The section is closed once, after all rows, not per page.
        Call ReportPrinter.OutAnswerRow(_header)

    End Sub
    ''' <summary>
    ''' Builds the equation text in Lbl from MP.Beta and the labels of the variables selected by
    ''' MP.IXD, then prints it under the dependent variable's label, followed by four fixed text
    ''' lines.
    ''' </summary>
    Private Sub WriteEquation(ByRef D As GeoRegSumType, _
        ByRef MP As GeoSubModelType)

        'This subroutine generates the regression equation.

        Dim Lbl As String, I As Integer
        Lbl = ""
        For I = 1 To MP.NumActiveXs
            ' With an intercept, term 1 is the bare coefficient. Otherwise the first term written
            ' pairs a coefficient with its variable label, and later terms are appended after
            ' separator text.
            If I = 1 And D.Mdl.Intercept = 1 Then 'First term if mean is fit
                Lbl = Trim(MP.Beta(I))
            ElseIf Len(Lbl) = 0 Then 'First term written
                Lbl = Trim(MP.Beta(I)) & StringTable2.GetText(181313) & D.Mdl.df(MP.IXD(I)).Label
            Else 'Continuing a regression line
                ' Trim turns the numeric Beta into text, which already carries a minus sign when
                ' negative. Extra sign text is added only for values of zero or more.
                If MP.Beta(I) >= 0 Then Lbl = Lbl & StringTable2.GetText(855510)
                Lbl = Lbl & StringTable2.GetText(50052) & Trim(MP.Beta(I)) & StringTable2.GetText(181313) & D.Mdl.df(MP.IXD(I)).Label
            End If
        Next I
        ' A fixed style and ruler 4 are used, because the equation does not depend on the number
        ' of columns.
        ReportSettings.LayoutSettings.ReportStyle = 9
        _header.TitleRuler = _rulers(4)
        Call ReportPrinter.PrintReport(_header)
        Call ReportPrinter.ApplyTabsToSelection(_rulers(1), _header)
        Call ReportPrinter.SetPosition(_header, 1, 1)
        Call ReportPrinter.WriteTitle(StringTable2.GetText(960738), 0, _header)
        Call ReportPrinter.Commit(_header)
        Call ReportPrinter.SetPosition(_header, 0, 0)
        Call ReportPrinter.WriteCell(D.Mdl.VLab(D.YPos) & StringTable2.GetText(315915), 0, _header)
        ' The assembled terms are wrapped in fixed text before being written as a single cell.
        Lbl = StringTable2.GetText(855515) & Lbl & StringTable2.GetText(513492)
        Call ReportPrinter.WriteCell(Lbl, 0, _header)
        Call ReportPrinter.Commit(_header)
        Call ReportPrinter.WriteCell(StringTable2.GetText(855526), 0, _header)
        Call ReportPrinter.WriteCell(StringTable2.GetText(855567), 0, _header)
        Call ReportPrinter.WriteCell(StringTable2.GetText(855779), 0, _header)
        Call ReportPrinter.WriteCell(StringTable2.GetText(855977), 0, _header)
        Call ReportPrinter.OutAnswerRow(_header)
        Lbl = ""

    End Sub
    ''' <summary>
    ''' Prints one row per active variable, from 1 to MP.NumActiveXs, with its label and
    ''' coefficient. When an intercept is fitted, it adds standard error, test value, probability
    ''' and lower and upper limits. A page is closed every MaxCount rows and after the last row.
    ''' </summary>
    Private Sub WriteCoefficientTable(ByRef D As GeoRegSumType, ByRef MP As GeoSubModelType)

        'This subroutine generates the coefficient table of beta, SE(B), and CIs.

        ReportSettings.LayoutSettings.ReportStyle = 7 + MP.NumActiveXs
        _rowsOnPage = 0
        Dim TVal, ChiVal, DFR, Alpha As Double
        Dim ML As Integer
        Dim Tabs As PlotData.RulerType
        Call ReportPrinter.AddSection(4, 4, SectionCount, _sectionLists)
        _header.FirstSectionTitle = 1
        For ML = 1 To MP.NumActiveXs
            If _rowsOnPage = 0 Then
                _header.TitleRuler = _rulers(1)
                Call ReportPrinter.PrintReport(_header)
                Call AppHelpers.Tick()
                Call ReportPrinter.ApplyTabsToSelection(_rulers(1), _header)
                Call ReportPrinter.SetPosition(_header, 1, 1)
                Call ReportPrinter.WriteTitle(StringTable2.GetText(547827), 0, _header)
                Call ReportPrinter.Commit(_header)
                ' AryR gives a relative width and AryI a flag for each tab position;
                ' ApplyAlignedTabs combines them with _columnGap into Tabs for the header and
                ' rows.
                Dim AryI(8) As Integer
                AryI(0) = 0
                AryI(1) = 1
                AryI(2) = 1
                AryI(3) = 1
                AryI(4) = 1
                AryI(5) = 1
                AryI(6) = 1
                AryI(7) = 1
                AryI(8) = 1

                Dim AryR(8) As Double
                AryR(0) = 0
                AryR(1) = 0.5
                AryR(2) = 2.1
                AryR(3) = 1.2
                AryR(4) = 0.8
                AryR(5) = 0.8
                AryR(6) = 1.1
                AryR(7) = 1.1
                AryR(8) = 0.4

                Call ReportPrinter.ApplyAlignedTabs(Tabs, _columnGap, AryR, AryI)
                Call ReportPrinter.ApplyTabsToSelection(Tabs, _header)
                Call ReportPrinter.WriteCell(StringTable2.GetText(403633), 0, StringTable2.GetText(530487), 0, _
                    StringTable2.GetText(127550), 0, StringTable2.GetText(530510), 0, _
                    StringTable2.GetText(962137), 0, _
                    StringTable2.GetText(476727) & D.CcStr & StringTable2.GetText(29083), 0, _
                    StringTable2.GetText(476798) & D.CcStr & StringTable2.GetText(29083), 0, _header)
                Call ReportPrinter.WriteCell(StringTable2.GetText(527171), 0, StringTable2.GetText(527849), 0, _
                    StringTable2.GetText(530525), 0, StringTable2.GetText(838119), 0, _
                    StringTable2.GetText(962152), 0, StringTable2.GetText(752663), 0, _
                    StringTable2.GetText(752663), 0, _header)
                Call ReportPrinter.WriteCell(StringTable2.GetText(847260), 0, StringTable2.GetText(847283), 0, _
                    StringTable2.GetText(847306), 0, StringTable2.GetText(847323), 0, _
                    StringTable2.GetText(529873), 0, StringTable2.GetText(735577), 0, _
                    StringTable2.GetText(735577), 0, _header)
                Call ReportPrinter.SetPosition(_header, 0, 0)
            End If
            _rowsOnPage = _rowsOnPage + 1
            ' Clearing the row array matters here because without an intercept columns 3 to 7 are
            ' never set, so they must not keep the previous row's values.
            ReDim _rowValues(7)
            If ML = 0 Then
                _rowValues(1) = StringTable2.GetText(540407)
            Else
                _rowValues(1) = D.Mdl.df(MP.IXD(ML)).Label
            End If
            _rowValues(2) = FormatHelpers.FormatNumber(MP.Beta(ML), _formatStrings(1))
            If D.Mdl.Intercept = 1 Then
                ' The standard error is the square root of the diagonal entry of MP.HessInv. A
                ' negative diagonal entry gets the sentinel instead, which also skips the test
                ' values below.
                ChiVal = MP.HessInv(ML, ML)
                If ChiVal >= 0 Then ChiVal = Math.Sqrt(ChiVal) Else ChiVal = -1.7E+308
                If D.AlphaDispFlag = 1 And ML = 0 Then ChiVal = -1.7E+308
                _rowValues(3) = FormatHelpers.FormatNumber(ChiVal, _formatStrings(4))
                ' For example, Beta = 2 and standard error 0.5 give TVal = 4 and DFR = 16.
                If ChiVal > 0 Then
                    TVal = MP.Beta(ML) / ChiVal
                    DFR = TVal * TVal
                    ' Alpha is one minus MathHelper2.Evaluate of the squared test value with
                    ' second argument 1.
                    Alpha = 1 - MathHelper2.Evaluate(DFR, 1)
                    ' For example, D.ZAlpha = 1.96, Beta = 2 and standard error 0.5 give limits
                    ' 1.02 and 2.98.
                    _rowValues(6) = FormatHelpers.FormatNumber(MP.Beta(ML) - D.ZAlpha * ChiVal, _formatStrings(1))
                    _rowValues(7) = FormatHelpers.FormatNumber(MP.Beta(ML) + D.ZAlpha * ChiVal, _formatStrings(1))
                Else
                    TVal = -1.7E+308 : Alpha = -1.7E+308
                    _rowValues(6) = -1.7E+308 : _rowValues(7) = -1.7E+308
                End If
                _rowValues(4) = FormatHelpers.FormatNumber(TVal, _formatStrings(3))
                _rowValues(5) = FormatHelpers.FormatNumber(Alpha, _formatStrings(5))
            End If
            ' Labels longer than D.SkipChars get a line of their own, with the numbers on the next
            ' line under an empty first cell, so the columns stay aligned.
            If Len(_rowValues(1)) > D.SkipChars Then
                Call ReportPrinter.WriteCell(_rowValues(1), 0, _header)
                Call ReportPrinter.WriteCell("", 0, _rowValues(2), _columnGap, _rowValues(3), _columnGap, _
                    _rowValues(4), _columnGap, _rowValues(5), _columnGap, _rowValues(6), _columnGap, _
                    _rowValues(7), _columnGap, _header)
            Else
                Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), _columnGap, _rowValues(3), _columnGap, _
                    _rowValues(4), _columnGap, _rowValues(5), _columnGap, _rowValues(6), _columnGap, _
                    _rowValues(7), _columnGap, _header)
            End If
            ' The page is closed when it is full or at the last variable, so each page ends with
            ' OutAnswerRow.
            If _rowsOnPage = ReportSettings.LayoutSettings.MaxCount Or ML = MP.NumActiveXs Then
                _rowsOnPage = 0
                ' Without an intercept, an extra text line is written before each page is closed.
                If D.Mdl.Intercept = 0 Then Call ReportPrinter.WriteCell(StringTable2.GetText(962167), 0, _header)
                Call ReportPrinter.OutAnswerRow(_header)
            End If
        Next ML
    End Sub

End Class
End Namespace

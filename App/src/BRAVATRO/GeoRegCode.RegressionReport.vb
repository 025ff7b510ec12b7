' Writes two paged tables over the shared _dataPoints rows and provides a residual helper. Both
' report methods page the same way: _rowsOnPage counts rows on the current page, and a zero value
' prints the page title and column headers first. The counter returns to zero after MaxCount rows
' or the final row, so the next row starts a new page. The regression report turns each row into a
' rate and then computes a probability for up to five exposure counts from R.ECnt. That
' probability uses a shape taken from S.Beta(0).
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class GeoRegCode

    Private Sub WriteRegressionReport(ByRef R As GeoRegSumType, ByRef S As GeoSubModelType)

        Dim I, J, K, X, Y, W As Double
        Dim MXEX() As Double
        Dim MEXP As Double
        Dim C, TOTJ, F, T As Integer
        Dim EX, MX, GRX, SEX, PRM As Double
        Dim V As Double
        Dim E, A As Double

        ' Reports with more than MAXRC3 rows are skipped entirely, so no section is added and
        ' nothing is printed.
        If R.NumRows.Total > ReportSettings.MAXRC3 Then Exit Sub
        ReportSettings.LayoutSettings.ReportStyle = 6 + R.NumRows.Total
        _rowsOnPage = 0
        C = 14
        F = 14
        ReportPrinter.AddSection(C, F, SectionCount, _sectionLists)
        MEXP = Math.Exp(1)
        _header.FirstSectionTitle = 1

        ' The shape J is the reciprocal of S.Beta(0), and it falls back to 1 when that coefficient
        ' is zero to avoid dividing by zero. For example, Beta(0)=0.5 gives J=2.
        I = S.Beta(0)
        If I = 0 Then
            J = 1.0#
        Else
            J = 1 / I
        End If
        K = MathHelper.gamln(J)

        'precompute exposure info
        ReDim MXEX(R.NumECnts)
        ' MXEX(T) = gamln(A+J) - gamln(A+1) - gamln(J) depends only on the count A and on J, so it
        ' is computed once here instead of once per row. With gamln as log-gamma, this is the log
        ' of Γ(A+J)/(A!·Γ(J)).
        E = MathHelper.gamln(J)
        For T = 1 To R.NumECnts
            A = R.ECnt(T)
            X = MathHelper.gamln(A + 1.0#)
            Y = MathHelper.gamln(A + J)
            MXEX(T) = Y - X - E
        Next T

        For TOTJ = 1 To R.NumRows.Total
            If (TOTJ Mod 10) = 0 Then
                AppHelpers.Tick()
            End If
            If (_rowsOnPage = 0) Then
                _header.TitleRuler = _rulers(9)
                AppHelpers.Tick()

                ReportPrinter.PrintReport(_header)
                ReportPrinter.ApplyTabsToSelection(_rulers(9), _header)
                ReportPrinter.SetPosition(_header, 1, 1)
                ReportPrinter.WriteTitle(StringTable2.GetText(961077) & FormatHelpers.FormatNumber(R.Exposure, _formatStrings(7)), 0, _header)
                ReportPrinter.Commit(_header)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(166495), 0, StringTable2.GetText(961144), 0, _
                    StringTable2.GetText(961144), 0, StringTable2.GetText(961144), 0, StringTable2.GetText(961144), 0, _
                    StringTable2.GetText(961144), 0, _header)
                ReportPrinter.WriteCell("", 0, StringTable2.GetText(606099), 0, StringTable2.GetText(961163), 0, _
                    StringTable2.GetText(961163), 0, StringTable2.GetText(961163), 0, StringTable2.GetText(961163), 0, _
                    StringTable2.GetText(961163), 0, _header)
                ' Header row three lists up to five exposure counts in columns 3 to 7. ReDim
                ' clears the array, so any column past NumECnts stays blank.
                ReDim _rowValues(5)
                For T = 1 To 5
                    If T <= R.NumECnts Then
                        _rowValues(T) = R.ECnt(T)
                    End If
                Next T
                ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(855038), 0, _
                    _rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _header)

                ReportPrinter.SetPosition(_header, 0, 0)
            End If
            _rowsOnPage = _rowsOnPage + 1
            ' Re-dimensioning for each row clears the previous row's values, so a probability
            ' skipped below prints as an empty cell.
            ReDim _rowValues(7)
            With _dataPoints(TOTJ)
                _rowValues(1) = .ID
                'PRECOMPUTE AN APPROXIMATE RATE PER EXPOSURE
                EX = .EXP
                ' A non-positive exposure is treated as 1, which gives MX = CLM × R.Exposure.
                ' Otherwise, CLM=3, EXP=2 and Exposure=4 give MX = 3/2×4 = 6.
                If EX <= 0.0# Then EX = 1.0#
                MX = .CLM / EX * R.Exposure
                _rowValues(2) = FormatHelpers.FormatNumberWithLimit(_defaultAmount, MX, _formatStrings(9))
                If (MX > 0.0#) Then
                    'Start the look over all gamma shapes
                    GRX = Math.Log(MX)
                    For T = 1 To 5
                        PRM = -1.7E+308
                        If T <= R.NumECnts Then
                            SEX = R.ECnt(T)
                            W = MXEX(T)
                            ' V = J·ln(J/(J+MX)) + count·ln(MX/(J+MX)) + MXEX(T) has the form of a
                            ' negative binomial log-probability of the count at mean MX and shape
                            ' J. With J=2 and MX=6, the two logs use 0.25 and 0.75. The result
                            ' goes to column T+2, matching the count shown in that header column.
                            If (J + MX > 0.0#) Then
                                X = J / (J + MX)
                                Y = MX / (J + MX)
                                If ((X > 0.0#) And (Y > 0.0#)) Then
                                    V = J * Math.Log(X) + SEX * Math.Log(Y)
                                    V = V + MXEX(T)
                                    ' Only values of V no greater than e are exponentiated and
                                    ' printed, and any other value leaves its cell empty.
                                    If (V <= MEXP) Then
                                        PRM = Math.Exp(V)
                                        _rowValues(T + 2) = FormatHelpers.FormatNumber(PRM, _formatStrings(5))
                                    End If
                                End If
                            End If
                        End If
                    Next T
                End If
                ReportPrinter.WriteCell(_rowValues(1), _columnGap, _rowValues(2), _columnGap, _rowValues(3), _columnGap, _
                    _rowValues(4), _columnGap, _rowValues(5), _columnGap, _rowValues(6), _columnGap, _rowValues(7), _columnGap, _header)
                ' Setting the counter to zero makes the next iteration print a fresh title and
                ' header rows.
                If (_rowsOnPage = ReportSettings.LayoutSettings.MaxCount) Or (TOTJ = R.NumRows.Total) Then
                    _rowsOnPage = 0
                End If
            End With
        Next TOTJ

        ReportPrinter.TotRul(_header)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Has the form of the Anscombe residual for an observed value A with mean EX and dispersion X.
    ''' It takes the negative binomial form for nonzero X and the Poisson form when X is zero. It
    ''' returns -1.7E+308 when EX is negative or the denominator is zero.
    ''' </summary>
    Private Function ComputeRateRatio(ByVal X As Double, ByVal EX As Double, ByVal A As Double) As Double

        Dim SMX As Double
        Dim SPX As Double
        Dim RMX As Double
        Dim RPX As Double
        Dim DEN As Double
        Dim R As Double
        Dim NUM As Double

        ComputeRateRatio = -1.7E+308
        If (EX < 0.0#) Then Exit Function
        R = 2.0# / 3.0#
        SMX = Math.Pow(Math.Abs(1.0# + X * A), R)
        SPX = Math.Pow(Math.Abs(1.0# + X * EX), R)
        RMX = Math.Pow(Math.Abs(A), R)
        RPX = Math.Pow(Math.Abs(EX), R)

        ' Poisson case: 3(|A|^(2/3) - |EX|^(2/3)) / (2·|EX|^(1/6)). For example, A=8 and EX=1 give
        ' 3·(4-1)/2 = 4.5.
        If (X = 0.0#) Then
            'POIVALUE
            NUM = 3.0# * (RMX - RPX)
            DEN = Math.Abs(EX)
            If (DEN > 0.0#) Then DEN = 2.0# * Math.Pow(DEN, (1.0# / 6.0#))
            If (DEN > 0.0#) Then ComputeRateRatio = NUM / DEN

        Else
            ' Adds the dispersion term (3/X)(|1+X·A|^(2/3) - |1+X·EX|^(2/3)) and divides by
            ' 2·|X·EX²+EX|^(1/6).
            NUM = (3.0# / X) * (SMX - SPX) + 3 * (RMX - RPX)
            DEN = Math.Abs(X * EX * EX + EX)
            If (DEN > 0.0#) Then DEN = 2.0# * Math.Pow(DEN, (1.0# / 6.0#))
            If (DEN > 0.0#) Then ComputeRateRatio = NUM / DEN
        End If

    End Function

    ''' <summary>
    ''' Lists each data point's stored fields under headers that include R.YName and R.TName. It
    ''' follows the same paging cycle as the regression report but adds an 8-by-8 section.
    ''' </summary>
    Private Sub WriteSummaryReport(ByRef R As GeoRegSumType)

        Dim TOTJ, K, F As Integer

        If R.NumRows.Total > ReportSettings.MAXRC3 Then Exit Sub
        ReportSettings.LayoutSettings.ReportStyle = 6 + R.NumRows.Total
        _rowsOnPage = 0
        K = 8
        F = 8
        ReportPrinter.AddSection(K, F, SectionCount, _sectionLists)
        _header.FirstSectionTitle = 1

        For TOTJ = 1 To R.NumRows.Total
            If (TOTJ Mod 10) = 0 Then
                AppHelpers.Tick()
            End If
            If (_rowsOnPage = 0) Then
                _header.TitleRuler = _rulers(9)
                AppHelpers.Tick()

                ReportPrinter.PrintReport(_header)
                ReportPrinter.ApplyTabsToSelection(_rulers(9), _header)
                ReportPrinter.SetPosition(_header, 1, 1)
                ReportPrinter.WriteTitle(StringTable2.GetText(856386), 0, _header)
                ReportPrinter.Commit(_header)
                ReportPrinter.WriteCell("", 0, R.YName, 0, StringTable2.GetText(529163), 0, StringTable2.GetText(961180), 0, _
                    StringTable2.GetText(716661), 0, StringTable2.GetText(961187), 0, R.TName, 0, _header)
                ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(961063), 0, _
                    StringTable2.GetText(318728), 0, StringTable2.GetText(57005), 0, StringTable2.GetText(57005), 0, _
                    StringTable2.GetText(57005), 0, StringTable2.GetText(961070), 0, _header)
                ReportPrinter.SetPosition(_header, 0, 0)
            End If
            _rowsOnPage = _rowsOnPage + 1
            ReDim _rowValues(7)
            With _dataPoints(TOTJ)
                _rowValues(1) = .ID
                ' Each column uses its own format string, and the WithLimit calls also pass
                ' _defaultAmount along with the value.
                _rowValues(2) = FormatHelpers.FormatNumber(.AMT, _formatStrings(7))
                _rowValues(3) = FormatHelpers.FormatNumberWithLimit(_defaultAmount, .CLM, _formatStrings(9))
                _rowValues(4) = FormatHelpers.FormatNumberWithLimit(_defaultAmount, .CLM2, _formatStrings(2))
                _rowValues(5) = FormatHelpers.FormatNumberWithLimit(_defaultAmount, .CLM1, _formatStrings(10))
                _rowValues(6) = FormatHelpers.FormatNumberWithLimit(_defaultAmount, .CLM4, _formatStrings(10))
                _rowValues(7) = FormatHelpers.FormatNumber(.EXP, _formatStrings(8))
                ReportPrinter.WriteCell(_rowValues(1), _columnGap, _rowValues(2), _columnGap, _rowValues(3), _columnGap, _
                    _rowValues(4), _columnGap, _rowValues(5), _columnGap, _rowValues(6), _columnGap, _rowValues(7), _columnGap, _header)
                If (_rowsOnPage = ReportSettings.LayoutSettings.MaxCount) Or (TOTJ = R.NumRows.Total) Then
                    _rowsOnPage = 0
                End If
            End With
        Next TOTJ

        ReportPrinter.TotRul(_header)
        Exit Sub

    End Sub

End Class
End Namespace

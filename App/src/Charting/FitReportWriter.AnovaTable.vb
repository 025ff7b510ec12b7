' Writes the analysis-of-variance and parameter-correlation sections of a curve-fit report into
' the shared _document and fills the _errorMessages label table from StringTable2. Both section
' writers read the same CurveFit.CFitType record. It supplies the counts, sums of squares and
' number formats in d.FPT and d. Each writer first sets ReportSettings.LayoutSettings.ReportStyle
' and then ends with two Commit calls on the document. The ANOVA writer reuses the class field
' _rowValues as scratch storage, one fresh array per table row.
Namespace Charting

    Partial Friend NotInheritable Class FitReportWriter

#Region "WriteAnovaTable"
        ''' <summary>
        ''' Writes nothing unless ShowAOV is nonzero and there are more observations than
        ''' parameters. For example, 3 parameters and 3 observations skip the whole table.
        ''' </summary>
        Private Sub WriteAnovaTable(ByRef d As CurveFit.CFitType)
            Dim e() As Double
            Dim g As PlotData.RulerType = Nothing
            If d.ShowAOV <> 0 Then
                If d.FPT.NumNmObs - d.FPT.NumParms > 0 Then
                    ' Full ANOVA Output
                    ReportSettings.LayoutSettings.ReportStyle = 13
                    Dim title As String
                    ' The position is reset before the pending report is printed and again before
                    ' the title is written, so the title starts at position 1,1.
                    ReportPrinter.SetPosition(_document, 1, 1)
                    _document.FirstSectionTitle = 1
                    title = ""
                    ' Only Id values 0 and 1 pick a title. Any other Id leaves the title as the
                    ' empty string set just above.
                    Select Case d.Id
                        Case 0
                            title = StringTable2.GetText(1134943)
                        Case 1
                            title = StringTable2.GetText(1135028)
                    End Select
                    ReportPrinter.SetPosition(_document, 1, 1)
                    ReportPrinter.PrintReport(_document)
                    ReportPrinter.SetPosition(_document, 1, 1)
                    ReportPrinter.WriteTitle(title, 0, _document)
                    ReportPrinter.Commit(_document)

                    ' The ten preset widths are turned into the ruler g, which is then applied to
                    ' the selected text so the header and data rows share the same tab layout.
                    e = New Double() {0.0#, 0.5, 2.0#, 1.6, 1.6, 1.6, 0.9, 0.3, 0.7, 0.7}
                    ReportPrinter.ApplyPresetTabs(0, e, g)
                    ReportPrinter.ApplyTabsToSelection(g, _document)

                    ' Column headers
                    ReportPrinter.WriteCell(StringTable2.GetText(527420), 0, "", 0, StringTable2.GetText(529542), 0, StringTable2.GetText(339307), 0, _document)
                    ReportPrinter.WriteCell(StringTable2.GetText(846742), 0, StringTable2.GetText(527415), 0, StringTable2.GetText(529555), 0, StringTable2.GetText(529570), 0, _document)
                    ReportPrinter.SetPosition(_document, 0, 0)

                    ' Mean
                    _rowValues = New Object(7) {}
                    _rowValues(1) = StringTable2.GetText(339307)
                    _rowValues(2) = StringTable2.GetText(28068)
                    ' The mean row shows MeanSS in both the sum-of-squares and mean-square
                    ' columns, formatted with FmtSS like the other rows.
                    _rowValues(3) = FormatHelpers.FormatNumber(d.MeanSS, d.FmtSS)
                    _rowValues(4) = FormatHelpers.FormatNumber(d.MeanSS, d.FmtSS)
                    ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _document)

                    ' In this row, degrees of freedom equal NumParms and the sum of squares is
                    ' TotalSS minus SSError. With TotalSS 100, SSError 14 and 3 parameters, it
                    ' shows 3, 86 and 28.67.
                    _rowValues = New Object(7) {}
                    _rowValues(1) = StringTable2.GetText(527420)
                    _rowValues(2) = d.FPT.NumParms.ToString()
                    _rowValues(3) = FormatHelpers.FormatNumber(d.TotalSS - d.FPT.SSError, d.FmtSS)
                    _rowValues(4) = FormatHelpers.FormatNumber((d.TotalSS - d.FPT.SSError) / d.FPT.NumParms, d.FmtSS)
                    ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _document)

                    ' Model
                    If d.FPT.NumParms - 1 > 0 Then
                        _rowValues = New Object(7) {}
                        _rowValues(1) = StringTable2.GetText(725667)
                        _rowValues(2) = (d.FPT.NumParms - 1).ToString()
                        _rowValues(3) = FormatHelpers.FormatNumber(d.FPT.SSReg, d.FmtSS)
                        _rowValues(4) = FormatHelpers.FormatNumber(d.FPT.SSReg / (d.FPT.NumParms - 1), d.FmtSS)
                        ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _document)
                    End If

                    ' Error
                    If d.FPT.NumNmObs - d.FPT.NumParms > 0 Then
                        _rowValues = New Object(7) {}
                        _rowValues(1) = StringTable2.GetText(267634)
                        _rowValues(2) = (d.FPT.NumNmObs - d.FPT.NumParms).ToString()
                        _rowValues(3) = FormatHelpers.FormatNumber(d.FPT.SSError, d.FmtSS)
                        _rowValues(4) = FormatHelpers.FormatNumber(d.FPT.SSError / (d.FPT.NumNmObs - d.FPT.NumParms), d.FmtSS)
                        ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _document)
                    End If

                    ' Corrected total
                    _rowValues = New Object(7) {}
                    _rowValues(1) = StringTable2.GetText(713159)
                    _rowValues(2) = (d.FPT.NumNmObs - 1).ToString()
                    _rowValues(3) = FormatHelpers.FormatNumber(d.FPT.CtotalSS, d.FmtSS)
                    ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _document)

                    ' Total
                    _rowValues = New Object(7) {}
                    _rowValues(1) = StringTable2.GetText(505461)
                    _rowValues(2) = d.FPT.NumNmObs.ToString()
                    _rowValues(3) = FormatHelpers.FormatNumber(d.TotalSS, d.FmtSS)
                    ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _document)

                    ReportPrinter.Commit(_document)
                    ReportPrinter.Commit(_document)
                End If
            End If
        End Sub
#End Region

#Region "WriteCorrelationTable"
        ''' <summary>
        ''' Prints the symmetric NumParms-by-NumParms matrix d.Corr, using d.BetaName for the row
        ''' and column labels. It returns at once when ShowCorrs is zero.
        ''' </summary>
        Private Sub WriteCorrelationTable(ByRef d As CurveFit.CFitType)
            If d.ShowCorrs = 0 Then Exit Sub
            Dim MnT As MatrixPrinter.MatPrintType = Nothing
            Dim MnSL As PlotData.RulerType = Nothing
            Dim title As String = Nothing
            Dim N As Integer
            Dim MnW As Integer
            ' Registers the section in d.SectionList before any printing.
            Call ReportPrinter.AddSection(156, 14, d.SectionCount, d.SectionList)
            ' The style depends on the parameter count. For example, 3 parameters give style 7.
            ReportSettings.LayoutSettings.ReportStyle = 4 + d.FPT.NumParms

            Call MatrixPrinter.InitPrinter(MnT)
            MnT.Page = _document.PageTitle
            Select Case d.Id
                Case 0
                    title = StringTable2.GetText(1135141)
                Case 1
                    title = StringTable2.GetText(1135234)
            End Select
            MnT.SectionTitle = title
            MnT.Dbl = d.Dbl
            ' Six column formats match MaxColumns of 6 set below, which caps how many columns are
            ' printed side by side.
            For N = 1 To 6
                MnT.ColFormat(N) = StringTable2.GetText(802534)
            Next
            MnT.NumHeaders = 1
            MnT.BoldHeaders = -1
            MnT.UnderlineHeaders = -1
            MnT.MatFormat = 1
            MnT.NumRows = d.FPT.NumParms
            MnT.NumColumns = d.FPT.NumParms

            ' The row limit comes from the shared layout settings, not from the matrix size.
            MnT.MaxRows = ReportSettings.LayoutSettings.MaxCount
            MnT.MaxColumns = 6

            ' Seven tab stops set the label layout. The same variable is then filled again with
            ' the same positions and a different trailing setting for the data rows.
            Call ReportPrinter.SetTabStops(MnSL, 7, 0.5, 1.75, 2.75, 3.75, 4.75, 5.75, 6.75, 0, 0, 0, 0, 0, 0, 0)
            MnT.LabelRuler = MnSL

            Call ReportPrinter.SetTabStops(MnSL, 7, 0.5, 1.75, 2.75, 3.75, 4.75, 5.75, 6.75, 0, 3, 3, 3, 3, 3, 3)
            MnT.DataRuler = MnSL
            ' MnW starts at zero and is passed to PrintMatrixTable along with the filled MnT
            ' settings.
            MnW = 0
            Call MatrixPrinter.PrintMatrixTable(MnW, MnT, d.Corr, d.BetaName, d.BetaName, d.BetaName, _document)
            ReportPrinter.Commit(_document)
            ReportPrinter.Commit(_document)

        End Sub
#End Region

#Region "InitLabels"
        ''' <summary>
        ''' Fills slots 1 to 52. ReDim gives 53 elements, so index 0 stays unset.
        ''' </summary>
        Private Sub InitLabels()
            ReDim _errorMessages(52)
            _errorMessages(1) = StringTable2.GetText(1135355)
            _errorMessages(2) = StringTable2.GetText(508853)
            _errorMessages(3) = StringTable2.GetText(712050)
            _errorMessages(4) = StringTable2.GetText(725130)
            _errorMessages(5) = StringTable2.GetText(259136)
            _errorMessages(6) = StringTable2.GetText(527420)
            _errorMessages(7) = StringTable2.GetText(723139)
            _errorMessages(8) = StringTable2.GetText(710065)
            _errorMessages(9) = StringTable2.GetText(725179)
            _errorMessages(10) = StringTable2.GetText(725196)
            _errorMessages(11) = StringTable2.GetText(472351)
            _errorMessages(12) = StringTable2.GetText(185100)
            _errorMessages(13) = StringTable2.GetText(725217)
            _errorMessages(14) = StringTable2.GetText(725270)
            _errorMessages(15) = StringTable2.GetText(528190)
            _errorMessages(16) = StringTable2.GetText(527450)
            _errorMessages(17) = StringTable2.GetText(725357)
            _errorMessages(18) = StringTable2.GetText(413461)
            _errorMessages(19) = StringTable2.GetText(529163)
            _errorMessages(20) = StringTable2.GetText(13672)
            _errorMessages(21) = StringTable2.GetText(10246)
            _errorMessages(22) = StringTable2.GetText(725382)
            _errorMessages(23) = StringTable2.GetText(725435)
            _errorMessages(24) = StringTable2.GetText(725512)
            _errorMessages(25) = StringTable2.GetText(725563)
            ' Entry 26 uses the same text id as entry 19, so both slots hold the same text.
            _errorMessages(26) = StringTable2.GetText(529163)
            _errorMessages(27) = StringTable2.GetText(505454)
            _errorMessages(28) = StringTable2.GetText(528569)
            _errorMessages(29) = StringTable2.GetText(83975)
            _errorMessages(30) = StringTable2.GetText(725614)
            _errorMessages(31) = StringTable2.GetText(725633)
            _errorMessages(32) = StringTable2.GetText(725654)
            _errorMessages(33) = StringTable2.GetText(57005)
            _errorMessages(34) = StringTable2.GetText(318728)
            _errorMessages(35) = StringTable2.GetText(84038)
            _errorMessages(36) = StringTable2.GetText(656682)
            _errorMessages(37) = StringTable2.GetText(527532)
            ' Entries 38 to 47 reuse text ids that also appear as headers and row labels in
            ' WriteAnovaTable.
            _errorMessages(38) = StringTable2.GetText(529542)
            _errorMessages(39) = StringTable2.GetText(339307)
            _errorMessages(40) = StringTable2.GetText(529555)
            _errorMessages(41) = StringTable2.GetText(527158)
            _errorMessages(42) = StringTable2.GetText(529570)
            _errorMessages(43) = StringTable2.GetText(527420)
            _errorMessages(44) = StringTable2.GetText(505461)
            _errorMessages(45) = StringTable2.GetText(267634)
            _errorMessages(46) = StringTable2.GetText(725667)
            _errorMessages(47) = StringTable2.GetText(713159)
            _errorMessages(48) = StringTable2.GetText(725700)
            _errorMessages(49) = StringTable2.GetText(723954)
            _errorMessages(50) = StringTable2.GetText(724013)
            _errorMessages(51) = StringTable2.GetText(724072)
            _errorMessages(52) = StringTable2.GetText(529283)
        End Sub
#End Region

    End Class
End Namespace

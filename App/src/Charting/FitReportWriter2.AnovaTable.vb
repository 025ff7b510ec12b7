' Writes two sections of a curve-fit report, an analysis-of-variance table and a parameter
' correlation matrix, and also loads a table of label strings. Both section writers read a fit
' record passed by reference and share the class's `_document`. They also share the layout style
' stored in `ReportSettings.LayoutSettings`. Each writer stops early when its show flag on the fit
' is zero. Otherwise it sets the style, writes a title chosen by the fit kind, applies tab stops
' and then the rows, and ends with two commits.
Namespace Charting
    Partial Friend NotInheritable Class FitReportWriter2

        ''' <summary>
        ''' Produces nothing unless `ShowAOV` is nonzero and the residual degrees of freedom are
        ''' positive.
        ''' </summary>
        Private Sub WriteAnovaTable(ByRef Fit As CurveFit.CFitType)
            'Write ANALYSIS OF VARIANCE section of the report.
            Dim DF As Double
            Dim TabWidths() As Double
            Dim RulerSi As PlotData.RulerType
            If Fit.ShowAOV <> 0 Then

            Else
                Exit Sub
            End If
            ' Residual degrees of freedom: with 10 observations and 3 parameters `DF` is 7; with 3
            ' and 3 it is 0 and the method exits, which also keeps the later error mean-square
            ' division away from a zero divisor.
            DF = Fit.FPT.NumNmObs - Fit.FPT.NumParms
            If DF <= 0 Then
                Exit Sub
            End If
            ' The style value is written to shared layout settings, so it stays in effect after
            ' this method returns until something else changes it.
            ReportSettings.LayoutSettings.ReportStyle = 13
            ReportPrinter.SetPosition(_document, 1, 1)
            _document.FirstSectionTitle = 1
            ' `X` keeps the empty string when `Fit.Id` is neither `LR` nor `PC`, so the title line
            ' is then written blank.
            Dim X As String = ""
            If Fit.Id = ITY.LR Then
                X = StringTable2.GetText(1134943)
            Else
                If Fit.Id = ITY.PC Then X = StringTable2.GetText(1135028)
            End If
            ' Position is reset to the same origin around the print call so the title starts
            ' there.
            ReportPrinter.SetPosition(_document, 1, 1)
            ReportPrinter.PrintReport(_document)
            ReportPrinter.SetPosition(_document, 1, 1)
            ReportPrinter.WriteTitle(X, 0, _document)
            ReportPrinter.Commit(_document)
            ' Ten widths feed `ApplyPresetTabs`, which fills `RulerSi`; applying it to the
            ' selection lines up every cell written below.
            TabWidths = New Double() {0, 0.5, 2, 1.6, 1.6, 1.6, 0.9, 0.3, 0.7, 0.7}
            ReportPrinter.ApplyPresetTabs(0, TabWidths, RulerSi)
            ReportPrinter.ApplyTabsToSelection(RulerSi, _document)
            ' Two header lines, each passing four text cells with their zero flags.
            ReportPrinter.WriteCell(StringTable2.GetText(527420), 0, "", 0, StringTable2.GetText(529542), 0, StringTable2.GetText(339307), 0, _document)
            ReportPrinter.WriteCell(StringTable2.GetText(846742), 0, StringTable2.GetText(527415), 0, StringTable2.GetText(529555), 0, StringTable2.GetText(529570), 0, _document)
            ReportPrinter.SetPosition(_document, 0, 0)

            ' Each row re-dimensions `_rowValues`, so earlier values never leak into it; only
            ' slots 1 to 4 are filled.
            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(339307)
            _rowValues(2) = StringTable2.GetText(28068)
            ' Both value columns of this first row come from `Fit.MeanSS` in the `FmtSS` format.
            _rowValues(3) = FormatHelpers.FormatNumber(Fit.MeanSS, Fit.FmtSS)
            _rowValues(4) = FormatHelpers.FormatNumber(Fit.MeanSS, Fit.FmtSS)
            ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _document)
            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(527420)
            _rowValues(2) = Fit.FPT.NumParms.ToString()
            ' Model row: sum of squares is `TotalSS` minus `SSError`, divided by `NumParms` for
            ' the mean square; `TotalSS` 50, `SSError` 8 and 2 parameters give 42 and 21.
            _rowValues(3) = FormatHelpers.FormatNumber(Fit.TotalSS - Fit.FPT.SSError, Fit.FmtSS)
            _rowValues(4) = FormatHelpers.FormatNumber((Fit.TotalSS - Fit.FPT.SSError) / Fit.FPT.NumParms, Fit.FmtSS)
            ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _document)
            ' Written only with more than one parameter so the divisor `NumParms`−1 is positive; 3
            ' parameters give 2 degrees of freedom and `SSReg`/2.
            If Fit.FPT.NumParms - 1 > 0 Then
                ReDim _rowValues(7)
                _rowValues(1) = StringTable2.GetText(725667)
                _rowValues(2) = (Fit.FPT.NumParms - 1).ToString()
                _rowValues(3) = FormatHelpers.FormatNumber(Fit.FPT.SSReg, Fit.FmtSS)
                _rowValues(4) = FormatHelpers.FormatNumber(Fit.FPT.SSReg / (Fit.FPT.NumParms - 1), Fit.FmtSS)
                ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _document)
            End If
            ' This test matches the earlier `DF` check, so it holds whenever execution reaches
            ' here; 10 observations and 3 parameters give `SSError`/7.
            If Fit.FPT.NumNmObs - Fit.FPT.NumParms > 0 Then
                ReDim _rowValues(7)
                _rowValues(1) = StringTable2.GetText(267634)
                _rowValues(2) = (Fit.FPT.NumNmObs - Fit.FPT.NumParms).ToString()
                _rowValues(3) = FormatHelpers.FormatNumber(Fit.FPT.SSError, Fit.FmtSS)
                _rowValues(4) = FormatHelpers.FormatNumber(Fit.FPT.SSError / (Fit.FPT.NumNmObs - Fit.FPT.NumParms), Fit.FmtSS)
                ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _document)
            End If

            ' The two total rows pass only three cells (label, degrees of freedom, sum of
            ' squares); the first uses `NumNmObs`−1, the second `NumNmObs`.
            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(713159)
            _rowValues(2) = (Fit.FPT.NumNmObs - 1).ToString()
            _rowValues(3) = FormatHelpers.FormatNumber(Fit.FPT.CtotalSS, Fit.FmtSS)
            ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _document)
            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(505461)
            _rowValues(2) = Fit.FPT.NumNmObs.ToString()
            _rowValues(3) = FormatHelpers.FormatNumber(Fit.TotalSS, Fit.FmtSS)
            ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _document)

            ReportPrinter.Commit(_document)
            ReportPrinter.Commit(_document)
        End Sub


        ''' <summary>
        ''' Skipped when `ShowCorrs` is zero; otherwise prints `Fit.Corr` as a `NumParms` by
        ''' `NumParms` matrix through `MatrixPrinter`.
        ''' </summary>
        Private Sub WriteCorrelationTable(ByRef Fit As CurveFit.CFitType)
            'Write CORRELATION MATRIX section of the report.
            Dim MtPri As MatrixPrinter.MatPrintType
            Dim RulerSi As PlotData.RulerType
            Dim Ti As String
            Dim Lin, Col As Integer

            If Fit.ShowCorrs = 0 Then Exit Sub

            ReportPrinter.AddSection(156, 14, Fit.SectionCount, Fit.SectionList)
            ' Style depends on the parameter count: 3 parameters give style 7.
            ReportSettings.LayoutSettings.ReportStyle = 4 + Fit.FPT.NumParms
            MatrixPrinter.InitPrinter(MtPri)
            MtPri.Page = _document.PageTitle
            If Fit.Id = ITY.LR Then
                Ti = StringTable2.GetText(1135141)
            Else
                If Fit.Id = ITY.PC Then Ti = StringTable2.GetText(1135234)
            End If
            MtPri.SectionTitle = Ti
            MtPri.Dbl = Fit.Dbl
            ' Columns 1 to 6 get the same format string, matching `MaxColumns` of 6.
            For Col = 1 To 6
                MtPri.ColFormat(Col) = StringTable2.GetText(802534)
            Next

            MtPri.NumHeaders = 1
            MtPri.BoldHeaders = True
            MtPri.UnderlineHeaders = True
            MtPri.MatFormat = 1
            ' The matrix is square, sized by the parameter count; `MaxRows` comes from the shared
            ' layout limit.
            MtPri.NumRows = Fit.FPT.NumParms
            MtPri.NumColumns = Fit.FPT.NumParms
            MtPri.MaxRows = ReportSettings.LayoutSettings.MaxCount
            MtPri.MaxColumns = 6

            ' The label and data rulers use identical stop positions; the trailing seven values
            ' are all 0 for labels and 0 then 3 for data.
            ReportPrinter.SetTabStops(RulerSi, 7, 0.5, 1.75, 2.75, 3.75, 4.75, 5.75, 6.75, _
                     0, 0, 0, 0, 0, 0, 0)
            ' `RulerSi` is reused, so the label ruler is assigned before the second `SetTabStops`
            ' call reuses the variable.
            MtPri.LabelRuler = RulerSi

            ReportPrinter.SetTabStops(RulerSi, 7, 0.5, 1.75, 2.75, 3.75, 4.75, 5.75, 6.75, _
                     0, 3, 3, 3, 3, 3, 3)
            MtPri.DataRuler = RulerSi
            Lin = 0
            ' `Fit.BetaName` is passed for all three label arguments, so rows and columns carry
            ' the same parameter names.
            MatrixPrinter.PrintMatrixTable(Lin, MtPri, Fit.Corr, Fit.BetaName, Fit.BetaName, Fit.BetaName, _document)
            ReportPrinter.Commit(_document)
            ReportPrinter.Commit(_document)
        End Sub

        ''' <summary>
        ''' Fills `_errorMessages` slots 1 to 52 from the string table; slot 0 is left unset, and
        ''' some ids appear twice, such as 529163 at slots 19 and 26.
        ''' </summary>
        Private Sub InitializeLabels()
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

            ' Slots 38 to 40 and 42 to 47 reuse the ids that `WriteAnovaTable` prints as headers
            ' and row labels.
            _errorMessages(37) = StringTable2.GetText(527532)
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

            ' The last four slots, 49 to 52, complete the 52 entries allocated above.
            _errorMessages(49) = StringTable2.GetText(723954)
            _errorMessages(50) = StringTable2.GetText(724013)
            _errorMessages(51) = StringTable2.GetText(724072)
            _errorMessages(52) = StringTable2.GetText(529283)
        End Sub


    End Class
End Namespace

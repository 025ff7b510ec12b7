' Builds a statistics report for the current item, with the layout chosen by its Horizon_Level.
' Labelled mode fills two label/value column pairs of fixed length and writes them row by row
' through ReportPrinter. Detailed and Ratios modes build one label column and one value matrix,
' sized by the number of couples, and pass them to MatrixPrinter in a single call. Both layouts
' read the shared fields _currentItem, _heType, _rulers and _codeSuffix and the format fields.
Namespace Charting
Partial Friend NotInheritable Class DescriptiveStats

    Private Sub BuildReport()

        Dim Titre As String
        Titre = StringTable2.GetText(663812)
        Dim Rang As Integer
        Rang = 1

        ' Only Labelled, Detailed and Ratios have branches, so any other Horizon_Level value
        ' produces no output at all.
        Select Case _currentItem.Horizon_Level

            Case ProbabilityCalculator.ComputeMode.Labelled

                Dim LL As Integer
                LL = 11

                ' Each array runs from index 0 to 11, but index 0 is never filled because rows are
                ' numbered from 1.
                Dim A1(LL) As Object
                Dim B1(LL) As Object
                Dim A2(LL) As Object
                Dim B2(LL) As Object

                Rang = 1
                A1(Rang) = StringTable2.GetText(1176676)
                B1(Rang) = FormatHelpers.FormatNumber(_currentItem.Ligne0000, 0)
                Rang = Rang + 1
                A1(Rang) = StringTable2.GetText(1176723)
                B1(Rang) = FormatHelpers.FormatNumber(_currentItem.Ligne0002, 0)
                Rang = Rang + 1
                A1(Rang) = StringTable2.GetText(1176770)
                B1(Rang) = FormatHelpers.FormatNumber(_currentItem.Ligne0003, _defaultText)
                ' Adding 2 skips row 4 and leaves it as Nothing, which prints as an empty
                ' separator line. The same skip before row 9 leaves row 8 empty, so the filled
                ' rows are 1–3, 5–7 and 9–11.
                Rang = Rang + 2
                A1(Rang) = StringTable2.GetText(1176809)
                B1(Rang) = _currentItem.Ligne0004
                Rang = Rang + 1
                A1(Rang) = StringTable2.GetText(1176856)
                ' The percentage is the count divided by Ligne0004, times 100. For example, 30 out
                ' of 120 gives 25, formatted with _percentFormat.
                B1(Rang) = StringTable2.GetText(271949) & _currentItem.Ligne0006(1) & StringTable2.GetText(1176127) & FormatHelpers.FormatNumber(_currentItem.Ligne0006(1) / _currentItem.Ligne0004 * 100, _percentFormat) & StringTable2.GetText(819465)
                Rang = Rang + 1
                A1(Rang) = StringTable2.GetText(1176895)
                B1(Rang) = StringTable2.GetText(271949) & _currentItem.Ligne0006(2) & StringTable2.GetText(1176127) & FormatHelpers.FormatNumber(_currentItem.Ligne0006(2) / _currentItem.Ligne0004 * 100, _percentFormat) & StringTable2.GetText(819465)
                Rang = Rang + 2
                A1(Rang) = StringTable2.GetText(1176934)
                B1(Rang) = _currentItem.Ligne0007
                Rang = Rang + 1
                A1(Rang) = StringTable2.GetText(1176971)
                B1(Rang) = StringTable2.GetText(271949) & _currentItem.Ligne0008(1)
                Rang = Rang + 1
                A1(Rang) = StringTable2.GetText(1177006)
                B1(Rang) = StringTable2.GetText(271949) & _currentItem.Ligne0008(2)

                ' The second pair reuses the same row numbers and the same gaps, so each A2/B2
                ' entry lines up with its A1/B1 entry on one printed row.
                Rang = 1
                A2(Rang) = StringTable2.GetText(1176676)
                B2(Rang) = FormatHelpers.FormatNumber(_currentItem.Ligne0005, 0)
                Rang = Rang + 1
                A2(Rang) = StringTable2.GetText(1176723)
                B2(Rang) = FormatHelpers.FormatNumber(_currentItem.Ligne0001, 0)
                Rang = Rang + 1
                A2(Rang) = StringTable2.GetText(1176770)
                B2(Rang) = FormatHelpers.FormatNumber(_currentItem.Ligne0009, _defaultText)
                Rang = Rang + 2
                A2(Rang) = StringTable2.GetText(1177041)
                B2(Rang) = _currentItem.Ligne0010
                Rang = Rang + 1
                A2(Rang) = StringTable2.GetText(1177092)
                B2(Rang) = StringTable2.GetText(271949) & _currentItem.Ligne0012(1) & StringTable2.GetText(1176127) & FormatHelpers.FormatNumber(_currentItem.Ligne0012(1) / _currentItem.Ligne0010 * 100, _percentFormat) & StringTable2.GetText(819465)
                Rang = Rang + 1
                A2(Rang) = StringTable2.GetText(1177125)
                B2(Rang) = StringTable2.GetText(271949) & _currentItem.Ligne0012(2) & StringTable2.GetText(1176127) & FormatHelpers.FormatNumber(_currentItem.Ligne0012(2) / _currentItem.Ligne0010 * 100, _percentFormat) & StringTable2.GetText(819465)
                Rang = Rang + 2
                A2(Rang) = StringTable2.GetText(1176934)
                B2(Rang) = _currentItem.Ligne0011
                Rang = Rang + 1
                A2(Rang) = StringTable2.GetText(1177162)
                B2(Rang) = StringTable2.GetText(271949) & _currentItem.Ligne0014(1)
                Rang = Rang + 1
                A2(Rang) = StringTable2.GetText(1177191)
                B2(Rang) = StringTable2.GetText(271949) & _currentItem.Ligne0014(2)

                ' With LL at 11, the report style is set to 16.
                ReportSettings.LayoutSettings.ReportStyle = LL + 5
                ' The title ruler is set before PrintReport. The title is written and committed
                ' first, then the tabs switch to _rulers(8) for the table-name line and to
                ' _rulers(9) for the data rows.
                _heType.TitleRuler = _rulers(1)
                ReportPrinter.PrintReport(_heType)
                ReportPrinter.SetPosition(_heType, 1, 1)
                _heType.FirstSectionTitle = 1
                ReportPrinter.WriteTitle(Titre & _codeSuffix, 0, _heType)
                ReportPrinter.Commit(_heType)
                ReportPrinter.SetPosition(_heType, 1, 1)
                ReportPrinter.ApplyTabsToSelection(_rulers(8), _heType)
                ReportPrinter.WriteCell(StringTable2.GetText(1177224) & _currentItem.NomDuTableau, 0, StringTable2.GetText(1177275), 0, _heType)
                ReportPrinter.ApplyTabsToSelection(_rulers(9), _heType)
                ReportPrinter.SetPosition(_heType, 0, 0)

                ' Each pass writes one row of four cells, two label/value pairs side by side. Rows
                ' 4 and 8 come out blank.
                For i As Integer = 1 To LL
                    ReportPrinter.WriteCell(A1(i), 0, B1(i), 0, A2(i), 0, B2(i), 0, _heType)
                Next

                ReportPrinter.HePrintTable(_heType)

            Case ProbabilityCalculator.ComputeMode.Detailed, ProbabilityCalculator.ComputeMode.Ratios
                Dim LL1 As Integer
                ' The value is seven fixed rows plus two rows per couple. For example, with
                ' NbCouples = 3 this gives 13. Couple rows are 6–8, row 9 is blank, Ligne0007 is
                ' at row 10 and rows 11–13 follow, so the last row used equals LL1 exactly.
                LL1 = 7 + _currentItem.NbCouples * 2

                Dim Un_Tableau(LL1) As Object
                ' The second dimension has indices 0 and 1, but only column 1 receives values.
                Dim Bda_Tableau(LL1, 1) As Object

                Rang = 1
                Un_Tableau(Rang) = StringTable2.GetText(1177308)
                Bda_Tableau(Rang, 1) = FormatHelpers.FormatNumber(_currentItem.Ligne0000, 0)
                Rang = Rang + 1
                Un_Tableau(Rang) = StringTable2.GetText(1177363)
                Bda_Tableau(Rang, 1) = FormatHelpers.FormatNumber(_currentItem.Ligne0002, 0)
                Rang = Rang + 1
                Un_Tableau(Rang) = StringTable2.GetText(1176770)
                Bda_Tableau(Rang, 1) = FormatHelpers.FormatNumber(_currentItem.Ligne0003, _defaultText)
                Rang = Rang + 2
                Un_Tableau(Rang) = StringTable2.GetText(1176809)
                Bda_Tableau(Rang, 1) = _currentItem.Ligne0004
                Rang = Rang + 1

                ' Ligne0006, ListeCouples and Ligne0008 are read from index 1 through NbCouples,
                ' so each must have at least that many entries.
                For i As Integer = 1 To _currentItem.NbCouples
                    Un_Tableau(Rang) = StringTable2.GetText(1177418) & i & StringTable2.GetText(1177429) & _currentItem.ListeCouples(i) & StringTable2.GetText(1176669)
                    Bda_Tableau(Rang, 1) = StringTable2.GetText(271949) & _currentItem.Ligne0006(i) & StringTable2.GetText(1176127) & FormatHelpers.FormatNumber(_currentItem.Ligne0006(i) / _currentItem.Ligne0004 * 100, _percentFormat) & StringTable2.GetText(819465)
                    Rang = Rang + 1
                Next

                ' This extra step leaves one empty row between the per-couple percentages and the
                ' Ligne0007 line.
                Rang = Rang + 1
                Un_Tableau(Rang) = StringTable2.GetText(1176934)
                Bda_Tableau(Rang, 1) = _currentItem.Ligne0007
                Rang = Rang + 1

                For i As Integer = 1 To _currentItem.NbCouples
                    Un_Tableau(Rang) = StringTable2.GetText(1177450) & _currentItem.ListeCouples(i) & StringTable2.GetText(523263)
                    Bda_Tableau(Rang, 1) = StringTable2.GetText(271949) & _currentItem.Ligne0008(i)
                    Rang = Rang + 1
                Next

                ' The whole label column and value matrix are passed at once, with the same title
                ' as the Labelled branch, instead of being written row by row.
                MatrixPrinter.CreatePrintTable(Titre & _codeSuffix, Un_Tableau, Nothing, Bda_Tableau, _heType, "", False, MatrixPrinter.JustifyKind.Haut, MatrixPrinter.ColumnWidthMode.Aucun, "", False)

        End Select

    End Sub

End Class
End Namespace

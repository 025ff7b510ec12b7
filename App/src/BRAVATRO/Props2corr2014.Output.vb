' Builds the correlation-properties report and its charts from one shared Totals record holding
' four 2x2 cell counts, their totals, proportions and labels. InitializeReport sets the page title
' and runs the report-building steps in a fixed order. WriteOutput resets PlotCount, lets
' FillCorrelationTable turn each non-empty result column into a two-factor bar chart, then hands
' the same PlotCount and PlotFiles to ReportPrinter.WriteSections. WriteStatistics derives totals
' and proportions from the cells, and CopyResultsToGrid copies the stored values into grids,
' either raw or formatted.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class Props2corr2014


   Private Sub InitializeReport()


      'Initialize Variables
      FormatMode = 0

      'Set Report Size
      ReportSettings.LayoutSettings.ReportStyle = 8

      'DEFINE REPORT
      _report.PageTitle.Title = StringTable2.GetText(791377)                  'Properties Of Correlation Coefficients
      ' Clears the subtitle lines so text from an earlier report does not carry over.
      _report.PageTitle.Line1b = ""
      _report.PageTitle.Line3a = ""
      _report.PageTitle.Line3b = ""
      ReportSettings.LayoutSettings.PictureSizeFlag = 0

      'OUTPUT REPORT
      _report.FirstSectionTitle = 1

      ' The build steps below run in this order, each working on the shared report state.
      ApplyRulerFormat()

      WriteReport()

      BuildReport2()

      BuildSectionReport()

      ComputeSectionLayout()

      BuildReport()

      WriteReport2()


   End Sub


   Private Sub WriteOutput()

      ' Nothing is written when MinWidth is zero. PlotCount restarts at 0 and is shared by the chart
      ' calls and WriteSections.
      If MinWidth <> 0 Then
         PlotCount = 0
         ' Only two result columns exist, 0 and 1; a column whose width is zero gets no chart.
         For Kolumn = 0 To 1
            If Widths(Kolumn) <> 0 Then FillCorrelationTable(Kolumn)
         Next Kolumn

         _report.PictureSizeFlag = 0
         _report.FirstSectionTitle = 1
         ' Runs after the loop so it sees the PlotCount and PlotFiles that the chart calls in
         ' FillCorrelationTable left behind.
         ReportPrinter.WriteSections(PlotCount, StringTable2.GetText(710027), _crossTab.SectionAddLong, 10, 11, 4, PlotFiles, ColumnCount, Labels, _rulers, SectionLists, _report)
      End If
   End Sub


   Private Sub FillCorrelationTable(ByVal Kolumn As Integer)
      Dim Title29 As Object
      Dim Pr1 As String
      Dim Pr3 As String
      Dim BoxIn As BoxPlotModule.BoxPlotInStructure

      Dim OutReal66(2, 2) As Object
      Dim OutReal67(2) As Object
      Dim Pr2(2) As Object

      Dim ReM6(2, 2) As Double
      Dim Pp(2) As String

      Dim Yy2 As String
      Dim Title30 As String

      'Prepare Title And Pr1
      Select Case Kolumn
         Case 0
            ' Passing False copies raw numbers rather than formatted strings, so the CDbl
            ' conversions below work on plain values.
            CopyResultsToGrid(OutReal66, Title29, OutReal67, Pr2, False)
            Pr1 = StringTable2.GetText(1088589)    'Correlation Properties
            Title30 = StringTable2.GetText(527147)  '95% Confidence Interval Based Upon The

            ' PlotSettingsCell and PlotEditCell are CellGrid indices read when the chart dialog is
            ' configured, here 273 and 274.
            PlotSettingsCell = 273
            PlotEditCell = PlotSettingsCell + 1
         Case 1
            FillSummedPercentages(OutReal66, Title29, OutReal67, Pr2, False)
            Pr1 = StringTable2.GetText(1088642)    'Evaluation of Test Statistic
            Title30 = StringTable2.GetText(355198)  '95% Confidence Interval for

            PlotSettingsCell = 277
            PlotEditCell = PlotSettingsCell + 1
      End Select

      Yy2 = StringTable2.GetText(527551)               'In A Sample Of Size
      Pr3 = StringTable2.GetText(1088705)

      ' The grids are used from index 1, and index 0 is left empty; with cells 10, 20, 30, 40 ReM6
      ' holds 10, 20 on row 1 and 30, 40 on row 2.
      ReM6(1, 1) = CDbl(OutReal66(1, 1))
      ReM6(1, 2) = CDbl(OutReal66(1, 2))
      ReM6(2, 1) = CDbl(OutReal66(2, 1))
      ReM6(2, 2) = CDbl(OutReal66(2, 2))

      Pp(1) = Totals.Line30
      Pp(2) = Totals.Line31
      Dim Title7b(2) As String
      Title7b(1) = Totals.Line41b
      Title7b(2) = Totals.Line41c

      Dim Param2 As String = ""
      ' The page subtitle is added to the chart only when CellGrid cell 276 has the value 1;
      ' otherwise the empty string is passed.
      If CellGrid(276).Itm(0) = 1 Then Param2 = _report.PageTitle.Line2b
      ' Builds the 2 by 2 chart input in BoxIn from the cell values, row labels from Line30 and
      ' Line31, and category labels from Line41b and Line41c.
      BarChartRenderer.InitTwoFactorData(2, 2, ReM6, Pp, Title7b, Yy2, Title30, Pr3, Pr1, Param2, BoxIn)

      ' Uses the CellGrid indices chosen for this column above, so column 0 and column 1 read
      ' separate settings.
      BarChartRenderer.ConfigurePlotAndShowDialog(50, 0, 4, BoxIn, PlotCount, PlotFiles, CellGrid(PlotSettingsCell).Itm(0), CInt(CellGrid(PlotEditCell).Itm(0)), Panel, IsEnabled)

   End Sub

   Private Sub WriteStatistics(ByRef Param4(,) As Object)
      ' -1.7E+308 marks a missing cell; totals are recomputed only when all four cells are
      ' present, otherwise the previous totals are kept.
      If Totals.Cell11 <> -1.7E+308 And Totals.Cell12 <> -1.7E+308 And Totals.Cell21 <> -1.7E+308 And Totals.Cell22 <> -1.7E+308 Then
         Totals.Row1Total = Totals.Cell11 + Totals.Cell12
         Totals.Row2Total = Totals.Cell21 + Totals.Cell22
         Totals.Col1Total = Totals.Cell11 + Totals.Cell21
         Totals.Col2Total = Totals.Cell12 + Totals.Cell22
         Totals.GrandTotal = Totals.Row1Total + Totals.Row2Total
      End If
      ' Skips the proportions when the grand total is zero, so there is no division by zero. Cells
      ' 10, 20, 30, 40 give row totals 30 and 70, column totals 40 and 60, grand total 100,
      ' Row1Proportion 0.3 and Col1Proportion 0.4.
      If Totals.GrandTotal > 0 Then
         Totals.Row1Proportion = Totals.Row1Total / Totals.GrandTotal
         Totals.Col1Proportion = Totals.Col1Total / Totals.GrandTotal
      End If
      ' Fills a 3 by 3 grid from index 1, with row totals in column 3, column totals in row 3 and
      ' the grand total at (3, 3).
      Param4(1, 1) = FormatHelpers.FormatNumber(Totals.Cell11, Totals.NumberFormat)
      Param4(1, 2) = FormatHelpers.FormatNumber(Totals.Cell12, Totals.NumberFormat)
      Param4(1, 3) = FormatHelpers.FormatNumber(Totals.Row1Total, Totals.NumberFormat)
      Param4(2, 1) = FormatHelpers.FormatNumber(Totals.Cell21, Totals.NumberFormat)
      Param4(2, 2) = FormatHelpers.FormatNumber(Totals.Cell22, Totals.NumberFormat)
      Param4(2, 3) = FormatHelpers.FormatNumber(Totals.Row2Total, Totals.NumberFormat)
      Param4(3, 1) = FormatHelpers.FormatNumber(Totals.Col1Total, Totals.NumberFormat)
      Param4(3, 2) = FormatHelpers.FormatNumber(Totals.Col2Total, Totals.NumberFormat)
      Param4(3, 3) = FormatHelpers.FormatNumber(Totals.GrandTotal, Totals.NumberFormat)
   End Sub
   Private Sub CopyResultsToGrid(ByRef Param2(,) As Object, ByRef Param3 As Object, ByRef Param4() As Object, ByRef Param5() As Object, Optional ByVal Param6 As Boolean = True)
      ' The totals are read as stored, not recomputed, so they hold whatever values
      ' WriteStatistics last set.
      If Param6 Then
         Param2(1, 1) = FormatHelpers.FormatNumber(Totals.Cell11, Totals.NumberFormat)
         Param2(1, 2) = FormatHelpers.FormatNumber(Totals.Cell12, Totals.NumberFormat)
         Param2(2, 1) = FormatHelpers.FormatNumber(Totals.Cell21, Totals.NumberFormat)
         Param2(2, 2) = FormatHelpers.FormatNumber(Totals.Cell22, Totals.NumberFormat)
         Param4(1) = FormatHelpers.FormatNumber(Totals.Row1Total, Totals.NumberFormat)
         Param4(2) = FormatHelpers.FormatNumber(Totals.Row2Total, Totals.NumberFormat)
         Param5(1) = FormatHelpers.FormatNumber(Totals.Col1Total, Totals.NumberFormat)
         Param5(2) = FormatHelpers.FormatNumber(Totals.Col2Total, Totals.NumberFormat)
         Param3 = FormatHelpers.FormatNumber(Totals.GrandTotal, Totals.NumberFormat)
      Else
         ' Here the 2x2 grid gets the raw cell counts, unformatted.
         ' Cells 10, 20, 30, 40 give 10, 20, 30, 40.
         Param2(1, 1) = Totals.Cell11
         Param2(1, 2) = Totals.Cell12
         Param2(2, 1) = Totals.Cell21
         Param2(2, 2) = Totals.Cell22
         Param4(1) = Totals.Row1Total
         Param4(2) = Totals.Row2Total
         Param5(1) = Totals.Col1Total
         Param5(2) = Totals.Col2Total
         Param3 = Totals.GrandTotal
      End If
   End Sub
End Class
End Namespace

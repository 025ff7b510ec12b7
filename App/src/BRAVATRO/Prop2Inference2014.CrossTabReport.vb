' Copies input cells from _cellRows into _options and _crossTab, runs a fixed chain of load,
' compute and print steps, then renders up to four 2x2 bar-chart pages. BuildReport2 drives the
' sequence and stops after ComputeProportions if _crossTab.ErrorFlag is set. WriteSections picks
' pages from _pageFlags, and WritePageSection fills one table per page and passes it, with its
' settings-cell indexes, to the chart renderer. FillStatisticCells formats totals and two ratios
' into a caller's grid.
Namespace BRAVATRO
Partial Public NotInheritable Class Prop2Inference2014

   ''' <summary>
   ''' CreateArrays runs before any property is set, including the indexed DFmt(1); the other
   ''' settings come from fixed values or cells 453, 454, 457 and 459.
   ''' </summary>
   Private Sub ConfigureCrossTab()
      '******************************************************************************************************************
      _crossTab.CreateArrays()

      _crossTab.RowJustification = 0
      _crossTab.DFmt(1) = Charting.FormatHelpers.DecimalFormat(_cellRows(457).Value(0), 0)
      _crossTab.ShowTables = 1
      _crossTab.TablesDisplayed = 1
      _crossTab.ColumnJustifyType = _cellRows(453).Value(0)
      _crossTab.ColumnWidthType = _cellRows(454).Value(0)
      _crossTab.CustomColumnWidthString = _cellRows(459).Value(0)
      _crossTab.SplitColumnHeadings = 0

   End Sub

   ''' <summary>
   ''' Sets the _options fields from cells before LoadPrimaryValues and the later steps run, prints
   ''' the report, then scores and writes the chart sections.
   ''' </summary>
   Private Sub BuildReport2()
      '***************************************************************************************************************************************************

      If _cellRows(422).Value(0) = 0 Then
         ' When cell 422 is zero, all five values are cleared instead of read, so values from an
         ' earlier run are not kept.
         _options.SampleSize1 = 0
         _options.SampleSize2 = 0
         _options.FractionWith1 = 0
         _options.FractionWith2 = 0
         _options.NullHypDiff = 0
      Else
         _options.SampleSize2 = _cellRows(425).Value(0)
         _options.FractionWith1 = _cellRows(427).Value(0)
         _options.FractionWith2 = _cellRows(428).Value(0)
         _options.NullHypDiff = _cellRows(429).Value(0)
         ' SampleSize1 is not read from a cell: it becomes 1 when the other four values have a
         ' nonzero sum, else stays 0; 0, 0.4, 0.6 and 0 give 1.
         _options.SampleSize1 = _options.SampleSize2 + _options.FractionWith1 + _options.FractionWith2 + _options.NullHypDiff
         If _options.SampleSize1 <> 0 Then _options.SampleSize1 = 1
      End If

      If _cellRows(430).Value(0) = 0 Then
         _options.SumTotal = 0
         _options.TotalRow1 = 0
         _options.Col1Total = 0
         _options.Col2Total = 0
         _options.TotalRow2 = 0
      Else
         _options.TotalRow1 = _cellRows(433).Value(0)
         _options.Col1Total = _cellRows(439).Value(0)
         _options.Col2Total = _cellRows(440).Value(0)
         _options.TotalRow2 = _cellRows(441).Value(0)
         ' Unlike SampleSize1, SumTotal keeps the raw sum, so 10, 20, 30 and 40 give 100.
         _options.SumTotal = _options.TotalRow1 + _options.Col1Total + _options.Col2Total + _options.TotalRow2
      End If

      _options.ConfidenceOption = 0
      _options.HypTestOption = 0
      _options.figureSwitch = _cellRows(220).Value(0)

      LoadPrimaryValues()
      LoadConditionalValues()
      ReadGroupOne()
      ReadGroupTwo()
      ReadTrailerValues()
      LoadInputs()
      ComputeFlags()
      ConfigureSearch()

      ' The flag is cleared first so a value left from an earlier run does not stop this one.
      _crossTab.ErrorFlag = 0
      ComputeProportions()
      ' On error, nothing is printed, scored or written as sections.
      If _crossTab.ErrorFlag <> 0 Then Return

      UpdateOutputs()

      Charting.ReportSettings.LayoutSettings.iGraph = -1
      ' EndTable is called only when plots exist.
      If Charting.ReportSettings.LayoutSettings.NumPlots > 0 Then Charting.ReportPrinter.EndTable(_heReport)
      ' Only kinds 332 and 335 to 338 set a title; any other kind keeps the title already on
      ' _heReport.
      Select Case _reportKind
         Case 332 : _heReport.PageTitle.Title = Charting.StringTable2.GetText(756765)
         Case 335 : _heReport.PageTitle.Title = Charting.StringTable2.GetText(1080757)
         Case 336 : _heReport.PageTitle.Title = Charting.StringTable2.GetText(1080850)
         Case 337 : _heReport.PageTitle.Title = Charting.StringTable2.GetText(1080935)
         Case 338 : _heReport.PageTitle.Title = Charting.StringTable2.GetText(1081036)
      End Select
      Charting.ReportPrinter.PrintReport(_heReport)

      ' These steps follow printing; EpiOption is reset to 0 just before Evaluate.
      BuildReport()
      _options.EpiOption = 0
      Evaluate()
      Run()
      ComputeScores()

      WriteSections()

   End Sub

   ''' <summary>
   ''' Nothing is written when _depth is 0.
   ''' </summary>
   Private Sub WriteSections()
      '*********************************************************************************************************************************

      If _depth = 0 Then Return

      _plotCount = 0

      ' Pages 0 to 3 match the four cases in WritePageSection; a zero flag skips that page.
      For I = 0 To 3
         If _pageFlags(I) <> 0 Then
            WritePageSection(I)
         End If
      Next I

      _heReport.PictureSizeFlag = 0
      _heReport.FirstSectionTitle = 1
      Charting.ReportPrinter.WriteSections(_plotCount, Charting.StringTable2.GetText(710027), _crossTab.SectionAddLong, 10, 11, 4, _plotFiles, _rulerCount, _labels, _rulers, _sectionLists, _heReport)

   End Sub

   ''' <summary>
   ''' Arrays are used from index 1, so index 0 of each dimension stays unused.
   ''' </summary>
   Private Sub WritePageSection(ByVal I As Integer)
      '******************************************************************************************************************
      Dim Table(2, 2) As Object
      Dim TableTotal As Object
      Dim NoTotal() As Object
      Dim BlankTotal() As Object
      Dim Heading1 As String
      Dim ColHead(2) As String
      Dim RowHead(2) As String
      Dim TableText As String
      Dim Col3Heading As String
      Dim Table2(2, 2) As Double
      Dim Ptz As Charting.BoxPlotModule.BoxPlotInStructure

      ReDim NoTotal(2)
      ReDim BlankTotal(2)

      ' Each case fills Table through its own helper and uses its own pair of settings cells, such
      ' as 277 and 278 for page 1.
      Select Case I
         Case 0 : TransferCells(Table, TableTotal, NoTotal, BlankTotal, False)
            Heading1 = Charting.StringTable2.GetText(471900)
            Col3Heading = Charting.StringTable2.GetText(527147)
            ' _plotSettingsCell and _plotEditCell are indexes into _cellRows that are read when the plot is
            ' configured. Because _plotEditCell is _plotSettingsCell + 1, each page reads two adjacent rows,
            ' for example 273 and 274.
            _plotSettingsCell = 273
            _plotEditCell = _plotSettingsCell + 1
         Case 1 : WriteRowPercentages(Table, TableTotal, NoTotal, BlankTotal, False)
            Heading1 = Charting.StringTable2.GetText(1081121) & _options.RowHead1
            Col3Heading = Charting.StringTable2.GetText(1081160) & _options.RowHead1
            _plotSettingsCell = 277
            _plotEditCell = _plotSettingsCell + 1
         Case 2 : WriteColumnPercentages(Table, TableTotal, NoTotal, BlankTotal, False)
            Heading1 = Charting.StringTable2.GetText(1081121) & _options.RowHead2
            Col3Heading = Charting.StringTable2.GetText(1081160) & _options.RowHead2
            _plotSettingsCell = 279
            _plotEditCell = _plotSettingsCell + 1
         Case 3 : WriteOverallPercentages(Table, TableTotal, NoTotal, BlankTotal, False)
            Heading1 = Charting.StringTable2.GetText(843438)
            Col3Heading = Charting.StringTable2.GetText(841408)
            _plotSettingsCell = 281
            _plotEditCell = _plotSettingsCell + 1
      End Select

      RowHead(1) = _options.ColHead1
      RowHead(2) = _options.ColHead2
      ColHead(1) = _options.RowLabel1
      ColHead(2) = _options.RowLabel2
      Table2(1, 1) = Table(1, 1) 'double values are needed for this call
      Table2(1, 2) = Table(1, 2)
      Table2(2, 1) = Table(2, 1)
      Table2(2, 2) = Table(2, 2)
      TableText = ""
      ' Table text is the page subtitle only when cell 276 is exactly 1; any other value leaves it
      ' empty.
      If _cellRows(276).Value(0) = 1 Then TableText = _heReport.PageTitle.Line2b
      Charting.BarChartRenderer.InitTwoFactorData(2, 2, Table2, RowHead, ColHead, _options.RowHead1, Col3Heading, _options.RowHead2, Heading1, TableText, Ptz)

      Charting.BarChartRenderer.ConfigurePlotAndShowDialog(Enums._FormType.vbPanelForm, Charting.BarChartRenderer.PlotKind.vbInferences, 4, Ptz, _plotCount, _plotFiles, _cellRows(_plotSettingsCell).Value(0), _cellRows(_plotEditCell).Value(0), _panel, _isEnabled)

   End Sub

   ''' <summary>
   ''' Fills rows 1 and 2, columns 1 to 4, of TabChiChi: three formatted counts per row plus a
   ''' labelled ratio in column 4.
   ''' </summary>
   Private Sub FillStatisticCells(ByRef TabChiChi As Object(,))
      '*******************************************************************************************************************************
      Dim ColSum As Double = -1.7E+308
      Dim RowSum As Double = -1.7E+308

      ' NumTrials 30 and NumSamples 60 give ColSum 0.5; RowSum divides SumFD by SumND the same
      ' way.
      If _options.NumSamples > 0 Then ColSum = _options.NumTrials / _options.NumSamples
      If _options.SumND > 0 Then RowSum = _options.SumFD / _options.SumND

      ' Counts use the SoFW format, while the column 4 ratios use SoDec.
      TabChiChi(1, 1) = Charting.FormatHelpers.FormatNumber(_options.NumTrials, _options.SoFW)
      TabChiChi(1, 2) = Charting.FormatHelpers.FormatNumber(_options.SumFW, _options.SoFW)
      TabChiChi(1, 3) = Charting.FormatHelpers.FormatNumber(_options.NumSamples, _options.SoFW)
      TabChiChi(1, 4) = Charting.StringTable2.GetText(402846) & Charting.FormatHelpers.FormatNumber(ColSum, _options.SoDec)
      TabChiChi(2, 1) = Charting.FormatHelpers.FormatNumber(_options.SumFD, _options.SoFW)
      TabChiChi(2, 2) = Charting.FormatHelpers.FormatNumber(_options.HieAbsd, _options.SoFW)
      TabChiChi(2, 3) = Charting.FormatHelpers.FormatNumber(_options.SumND, _options.SoFW)
      TabChiChi(2, 4) = Charting.StringTable2.GetText(402857) & Charting.FormatHelpers.FormatNumber(RowSum, _options.SoDec)

   End Sub

End Class
End Namespace

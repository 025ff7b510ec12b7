' Builds a paged report of bootstrap results for three statistics (Diff, M1 and M2) of the first
' box-plot series, then optionally adds histogram sections for their X values. BuildLayout drives
' the work. It sizes the table block from the alpha count, opens a page with a title and column
' headers, and writes one detail block per statistic. After each block it starts a "Continued"
' page if the next block's rows would not fit. It ends with a line naming correlation or
' covariance data and the variable count. When details are on, it calls AppendSeriesRows, which
' feeds the shared _lineCount2 and _categoryNames to the histogram calls, and writes sections only
' if _lineCount2 is above zero afterwards.
Namespace Charting
Partial Friend NotInheritable Class BoxPlotBuilder2

    ''' <summary>
    ''' Requests histograms for Diff.X, M1.X and M2.X in that order. Every call uses the same two
    ''' source columns (44 and 45) and the same line counter and category-name array.
    ''' </summary>
    Private Sub AppendSeriesRows()


        ' Because the counter is reset before the early exit, an inactive bootstrap leaves it at
        ' zero, so BuildLayout writes no sections.
        _lineCount2 = 0
        If (_boxPlotSeries(0).Bootstrap.Active = 0) Then Exit Sub

        Call PlotDialogs.ShowHistogram("", _
        _columns(44).Values(0), _
        _columns(45).Values(0), _
        _columns(44).DataCount, _
        _lineCount2, _
        _categoryNames, _
        _boxPlotSeries(0).Bootstrap.Nb, _
        _boxPlotSeries(0).Bootstrap.T2B.Diff.X, _
        "<font color=""#0000ff""><u>", _
        "Diff.X", _
        _panel)

        ' Only the statistic and its label differ from the previous call; _lineCount2 and
        ' _categoryNames carry over between calls.
        Call PlotDialogs.ShowHistogram("", _
        _columns(44).Values(0), _
        _columns(45).Values(0), _
        _columns(44).DataCount, _
        _lineCount2, _
        _categoryNames, _
        _boxPlotSeries(0).Bootstrap.Nb, _
        _boxPlotSeries(0).Bootstrap.T2B.M1.X, _
        "<font color=""#0000ff""><u>", _
        "M1.X", _
        _panel)

        Call PlotDialogs.ShowHistogram("", _
        _columns(44).Values(0), _
        _columns(45).Values(0), _
        _columns(44).DataCount, _
        _lineCount2, _
        _categoryNames, _
        _boxPlotSeries(0).Bootstrap.Nb, _
        _boxPlotSeries(0).Bootstrap.T2B.M2.X, _
        "<font color=""#0000ff""><u>", _
        "M2.X", _
        _panel)


    End Sub

    Private Sub BuildLayout()

        ' The row reserve is at least six: NAlphas 4 gives 6 and NAlphas 9 gives 9. This value
        ' also drives the page-break tests below.
        If _boxPlotSeries(0).Bootstrap.NAlphas >= 6 Then
            _alphaRows = _boxPlotSeries(0).Bootstrap.NAlphas
        Else
            _alphaRows = 6
        End If

        ' The report style grows by four per alpha row: 6 rows gives 28 and 9 rows gives 40.
        ReportSettings.LayoutSettings.ReportStyle = 4 + (_alphaRows * 4)

        ReportPrinter.AddSection(57, 57, _rulerCount, _sectionLists)

        ' Page start order: the title ruler is set before PrintReport, ruler 1 tabs are applied
        ' for the title line, then ruler 12 tabs for the table headers.
        _heType.TitleRuler = _rulers(6)
        AppHelpers.Tick()

        ReportPrinter.PrintReport(_heType)
        ReportPrinter.ApplyTabsToSelection(_rulers(1), _heType)

        ReportPrinter.SetPosition(_heType, 1, 1)
        _heType.FirstSectionTitle = 1

        ReportPrinter.WriteTitle("Principal Component Regression (PCR) Investigation", 0, _heType)
        ReportPrinter.Commit(_heType)

        ReportPrinter.ApplyTabsToSelection(_rulers(12), _heType)
        ReportPrinter.WriteCell("Alphas", 0, "Eigen", 0, "Individual", 0, "<u>Cumulative</u>", 0, _heType)
        ReportPrinter.WriteCell("Number", 0, "Eigenvalue", 0, "Percent", 0, "Percent", 0, StringTable2.GetText(84038), 0, _heType)

        ReportPrinter.SetPosition(_heType, 0, 0)
        ' These two fields are set once and reused for all three detail blocks below.
        _captionD = "<font color=""#0000ff""><u>"
        _noteOne = "Alpha"

        Call BootstrapLimits.WriteBootDetailReport("", _
        _captionD, _
        _noteOne, _
        _boxPlotSeries(0).Bootstrap.T2B.Diff, _
        _boxPlotSeries(0).Bootstrap.NAlphas, _
        _boxPlotSeries(0).Bootstrap.Alpha, _
        _pageCount2, _
        _heType)

        ' Page-break test: with CurrentCount 50, six alpha rows and MaxCount 54, the sum 56
        ' exceeds 54. A new page then starts with a "Continued" title and repeated headers before
        ' the next block.
        If (ReportSettings.LayoutSettings.CurrentCount + _alphaRows) > ReportSettings.LayoutSettings.MaxCount Then 'page ends
            _heType.TitleRuler = _rulers(6)
            AppHelpers.Tick()

            ReportPrinter.PrintReport(_heType)
            ReportPrinter.ApplyTabsToSelection(_rulers(1), _heType)


            ReportPrinter.SetPosition(_heType, 1, 1)

            ReportPrinter.WriteCell("Principal Component Regression (PCR) Report Continued", 0, _heType)

            ReportPrinter.Commit(_heType)

            ReportPrinter.ApplyTabsToSelection(_rulers(12), _heType)
            ReportPrinter.WriteCell("Alphas", 0, "Eigen", 0, "Individual", 0, "<u>Cumulative</u>", 0, _heType)
            ReportPrinter.WriteCell("Number", 0, "Eigenvalue", 0, "Percent", 0, "Percent", 0, StringTable2.GetText(84038), 0, _heType)

            ReportPrinter.SetPosition(_heType, 0, 0)

        End If

        ' The second block uses M1 with the same alpha count, alpha values and page counter as the
        ' Diff block.
        Call BootstrapLimits.WriteBootDetailReport("", _
        _captionD, _
        _noteOne, _
        _boxPlotSeries(0).Bootstrap.T2B.M1, _
        _boxPlotSeries(0).Bootstrap.NAlphas, _
        _boxPlotSeries(0).Bootstrap.Alpha, _
        _pageCount2, _
        _heType)

        If (ReportSettings.LayoutSettings.CurrentCount + _alphaRows) > ReportSettings.LayoutSettings.MaxCount Then 'page ends
            _heType.TitleRuler = _rulers(6)
            AppHelpers.Tick()

            ReportPrinter.PrintReport(_heType)
            ReportPrinter.ApplyTabsToSelection(_rulers(1), _heType)


            ReportPrinter.SetPosition(_heType, 1, 1)

            ReportPrinter.WriteCell("Principal Component Regression (PCR) Report Continued", 0, _heType)

            ReportPrinter.Commit(_heType)

            ReportPrinter.ApplyTabsToSelection(_rulers(12), _heType)
            ReportPrinter.WriteCell("Alphas", 0, "Eigen", 0, "Individual", 0, "<u>Cumulative</u>", 0, _heType)
            ReportPrinter.WriteCell("Number", 0, "Eigenvalue", 0, "Percent", 0, "Percent", 0, StringTable2.GetText(84038), 0, _heType)

            ReportPrinter.SetPosition(_heType, 0, 0)
        End If
        Call BootstrapLimits.WriteBootDetailReport("", _
        _captionD, _
        _noteOne, _
        _boxPlotSeries(0).Bootstrap.T2B.M2, _
        _boxPlotSeries(0).Bootstrap.NAlphas, _
        _boxPlotSeries(0).Bootstrap.Alpha, _
        _pageCount2, _
        _heType)

        ' The same test also follows the last block, so a "Continued" page with headers can open
        ' just before the summary line.
        If (ReportSettings.LayoutSettings.CurrentCount + _alphaRows) > ReportSettings.LayoutSettings.MaxCount Then 'page ends
            _heType.TitleRuler = _rulers(6)
            AppHelpers.Tick()

            ReportPrinter.PrintReport(_heType)
            ReportPrinter.ApplyTabsToSelection(_rulers(1), _heType)


            ReportPrinter.SetPosition(_heType, 1, 1)

            ReportPrinter.WriteCell("Principal Component Regression (PCR) Report Continued", 0, _heType)

            ReportPrinter.Commit(_heType)

            ReportPrinter.ApplyTabsToSelection(_rulers(12), _heType)
            ReportPrinter.WriteCell("Alphas", 0, "Eigen", 0, "Individual", 0, "<u>Cumulative</u>", 0, _heType)
            ReportPrinter.WriteCell("Number", 0, "Eigenvalue", 0, "Percent", 0, "Percent", 0, StringTable2.GetText(84038), 0, _heType)

            ReportPrinter.SetPosition(_heType, 0, 0)
        End If

        ReportPrinter.Commit(_heType)

        ' CL_Type 0 selects "Correlation " and any other value selects "Covariance ". The trailing
        ' space separates the word from the string-table text.
        If (_boxPlotSeries(0).Bootstrap.CL_Type = 0) Then
            _fileName = "Correlation "
        Else
            _fileName = "Covariance "
        End If
        _sheetName = "Data consist of " & _fileName & StringTable2.GetText(828181) & CStr(_boxPlotSeries(0).Bootstrap.Nb) & " variables."

        ReportPrinter.WriteCell(_sheetName, 0, _heType)
        ' Both are class-level fields, so they are cleared once the summary line is written.
        _sheetName = ""
        _fileName = ""


        ReportPrinter.Commit(_heType)
        ReportPrinter.Commit(_heType)



        ' With details off, the report ends after the summary line.
        If _showDetails = 0 Then Exit Sub

        ' ReDim without Preserve gives a fresh five-slot array (indexes 0 to 4) before it is
        ' passed to the histogram calls.
        ReDim _categoryNames(4)
        Call AppendSeriesRows()

        ' Sections are written only when _lineCount2 ended above zero. That cannot happen with the
        ' bootstrap inactive, because AppendSeriesRows resets the counter and exits.
        If _lineCount2 > 0 Then
            _heType.PictureSizeFlag = 0
            _heType.FirstSectionTitle = 1
            Call ReportPrinter.WriteSections(_lineCount2, "<CENTER><I>Diff.X = Differenced X</I></CENTER>", 58, 58, 6, _categoryNames, _rulerCount, _labels, _rulers, _sectionLists, _heType)
        End If

    End Sub
End Class
End Namespace

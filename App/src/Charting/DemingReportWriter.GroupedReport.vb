' Writes the grouped sections of a Deming regression report into the shared Document through
' ReportPrinter: a header for each group, a table of each group's points and residuals, a list of
' active storage entries, and a combined plot across groups. Each table writer first calls a title
' routine. That routine prints the page, applies a ruler's tab stops, writes a title and its
' header rows, and then resets the position to (0,0). The row loops call the title routine again
' when PageLayout.LineCount exceeds LayoutSettings.MaxCount. Group titles carry a group label only
' when there is more than one grouping level.
Namespace Charting
Partial Friend NotInheritable Class DemingReportWriter

#Region "Variables"

#End Region

#Region "Group header"

    ''' <summary>
    ''' Writes the title and four header rows for group d, using ruler 6. The two confidence column
    ''' headings embed the percentage 100*(1-Alpha_CI), so an Alpha_CI of 0.05 gives 100*0.95 = 95.
    ''' </summary>
    Private Sub WriteGroupHeader(ByVal d As Integer)

        Document.TitleRuler = _rulers(1) : ReportPrinter.PrintReport(Document)
        ReportPrinter.ApplyTabsToSelection(_rulers(6), Document)
        ReportPrinter.SetPosition(Document, 1, 1)

        Dim Title As String = ResourceStrings.GetString(652746)
        Dim TitleGrp As String

        ' With zero or one grouping level the title has no suffix. Otherwise the separator and the
        ' label at index d are appended, so d must be a valid index into GroupingLabels.
        If _regression.NumGroupingLevels <= 1 Then
            TitleGrp = ""
        Else
            TitleGrp = ResourceStrings.GetString(819999) & _groupSeparator & ResourceStrings.GetString(519221) & _
                       FormatHelpers.FormatLabel(_regression.GroupingLabels(d), False)
        End If

        ReportPrinter.WriteLabel(Title & TitleGrp, "", 0, Document)

        ReportPrinter.ApplyTabsToSelection(_rulers(6), Document)
        ' The title line uses position (1,1) and the header rows use (1,0); the position is reset
        ' to (0,0) after the last header row.
        ReportPrinter.SetPosition(Document, 1, 0)

        ReportPrinter.WriteCell(ResourceStrings.GetString(50052), 0, ResourceStrings.GetString(403633), 0, _
              ResourceStrings.GetString(887899), 0, ResourceStrings.GetString(403633), 0, _
              ResourceStrings.GetString(403633), 0, Document)

        ReportPrinter.WriteCell(ResourceStrings.GetString(50052), 0, ResourceStrings.GetString(403633), 0, _
              ResourceStrings.GetString(530848), 0, _
              ResourceStrings.GetString(476727) & (100 * (1 - _regression.Alpha_CI)) & ResourceStrings.GetString(29083), 0, _
              ResourceStrings.GetString(476798) & (100 * (1 - _regression.Alpha_CI)) & ResourceStrings.GetString(29083), 0, _
              Document)

        ReportPrinter.WriteCell(ResourceStrings.GetString(50052), 0, ResourceStrings.GetString(597151), 0, _
              ResourceStrings.GetString(530890), 0, ResourceStrings.GetString(759378), 0, _
              ResourceStrings.GetString(759378), 0, Document)

        ReportPrinter.WriteCell(ResourceStrings.GetString(413408), 0, ResourceStrings.GetString(887876), 0, _
              ResourceStrings.GetString(887920), 0, ResourceStrings.GetString(887941), 0, _
              ResourceStrings.GetString(887941), 0, Document)

        ReportPrinter.SetPosition(Document, 0, 0)

    End Sub

#End Region

#Region "Residual Plots"

    ''' <summary>
    ''' Writes one table row per point of group d. The group's title and headers are printed first,
    ''' and printed again on each page overflow.
    ''' </summary>
    Private Sub WriteGroupReport(ByVal d As Integer)

        Dim row As Integer

        With _regression.Group(d)

            ' A group with more points than ReportRowLimit is skipped entirely, without a title or
            ' a Commit.
            If .N > Tolerances.ReportRowLimit Then Exit Sub
            Tolerances.PageLayout.ColumnCount = 10

            ''once per group
            Document.FirstSectionTitle = 1
            WriteGroupTitle(d)
            ' ReDim to 7 gives indices 0 to 7. Only slots 1 to 7 are filled, so table column k of
            ' a row comes from _rowValues(k).
            ReDim _rowValues(7)

            ' Points are read with 1-based indices from 1 to N. When N is 0 the loop body never
            ' runs, and only the title and headers are written.
            For row = 1 To CInt(.N)

                ' Once the layout line count passes the page's MaxCount, the title and the three header rows
                ' are printed again before the next point, so every page of the table starts with
                ' headers.
                If Tolerances.PageLayout.LineCount > ReportSettings.LayoutSettings.MaxCount Then WriteGroupTitle(d)
                _rowValues(1) = .Row(row)
                _rowValues(2) = FormatHelpers.FormatNumber(.XData(row), _numberFormat.Mean)
                _rowValues(3) = FormatHelpers.FormatNumber(.YData(row), _numberFormat.Mean)
                _rowValues(4) = FormatHelpers.FormatNumber(.XResid(row), _numberFormat.Resid)
                _rowValues(5) = FormatHelpers.FormatNumber(.YResid(row), _numberFormat.Resid)
                _rowValues(6) = FormatHelpers.FormatNumber(.RawYResid(row), _numberFormat.Resid)
                _rowValues(7) = FormatHelpers.FormatNumber(.WeightedResid(row), _numberFormat.Resid)

                ' Only the third cell, the Y value, is passed ResidualFlag as its second argument;
                ' every other cell gets 0.
                ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), ResidualFlag, _rowValues(4), 0, _rowValues(5), _
                      0, _rowValues(6), 0, _rowValues(7), 0, Document)

            Next row

        End With

        ' Commit is called twice in a row at the end of each group's table.
        ReportPrinter.Commit(Document)
        ReportPrinter.Commit(Document)

    End Sub

    ''' <summary>
    ''' Writes the title and three header rows for the point table, using ruler 5. The title suffix
    ''' follows the same rule as WriteGroupHeader.
    ''' </summary>
    Private Sub WriteGroupTitle(ByVal d As Integer)

        Document.TitleRuler = _rulers(1) : ReportPrinter.PrintReport(Document)
        ReportPrinter.ApplyTabsToSelection(_rulers(5), Document)
        ReportPrinter.SetPosition(Document, 1, 1)

        Dim Title As String = ResourceStrings.GetString(13672)
        Dim TitleGrp As String

        If _regression.NumGroupingLevels <= 1 Then
            TitleGrp = ""
        Else
            TitleGrp = ResourceStrings.GetString(819999) & _groupSeparator & ResourceStrings.GetString(519221) & _
                       FormatHelpers.FormatLabel(_regression.GroupingLabels(d), False)
        End If

        ReportPrinter.WriteLabel(Title & TitleGrp, "", 0, Document)

        ReportPrinter.ApplyTabsToSelection(_rulers(5), Document)
        ReportPrinter.SetPosition(Document, 1, 0)

        ' The last heading of this first row is filled only when Reg_Type is Weighted; for any
        ' other regression kind it is an empty string.
        ReportPrinter.WriteCell(ResourceStrings.GetString(271949), 0, ResourceStrings.GetString(50052), 0, _
              ResourceStrings.GetString(50052), 0, ResourceStrings.GetString(887964), 0, _
              ResourceStrings.GetString(887981), 0, ResourceStrings.GetString(887998), 0, _
              If(_regression.Reg_Type = DemingModel.RegressionKind.Weighted, ResourceStrings.GetString(885419), ""), 0, _
              Document)

        ReportPrinter.WriteCell(ResourceStrings.GetString(271949), 0, ResourceStrings.GetString(50052), 0, _
              ResourceStrings.GetString(50052), 0, ResourceStrings.GetString(57005), 0, _
              ResourceStrings.GetString(57005), 0, ResourceStrings.GetString(888019), 0, _
              ResourceStrings.GetString(888040), 0, Document)

        ReportPrinter.WriteCell(ResourceStrings.GetString(505454), 0, ResourceStrings.GetString(413408), 0, _
              ResourceStrings.GetString(413411), 0, ResourceStrings.GetString(888059), 0, _
              ResourceStrings.GetString(888076), 0, ResourceStrings.GetString(888093), 0, _
              ResourceStrings.GetString(888019), 0, Document)

        ReportPrinter.SetPosition(Document, 0, 0)

    End Sub

    ''' <summary>
    ''' Lists each storage entry whose Active field equals 1 as a name and a column label, two cells
    ''' per row. The list is followed by a Commit and a single closing cell.
    ''' </summary>
    Private Sub WriteStorageVariables()

        Dim vari As Integer

        ' Nothing is written, not even the header block, when NumSVC is 0.
        If _storage.NumSVC = 0 Then Exit Sub
        Tolerances.PageLayout.ColumnCount = 10

        ''once per group
        Document.FirstSectionTitle = 1
        WriteHeaderBlock()
        ReDim _rowValues(2)

        For vari = 1 To _storage.NumSV

            With _storage.SV(vari)

                ' Inactive entries are skipped before the page-overflow check, so they never
                ' trigger a repeat of the header block.
                If .Active <> 1 Then Continue For

                If Tolerances.PageLayout.LineCount > ReportSettings.LayoutSettings.MaxCount Then WriteHeaderBlock()

                _rowValues(1) = .Name
                ' FCol is used as an index into ReportSettings.ColumnLabels, so it must lie within
                ' that collection's bounds.
                _rowValues(2) = ReportSettings.ColumnLabels(.FCol)
                ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, Document)

            End With

        Next vari

        ReportPrinter.Commit(Document)
        ReportPrinter.WriteCell(ResourceStrings.GetString(888114), 0, Document)

    End Sub

    ''' <summary>
    ''' Sets the second page-title lines before calling PrintReport. It then writes a label,
    ''' commits, and writes one two-cell header row with ruler 8.
    ''' </summary>
    Private Sub WriteHeaderBlock()

        Document.PageTitle.Line2a = ResourceStrings.GetString(111116)
        Document.PageTitle.Line2b = ResourceStrings.GetString(577603)

        Document.TitleRuler = _rulers(1) : ReportPrinter.PrintReport(Document)
        ReportPrinter.ApplyTabsToSelection(_rulers(8), Document)

        ReportPrinter.SetPosition(Document, 1, 1)
        ReportPrinter.WriteLabel(ResourceStrings.GetString(546415), "", 0, Document)

        ReportPrinter.Commit(Document)

        ReportPrinter.WriteCell(ResourceStrings.GetString(888302), 0, ResourceStrings.GetString(403011), 0, Document)

        ReportPrinter.SetPosition(Document, 0, 0)

    End Sub

#End Region

#Region "Plot setup"

    ''' <summary>
    ''' Fills SpInParms and AxisLabels for a scatter plot from the regression's X and Y inputs and
    ''' Alpha_CI. Each axis name is fitted to 30 characters.
    ''' </summary>
    Private Sub ConfigurePlotLabels()

        SpInParms.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
        SpInParms.VariableLabels = VariableLabelCount
        SpInParms.Overlay = 0

        AxisLabels.XVar = AppHelpers.FitText(XVarName, 30)
        AxisLabels.YVar = AppHelpers.FitText(YVarName, 30)

        SpInParms.Labels.T1 = ""
        SpInParms.Labels.T2 = ""
        SpInParms.Alpha = _regression.Alpha_CI

        SpInParms.Labels.XVar = AxisLabels.XVar
        SpInParms.Labels.YVar = AxisLabels.YVar

        Select Case _regression.Y_InputType
            Case DemingModel.InputKind.SingleVariable
                ' With a single Y variable, its data type is used as it stands.
                SpInParms.Labels.YVarDataType = _regression.YVars(1).Var.DataType

            Case DemingModel.InputKind.MultipleVariables
                Dim i2 As Integer
                Dim Same As Boolean : Same = True
                ' Each Y variable's data type is compared with the one before it. For types A, A,
                ' B the check at i2 = 3 finds a mismatch, and the axis type becomes dt_NotDefined.
                ' With one variable the loop does not run, and the first variable's type is kept.
                For i2 = 2 To _regression.NumYVars
                    If _regression.YVars(i2 - 1).Var.DataType <> _regression.YVars(i2).Var.DataType Then Same = False : Exit For
                Next i2
                SpInParms.Labels.YVarDataType = If(Same = True, _regression.YVars(1).Var.DataType, ValueModule.DataKind.dt_NotDefined)
                ' The prefix is added to AxisLabels.YVar only after SpInParms.Labels.YVar was
                ' copied from it, so SpInParms keeps the text without the prefix.
                AxisLabels.YVar = ResourceStrings.GetString(888325) & AxisLabels.YVar

        End Select

        Select Case _regression.X_InputType
            Case DemingModel.InputKind.SingleVariable
                SpInParms.Labels.XVarDataType = _regression.XVars(1).Var.DataType

            Case DemingModel.InputKind.MultipleVariables
                Dim i2 As Integer
                Dim Same As Boolean : Same = True
                ' X variables get the same adjacent-type check as Y. The prefix is likewise
                ' applied only to AxisLabels.XVar, after the copy into SpInParms.
                For i2 = 2 To _regression.NumXVars
                    If _regression.XVars(i2 - 1).Var.DataType <> _regression.XVars(i2).Var.DataType Then Same = False : Exit For
                Next i2
                SpInParms.Labels.XVarDataType = If(Same = True, _regression.XVars(1).Var.DataType, ValueModule.DataKind.dt_NotDefined)
                AxisLabels.XVar = ResourceStrings.GetString(888325) & AxisLabels.XVar

        End Select

    End Sub

#End Region

#Region "Grouped plot"

    ''' <summary>
    ''' Writes the combined plot section only when there are at least two grouping levels; otherwise
    ''' it returns without changing any state.
    ''' </summary>
    Private Sub WriteGroupedReport()

        If _regression.NumGroupingLevels <= 1 Then Return

        ' PageCounter is reset to 0 before it is handed to WriteSections at the end.
        PageCounter = 0

        ''set up the plot axes and labels
        ConfigurePlotLabels()

        Document.PageTitle.Line2a = ResourceStrings.GetString(111116)
        Document.PageTitle.Line2b = ResourceStrings.GetString(577603)

        BuildCombinedRegressionPlot()

        Document.FirstSectionTitle = 1
        Document.PictureSizeFlag = 1

        ReportPrinter.WriteSections(PageCounter, ResourceStrings.GetString(888348), 4, 4, 1, ColumnHeaders, LineCount, RowHeaders, _rulers, SectionLists, Document)

    End Sub

#End Region

End Class
End Namespace

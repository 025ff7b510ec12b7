' Builds the charts and printed report pieces for a cluster analysis from a shared matrix indexed
' by row and column. BuildPairwisePlots walks every pair of the leading rows and hands each pair
' to DrawPairPlot through the shared Iteration, Version and Key fields, so those must be set
' before each call. DrawVariablePlot charts Averages against Distances instead. Both plot routines
' fill a 1-based point array and pass it, with a settings structure, to
' ChartHelpers.ShowScatterPlot. AssignMatrixVariables writes matrix cells out through
' ExportHelpers, while SetPageTitles and LayoutPage fill and print the report header.
Namespace Charting

    Partial Friend NotInheritable Class ClusterAnalysis3

#Region " BuildPairwisePlots "
        Private Sub BuildPairwisePlots()

            'Write Notes Headers to Printout
            RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Labels(46))

            'get number of columns, prevent overflow
            [Select] = HighlightRow
            ' [Select] is the number of rows to pair, taken from HighlightRow and capped at
            ' MaxRows; e.g. HighlightRow 12 with MaxRows 8 gives 8.
            If [Select] > MaxRows Then [Select] = MaxRows

            ' DrawPairPlot reads Key as its point count, so it is set before any plot is drawn;
            ' each column becomes one point.
            Key = ColumnCount
            ' Each unordered pair of rows is plotted once with the lower row on X: with [Select] =
            ' 4 the pairs are (1,2),(1,3),(1,4),(2,3),(2,4),(3,4), six plots.
            If [Select] > 1 Then
                For Iteration = 1 To [Select] - 1
                    For Version = Iteration + 1 To [Select]
                        DrawPairPlot()
                    Next Version
                Next Iteration
            Else
                ' With zero or one row there is no pair, so a single plot of row 1 against itself
                ' is drawn.
                Iteration = 1
                Version = 1
                DrawPairPlot()
            End If

            'Fill the print array with the loaded data
            For ObjectCount = 1 To [Select] - 1
                For VariableCount = ObjectCount + 1 To [Select]
                    'Get Labels
                    Output = StringTable2.GetText(749865) & CStr(VariableCount)
                    Path = StringTable2.GetText(749865) & CStr(ObjectCount)
                    ' ReDim sizes both arrays to ColumnCount+1 with index 0 unused, and discards
                    ' the previous pair's values.
                    ReDim VariableValues(ColumnCount)
                    ReDim Temp(ColumnCount)
                    RecordCount = ColumnCount
                    For BlockSize = 1 To ColumnCount
                        VariableValues(BlockSize) = _dataMatrix(ObjectCount, BlockSize)
                        Temp(BlockSize) = _dataMatrix(VariableCount, BlockSize)
                    Next BlockSize
                Next VariableCount
            Next ObjectCount

        End Sub
#End Region

#Region " DrawPairPlot "
        Private Sub DrawPairPlot()
            ' Key is the number of points; Iteration and Version must already hold the row numbers
            ' for the X and Y axes.
            If Key < 1 Then Exit Sub
            ' Spacing 0 and 1 pass through as the picture size flag; any other value, including
            ' negatives, becomes 9.
            Select Case Spacing
                Case 0
                    Header.PictureSizeFlag = 0
                Case 1
                    Header.PictureSizeFlag = 1
                Case Else
                    Header.PictureSizeFlag = 9
            End Select
            AppHelpers.Tick()
            Dim ScatterPlot1 As ChartStructures.SpInParmsType

            ScatterPlot1.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
            ScatterPlot1.VariableLabels = Rank2
            ' The interactive edit setting comes from Sections([Step]), while the subtype and
            ' display flags below come from Sections(Kind).
            ScatterPlot1.EditInteractive = CInt(Sections([Step]).GridArraySize(0))
            ScatterPlot1.Overlay = 0
            ScatterPlot1.NumGroups = 1
            ReDim ScatterPlot1.GroupName(ScatterPlot1.NumGroups)
            ScatterPlot1.GroupName(1) = StringTable2.GetText(118774)
            ScatterPlot1.DataLabelVar = 1
            ScatterPlot1.Labels.XVar = StringTable2.GetText(749865) & Iteration.ToString
            ScatterPlot1.Labels.YVar = StringTable2.GetText(749865) & Version.ToString
            ScatterPlot1.Labels.X = ScatterPlot1.Labels.XVar
            ScatterPlot1.Labels.Y = ScatterPlot1.Labels.YVar
            ' The title joins the Y label and the X label between fixed table strings, so it
            ' changes with each row pair.
            ScatterPlot1.Labels.T = StringTable2.GetText(1008056) + ScatterPlot1.Labels.Y + StringTable2.GetText(512479) + ScatterPlot1.Labels.X
            ScatterPlot1.Labels.T1 = ""
            ScatterPlot1.Labels.T2 = ""
            ScatterPlot1.Labels.G = StringTable2.GetText(111116)

            ScatterPlot1.OutMsg = ScatterPlot1.Labels.T
            ScatterPlot1.Labels.XVarDataType = ValueModule.DataKind.Ascending2
            ScatterPlot1.Labels.YVarDataType = ValueModule.DataKind.Ascending2

            ' Load plc array.
            Dim plc() As ChartStructures.PlotArrayType
            ScatterPlot1.PlotSubType = Sections(Kind).PlotSubType
            ScatterPlot1.ShowRadiusPct = Sections(Kind).ShowRadiusPct
            ScatterPlot1.ShowAlpha = Sections(Kind).ShowAlpha
            ScatterPlot1.ShowNoInt = Sections(Kind).ShowNoInt

            ScatterPlot1.NumRows = Key
            ' plc is filled from index 1 to Key, leaving element 0 unused, matching the 1-based
            ' matrix columns.
            ReDim plc(ScatterPlot1.NumRows)
            For BlockSize = 1 To Key
                With plc(BlockSize)
                    .Text = Aliases(BlockSize)
                    .W = 1.0
                    .F = 1.0
                    .Group = 1
                    ' Point BlockSize takes column BlockSize of row Iteration as X and of row
                    ' Version as Y, so each point is one column compared across the two rows.
                    .X = _dataMatrix(Iteration, BlockSize)
                    .Y = _dataMatrix(Version, BlockSize)
                End With
            Next BlockSize

            If Key > 0 Then
                Call ChartHelpers.ShowScatterPlot(ScatterPlot1, plc, Bucket, Captions, Sections(Kind).GridArraySize(0), Panel)

            End If
        End Sub
#End Region

#Region " DrawVariablePlot "
        Private Sub DrawVariablePlot()
            ' Key is reassigned to Count here; BuildPairwisePlots sets it back to ColumnCount
            ' before its own plots.
            Key = Count
            If Key < 1 Then Exit Sub
            Select Case Spacing
                Case 0
                    Header.PictureSizeFlag = 0
                Case 1
                    Header.PictureSizeFlag = 1
                Case Else
                    Header.PictureSizeFlag = 9
            End Select
            Dim ScatterPlot1 As ChartStructures.SpInParmsType

            ScatterPlot1.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
            ScatterPlot1.VariableLabels = Rank2
            ScatterPlot1.EditInteractive = CInt(Sections([Step]).GridArraySize(0))
            ScatterPlot1.Overlay = 0
            ScatterPlot1.NumGroups = 1
            ReDim ScatterPlot1.GroupName(ScatterPlot1.NumGroups)
            ScatterPlot1.GroupName(1) = StringTable2.GetText(118774)
            ScatterPlot1.DataLabelVar = 0
            ScatterPlot1.Labels.XVar = StringTable2.GetText(721419)
            ScatterPlot1.Labels.YVar = StringTable2.GetText(1008073)
            ScatterPlot1.Labels.X = ScatterPlot1.Labels.XVar
            ScatterPlot1.Labels.Y = ScatterPlot1.Labels.YVar
            ScatterPlot1.Labels.T = StringTable2.GetText(1008104)
            ScatterPlot1.Labels.T1 = ""
            ScatterPlot1.Labels.T2 = ""
            ScatterPlot1.Labels.G = StringTable2.GetText(111116)

            ScatterPlot1.OutMsg = ScatterPlot1.Labels.T
            ScatterPlot1.Labels.XVarDataType = ValueModule.DataKind.Ascending2
            ScatterPlot1.Labels.YVarDataType = ValueModule.DataKind.Ascending2

            ' Load plc array.
            Dim plc() As ChartStructures.PlotArrayType
            ScatterPlot1.PlotSubType = Sections(Kind).PlotSubType
            ScatterPlot1.ShowRadiusPct = Sections(Kind).ShowRadiusPct
            ScatterPlot1.ShowAlpha = Sections(Kind).ShowAlpha
            ScatterPlot1.ShowNoInt = Sections(Kind).ShowNoInt

            ScatterPlot1.NumRows = Key
            ReDim plc(ScatterPlot1.NumRows)
            For BlockSize = 1 To Key
                With plc(BlockSize)
                    ' Points are labelled by their position number and plotted as Averages against
                    ' Distances at the same index, so both arrays need entries from 1 to Count.
                    .Text = BlockSize.ToString
                    .W = 1.0
                    .F = 1.0
                    .Group = 1
                    .X = Averages(BlockSize)
                    .Y = Distances(BlockSize)
                End With
            Next BlockSize

            If Key > 0 Then
                Call ChartHelpers.ShowScatterPlot(ScatterPlot1, plc, Bucket, Captions, Sections(Kind).GridArraySize(0), Panel)

            End If
        End Sub
#End Region

#Region " AssignMatrixVariables "
        Private Sub AssignMatrixVariables()
            ' Nothing is written or ticked when Offset2 is zero or negative.
            If Offset2 > 0 Then
                'Write Notes Headers to Printout
                RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Labels(49))

                'get number of columns, prevent overflow
                Pending = Offset2
                ' Rows written are capped at HighlightRow: Offset2 5 with HighlightRow 3 writes
                ' rows 1 to 3.
                If Pending > HighlightRow Then Pending = HighlightRow

                For BlockSize = 1 To ColumnCount
                    For CurrentRow = 1 To Pending
                        ' Each cell goes to column BlockSize under the variable number held by
                        ' Factors for that row, so Factors needs an entry for every row up to
                        ' Pending.
                        ExportHelpers.SetCellValue(_dataMatrix(CurrentRow, BlockSize), BlockSize, Factors(CurrentRow).Var.VarNo)
                    Next CurrentRow
                Next BlockSize
                ' The progress tick fires once after all cells are written, not once per cell.
                AppHelpers.Tick()
            End If
        End Sub
#End Region

#Region " SetPageTitles "
        Private Sub SetPageTitles()
            ' The layout count is reset to zero before the new titles are set.
            ReportSettings.LayoutSettings.CurrentCount = 0
            Header.PageTitle.Title = Labels(1)
            Header.PageTitle.Line1a = Labels(10)
            ' Line1b shows the span from Aliases(1) to Aliases(MaxRows), with Labels(11) between
            ' fixed separator strings.
            Header.PageTitle.Line1b = Aliases(1) + StringTable2.GetText(50052) + Labels(11) + StringTable2.GetText(50052) + Aliases(MaxRows)
            Header.PageTitle.Line2a = Labels(12)
            Header.PageTitle.Line2b = Labels(13)
            Header.PageTitle.Line3a = ""
            Header.PageTitle.Line3b = ""
        End Sub
#End Region

#Region " LayoutPage "
        Private Sub LayoutPage()

            'Print individual program options
            Header.TitleRuler = Rulers(6)
            ' The header is printed with Rulers(6) as its title ruler before the tabs are switched
            ' to Rulers(1) for the title text.
            ReportPrinter.PrintReport(Header)
            ReportPrinter.ApplyTabsToSelection(Rulers(1), Header)
            ReportPrinter.SetPosition(Header, 1, 1)
            ReportPrinter.WriteTitle(Labels(2), 0, Header)
            ' Rulers(9) sets the tab stops for the two rows of option cells that follow; each
            ' WriteCell call takes a text and a number for each cell, then Header.
            ReportPrinter.ApplyTabsToSelection(Rulers(9), Header)
            ReportPrinter.WriteCell(Labels(16), 0, "", 0, Labels(5), 0, Labels(6), 0, Header)
            ReportPrinter.WriteCell(Labels(54), 0, Labels(4), 0, Labels(7), 0, Labels(8), 0, Labels(9), 0, Header)
            ' The position is set back to 0, 0 once the block has been written.
            ReportPrinter.SetPosition(Header, 0, 0)
        End Sub
#End Region

    End Class

End Namespace

' Produces, for each variable group of the data rows, a table of group statistics with one column
' per factor. It prints that table in the layout the report options choose and follows each
' printed piece with box plots. Run resolves the options, loads the factors and their value
' ranges, then calls BoxPlotOneFactor once per group number; that routine collects the group's
' rows, fills the table, splits it with SplitTables and hands each piece to BoxPlotsByColumn and
' FlagDuplicatesInBoxPlot. Those pick a reshaping route (CheckByGroups, BoxPlotsByGroups or
' BoxPlotsByVariables, with the SplitTables variants and the cell-copy helpers) and end in
' BoxPlotsRow, which flattens one table into a value grid with labels for the chart renderer.
' PlotCount is shared: each batch resets it to zero, the plot calls pass it on, and the batch
' writes report sections only when it ends above zero.
Namespace BRAVATRO
Partial Public NotInheritable Class DescTables11


    ''' <summary>
    ''' Only the first element is read here: its VariableNames label the factor columns and its Freq
    ''' goes to each statistics computation.
    ''' </summary>
    Private brk As Charting.PlotData.BreakParmType()
    Private fctr As Charting.StatisticalTypes.FactorType()
    Private fctrval() As Double
    Private BoxOut(,) As Object
    Private nOut As Integer
    ''' <summary>
    ''' Group number of each data row, indexed by row from FirstRow to LastRow; Run loops from 1 to
    ''' its largest value and BoxPlotOneFactor keeps the rows equal to the group at hand.
    ''' </summary>
    Private vargrp() As Integer
    Private TextOut(,) As Object
    Private ColNo As Integer
    Private fctr1 As Charting.StatisticalTypes.FactorType()
    Private cellIndex(,) As Integer
    Private pca1(,) As Object
    ''' <summary>
    ''' Record list handed to the statistics computation; each filled entry, from index 1, holds its
    ''' data row number in obsIndex.
    ''' </summary>
    Private pVars As Charting.PlotData.SelectedRecord()
    Private mx As Integer
    Private fctr2 As Charting.StatisticalTypes.FactorType()
    Private sp2no As Integer
    Private smallcnt As Integer
    Private fctr3 As Charting.StatisticalTypes.FactorType()
    ''' <summary>
    ''' When 1, and KeepGroupTotals is 0, the plots leave out the last row, column or layer of any
    ''' dimension that holds Group1 or Group2 contents.
    ''' </summary>
    Private vnY As Integer
    Private NrowsOfData As Integer
    Private LastVarCol As Integer
    ''' <summary>
    ''' Indexed by group code; names the statistic column read from DataPanel.Cell for that group's
    ''' table row.
    ''' </summary>
    Private BoxColName() As String
    Private VarToBreak As Integer
    Private SectionTitle As String
    Private NoteItems() As Object
    Private panel As PanelFrm
    Private YTitle As String
    Private he As Charting.PlotData.HeType
    ''' <summary>
    ''' Factors of the table's columns, indexed 1 to nFactors and filled by Run; ComputeFactorRanges
    ''' stores each one's minimum and maximum.
    ''' </summary>
    Private spfctr As Charting.StatisticalTypes.FactorType()
    Private cprint() As Object
    ''' <summary>
    ''' Statistics state shared with Charting.TableLayout: GroupOrder, IncludeStats and GroupNames
    ''' are read to build rows, and NumRows, IncludeAll and BreakValue are written before each
    ''' computation.
    ''' </summary>
    Private DataPanel As Charting.ResultTypes.PanelData
    Private extra As Charting.MatrixPrinter.MatPrintExtraType
    Private rrX As Integer
    Private rlX As Integer
    ''' <summary>
    ''' Number of factors in spfctr, and so the column count of each group table.
    ''' </summary>
    Private nFactors As Integer
    Private crX As Integer
    Private xnl() As Object
    ''' <summary>
    ''' Number of plots produced in the current batch; reset before each batch and tested after it
    ''' to decide whether sections are written.
    ''' </summary>
    Private PlotCount As Integer
    Private crows As Integer
    Private NRows As Integer
    Private NGroups As Integer
    ''' <summary>
    ''' Procedure settings indexed by record number; records 75, 84 to 87 and 118 are read in this
    ''' code.
    ''' </summary>
    Private varTable As Charting.PlotData.VariableInfo()
    ''' <summary>
    ''' Zero means the last group row, column or layer is left out of plots when vnY is 1.
    ''' </summary>
    Private KeepGroupTotals As Integer
    Private fb As Integer
    Private rccol As Integer
    ''' <summary>
    ''' FirstRow and LastRow bound the data rows scanned for each variable group.
    ''' </summary>
    Private FirstRow As Integer
    Private LastRow As Integer
    Private Messages() As String
    Private Rulers() As Charting.PlotData.RulerType
    Private nRulers As Integer
    Private pagebreaks() As Charting.PlotData.SectionListType
    Private FactNotOnControl As Boolean
    Private CurrentCellRow As Integer
    Private vnX As Integer
    Private FormatType() As String
    Private ProcName() As String
    Private nv As Integer
    Private gaSettings As Charting.CrossTabModule.ConfigSettings
    ''' <summary>
    ''' Text buffer passed both to the plot renderer and to the section writer.
    ''' </summary>
    Private lsTextArray() As String
    Private svPageBreak As Object
    Private XTitle As String
    ''' <summary>
    ''' GroupTitle, XTitle and YTitle are reset to defaults and then overwritten by each BoxPlotsRow
    ''' call, so they hold only the last plot's titles.
    ''' </summary>
    Private GroupTitle As String
    ''' <summary>
    ''' Nonzero enables the plots that follow each printed table.
    ''' </summary>
    Private ShowColumnPlots As Integer
    ''' <summary>
    ''' Nonzero enables the extra plot pass in FlagDuplicatesInBoxPlot.
    ''' </summary>
    Private RemDuplicateBox As Integer
    Private varinfo As Charting.ImportSettings.VarInfoType

    ''' <summary>
    ''' Builds a groups-by-factors table for one variable group. Rows are the groups with negative
    ''' IncludeStats, taken in GroupOrder; columns are the nFactors factors. Each split table is
    ''' printed and then followed by its column plots and duplicate plots.
    ''' </summary>
    Private Sub BoxPlotOneFactor(ByVal group_No As Integer, ByRef o As Charting.ResultTypes.ReportOptions)

        Dim factorcode As Integer = 0
        Dim cnt As Integer = 0
        Dim bm As Charting.ResultTypes.TableData
        ' Allocated from the panel's group count and nFactors. Row labels are then filled from row
        ' 1 upward only for included groups, so fewer rows than allocated may carry labels.
        bm.Allocate(DataPanel.GroupCount, nFactors, 0)
        bm.Title = ""
        bm.Subtitle = Charting.StringTable2.GetText(402948)
        bm.XLabel = Charting.StringTable2.GetText(403011)
        cnt = 0
        Dim d As Integer
        ' Row order comes from GroupOrder, and only groups with negative IncludeStats are kept.
        ' The cell loop below repeats this filter and order, so row cnt there lands beside label
        ' cnt here. For NGroups 3, GroupOrder (2, 3, 1) and IncludeStats -1, 0, -1 for codes 2, 3,
        ' 1, group 2 becomes row 1 and group 1 row 2.
        For d = 1 To NGroups
            factorcode = DataPanel.GroupOrder(d)
            If DataPanel.IncludeStats(factorcode) < 0 Then
                cnt = cnt + 1
                bm.RowLabels(cnt) = DataPanel.GroupNames(factorcode)
            End If
        Next

        cnt = 0
        ' One column per factor, labelled by its display name among brk(1)'s variable names.
        For d = 1 To nFactors
            cnt = cnt + 1
            bm.ColumnLabels(cnt) = Charting.StorageHelper.GetVariableDisplayName(spfctr(d), brk(1).VariableNames, rccol)
        Next

        Dim g As Integer
        If DataPanel.GroupCount > 0 Then
            ' pVars is rebuilt on every call; DataPanel.NumRows counts the matching rows and is the used
            ' length of pVars.
            ReDim pVars(NRows)
            Charting.RecordHelper.InitRecords(NRows, pVars)
            DataPanel.NumRows = 0
            For g = FirstRow To LastRow 'Identify the data for 1 variable group at a time
                ' Every 1000th row yields to the application and logs the row number to the
                ' panel's notes, so a long scan shows progress.
                If g Mod 1000 = 0 Then
                    Charting.AppHelpers.Tick()
                    Charting.RichTextHelper.AppendNote(panel.RichTextBox_Notes, Charting.StringTable2.GetText(268331) + CStr(g))
                End If
                ' Rows of other groups are skipped, so NumRows ends as this group's row count.
                ' With none, the statistics are not computed, but the table is still split and
                ' printed.
                If vargrp(g) = group_No Then
                    DataPanel.NumRows = DataPanel.NumRows + 1
                    pVars(DataPanel.NumRows).obsIndex = g
                    ' Each selected record gets 1 in its first value slot.
                    pVars(DataPanel.NumRows).Values(0) = 1
                End If
            Next

            ' Compute box plot factor summaries if factors are present
            If DataPanel.NumRows > 0 Then
                ' NumGroups is cleared once, before the factor loop.
                DataPanel.NumGroups = 0
                Dim spno As Integer
                For spno = 1 To nFactors
                    ' IncludeAll and BreakValue are reset for each factor, because the computation
                    ' reads them from DataPanel.
                    DataPanel.IncludeAll = 1
                    DataPanel.BreakValue = 0
                    ' Computes statistics for factor spno over the selected records; the results
                    ' are read back through DataPanel's group data and Cell.
                    Charting.TableLayout.ComputeStatistics(pVars, spfctr(spno), brk(1).Freq, DataPanel, panel)
                    cnt = 0
                    Dim x As Integer
                    For x = 1 To NGroups
                        factorcode = DataPanel.GroupOrder(x)
                        If DataPanel.IncludeStats(factorcode) < 0 Then
                            cnt = cnt + 1
                            ' The value for group factorcode is looked up by that group's
                            ' BoxColName entry; column spno is the factor of this pass.
                            bm.Cells(cnt, spno) = Charting.TableLayout.GetStatisticValue(factorcode, DataPanel.Cell, BoxColName(factorcode))
                        End If
                    Next
                Next
            End If
        End If
        ' The filled table is cut into printable pieces by o's layout; the whole table is still
        ' passed below so the column plots can reshape it themselves.
        Dim BiasBoxPlot As Charting.ResultTypes.TableCollection = SplitTables(bm, o)
        ' g now counts split tables, not data rows.
        For g = 1 To BiasBoxPlot.Count
            Charting.TableLayout.PrintTable(Charting.StringTable2.GetText(403294), vnX, vnY, BiasBoxPlot.Tables(g), o, extra, LastVarCol, he)
            ' A piece's column plots come right after it prints, then the extra pass, so each
            ' piece's plots follow its own table.
            BoxPlotsByColumn(g, BiasBoxPlot.Count, bm, BiasBoxPlot.Tables(g), o)
            FlagDuplicatesInBoxPlot(BiasBoxPlot.Tables(g), o)
        Next
    End Sub

    ''' <summary>
    ''' Cuts a two-dimensional table into the tables NoteContents asks for: NotSet keeps one, Data
    ''' gives one per source column, Stats one per source row, and any other value sets no count.
    ''' TitleLocation and LabelLocation place the source's row and column labels, and cells are
    ''' copied in the matching order. Label arrays and cells are copied with Clone rather than
    ''' shared.
    ''' </summary>
    Private Function SplitTables(ByVal d As Charting.ResultTypes.TableData, ByVal e As Charting.ResultTypes.ReportOptions) As Charting.ResultTypes.TableCollection
        Dim f As Charting.ResultTypes.TableCollection
        Select Case e.NoteContents
            Case Enums._TableContents.NotSet
                f.Count = 1
            Case Enums._TableContents.Data
                f.Count = d.ColumnCount
            Case Enums._TableContents.Stats
                f.Count = d.RowCount
        End Select
        f.Allocate(f.Count)

        Dim j, row, col, p As Integer
        ' Each table j is titled by the whole title, column label j or row label j, matching how
        ' the count was chosen.
        For j = 1 To f.Count
            With f.Tables(j)
                Select Case e.NoteContents
                    Case Enums._TableContents.NotSet
                        .Title = d.Title
                    Case Enums._TableContents.Data
                        .Title = d.ColumnLabels(j)
                    Case Enums._TableContents.Stats
                        .Title = d.RowLabels(j)
                End Select
                ' LabelLocation puts the source's columns on the rows, columns or layers of the
                ' new table; TitleLocation below does the same for the source's rows, and a later
                ' case overwrites an earlier one aimed at the same place.
                Select Case e.LabelLocation
                    Case Enums._ItemLoc.Row
                        .RowCount = d.ColumnCount
                        .Subtitle = d.XLabel
                        .RowLabels = CType(d.ColumnLabels.Clone, String())
                    Case Enums._ItemLoc.Column
                        .ColumnCount = d.ColumnCount
                        .XLabel = d.XLabel
                        .ColumnLabels = CType(d.ColumnLabels.Clone, String())
                    Case Enums._ItemLoc.SubRow
                        .LayerCount = d.ColumnCount
                        .YLabel = d.XLabel
                        .LayerLabels = CType(d.ColumnLabels.Clone, String())
                End Select
                Select Case e.TitleLocation
                    Case Enums._ItemLoc.Row
                        .RowCount = d.RowCount
                        .Subtitle = d.Subtitle
                        .RowLabels = CType(d.RowLabels.Clone, String())
                    Case Enums._ItemLoc.Column
                        .ColumnCount = d.RowCount
                        .XLabel = d.Subtitle
                        .ColumnLabels = CType(d.RowLabels.Clone, String())
                    Case Enums._ItemLoc.SubRow
                        .LayerCount = d.RowCount
                        .YLabel = d.Subtitle
                        .LayerLabels = CType(d.RowLabels.Clone, String())
                End Select

                ' With no label contents the table collapses to one column; the arrays get two
                ' slots because labels start at index 1. Its one label is row j's or column j's
                ' label, or a fixed text when ValueContents is set.
                If e.LabelContents = Enums._TableContents.NotSet Then
                    .ColumnCount = 1
                    .ColumnLabels = New String(1) {}
                    .XLabel = ""
                    If e.ValueContents = Enums._TableContents.NotSet Then
                        Select Case e.TitleContents
                            Case Enums._TableContents.Data
                                .ColumnLabels(1) = d.RowLabels(j)
                            Case Enums._TableContents.Stats
                                .ColumnLabels(1) = d.ColumnLabels(j)
                        End Select
                    Else
                        .ColumnLabels(1) = Charting.StringTable2.GetText(318728)
                    End If
                ElseIf e.TitleContents = Enums._TableContents.NotSet Then
                    .RowCount = 1
                    .RowLabels = New String(1) {}
                    .Subtitle = ""
                    Select Case e.LabelContents
                        Case Enums._TableContents.Data
                            .RowLabels(1) = d.RowLabels(j)
                        Case Enums._TableContents.Stats
                            .RowLabels(1) = d.ColumnLabels(j)
                    End Select
                End If

                ' NoteContents NotSet means a single table holding the whole source, so only the
                ' cell order changes.
                If e.NoteContents = Enums._TableContents.NotSet Then
                    Select Case e.ValueContents
                        Case Enums._TableContents.NotSet
                            Select Case e.TitleContents
                                Case Enums._TableContents.Data
                                    ' Title Data transposes: source cell (row, col) goes to (col,
                                    ' row).
                                    .Cells = New Charting.ResultTypes.Cell2(d.ColumnCount, d.RowCount) {}
                                    For row = 1 To d.RowCount
                                        For col = 1 To d.ColumnCount
                                            .Cells(col, row) = CType(d.Cells(row, col).Clone, Charting.ResultTypes.Cell2)
                                        Next
                                    Next
                                Case Enums._TableContents.Stats
                                    ' Title Stats keeps the source layout as it is.
                                    .Cells = CType(d.Cells.Clone, Charting.ResultTypes.Cell2(,))
                            End Select
                        Case Enums._TableContents.Data
                            ' Value Data flattens row by row into one column: with 3 columns,
                            ' source (2, 1) becomes entry p = 4. The size comes from the new
                            ' table's row and layer counts set above.
                            .Cells = New Charting.ResultTypes.Cell2(.RowCount * .LayerCount, 1) {}
                            p = 0
                            For row = 1 To d.RowCount
                                For col = 1 To d.ColumnCount
                                    p = p + 1
                                    .Cells(p, 1) = CType(d.Cells(row, col).Clone, Charting.ResultTypes.Cell2)
                                Next
                            Next
                        Case Enums._TableContents.Stats
                            ' Value Stats flattens column by column: with 2 rows, source (1, 2)
                            ' becomes entry p = 3.
                            .Cells = New Charting.ResultTypes.Cell2(.RowCount * .LayerCount, 1) {}
                            p = 0
                            For col = 1 To d.ColumnCount
                                For row = 1 To d.RowCount
                                    p = p + 1
                                    .Cells(p, 1) = CType(d.Cells(row, col).Clone, Charting.ResultTypes.Cell2)
                                Next
                            Next
                    End Select
                Else
                    ' Per-table split: Title Data takes source row j across its columns into one
                    ' column; Title Stats takes source column j down its rows.
                    Select Case e.TitleContents
                        Case Enums._TableContents.Data
                            .Cells = New Charting.ResultTypes.Cell2(d.ColumnCount, 1) {}
                            For col = 1 To d.ColumnCount
                                .Cells(col, 1) = CType(d.Cells(j, col).Clone, Charting.ResultTypes.Cell2)
                            Next
                        Case Enums._TableContents.Stats
                            .Cells = New Charting.ResultTypes.Cell2(d.RowCount, 1) {}
                            For row = 1 To d.RowCount
                                .Cells(row, 1) = CType(d.Cells(row, j).Clone, Charting.ResultTypes.Cell2)
                            Next
                    End Select
                    ' Label Data and Stats build a single row from the same source cells; when
                    ' both this and the title case match, these cells replace the ones above.
                    Select Case e.LabelContents
                        Case Enums._TableContents.Data
                            .Cells = New Charting.ResultTypes.Cell2(1, d.ColumnCount) {}
                            For col = 1 To d.ColumnCount
                                .Cells(1, col) = CType(d.Cells(j, col).Clone, Charting.ResultTypes.Cell2)
                            Next
                        Case Enums._TableContents.Stats
                            .Cells = New Charting.ResultTypes.Cell2(1, d.RowCount) {}
                            For row = 1 To d.RowCount
                                .Cells(1, row) = CType(d.Cells(row, j).Clone, Charting.ResultTypes.Cell2)
                            Next
                    End Select
                End If
            End With
        Next

        Return f
    End Function

    ''' <summary>
    ''' Splits a three-dimensional table, whose layers are stacked inside the rows at cell row (row
    ''' - 1) * LayerCount + layer, into the tables NoteContents asks for: one, one per column, one
    ''' per layer, or one per column and layer for DataAndStats. Labels are placed by LabelLocation
    ''' for columns, TitleLocation for layers and ValueLocation for rows, and cells are copied in
    ''' the order the contents settings choose.
    ''' </summary>
    Private Function SplitTablesByGroup(ByVal d As Charting.ResultTypes.TableData, ByVal e As Charting.ResultTypes.ReportOptions) As Charting.ResultTypes.TableCollection
        Dim f As Charting.ResultTypes.TableCollection
        Dim k As Integer
        Select Case e.NoteContents
            Case Enums._TableContents.NotSet
                f.Count = 1
            Case Enums._TableContents.Data
                f.Count = d.ColumnCount
            Case Enums._TableContents.Stats
                f.Count = d.LayerCount
            Case Enums._TableContents.DataAndStats
                f.Count = d.ColumnCount * d.LayerCount
        End Select
        f.Allocate(f.Count)

        Dim col, layer, row, n, p, t, tableNo As Integer
        ' Table k = (col - 1) * LayerCount + layer holds one column and one layer across all
        ' source rows, as a single column or a single row depending on ValueLocation.
        If e.NoteContents = Enums._TableContents.DataAndStats Then
            For col = 1 To d.ColumnCount
                For layer = 1 To d.LayerCount
                    k = k + 1
                    With f.Tables(k)
                        .Title = d.LayerLabels(layer) + Charting.StringTable2.GetText(268544) + d.ColumnLabels(col)
                        Select Case e.ValueLocation
                            Case Enums._ItemLoc.Row
                                .RowCount = d.RowCount
                                .Subtitle = d.Subtitle
                                .RowLabels = CType(d.RowLabels.Clone, String())
                                .ColumnCount = 1
                                .XLabel = ""
                                .ColumnLabels = New String(1) {}
                                .ColumnLabels(1) = d.LayerLabels(layer)
                            Case Enums._ItemLoc.Column
                                .ColumnCount = d.RowCount
                                .XLabel = d.Subtitle
                                .ColumnLabels = CType(d.RowLabels.Clone, String())
                                .RowCount = 1
                                .Subtitle = ""
                                .RowLabels = New String(1) {}
                                .RowLabels(1) = d.LayerLabels(layer)
                        End Select
                        .Cells = New Charting.ResultTypes.Cell2(.RowCount, .ColumnCount) {}
                        Select Case e.ValueLocation
                            Case Enums._ItemLoc.Row
                                p = 0
                                ' n starts at the layer and steps by LayerCount to reach the same
                                ' layer in each row: with 3 layers, layer 2 reads source rows 2, 5
                                ' and 8.
                                n = layer
                                For row = 1 To d.RowCount
                                    p = p + 1
                                    .Cells(p, 1) = CType(d.Cells(n, col).Clone, Charting.ResultTypes.Cell2)
                                    n = n + d.LayerCount
                                Next
                            Case Enums._ItemLoc.Column
                                p = 0
                                n = layer
                                For row = 1 To d.RowCount
                                    p = p + 1
                                    .Cells(1, p) = CType(d.Cells(n, col).Clone, Charting.ResultTypes.Cell2)
                                    n = n + d.LayerCount
                                Next
                        End Select
                    End With
                Next
            Next
        Else
            ' For the other note contents each table is built by the same placement steps.
            For tableNo = 1 To f.Count
                With f.Tables(tableNo)
                    Select Case e.NoteContents
                        Case Enums._TableContents.NotSet
                            .Title = d.Title
                        Case Enums._TableContents.Data
                            .Title = d.ColumnLabels(tableNo)
                        Case Enums._TableContents.Stats
                            .Title = d.LayerLabels(tableNo)
                    End Select
                    Select Case e.LabelLocation
                        Case Enums._ItemLoc.Row
                            .RowCount = d.ColumnCount
                            .Subtitle = d.XLabel
                            .RowLabels = CType(d.ColumnLabels.Clone, String())
                        Case Enums._ItemLoc.Column
                            .ColumnCount = d.ColumnCount
                            .XLabel = d.XLabel
                            .ColumnLabels = CType(d.ColumnLabels.Clone, String())
                        Case Enums._ItemLoc.SubRow
                            .LayerCount = d.ColumnCount
                            .YLabel = d.XLabel
                            .LayerLabels = CType(d.ColumnLabels.Clone, String())
                    End Select
                    Select Case e.TitleLocation
                        Case Enums._ItemLoc.Row
                            .RowCount = d.LayerCount
                            .Subtitle = d.YLabel
                            .RowLabels = CType(d.LayerLabels.Clone, String())
                        Case Enums._ItemLoc.Column
                            .ColumnCount = d.LayerCount
                            .XLabel = d.YLabel
                            .ColumnLabels = CType(d.LayerLabels.Clone, String())
                        Case Enums._ItemLoc.SubRow
                            .LayerCount = d.LayerCount
                            .YLabel = d.YLabel
                            .LayerLabels = CType(d.LayerLabels.Clone, String())
                    End Select
                    ' ValueLocation is applied last, so it overrides an earlier placement at the
                    ' same location.
                    Select Case e.ValueLocation
                        Case Enums._ItemLoc.Row
                            .RowCount = d.RowCount
                            .Subtitle = d.Subtitle
                            .RowLabels = CType(d.RowLabels.Clone, String())
                        Case Enums._ItemLoc.Column
                            .ColumnCount = d.RowCount
                            .XLabel = d.Subtitle
                            .ColumnLabels = CType(d.RowLabels.Clone, String())
                        Case Enums._ItemLoc.SubRow
                            .LayerCount = d.RowCount
                            .YLabel = d.Subtitle
                            .LayerLabels = CType(d.RowLabels.Clone, String())
                    End Select
                    ' With no label contents the table keeps one column, named after this table's
                    ' column or layer.
                    If e.LabelContents = Enums._TableContents.NotSet Then
                        .ColumnCount = 1
                        .ColumnLabels = New String(1) {}
                        .XLabel = ""
                        Select Case e.NoteContents
                            Case Enums._TableContents.Data
                                .ColumnLabels(1) = d.ColumnLabels(tableNo)
                            Case Enums._TableContents.Stats
                                .ColumnLabels(1) = d.LayerLabels(tableNo)
                        End Select
                    End If
                    ' Rows cover RowCount times the layer count, taken as at least 1, so a table
                    ' without layers still gets RowCount rows.
                    .Cells = New Charting.ResultTypes.Cell2(.RowCount * Charting.MathHelper.Max(.LayerCount, 1), .ColumnCount) {}
                    ' The branch picks a copy order from the note, value and title contents;
                    ' combinations with no case leave the cells as allocated.
                    Select Case e.NoteContents
                        Case Enums._TableContents.NotSet
                            Select Case e.ValueContents
                                Case Enums._TableContents.Data
                                    Select Case e.TitleContents
                                        Case Enums._TableContents.Stats
                                            TransposeLayersByRow(.Cells, d)
                                        Case Enums._TableContents.Group1
                                            SpreadLayersByRow(.Cells, d)
                                    End Select
                                Case Enums._TableContents.Stats
                                    Select Case e.TitleContents
                                        Case Enums._TableContents.Data
                                            StackLayersByColumn(.Cells, d)
                                        Case Enums._TableContents.Group1
                                            .Cells = CType(d.Cells.Clone, Charting.ResultTypes.Cell2(,))
                                    End Select
                                Case Enums._TableContents.Group1
                                    Select Case e.TitleContents
                                        Case Enums._TableContents.Data
                                            InterleaveRowsByLayer(.Cells, d)
                                        Case Enums._TableContents.Stats
                                            InterleaveRowsByColumn(.Cells, d)
                                    End Select
                            End Select
                        Case Enums._TableContents.Data
                            Select Case e.ValueContents
                                Case Enums._TableContents.NotSet
                                    Select Case e.TitleContents
                                        Case Enums._TableContents.Stats
                                            p = 0
                                            ' Takes source column tableNo and walks its stacked
                                            ' rows in order; layers go to target rows and source
                                            ' rows to target columns.
                                            For row = 1 To d.RowCount
                                                For layer = 1 To d.LayerCount
                                                    p = p + 1
                                                    .Cells(layer, row) = CType(d.Cells(p, tableNo).Clone, Charting.ResultTypes.Cell2)
                                                Next
                                            Next
                                        Case Enums._TableContents.Group1
                                            p = 0
                                            ' Same walk, with source rows on target rows and
                                            ' layers on target columns.
                                            For row = 1 To d.RowCount
                                                For layer = 1 To d.LayerCount
                                                    p = p + 1
                                                    .Cells(row, layer) = CType(d.Cells(p, tableNo).Clone, Charting.ResultTypes.Cell2)
                                                Next
                                            Next
                                    End Select
                                Case Enums._TableContents.Stats
                                    p = 0
                                    ' Value Stats keeps the stacked order in a single column.
                                    For row = 1 To d.RowCount
                                        For layer = 1 To d.LayerCount
                                            p = p + 1
                                            .Cells(p, 1) = CType(d.Cells(p, tableNo).Clone, Charting.ResultTypes.Cell2)
                                        Next
                                    Next
                                Case Enums._TableContents.Group1
                                    p = 0
                                    For row = 1 To d.RowCount
                                        ' Value Group1 regroups by layer, t = row + (layer - 1) *
                                        ' RowCount. With 2 rows and 3 layers, p = 1 to 6 lands at
                                        ' t = 1, 3, 5, 2, 4, 6.
                                        t = row
                                        For layer = 1 To d.LayerCount
                                            p = p + 1
                                            .Cells(t, 1) = CType(d.Cells(p, tableNo).Clone, Charting.ResultTypes.Cell2)
                                            t = t + d.RowCount
                                        Next
                                    Next
                            End Select
                        ' Per-layer tables take their cells from the CopyLayer helpers, given
                        ' layer number tableNo.
                        Case Enums._TableContents.Stats
                            Select Case e.ValueContents
                                Case Enums._TableContents.NotSet
                                    Select Case e.TitleContents
                                        Case Enums._TableContents.Data
                                            CopyLayerColumns(tableNo, .Cells, d)
                                        Case Enums._TableContents.Group1
                                            CopyLayerGroupColumns(tableNo, .Cells, d)
                                    End Select
                                Case Enums._TableContents.Data
                                    CopyLayerRows(tableNo, .Cells, d)
                                Case Enums._TableContents.Group1
                                    CopyLayerGroupRows(tableNo, .Cells, d)
                            End Select
                    End Select
                End With
            Next
        End If

        Return f
    End Function

    ''' <summary>
    ''' Splits a stacked-layer table for the by-variables route. Data and Stats give one table
    ''' holding every layer; DataAndStats gives one table per layer, titled by that layer's label
    ''' joined to the source title. Layers are placed by TitleLocation under Data and by
    ''' LabelLocation under Stats, source rows by ValueLocation and source columns by NoteLocation,
    ''' with the later placement winning.
    ''' </summary>
    Private Function SplitTablesByLayer(ByVal d As Charting.ResultTypes.TableData, ByVal e As Charting.ResultTypes.ReportOptions) As Charting.ResultTypes.TableCollection
        Dim f As Charting.ResultTypes.TableCollection
        Select Case e.NoteContents
            Case Enums._TableContents.Data
                f.Count = 1
            Case Enums._TableContents.Stats
                f.Count = 1
            Case Enums._TableContents.DataAndStats
                f.Count = d.LayerCount
        End Select
        f.Allocate(f.Count)

        Dim i As Integer
        For i = 1 To f.Count
            With f.Tables(i)
                Select Case e.NoteContents
                    Case Enums._TableContents.Data
                        .Title = d.Title
                    Case Enums._TableContents.Stats
                        .Title = d.Title
                    Case Enums._TableContents.DataAndStats
                        .Title = d.LayerLabels(i) + Charting.StringTable2.GetText(268544) + d.Title
                End Select
                If e.NoteContents = Enums._TableContents.Data Then
                    Select Case e.TitleLocation
                        Case Enums._ItemLoc.Row
                            .RowCount = d.LayerCount
                            .Subtitle = d.YLabel
                            .RowLabels = CType(d.LayerLabels.Clone, String())
                        Case Enums._ItemLoc.Column
                            .ColumnCount = d.LayerCount
                            .XLabel = d.YLabel
                            .ColumnLabels = CType(d.LayerLabels.Clone, String())
                        Case Enums._ItemLoc.SubRow
                            .LayerCount = d.LayerCount
                            .YLabel = d.YLabel
                            .LayerLabels = CType(d.LayerLabels.Clone, String())
                    End Select
                ElseIf e.NoteContents = Enums._TableContents.Stats Then
                    Select Case e.LabelLocation
                        Case Enums._ItemLoc.Row
                            .RowCount = d.LayerCount
                            .Subtitle = d.YLabel
                            .RowLabels = CType(d.LayerLabels.Clone, String())
                        Case Enums._ItemLoc.Column
                            .ColumnCount = d.LayerCount
                            .XLabel = d.YLabel
                            .ColumnLabels = CType(d.LayerLabels.Clone, String())
                        Case Enums._ItemLoc.SubRow
                            .LayerCount = d.LayerCount
                            .YLabel = d.YLabel
                            .LayerLabels = CType(d.LayerLabels.Clone, String())
                    End Select
                End If
                Select Case e.ValueLocation
                    Case Enums._ItemLoc.Row
                        .RowCount = d.RowCount
                        .Subtitle = d.Subtitle
                        .RowLabels = CType(d.RowLabels.Clone, String())
                    Case Enums._ItemLoc.Column
                        .ColumnCount = d.RowCount
                        .XLabel = d.Subtitle
                        .ColumnLabels = CType(d.RowLabels.Clone, String())
                    Case Enums._ItemLoc.SubRow
                        .LayerCount = d.RowCount
                        .YLabel = d.Subtitle
                        .LayerLabels = CType(d.RowLabels.Clone, String())
                End Select
                Select Case e.NoteLocation
                    Case Enums._ItemLoc.Row
                        .RowCount = d.ColumnCount
                        .Subtitle = d.XLabel
                        .RowLabels = CType(d.ColumnLabels.Clone, String())
                    Case Enums._ItemLoc.Column
                        .ColumnCount = d.ColumnCount
                        .XLabel = d.XLabel
                        .ColumnLabels = CType(d.ColumnLabels.Clone, String())
                    Case Enums._ItemLoc.SubRow
                        .LayerCount = d.ColumnCount
                        .YLabel = d.XLabel
                        .LayerLabels = CType(d.ColumnLabels.Clone, String())
                End Select
                ' Without label contents the table keeps one column, named after layer i.
                If e.LabelContents = Enums._TableContents.NotSet Then
                    .ColumnCount = 1
                    .XLabel = ""
                    .ColumnLabels = New String(1) {}
                    .ColumnLabels(1) = d.LayerLabels(i)
                End If
                ' Sized as in SplitTablesByGroup: at least RowCount rows even without layers.
                .Cells = New Charting.ResultTypes.Cell2(.RowCount * Charting.MathHelper.Max(.LayerCount, 1), .ColumnCount) {}
                Select Case e.NoteContents
                    ' For single-table splits, the value and title contents pick a whole-table
                    ' reshaping helper.
                    Case Enums._TableContents.Data, Enums._TableContents.Stats
                        Select Case e.ValueContents
                            Case Enums._TableContents.Data, Enums._TableContents.Stats
                                Select Case e.TitleContents
                                    Case Enums._TableContents.Group1
                                        .Cells = CType(d.Cells.Clone, Charting.ResultTypes.Cell2(,))
                                    Case Enums._TableContents.Group2
                                        StackLayersByColumn(.Cells, d)
                                End Select
                            Case Enums._TableContents.Group1
                                Select Case e.TitleContents
                                    Case Enums._TableContents.Data, Enums._TableContents.Stats
                                        InterleaveRowsByColumn(.Cells, d)
                                    Case Enums._TableContents.Group2
                                        InterleaveRowsByLayer(.Cells, d)
                                End Select
                            Case Enums._TableContents.Group2
                                Select Case e.TitleContents
                                    Case Enums._TableContents.Data, Enums._TableContents.Stats
                                        TransposeLayersByRow(.Cells, d)
                                    Case Enums._TableContents.Group1
                                        SpreadLayersByRow(.Cells, d)
                                End Select
                        End Select
                    ' Per-layer tables take their cells from the CopyLayer helpers, given layer i.
                    Case Enums._TableContents.DataAndStats
                        Select Case e.ValueContents
                            Case Enums._TableContents.NotSet
                                Select Case e.TitleContents
                                    Case Enums._TableContents.Group1
                                        CopyLayerGroupColumns(i, .Cells, d)
                                    Case Enums._TableContents.Group2
                                        CopyLayerColumns(i, .Cells, d)
                                End Select
                            Case Enums._TableContents.Group1
                                CopyLayerGroupRows(i, .Cells, d)
                            Case Enums._TableContents.Group2
                                CopyLayerRows(i, .Cells, d)
                        End Select
                End Select
            End With
        Next

        Return f
    End Function

    ''' <summary>
    ''' Turns the layers of the first table into separate tables: one per layer of mvCustomOut(1),
    ''' each a clone of that table whose layers are now the NDataVars input tables, labelled by
    ''' their titles. Each input is expected to share the first one's row and column counts. The
    ''' result replaces x and its count goes to spNrows; with NDataVars below 1 neither is changed.
    ''' </summary>
    Private Sub ComputeBoxPlotStuctureSizes(ByVal NDataVars As Integer, ByVal mvCustomOut() As Charting.ResultTypes.TableData, ByRef spNrows As Integer, ByRef x() As Charting.ResultTypes.TableData)
        ' These locals hide the fields of the same names, so the fields are not touched.
        Dim nOut As Integer
        Dim BoxOut(0) As Charting.ResultTypes.TableData

        Dim b, j, c, j1, withCell0, row, outRow As Integer
        If NDataVars >= 1 Then
            nOut = mvCustomOut(1).LayerCount
            ReDim BoxOut(nOut)

            For b = 1 To nOut
                BoxOut(b) = CType(mvCustomOut(1).Clone, Charting.ResultTypes.TableData)
                With BoxOut(b)
                    .Title = mvCustomOut(1).LayerLabels(b)
                    .LayerCount = NDataVars
                    .YLabel = Charting.StringTable2.GetText(403011)
                    .LayerLabels = New String(NDataVars) {}
                    For j = 1 To NDataVars
                        .LayerLabels(j) = mvCustomOut(j).Title
                    Next
                    .Cells = New Charting.ResultTypes.Cell2(.RowCount * .LayerCount, .ColumnCount) {}
                    For c = 1 To NDataVars
                        ' For input c, source row b + (j1 - 1) * LayerCount goes to output row c +
                        ' (j1 - 1) * NDataVars. With one input of 3 layers and 2 rows, table b = 2
                        ' takes rows 2 and 5 into rows 1 and 2.
                        row = b
                        outRow = c
                        For j1 = 1 To mvCustomOut(c).RowCount
                            For withCell0 = 1 To mvCustomOut(c).ColumnCount
                                .Cells(outRow, withCell0) = CType(mvCustomOut(c).Cells(row, withCell0).Clone, Charting.ResultTypes.Cell2)
                            Next
                            row = row + mvCustomOut(c).LayerCount
                            outRow = outRow + NDataVars
                        Next
                    Next
                End With
            Next
            spNrows = nOut
            ' x is set only after every copy, so a caller may pass the same array as input and
            ' output, as BoxPlotsByVariables does.
            x = BoxOut
        End If

    End Sub

    ''' <summary>
    ''' Copies a stacked-layer table so each source row becomes a target column and the layers of
    ''' each source column form a block of target rows, at (col - 1) * LayerCount + layer. With 3
    ''' layers, column 2 layer 1 lands on target row 4. target must already be sized for this.
    ''' </summary>
    Private Sub StackLayersByColumn(ByRef target As Charting.ResultTypes.Cell2(,), ByRef table As Charting.ResultTypes.TableData)
        Dim k, t As Integer
        Dim offset As Integer = 0
        Dim col, row, layer As Integer
        For col = 1 To table.ColumnCount
            k = 0
            For row = 1 To table.RowCount
                t = offset
                For layer = 1 To table.LayerCount
                    k = k + 1
                    t = t + 1
                    target(t, row) = CType(table.Cells(k, col).Clone, Charting.ResultTypes.Cell2)
                Next
            Next
            ' After all rows, t sits at the end of this column's block, so the next column starts
            ' below it.
            offset = t
        Next
    End Sub

    ''' <summary>
    ''' Gives each (row, column) pair of the source its own target row, t = (row - 1) * ColumnCount
    ''' + col, with the layers across the target columns. t starts at 0 because VB sets locals to
    ''' their defaults on each call.
    ''' </summary>
    Private Sub SpreadLayersByRow(ByRef target As Charting.ResultTypes.Cell2(,), ByRef table As Charting.ResultTypes.TableData)
        Dim k As Integer
        Dim offset As Integer = 0
        Dim t, row, col, layer As Integer
        For row = 1 To table.RowCount
            For col = 1 To table.ColumnCount
                k = offset
                t = t + 1
                For layer = 1 To table.LayerCount
                    k = k + 1
                    target(t, layer) = CType(table.Cells(k, col).Clone, Charting.ResultTypes.Cell2)
                Next
            Next
            ' offset moves k to the first stacked row of the next source row.
            offset = k
        Next
    End Sub

    ''' <summary>
    ''' Regroups stacked rows from row-major to layer-major within each column: target row (layer -
    ''' 1) * RowCount + row takes source row layer + (row - 1) * LayerCount. With 2 rows and 3
    ''' layers, the target reads source rows 1, 4, 2, 5, 3, 6.
    ''' </summary>
    Private Sub InterleaveRowsByColumn(ByRef target As Charting.ResultTypes.Cell2(,), ByRef table As Charting.ResultTypes.TableData)
        Dim k, t, col, layer, row As Integer
        For col = 1 To table.ColumnCount
            t = 0
            For layer = 1 To table.LayerCount
                k = layer
                For row = 1 To table.RowCount
                    t = t + 1
                    target(t, col) = CType(table.Cells(k, col).Clone, Charting.ResultTypes.Cell2)
                    k = k + table.LayerCount
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Puts each layer in its own target column and stacks the source columns down the rows, at
    ''' target row (col - 1) * RowCount + row.
    ''' </summary>
    Private Sub InterleaveRowsByLayer(ByRef target As Charting.ResultTypes.Cell2(,), ByRef table As Charting.ResultTypes.TableData)
        Dim k, t, layer, col, row As Integer
        For layer = 1 To table.LayerCount
            t = 0
            For col = 1 To table.ColumnCount
                k = layer
                For row = 1 To table.RowCount
                    t = t + 1
                    target(t, layer) = CType(table.Cells(k, col).Clone, Charting.ResultTypes.Cell2)
                    k = k + table.LayerCount
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Walks the stacked rows in order, with k counting row and layer together. It lays each one's
    ''' columns out in blocks per layer at t = (layer - 1) * ColumnCount + col, with the source row
    ''' as the target column.
    ''' </summary>
    Private Sub TransposeLayersByRow(ByRef target As Charting.ResultTypes.Cell2(,), ByRef table As Charting.ResultTypes.TableData)
        Dim k, t As Integer
        Dim offset As Integer = 0
        Dim row, layer, col As Integer
        For row = 1 To table.RowCount
            For layer = 1 To table.LayerCount
                t = offset
                k = k + 1
                For col = 1 To table.ColumnCount
                    t = t + 1
                    target(t, row) = CType(table.Cells(k, col).Clone, Charting.ResultTypes.Cell2)
                Next
                offset = t
            Next
            ' Resetting offset starts the next source row's blocks at target row 1 again.
            offset = 0
        Next
    End Sub

    ''' <summary>
    ''' Runs a second box-plot pass over one printed table when RemDuplicateBox is nonzero. It uses
    ''' the alternate plot settings (titleflag True) and writes any plots under their own subtitle.
    ''' </summary>
    Private Sub FlagDuplicatesInBoxPlot(ByRef BP As Charting.ResultTypes.TableData, ByRef json As Charting.ResultTypes.ReportOptions)

        If RemDuplicateBox = 0 Then
            Exit Sub
        End If
        Dim SubTitle As String = ""

        Select Case json.NoteContents
            Case Enums._TableContents.Stats
                ' For Stats the table title is followed by a closing text, added only when the
                ' title does not already end with it, so it is not doubled.
                SubTitle = Charting.StringTable2.GetText(584420) + If(BP.Title <> "", Charting.StringTable2.GetText(268544) + BP.Title + If(Right(BP.Title, 1) <> Charting.StringTable2.GetText(413402), Charting.StringTable2.GetText(413402), ""), "")
            Case Else
                SubTitle = Charting.StringTable2.GetText(584420) + If(BP.Title <> "", Charting.StringTable2.GetText(268544) + BP.Title, "")
        End Select

        ' PlotCount restarts so only this pass's plots are written.
        PlotCount = 0

        BoxPlotsRow(BP, json, True)

        If PlotCount > 0 Then
            he.PictureSizeFlag = 12
            he.FirstSectionTitle = 1
            Charting.ReportPrinter.WriteSections(PlotCount, SubTitle, he.PageTitle.Line2b, 32, 33, 1, lsTextArray, nRulers, Messages, Rulers, pagebreaks, he)
        End If

    End Sub

    ''' <summary>
    ''' Chooses how column plots are made for one printed table by ColumnSpacing: 0 CheckByGroups, 1
    ''' BoxPlotsByGroups, 2 BoxPlotsByVariables; any other value produces none. tableNo and
    ''' tableCount let the by-groups route pick the slice of its own split that belongs to this
    ''' table.
    ''' </summary>
    Private Sub BoxPlotsByColumn(ByVal tableNo As Integer, ByVal tableCount As Integer, ByRef fullTable As Charting.ResultTypes.TableData, ByRef iRowCol As Charting.ResultTypes.TableData, ByRef json As Charting.ResultTypes.ReportOptions)
        If ShowColumnPlots = 0 Then
            Exit Sub
        End If
        Dim SubTitle As String = ""
        PlotCount = 0

        Select Case json.ColumnSpacing
            Case 0
                CheckByGroups(SubTitle, fullTable, iRowCol, json)
            Case 1
                BoxPlotsByGroups(tableNo, tableCount, SubTitle, fullTable, iRowCol, json)
            Case 2
                BoxPlotsByVariables(tableNo, tableCount, SubTitle, fullTable, iRowCol, json)
        End Select
        If PlotCount > 0 Then
            he.FirstSectionTitle = 1

            ' A single plot gets picture size flag 12, several get 0.
            If PlotCount = 1 Then
                he.PictureSizeFlag = 12
            Else
                he.PictureSizeFlag = 0
            End If

            Charting.ReportPrinter.WriteSections(PlotCount, SubTitle, he.PageTitle.Line2b, 32, 33, 1, lsTextArray, nRulers, Messages, Rulers, pagebreaks, he)
        End If
    End Sub

    ''' <summary>
    ''' Flattens one table into a value grid y(rows, series) with row labels x1 and series labels
    ''' x2, sets the plot titles, and passes them to the renderer. Layered tables are read from
    ''' stacked rows. Cell values go through CDbl, so each cell's Value must convert to Double. If
    ''' the table has no title, the composed title is written back into it through the ByRef
    ''' parameter.
    ''' </summary>
    Private Sub BoxPlotsRow(ByRef iRowCol As Charting.ResultTypes.TableData, ByRef json As Charting.ResultTypes.ReportOptions, Optional ByVal titleflag As Boolean = False)
        Dim BoxPlot As Charting.BoxPlotModule.BoxPlotInStructure
        Dim dropLayer As Boolean
        Dim x1(), x2() As String
        Dim colsUsed, xrows, ycols As Integer
        Dim rowsUsed As Integer = iRowCol.RowCount
        colsUsed = iRowCol.ColumnCount
        Dim layersUsed As Integer = iRowCol.LayerCount
        Dim dropCol, dropRow As Boolean
        ' With vnY 1 and KeepGroupTotals 0, the last row, column or layer of each dimension
        ' holding Group1 or Group2 contents is dropped. Shorter loop bounds leave out a dropped
        ' row or column; the layer needs the explicit test below, as layers interleave within the
        ' stacked rows.
        If vnY = 1 Then
            If KeepGroupTotals = 0 Then
                If json.TitleContents = Enums._TableContents.Group1 Or json.TitleContents = Enums._TableContents.Group2 Then
                    rowsUsed = rowsUsed - 1
                    dropRow = True
                End If
                If json.LabelContents = Enums._TableContents.Group1 Or json.LabelContents = Enums._TableContents.Group2 Then
                    colsUsed = colsUsed - 1
                    dropCol = True
                End If
                If json.ValueContents = Enums._TableContents.Group1 Or json.ValueContents = Enums._TableContents.Group2 Then
                    layersUsed = layersUsed - 1
                    dropLayer = True
                End If
            End If
        End If

        x1 = New String(0) {}
        x2 = New String(0) {}
        Dim PageLine, Title As String
        Dim y(0, 0) As Double
        Title = Charting.StringTable2.GetText(891065)
        ' The page line is used only when setting record 118 holds 1.
        PageLine = If(varTable(118).Values(0) = 1, he.PageTitle.Line2b, "")
        GroupTitle = Charting.StringTable2.GetText(891086)
        XTitle = Charting.StringTable2.GetText(891101)
        YTitle = Charting.StringTable2.GetText(891116)

        Dim k, outRow, row, col, layer As Integer
        ' Single-column tables: with layers, rows are the categories and layers are the series.
        If iRowCol.ColumnCount = 1 Then
            If iRowCol.LayerCount > 0 Then
                xrows = rowsUsed
                ycols = layersUsed
                x1 = New String(xrows) {}
                x2 = New String(ycols) {}
                y = New Double(xrows, ycols) {}
                k = 0
                col = 0
                ' k advances over every layer, including a dropped last one, to stay on the
                ' stacked row; with 3 layers and the last dropped, row 2 reads k = 4 and 5 and
                ' skips 6.
                For row = 1 To xrows
                    col = 0
                    For layer = 1 To iRowCol.LayerCount
                        k = k + 1
                        If Not (dropLayer And layer = iRowCol.LayerCount) Then
                            col = col + 1
                            y(row, col) = CDbl(iRowCol.Cells(k, 1).Value)
                        End If
                    Next
                Next
                x1 = iRowCol.RowLabels
                x2 = iRowCol.LayerLabels
                GroupTitle = If(iRowCol.Title <> "", iRowCol.Title, iRowCol.ColumnLabels(1))
                XTitle = iRowCol.Subtitle
                YTitle = iRowCol.YLabel
                Select Case json.NoteContents
                    Case Enums._TableContents.Stats, Enums._TableContents.DataAndStats
                        Title = GroupTitle + Charting.StringTable2.GetText(512488) + XTitle + Charting.StringTable2.GetText(512488) + YTitle
                    Case Else
                        Title = XTitle + Charting.StringTable2.GetText(512488) + YTitle + If(json.ColumnSpacing > 0, Charting.StringTable2.GetText(49368) + GroupTitle + Charting.StringTable2.GetText(36886), "")
                End Select
            ElseIf iRowCol.RowCount > 1 Then
                xrows = rowsUsed
                ycols = 1
                x1 = New String(xrows) {}
                x2 = New String(ycols) {}
                y = New Double(xrows, 1) {}
                For row = 1 To xrows
                    y(row, 1) = CDbl(iRowCol.Cells(row, 1).Value)
                Next
                x1 = iRowCol.RowLabels
                x2(1) = Charting.StringTable2.GetText(318728)
                GroupTitle = If(iRowCol.Title <> "", iRowCol.Title, iRowCol.ColumnLabels(1))
                XTitle = iRowCol.Subtitle
                If json.NoteContents = Enums._TableContents.DataAndStats Then
                    Title = iRowCol.Title + Charting.StringTable2.GetText(512488) + XTitle
                Else
                    Title = GroupTitle + Charting.StringTable2.GetText(512488) + XTitle
                End If
            Else
                xrows = 1
                ycols = 1
                x1 = New String(xrows) {}
                x2 = New String(ycols) {}
                y = New Double(xrows, 1) {}
                For row = 1 To xrows
                    y(row, 1) = CDbl(iRowCol.Cells(row, 1).Value)
                Next
                If iRowCol.Subtitle = "" Then
                    x1 = iRowCol.ColumnLabels
                    XTitle = iRowCol.XLabel
                    GroupTitle = If(iRowCol.Title <> "", iRowCol.Title, iRowCol.ColumnLabels(1))
                Else
                    x1 = iRowCol.RowLabels
                    XTitle = iRowCol.Subtitle
                    GroupTitle = If(iRowCol.Title <> "", iRowCol.Title, iRowCol.ColumnLabels(1))
                End If
                x2(1) = Charting.StringTable2.GetText(318728)
                If json.NoteContents = Enums._TableContents.DataAndStats Then
                    Title = iRowCol.Title + Charting.StringTable2.GetText(512488) + XTitle
                Else
                    Title = GroupTitle + Charting.StringTable2.GetText(512488) + XTitle
                End If
            End If
        ElseIf iRowCol.LayerCount > 0 Then
            xrows = rowsUsed * layersUsed
            ycols = colsUsed
            x1 = New String(xrows) {}
            x2 = New String(ycols) {}
            y = New Double(xrows, ycols) {}
            k = 0
            outRow = 0
            ' k and outRow restart per column, because each column reads the same stacked rows.
            For col = 1 To ycols
                k = 0
                outRow = 0
                For row = 1 To rowsUsed
                    For layer = 1 To iRowCol.LayerCount
                        k = k + 1
                        If Not (dropLayer And layer = iRowCol.LayerCount) Then
                            outRow = outRow + 1
                            y(outRow, col) = CDbl(iRowCol.Cells(k, col).Value)
                        End If
                    Next
                Next
            Next
            k = 0
            For row = 1 To rowsUsed
                For layer = 1 To layersUsed
                    k = k + 1
                    x1(k) = iRowCol.RowLabels(row) + Charting.StringTable2.GetText(1741) + iRowCol.LayerLabels(layer)
                Next
            Next
            x2 = iRowCol.ColumnLabels
            XTitle = iRowCol.Subtitle + Charting.StringTable2.GetText(1741) + iRowCol.YLabel
            YTitle = iRowCol.XLabel
            If json.NoteContents = Enums._TableContents.NotSet Then
                GroupTitle = Charting.StringTable2.GetText(318728)
                Title = XTitle + Charting.StringTable2.GetText(512488) + YTitle
            Else
                GroupTitle = iRowCol.Title
                Title = GroupTitle + Charting.StringTable2.GetText(512488) + XTitle + Charting.StringTable2.GetText(512488) + YTitle
            End If
        ElseIf rowsUsed = 1 Then
            xrows = colsUsed
            ycols = 1
            x1 = New String(xrows) {}
            x2 = New String(ycols) {}
            y = New Double(xrows, 1) {}
            For col = 1 To xrows
                y(col, 1) = CDbl(iRowCol.Cells(1, col).Value)
            Next
            x1 = iRowCol.ColumnLabels
            x2(1) = Charting.StringTable2.GetText(318728)
            GroupTitle = If(iRowCol.Title <> "", iRowCol.Title, iRowCol.RowLabels(1))
            XTitle = iRowCol.XLabel
            If json.NoteContents = Enums._TableContents.DataAndStats Then
                Title = iRowCol.Title + Charting.StringTable2.GetText(512488) + XTitle
            Else
                Title = GroupTitle + Charting.StringTable2.GetText(512488) + XTitle
            End If
        Else
            xrows = rowsUsed
            ycols = colsUsed
            x1 = New String(xrows) {}
            x2 = New String(ycols) {}
            y = New Double(xrows, ycols) {}
            For row = 1 To xrows
                For col = 1 To ycols
                    y(row, col) = CDbl(iRowCol.Cells(row, col).Value)
                Next
            Next
            x1 = iRowCol.RowLabels
            x2 = iRowCol.ColumnLabels
            XTitle = iRowCol.Subtitle
            YTitle = iRowCol.XLabel
            If iRowCol.Title <> "" Then
                GroupTitle = iRowCol.Title
                Title = GroupTitle + Charting.StringTable2.GetText(512488) + XTitle + Charting.StringTable2.GetText(512488) + YTitle
            Else
                GroupTitle = Charting.StringTable2.GetText(318728)
                Title = XTitle + Charting.StringTable2.GetText(512488) + YTitle
            End If
        End If

        ' Writing the composed title back also changes the caller's table.
        If iRowCol.Title = "" Then
            iRowCol.Title = Title
        End If

        Charting.BarChartRenderer.InitTwoFactorData(xrows, ycols, y, x1, x2, XTitle, GroupTitle, YTitle, Title, PageLine, BoxPlot)

        ' titleflag picks settings records 86 and 87 instead of 84 and 85 for the plot; the
        ' category count passed is xrows * ycols.
        If titleflag Then
            Charting.BarChartRenderer.ConfigurePlotAndShowDialog(Enums._FormType.HtmlRTF, Charting.BarChartRenderer.PlotKind.BoxPlot, xrows * ycols, BoxPlot, PlotCount, lsTextArray, varTable(86).Values(0), CInt(varTable(87).Values(0)), panel, FactNotOnControl)
        Else
            Charting.BarChartRenderer.ConfigurePlotAndShowDialog(Enums._FormType.HtmlRTF, Charting.BarChartRenderer.PlotKind.BoxPlot, xrows * ycols, BoxPlot, PlotCount, lsTextArray, varTable(84).Values(0), CInt(varTable(85).Values(0)), panel, FactNotOnControl)
        End If

    End Sub

    ''' <summary>
    ''' ColumnSpacing 0 route. It works on a Clone of the options so the caller's layout stays as
    ''' printed. NotSet rewrites the layout to split by Stats and plots each split table with more
    ''' than one row or column; Stats plots the given table directly; Data makes no plots.
    ''' </summary>
    Private Sub CheckByGroups(ByRef SubTitle As String, ByRef ByVariable As Charting.ResultTypes.TableData, ByRef iRowCol As Charting.ResultTypes.TableData, ByRef options As Charting.ResultTypes.ReportOptions)
        Dim json As Charting.ResultTypes.ReportOptions = CType(options.Clone, Charting.ResultTypes.ReportOptions)
        Dim s As Charting.ResultTypes.TableCollection
        Dim spno As Integer

        Select Case json.NoteContents
            Case Enums._TableContents.NotSet

                SubTitle = Charting.StringTable2.GetText(891139)
                json.TitleLocation = Enums._ItemLoc.Table
                json.NoteContents = Enums._TableContents.Stats
                ' Only the first of title, label or value that holds Stats is cleared, since that
                ' dimension becomes the split.
                If json.TitleContents = Enums._TableContents.Stats Then
                    json.TitleContents = Enums._TableContents.NotSet
                ElseIf json.LabelContents = Enums._TableContents.Stats Then
                    json.LabelContents = Enums._TableContents.NotSet
                ElseIf json.ValueContents = Enums._TableContents.Stats Then
                    json.ValueContents = Enums._TableContents.NotSet
                End If

                ' If the title is now empty, the value contents move into the title and a label on
                ' sub-rows moves to rows, so the split tables stay two-dimensional.
                If json.TitleContents = Enums._TableContents.NotSet Then
                    If json.ValueContents <> Enums._TableContents.NotSet Then
                        json.TitleContents = json.ValueContents

                        If json.LabelLocation = Enums._ItemLoc.SubRow Then
                            json.LabelLocation = Enums._ItemLoc.Row
                        End If
                        json.ValueContents = Enums._TableContents.NotSet
                    End If
                End If

                s = SplitTables(ByVariable, json)
                For spno = 1 To s.Count
                    ' Tables of a single cell are not plotted.
                    If s.Tables(spno).RowCount > 1 Or s.Tables(spno).ColumnCount > 1 Then
                        BoxPlotsRow(s.Tables(spno), json, False)
                    End If
                Next

            Case Enums._TableContents.Data

            Case Enums._TableContents.Stats
                ' The subtitle closes with the same no-doubling rule as FlagDuplicatesInBoxPlot.
                SubTitle = Charting.StringTable2.GetText(808854) + iRowCol.Title + If(Right(iRowCol.Title, 1) <> Charting.StringTable2.GetText(413402), Charting.StringTable2.GetText(413402), "")

                BoxPlotsRow(iRowCol, json, False)
        End Select

    End Sub

    ''' <summary>
    ''' ColumnSpacing 1 route, on a clone of the options. It splits with SplitTablesByGroup: NotSet
    ''' plots every split table, Data plots only the slice for printed table d out of g, and Stats
    ''' and DataAndStats plot the given table.
    ''' </summary>
    Private Sub BoxPlotsByGroups(ByVal d As Integer, ByVal g As Integer, ByRef SubTitle As String, ByRef ByVariable As Charting.ResultTypes.TableData, ByRef iRowCol As Charting.ResultTypes.TableData, ByRef options As Charting.ResultTypes.ReportOptions)
        Dim json As Charting.ResultTypes.ReportOptions = CType(options.Clone, Charting.ResultTypes.ReportOptions)
        Dim s As Charting.ResultTypes.TableCollection
        Dim spno, ByLev, d1, d2 As Integer

        Select Case json.NoteContents
            Case Enums._TableContents.NotSet
                SubTitle = Charting.StringTable2.GetText(891139)
                json.TitleLocation = Enums._ItemLoc.Table
                json.NoteContents = Enums._TableContents.Stats
                If json.TitleContents = Enums._TableContents.Stats Then
                    json.TitleContents = Enums._TableContents.NotSet
                ElseIf json.LabelContents = Enums._TableContents.Stats Then
                    json.LabelContents = Enums._TableContents.NotSet
                ElseIf json.ValueContents = Enums._TableContents.Stats Then
                    json.ValueContents = Enums._TableContents.NotSet
                End If

                If json.TitleContents = Enums._TableContents.NotSet Then
                    If json.ValueContents <> Enums._TableContents.NotSet Then
                        json.TitleContents = json.ValueContents

                        ' Only the first sub-row placement found, in label, value, note order,
                        ' moves to rows.
                        If json.LabelLocation = Enums._ItemLoc.SubRow Then
                            json.LabelLocation = Enums._ItemLoc.Row
                        ElseIf json.ValueLocation = Enums._ItemLoc.SubRow Then
                            json.ValueLocation = Enums._ItemLoc.Row
                        ElseIf json.NoteLocation = Enums._ItemLoc.SubRow Then
                            json.NoteLocation = Enums._ItemLoc.Row
                        End If
                        json.ValueContents = Enums._TableContents.NotSet
                    End If
                End If
                s = SplitTablesByGroup(ByVariable, json)
                For spno = 1 To s.Count
                    BoxPlotsRow(s.Tables(spno), json, False)
                Next

            ' Data becomes DataAndStats, so each column and layer gets its own table, and the
            ' dimension holding Stats is cleared.
            Case Enums._TableContents.Data
                SubTitle = Charting.StringTable2.GetText(891186) + iRowCol.Title
                json.TitleLocation = Enums._ItemLoc.Table
                json.NoteContents = Enums._TableContents.DataAndStats
                If json.TitleContents = Enums._TableContents.Stats Then
                    json.TitleContents = Enums._TableContents.NotSet
                ElseIf json.LabelContents = Enums._TableContents.Stats Then
                    json.LabelContents = Enums._TableContents.NotSet
                ElseIf json.ValueContents = Enums._TableContents.Stats Then
                    json.ValueContents = Enums._TableContents.NotSet
                End If

                s = SplitTablesByGroup(ByVariable, json)
                ' Each printed table owns s.Count / g split tables, and table d takes tables (d -
                ' 1) * ByLev + 1 to d * ByLev. With 6 tables and g = 3, d = 2 plots tables 3 and
                ' 4. CType rounds a fractional quotient to an integer.
                ByLev = CType(s.Count / g, Integer)
                d1 = ((d - 1) * ByLev + 1)
                d2 = d * ByLev
                For spno = d1 To d2
                    BoxPlotsRow(s.Tables(spno), json, False)
                Next

            Case Enums._TableContents.Stats
                SubTitle = Charting.StringTable2.GetText(808854) + iRowCol.Title + If(Right(iRowCol.Title, 1) <> Charting.StringTable2.GetText(413402), Charting.StringTable2.GetText(413402), "")
                BoxPlotsRow(iRowCol, json, False)

            Case Enums._TableContents.DataAndStats
                SubTitle = Charting.StringTable2.GetText(808854) + iRowCol.Title
                BoxPlotsRow(iRowCol, json, False)
        End Select

    End Sub

    ''' <summary>
    ''' ColumnSpacing 2 route, on a clone of the options. Data splits by layer with
    ''' SplitTablesByLayer; Stats turns each layer of the given table into its own table and plots
    ''' it without layers; DataAndStats plots the given table; NotSet makes no plots.
    ''' </summary>
    Private Sub BoxPlotsByVariables(ByVal d As Integer, ByVal g As Integer, ByRef SubTitle As String, ByRef ByVariable As Charting.ResultTypes.TableData, ByRef iRowCol As Charting.ResultTypes.TableData, ByRef options As Charting.ResultTypes.ReportOptions)
        Dim json As Charting.ResultTypes.ReportOptions = CType(options.Clone, Charting.ResultTypes.ReportOptions)
        Dim s As Charting.ResultTypes.TableCollection
        Dim spno As Integer
        Dim NamArray() As Charting.ResultTypes.TableData

        Select Case json.NoteContents
            Case Enums._TableContents.Data
                SubTitle = Charting.StringTable2.GetText(891186) + iRowCol.Title
                json.TitleLocation = Enums._ItemLoc.Table
                json.NoteContents = Enums._TableContents.DataAndStats
                If json.TitleContents = Enums._TableContents.Stats Then
                    json.TitleContents = Enums._TableContents.NotSet
                ElseIf json.LabelContents = Enums._TableContents.Stats Then
                    json.LabelContents = Enums._TableContents.NotSet
                ElseIf json.ValueContents = Enums._TableContents.Stats Then
                    json.ValueContents = Enums._TableContents.NotSet
                End If

                If json.TitleContents = Enums._TableContents.NotSet Then
                    If json.ValueContents <> Enums._TableContents.NotSet Then
                        json.TitleContents = json.ValueContents

                        If json.LabelLocation = Enums._ItemLoc.SubRow Then
                            json.LabelLocation = Enums._ItemLoc.Row
                        ElseIf json.ValueLocation = Enums._ItemLoc.SubRow Then
                            json.ValueLocation = Enums._ItemLoc.Row
                        ElseIf json.NoteLocation = Enums._ItemLoc.SubRow Then
                            json.NoteLocation = Enums._ItemLoc.Row
                        End If

                        json.ValueContents = Enums._TableContents.NotSet
                    End If
                End If
                s = SplitTablesByLayer(ByVariable, json)
                For spno = 1 To s.Count
                    BoxPlotsRow(s.Tables(spno), json, False)
                Next

            Case Enums._TableContents.Stats
                SubTitle = Charting.StringTable2.GetText(891243) + iRowCol.Title + If(Right(iRowCol.Title, 1) <> Charting.StringTable2.GetText(413402), Charting.StringTable2.GetText(413402), "")

                ' A one-element array, indexed from 1, feeds ComputeBoxPlotStuctureSizes, which
                ' replaces it with one table per layer and sets g to that count; g is ByVal, so
                ' the caller's value is unchanged.
                NamArray = New Charting.ResultTypes.TableData(1) {}
                NamArray(1) = CType(iRowCol.Clone, Charting.ResultTypes.TableData)
                ComputeBoxPlotStuctureSizes(1, NamArray, g, NamArray)
                json.ValueContents = Enums._TableContents.NotSet
                ' The original options are tested because json.ValueContents was just cleared; the
                ' last layer is skipped under the same rule BoxPlotsRow uses.
                If vnY = 1 AndAlso KeepGroupTotals = 0 AndAlso (options.ValueContents = Enums._TableContents.Group1 Or options.ValueContents = Enums._TableContents.Group2) Then
                    g = g - 1
                End If
                For spno = 1 To g
                    ' LayerCount 0 makes BoxPlotsRow take its layerless branches.
                    NamArray(spno).LayerCount = 0
                    NamArray(spno).Title = iRowCol.Title + Charting.StringTable2.GetText(819999) + iRowCol.YLabel + Charting.StringTable2.GetText(519221) + NamArray(spno).Title
                    BoxPlotsRow(NamArray(spno), json, False)
                Next

            Case Enums._TableContents.DataAndStats
                SubTitle = Charting.StringTable2.GetText(808854) + iRowCol.Title
                BoxPlotsRow(iRowCol, json, False)

        End Select
    End Sub

    ''' <summary>
    ''' Scans the data rows the condition check accepts and records the smallest and largest
    ''' non-missing value into each factor's ValueSelect, for factors firstFactor + 1 to firstFactor
    ''' + nVars. Arrays are indexed from 1.
    ''' </summary>
    Private Sub ComputeFactorRanges(ByRef nVars As Integer, ByRef firstFactor As Integer, ByRef factors() As Charting.StatisticalTypes.FactorType, ByRef frm As PanelFrm)
        Dim j, rowCount, row As Integer
        Dim maximum() As Double
        Dim minimum(nVars) As Double
        maximum = New Double(nVars) {}
        Dim varNos() As Integer
        Dim cell As Charting.ValueModule.ValueType
        Dim value As Object
        For j = 1 To nVars
            ' The minimum starts at +1.7E+308 and the maximum at -1.7E+308, so the first value
            ' seen replaces both; a factor with no value keeps them, leaving its minimum above its
            ' maximum.
            minimum(j) = Math.Abs(-1.7E+308)
            maximum(j) = -1.7E+308
        Next
        rowCount = Charting.ExportHelpers.GetLastDataRow()
        varNos = New Integer(nVars) {}
        For j = 1 To nVars
            ' Variable numbers are read once, before the row scan.
            varNos(j) = factors(firstFactor + j).Var.VarNo
        Next
        For row = 1 To rowCount
            If row Mod 1000 = 0 Then
                Charting.AppHelpers.Tick()
                Charting.RichTextHelper.AppendNote(frm.RichTextBox_Notes, Charting.StringTable2.GetText(268331) + CStr(row))
            End If
            ' Rows that TryAdvance rejects are skipped.
            If Charting.ConditionChecker.TryAdvance(row) Then
                cell.Row = row
                For j = 1 To nVars
                    cell.VarNo = varNos(j)
                    value = Charting.ExportHelpers.GetRowValue(cell)
                    ' The missing flag is read from cell after the value fetch; the value is
                    ' compared as an Object and converted only when stored.
                    If Not cell.IsMissing Then
                        If value < minimum(j) Then
                            minimum(j) = CDbl(value)
                        End If
                        If value > maximum(j) Then
                            maximum(j) = CDbl(value)
                        End If
                    End If
                Next
            End If
        Next
        For j = 1 To nVars
            factors(firstFactor + j).Var.ValueSelect.minimum = minimum(j)
            factors(firstFactor + j).Var.ValueSelect.maximum = maximum(j)
        Next
    End Sub


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold:
    ''' the table layout the panel's cells choose (as the panel's display reads it), the ranges of
    ''' the variables, then one table of statistics by variables, with its plots, per variable
    ''' group of the data rows (vargrp).
    ''' </summary>
    Friend Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' varTable and panel are set first, because the steps below read them from these fields.
        varTable = Records
        panel = Frm
        Dim options As Charting.ResultTypes.ReportOptions
        Charting.TableLayout.ResolveTableContents(CType(ProcIdNum, Enums.ParamKind), varTable, options)
        ' The variables of the table's columns, from the box (record 75) whose count the layout's
        ' display reads above.
        Charting.ExportHelpers.InitFactors(varTable(75).Values(0), 0, 0, nFactors, spfctr)
        ' Ranges are computed for all nFactors factors from index 1 before any table is built.
        ComputeFactorRanges(nFactors, 0, spfctr, panel)
        ' Groups run from 1 to the largest number in vargrp; a number that no row carries gives a
        ' table whose statistics are not computed.
        For group As Integer = 1 To vargrp.Max()
            BoxPlotOneFactor(group, options)
        Next
    End Sub
End Class
End Namespace

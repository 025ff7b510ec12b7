' Builds one table of statistics for each group of data rows. When plotting is on, it also turns
' each table's columns into bar charts that are written out as report sections. Run reads the
' column factors from the first field record and sets the rulers. Then, for each group, it calls
' FillGroupTable, which gathers that group's rows into SelectedRecords and fills one column of
' cells per factor, and then PlotTables. PlotTables resets NumSections and lets BuildPlots split
' the table through SplitColumns and hand each piece to PlotTable. It writes the sections only if
' NumSections ends above zero. All the methods share state through the class fields, so Run must
' set FieldTable and PanelForm before any other step.
Option Strict Off
Option Explicit On

Imports Charting

Namespace BRAVATRO
    Public NotInheritable Class DescTablesToDatabase

#Region " Module-Level Variable Declarations "
        ''' <summary>
        ''' Only element 1 is read here: its VariableNames supplies the column labels and its Freq
        ''' goes to the statistics call.
        ''' </summary>
        Private BreakParms As PlotData.BreakParmType()
        Private Factors1 As StatisticalTypes.FactorType()
        Private MeanValues As Double()
        Private CellMatrix As Object(,)
        Private NumRowsNow As Integer
        ''' <summary>
        ''' Group number of each data row, read for rows FirstRow to LastRow; FillGroupTable keeps
        ''' only the rows whose entry equals the group it was asked for.
        ''' </summary>
        Private RowGroups As Integer()
        Private CellCodes As Object(,)
        Private NumBreaks As Integer
        Private Factors2 As StatisticalTypes.FactorType()
        Private GroupCounts As Integer(,)
        Private StatMatrix As Object(,)
        ''' <summary>
        ''' 1-based list of the rows gathered for one group; it is rebuilt from scratch for every
        ''' group.
        ''' </summary>
        Private SelectedRecords As PlotData.SelectedRecord()
        Private NumMeans As Integer
        Private GroupCodes As StatisticalTypes.FactorType()
        Private NumGroups As Integer
        Private HaveTColumn As Integer
        Private Factors3 As StatisticalTypes.FactorType()
        Private AnovaMode As Integer
        Private NumVarRows As Integer
        Private NumBFactors As Integer
        Private StatFormats As String()
        Private NumFTypes As Integer
        Private ErrorMessage As String
        Private RowItems As Object()
        Private PanelForm As PanelFrm
        Private AxisLabelText As String
        Private Section2 As PlotData.HeType
        Private GroupFactors As StatisticalTypes.FactorType()
        Private ColumnItems As Object()
        ''' <summary>
        ''' Carries the response-row order, the IncludeStats flags, the gathered row count and the
        ''' computed cells between FillGroupTable and the statistics helpers.
        ''' </summary>
        Private DataPanel As ResultTypes.PanelData
        Private MatPrint As MatrixPrinter.MatPrintType
        Private MatPrintExtra As MatrixPrinter.MatPrintExtraType
        Private NumColumns As Integer
        Private NumStats As Integer
        Private NumGroupFactors As Integer
        Private NumLevels As Integer
        Private ExtraItems As Object()
        ''' <summary>
        ''' Count of plot sections for the current table; PlotTables sets it to 0, the chart
        ''' renderer receives it with each chart, and PlotTables then tests it before writing.
        ''' </summary>
        Private NumSections As Integer
        Private CurrentRow As Integer
        Private MaxRecords As Integer
        Private NumResponseRows As Integer
        ''' <summary>
        ''' The records handed to Run, held as the same array the caller passed; record 1 supplies
        ''' the factors and records 84 to 87 and 118 supply chart settings.
        ''' </summary>
        Private FieldTable As PlotData.VariableInfo()
        Private NumExtraGroups As Integer
        Private CurrentColumn As Integer
        Private NameOption As Integer
        Private FirstRow As Integer
        Private LastRow As Integer
        Private MessageTable As String()
        Private RulerStops As PlotData.RulerType()
        Private MessageCount As Integer
        Private SectionList As PlotData.SectionListType()
        Private ShowPlotDialog As Boolean
        Private StartColumn As Integer
        Private NumTableRows As Integer
        Private VariableNames As String()
        Private VariableNicknames As String()
        Private NumNotes As Integer
        Private LabelOption As Integer
        Private Config As CrossTabModule.ConfigSettings
        Private PlotFiles As String()
        Private ResultObject As Object
        Private SubtitleText As String
        Private TitleText As String
        ''' <summary>
        ''' Zero makes PlotTables return at once, so no charts are built.
        ''' </summary>
        Private ShowPlots As Integer
        Private PlotCount As Integer
        Private AnovaData As MatrixModels.DataSet
        Private NoteLines As String()
        Private VarInfo As ImportSettings.VarInfoType
        ''' <summary>
        ''' Parallel to the row labels filled for the most recent group; each call to FillGroupTable
        ''' overwrites it.
        ''' </summary>
        Private RowVariableNames As String()
        Private RowNicknames As String()
        Private TableCount As Integer
        Private GroupTableOptions As ResultTypes.ReportOptions
        ''' <summary>
        ''' Indexed by group from 1; ReDim to NumGroups gives NumGroups + 1 slots, and slot 0 is
        ''' never filled.
        ''' </summary>
        Private ColumnTables As ResultTypes.TableData()
        Private TableSet As ResultTypes.TableCollection
        Private NumGroupsX As Integer
#End Region

        ''' <summary>
        ''' Fills table for the rows of group groupIndex: each row holds a flagged response row, and
        ''' column n holds the statistics for group factor n. Labels are written even when no data
        ''' row belongs to the group; the cells are then left as Allocate made them.
        ''' </summary>
        Private Sub FillGroupTable(ByVal groupIndex As Integer, _
                                   ByRef table As ResultTypes.TableData)

            Dim row As Integer = 0
            Dim count As Integer = 0
            Dim n1 As Integer, m As Integer, n As Integer, o As Integer


            table.Allocate(DataPanel.GroupCount, NumGroupFactors, 0)
            table.Title = ""
            table.Subtitle = StringTable2.GetText(402948)
            table.XLabel = StringTable2.GetText(403011)

            ' Sized to GroupCount + 1 with slot 0 unused; only slots 1 to count receive names.
            ReDim RowVariableNames(DataPanel.GroupCount)
            ReDim RowNicknames(DataPanel.GroupCount)

            count = 0
            For n1 = 1 To NumResponseRows
                row = DataPanel.GroupOrder(n1)
                ' Only response rows with a negative IncludeStats entry become table rows. count
                ' numbers them from 1, so fewer rows than DataPanel.GroupCount may be filled.
                If DataPanel.IncludeStats(row) < 0 Then
                    count += 1
                    ' A LabelOption of 0 picks full variable names; any other value picks
                    ' nicknames. Both lists are still saved in step.
                    If LabelOption = 0 Then
                        'could be Leveled Names or Var Names here
                        table.RowLabels(count) = VariableNames(row)
                    Else
                        table.RowLabels(count) = VariableNicknames(row)
                    End If
                    RowVariableNames(count) = VariableNames(row)
                    RowNicknames(count) = VariableNicknames(row)
                End If
            Next n1

            'save gFactors codes, ids and short names
            count = 0
            ' count rises with m, so column m always carries the display name of factor m.
            For m = 1 To NumGroupFactors
                count += 1
                table.ColumnLabels(count) = StorageHelper.GetVariableDisplayName(GroupFactors(m), BreakParms(1).VariableNames, NameOption)
            Next

            ' With a GroupCount of zero no records are gathered and the table keeps only its
            ' labels.
            If DataPanel.GroupCount > 0 Then
                ' A fresh array for each group stops the previous group's records from carrying
                ' over; a group may hold at most MaxRecords rows, since each match takes the next
                ' slot.
                ReDim SelectedRecords(MaxRecords)
                Call RecordHelper.InitRecords(MaxRecords, SelectedRecords)

                DataPanel.NumRows = 0

                For row = FirstRow To LastRow
                    ' Every row index that is a multiple of 1000 (1000, 2000, …) ticks the
                    ' application and appends a progress note ending in that row number.
                    If row Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        With PanelForm
                            Call RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(268331) + CStr(row))
                        End With
                    End If

                    ' Only rows whose group is groupIndex are gathered. SelectedRecords is
                    ' 1-based, and NumRows is both the count and the last filled slot.
                    If RowGroups(row) = groupIndex Then
                        DataPanel.NumRows += 1
                        SelectedRecords(DataPanel.NumRows).obsIndex = row
                        SelectedRecords(DataPanel.NumRows).Values(0) = 1
                    End If
                Next
                If DataPanel.NumRows > 0 Then
                    DataPanel.NumGroups = 0
                    For n = 1 To NumGroupFactors
                        ' These are set before each ComputeStatistics call, so every factor's call
                        ' sees IncludeAll 1 and BreakValue 0.
                        DataPanel.IncludeAll = 1
                        DataPanel.BreakValue = 0
                        ' Each factor is computed over the same SelectedRecords. The results are
                        ' read back from DataPanel.Cell and formatted with the StatFormats entry
                        ' of each response row.
                        Call TableLayout.ComputeStatistics(SelectedRecords, GroupFactors(n), BreakParms(1).Freq, DataPanel, PanelForm)
                        count = 0
                        ' Rows are walked in the same order and with the same IncludeStats test as the
                        ' labels above, so count lines each value up with its row label. count
                        ' restarts for every factor column.
                        For o = 1 To NumResponseRows
                            row = DataPanel.GroupOrder(o)
                            If DataPanel.IncludeStats(row) < 0 Then
                                count += 1
                                ' GetStatisticValue is indexed by the response row, not by the
                                ' table row; count maps one to the other.
                                table.Cells(count, n) = _
                                    TableLayout.GetStatisticValue(row, DataPanel.Cell, StatFormats(row))
                            End If
                        Next o

                    Next n
                End If  'found data in row 

            End If

        End Sub

        ''' <summary>
        ''' Turns each column of source into its own one-column table with the same rows, row labels
        ''' and subtitle. For example, a 4-row, 3-column source yields 3 tables of 4 × 1, and table
        ''' c2 holds column c2's cells.
        ''' </summary>
        Private Function SplitColumns(ByVal source As ResultTypes.TableData, _
                                      ByVal options As ResultTypes.ReportOptions) As ResultTypes.TableCollection

            Dim result As ResultTypes.TableCollection
            Dim c2 As Integer
            Dim k4 As Integer


            result.Allocate(source.ColumnCount)


            For c2 = 1 To result.Count
                With result.Tables(c2)
                    ' With an empty source title the new title is just the column label; otherwise
                    ' the column label, the separator text and the source title are joined.
                    .Title = source.ColumnLabels(c2) + _
                             If(source.Title = "", "", StringTable2.GetText(268544) + source.Title)
                    result.Tables(c2).RowCount = source.RowCount
                    result.Tables(c2).Subtitle = source.Subtitle
                    .RowLabels = CType(source.RowLabels.Clone, String())
                    result.Tables(c2).ColumnCount = 1
                    ' New String(1) gives indices 0 and 1; only index 1 is used, as the single
                    ' column label.
                    result.Tables(c2).ColumnLabels = New String(1) {}
                    result.Tables(c2).XLabel = ""

                    ' With ValueContents NotSet, only a TitleContents of Data gives the column
                    ' label, and any other TitleContents leaves ColumnLabels(1) as Nothing. Any
                    ' other ValueContents gets the fixed string.
                    If options.ValueContents = Enums._TableContents.NotSet Then
                        Select Case options.TitleContents
                            Case Enums._TableContents.Data
                                result.Tables(c2).ColumnLabels(1) = source.ColumnLabels(c2)
                        End Select
                    Else
                        result.Tables(c2).ColumnLabels(1) = StringTable2.GetText(318728)
                    End If

                    ' The cell array is sized RowCount by 1, so the 1-based indices line up with
                    ' the source rows.
                    result.Tables(c2).Cells = New ResultTypes.Cell2(source.RowCount, 1) {}
                    For k4 = 1 To source.RowCount
                        result.Tables(c2).Cells(k4, 1) = CType(source.Cells(k4, c2).Clone, ResultTypes.Cell2)
                    Next
                End With
            Next c2

            Return result
        End Function

        ''' <summary>
        ''' Builds and writes the plot sections for one table. The heading comes from the section
        ''' title that BuildPlots fills in through its ByRef argument.
        ''' </summary>
        Private Sub PlotTables(ByVal rowIndex As Integer, ByVal columnIndex As Integer, _
                               ByRef table As ResultTypes.TableData, ByRef columnTable As ResultTypes.TableData, _
                               ByRef options As ResultTypes.ReportOptions)

            Dim sectionTitle As String

            If ShowPlots = 0 Then Exit Sub
            sectionTitle = ""

            ' Resetting here makes the count cover only this table's charts; PlotTable passes
            ' NumSections on to the renderer.
            NumSections = 0
            BuildPlots(sectionTitle, table, columnTable, options)
            If NumSections > 0 Then
                Section2.FirstSectionTitle = 1
                ' A single section gets PictureSizeFlag 12, and several sections get 0.
                If NumSections = 1 Then
                    Section2.PictureSizeFlag = 12
                Else
                    Section2.PictureSizeFlag = 0
                End If
                Call ReportPrinter.WriteSections(NumSections, sectionTitle, Section2.PageTitle.Line2b, 32, 33, 1, _
                             PlotFiles, MessageCount, MessageTable, RulerStops, SectionList, Section2)
            End If

        End Sub

        ''' <summary>
        ''' Flattens table into a grid of values with row and column names, picks a title, subtitle,
        ''' axis label and heading by the table's shape and options, and charts outRows × outCols
        ''' values. The shapes are handled in turn. One column with layers gives rows × layers. One
        ''' column with several rows gives rows × 1. A single cell gives 1 × 1. Several columns with
        ''' layers give rows·layers × columns. One row gives columns × 1. Any other table gives rows
        ''' × columns.
        ''' </summary>
        Private Sub PlotTable(ByRef table As ResultTypes.TableData, _
                              ByRef options As ResultTypes.ReportOptions, Optional ByVal alternateForm As Boolean = False)

            Dim boxPlot As BoxPlotModule.BoxPlotInStructure
            Dim skipLastLayer As Boolean
            Dim rowNames As String(), colNames As String()
            Dim numCols As Integer, outRows As Integer, outCols As Integer
            Dim numRows As Integer = table.RowCount 'how many (horizontal) Grouping columns
            numCols = table.ColumnCount
            Dim numLayers As Integer = table.LayerCount
            Dim skipLastCol As Boolean, skipLastRow As Boolean

            ' In AnovaMode 1 with no extra groups, a Group1 or Group2 setting in the title, label
            ' or value contents drops the last row, column or layer from the chart, reducing the
            ' matching count by one.
            If AnovaMode = 1 Then
                If NumExtraGroups = 0 Then
                    If options.TitleContents = Enums._TableContents.Group1 _
                                Or options.TitleContents = Enums._TableContents.Group2 Then
                        numRows = numRows - 1
                        skipLastRow = True
                    End If
                    If options.LabelContents = Enums._TableContents.Group1 _
                                Or options.LabelContents = Enums._TableContents.Group2 Then
                        numCols = numCols - 1
                        skipLastCol = True
                    End If
                    If options.ValueContents = Enums._TableContents.Group1 _
                                Or options.ValueContents = Enums._TableContents.Group2 Then
                        numLayers = numLayers - 1
                        skipLastLayer = True
                    End If
                End If

            End If

            rowNames = New String(0) {}
            colNames = New String(0) {}
            Dim pageSubtitle As String, heading As String
            Dim values(0, 0) As Double
            ' These string-table defaults hold only until one of the shape branches below replaces
            ' them.
            heading = StringTable2.GetText(891065)
            ' The page subtitle is used only when record 118 holds 1; otherwise it is empty.
            pageSubtitle = If(FieldTable(118).Values(0) = 1, Section2.PageTitle.Line2b, "")
            TitleText = StringTable2.GetText(891086)
            SubtitleText = StringTable2.GetText(891101)
            AxisLabelText = StringTable2.GetText(891116)

            Dim cellIndex As Integer, valueIndex As Integer
            Dim row As Integer, go2 As Integer, col As Integer

            If table.ColumnCount = 1 Then
                'just 1 ftype
                If table.LayerCount > 0 Then
                    outRows = numRows
                    outCols = numLayers
                    ReDim rowNames(outRows)
                    ReDim colNames(outCols)

                    ReDim values(outRows, outCols)
                    cellIndex = 0
                    valueIndex = 0
                    ' Cells sit in column 1 row by row, with the layers inside each row, and
                    ' cellIndex is never reset. For example, 2 rows and 3 layers use cells 1 to 6.
                    ' With the last layer skipped, outCols is 2, row 1 takes cells 1 and 2, and
                    ' row 2 takes cells 4 and 5. A dropped last row is simply never reached.
                    For row = 1 To outRows
                        valueIndex = 0
                        For go2 = 1 To table.LayerCount
                            cellIndex += 1
                            If Not (skipLastLayer And go2 = table.LayerCount) Then
                                valueIndex += 1
                                values(row, valueIndex) = CDbl(table.Cells(cellIndex, 1).Value)
                            End If
                        Next
                    Next row
                    rowNames = table.RowLabels
                    colNames = table.LayerLabels
                    TitleText = If(table.Title <> "", table.Title, table.ColumnLabels(1))
                    SubtitleText = table.Subtitle
                    AxisLabelText = table.YLabel
                    ' Stats and DataAndStats join the title, subtitle and axis label. Other
                    ' settings use the subtitle and axis label, and add the title between further
                    ' strings only when ColumnSpacing is above zero.
                    Select Case options.NoteContents
                        Case Enums._TableContents.Stats, Enums._TableContents.DataAndStats
                            heading = TitleText + StringTable2.GetText(512488) + SubtitleText + StringTable2.GetText(512488) + AxisLabelText
                        Case Else

                            heading = SubtitleText + StringTable2.GetText(512488) + AxisLabelText

                            If options.ColumnSpacing > 0 Then
                                'have g columns
                                heading += StringTable2.GetText(49368) + TitleText + StringTable2.GetText(36886)

                            End If


                    End Select

                ElseIf table.RowCount > 1 Then
                    outRows = numRows
                    outCols = 1
                    ReDim rowNames(outRows)
                    ReDim colNames(outCols)
                    '2 col table

                    ReDim values(outRows, 1)
                    For row = 1 To outRows
                        values(row, 1) = CDbl(table.Cells(row, 1).Value)
                    Next
                    rowNames = table.RowLabels
                    colNames(1) = StringTable2.GetText(318728)
                    TitleText = If(table.Title <> "", table.Title, table.ColumnLabels(1))
                    SubtitleText = table.Subtitle

                    ' DataAndStats uses table.Title as it stands, which may be empty. Other
                    ' settings use TitleText, which falls back to the first column label.
                    If options.NoteContents = Enums._TableContents.DataAndStats Then
                        heading = table.Title + StringTable2.GetText(512488) + SubtitleText
                    Else
                        heading = TitleText + StringTable2.GetText(512488) + SubtitleText
                    End If

                Else
                    outRows = 1
                    outCols = 1
                    ReDim rowNames(outRows)
                    ReDim colNames(outCols)

                    ReDim values(outRows, 1)
                    For row = 1 To outRows
                        values(row, 1) = CDbl(table.Cells(row, 1).Value)
                    Next row

                    ' An empty subtitle makes the single value take its row name from the column
                    ' labels and its subtitle from XLabel.
                    If table.Subtitle = "" Then
                        'stats
                        rowNames = table.ColumnLabels
                        SubtitleText = table.XLabel

                        TitleText = If(table.Title <> "", table.Title, table.ColumnLabels(1))

                    Else
                        rowNames = table.RowLabels
                        SubtitleText = table.Subtitle
                        TitleText = If(table.Title <> "", table.Title, table.ColumnLabels(1))

                    End If

                    colNames(1) = StringTable2.GetText(318728)
                    If options.NoteContents = Enums._TableContents.DataAndStats Then
                        heading = table.Title + StringTable2.GetText(512488) + SubtitleText
                    Else
                        heading = TitleText + StringTable2.GetText(512488) + SubtitleText
                    End If

                End If

            Else
                If table.LayerCount > 0 Then
                    ' For example, 2 rows, 3 layers and 4 columns give a 6 × 4 grid. The row names
                    ' run row 1 with layers 1 to 3, then row 2 with layers 1 to 3, each being the
                    ' row label plus the layer label. Both indexes restart for each column.
                    outRows = numRows * numLayers
                    outCols = numCols
                    ReDim rowNames(outRows)
                    ReDim colNames(outCols)

                    ReDim values(outRows, outCols)
                    cellIndex = 0
                    valueIndex = 0
                    For col = 1 To outCols
                        cellIndex = 0
                        valueIndex = 0
                        For row = 1 To numRows
                            For go2 = 1 To table.LayerCount
                                cellIndex += 1
                                If Not (skipLastLayer And go2 = table.LayerCount) Then
                                    valueIndex += 1
                                    values(valueIndex, col) = CDbl(table.Cells(cellIndex, col).Value)
                                End If
                            Next
                        Next row
                    Next
                    cellIndex = 0
                    For row = 1 To numRows
                        For go2 = 1 To numLayers
                            cellIndex += 1
                            rowNames(cellIndex) = table.RowLabels(row) + StringTable2.GetText(1741) + _
                                table.LayerLabels(go2)
                        Next
                    Next row
                    colNames = table.ColumnLabels

                    SubtitleText = table.Subtitle + StringTable2.GetText(1741) + table.YLabel
                    AxisLabelText = table.XLabel
                    'Notes, Stats, Data: maybe also dataandstats, but no g3 or g4
                    If options.NoteContents = Enums._TableContents.NotSet Then
                        TitleText = StringTable2.GetText(318728)
                        heading = SubtitleText + StringTable2.GetText(512488) + AxisLabelText

                    Else

                        TitleText = table.Title

                        heading = TitleText + StringTable2.GetText(512488) + _
                                SubtitleText + StringTable2.GetText(512488) + AxisLabelText

                    End If


                Else

                    ' A single row is transposed: the chart row for column k reads Cells(1, k), so
                    ' a 1 × 3 table charts as 3 × 1.
                    If numRows = 1 Then
                        outRows = numCols
                        outCols = 1
                        ReDim rowNames(outRows)
                        ReDim colNames(outCols)

                        ReDim values(outRows, 1)

                        For row = 1 To outRows
                            values(row, 1) = CDbl(table.Cells(1, row).Value)
                        Next row
                        rowNames = table.ColumnLabels
                        colNames(1) = StringTable2.GetText(318728)
                        TitleText = If(table.Title <> "", table.Title, table.RowLabels(1))
                        SubtitleText = table.XLabel

                        If options.NoteContents = Enums._TableContents.DataAndStats Then
                            heading = table.Title + StringTable2.GetText(512488) + SubtitleText
                        Else
                            heading = TitleText + StringTable2.GetText(512488) + SubtitleText
                        End If

                    Else

                        'normal 1 col layout
                        outRows = numRows
                        outCols = numCols
                        ReDim rowNames(outRows)
                        ReDim colNames(outCols)

                        ReDim values(outRows, outCols)
                        For row = 1 To outRows
                            For go2 = 1 To outCols
                                values(row, go2) = CDbl(table.Cells(row, go2).Value)
                            Next go2
                        Next row
                        rowNames = table.RowLabels
                        colNames = table.ColumnLabels
                        SubtitleText = table.Subtitle
                        AxisLabelText = table.XLabel

                        ' The title appears in the heading only when the table has its own;
                        ' otherwise a fixed title is used and the heading holds just the subtitle
                        ' and axis label.
                        If table.Title <> "" Then
                            TitleText = table.Title
                            heading = TitleText + StringTable2.GetText(512488) + SubtitleText + StringTable2.GetText(512488) + AxisLabelText

                        Else
                            TitleText = StringTable2.GetText(318728)
                            heading = SubtitleText + StringTable2.GetText(512488) + AxisLabelText


                        End If

                    End If ' trivial (no groupings on table) case 


                End If

            End If

            ' table is ByRef, so an empty title is replaced by the heading in the caller's table
            ' too.
            If table.Title = "" Then
                table.Title = heading
            End If

            Call BarChartRenderer.InitTwoFactorData(outRows, outCols, values, rowNames, colNames, SubtitleText, TitleText, AxisLabelText, heading, pageSubtitle, boxPlot)

            ' alternateForm takes the chart settings from records 86 and 87 instead of 84 and 85;
            ' the second value of each pair is converted to Integer.
            If alternateForm Then
                Call BarChartRenderer.ConfigurePlotAndShowDialog(49, 0, outRows * outCols, boxPlot, NumSections, PlotFiles, _
                    FieldTable(86).Values(0), CInt(FieldTable(87).Values(0)), PanelForm, ShowPlotDialog)
            Else
                Call BarChartRenderer.ConfigurePlotAndShowDialog(49, 0, outRows * outCols, boxPlot, NumSections, PlotFiles, _
                    FieldTable(84).Values(0), CInt(FieldTable(85).Values(0)), PanelForm, ShowPlotDialog)
            End If

        End Sub

        ''' <summary>
        ''' Builds the section title, returned through sectionTitle for WriteSections, then charts
        ''' each column of table separately. It uses plotOptions, taken from options.Clone and set
        ''' for table-placed titles, Stats notes and no labels.
        ''' </summary>
        Private Sub BuildPlots(ByRef sectionTitle As String, ByRef table As ResultTypes.TableData, _
                               ByRef columnTable As ResultTypes.TableData, ByRef options As ResultTypes.ReportOptions)

            Dim plotOptions As ResultTypes.ReportOptions = CType(options.Clone, ResultTypes.ReportOptions)
            Dim columns As ResultTypes.TableCollection
            Dim fx As Integer


            sectionTitle = StringTable2.GetText(891139) + If(table.Title <> "", _
                                    StringTable2.GetText(819999) + table.Title, "")

            plotOptions.TitleLocation = Enums._ItemLoc.Table
            plotOptions.NoteContents = Enums._TableContents.Stats
            plotOptions.LabelContents = Enums._TableContents.NotSet
            columns = SplitColumns(table, plotOptions)

            ' SplitColumns gives every table a ColumnCount of 1, so this test passes only for
            ' tables with more than one row; a single-row source yields no charts.
            For fx = 1 To columns.Count
                If columns.Tables(fx).RowCount > 1 _
                        Or columns.Tables(fx).ColumnCount > 1 Then
                    Call PlotTable(columns.Tables(fx), plotOptions, False)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Fills ruler slots 1 to 3, leaving slot 0 unused; the three differ only in the third
        ''' argument (2, 2.1 and 2.4). RulerStops is later passed to WriteSections.
        ''' </summary>
        Private Sub InitRulers()

            ReDim RulerStops(3)
            ReportPrinter.SetTabStops(RulerStops(1), 2, 0.5, 2, 0, 0, 0, 0, 0, _
                             0, 0, 0, 0, 0, 0, 0)

            ReportPrinter.SetTabStops(RulerStops(2), 2, 0.5, 2.1, 0, 0, 0, 0, 0, _
                            0, 0, 0, 0, 0, 0, 0)

            ReportPrinter.SetTabStops(RulerStops(3), 2, 0.5, 2.4, 0, 0, 0, 0, 0, _
                            0, 0, 0, 0, 0, 0, 0)

        End Sub



        ''' <summary>
        ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
        ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
        ''' their order (reading and set-up first).
        ''' </summary>
        Friend Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
            ' FieldTable takes the caller's array itself, so every record read later comes from
            ' what the caller passed.
            FieldTable = Records
            PanelForm = Frm
            ' The variables of the table's columns, from layout 397's variables box (record 1; the
            ' box 393 holds in record 75).
            ExportHelpers.InitFactors(FieldTable(1).Values(0), 0, 0, NumGroupFactors, GroupFactors)
            InitRulers()
            ' One table per group of data rows (RowGroups), with its plots when plots are on.
            ReDim ColumnTables(NumGroups)
            For group As Integer = 1 To NumGroups
                FillGroupTable(group, ColumnTables(group))
                ' PlotTables gets the group number as rowIndex, column 1, and the group's table in
                ' both of its table arguments.
                PlotTables(group, 1, ColumnTables(group), ColumnTables(group), GroupTableOptions)
            Next
        End Sub
    End Class
End Namespace

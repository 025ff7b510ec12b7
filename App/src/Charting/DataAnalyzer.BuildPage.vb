' Fills a two-dimensional cell grid for one of four report sections, chosen by SectionStart, and
' passes it to MatrixPrinter.PrintMatrix. BuildPage sets the shared row count (Iteration) and
' column count (Seed) and the section title. It then calls FillCategoryGrid for sections 1 to 3 or
' FillRecordGrid for section 4. Both fill methods call WriteColumnHeaders first and write into
' CellValues, with headers in row 1, row labels in column 0 and data from row 2, column 1.
' Sections 1 and 2 print one row per variable plus a group-count row, and sections 3 and 4 print
' one row per record.
#Region "Imports"

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Math

Imports FarPoint.Win.Spread

#End Region


Namespace Charting

    Partial Friend NotInheritable Class DataAnalyzer

        ''' <summary>
        ''' Shared between the fill methods and PrintMatrix. Row 0 is allocated but not written by
        ''' these methods.
        ''' </summary>
        Private CellValues As Object(,)

        Private Sub BuildPage()

            ' Sections 3 and 4 are skipped entirely when there are more records than
            ' ReportSettings.GroupLimit, so nothing is noted or printed for them.
            If SectionStart = 3 Or SectionStart = 4 Then
                If _recordCount > ReportSettings.GroupLimit Then Exit Sub
            End If

            MatrixPrinter.InitPrinter(MatrixPrintMode)
            AppHelpers.Tick()
            MatrixPrintMode.BoldRowLabels = 1

            Select Case SectionStart

                Case 1
                    ComputeStatistics()
                    ' PageNumber becomes the number of groups. FillCategoryGrid later uses it as
                    ' the upper bound for the group counts.
                    InputPosition = PageNumber

                    MatrixPrintMode.SectionTitle = _messages(10)
                    ' There is one row per variable plus a final counts row, so a VariableTotal of
                    ' 5 gives 6 rows.
                    Iteration = VariableTotal + 1
                    Seed = InputPosition

                Case 2
                    ComputeStatistics()

                    For _innerIndex = 1 To VariableTotal
                        For ClusterIndex = 1 To InputPosition
                            ' Each entry is divided by its count minus one and square-rooted. A
                            ' count of 0 or 1 gives 0, so the divisor is never zero or negative.
                            ' For example, 18 with a count of 3 gives Sqrt(9) = 3.
                            If Contingency(ClusterIndex, _innerIndex) > 1 Then
                                InverseMatrix(ClusterIndex, _innerIndex) = System.Math.Sqrt(InverseMatrix(ClusterIndex, _innerIndex) / (Contingency(ClusterIndex, _innerIndex) - 1))
                            Else
                                InverseMatrix(ClusterIndex, _innerIndex) = 0
                            End If
                        Next
                    Next

                    AppHelpers.Tick()
                    InputPosition = PageNumber

                    MatrixPrintMode.SectionTitle = _messages(14)

                    Iteration = VariableTotal + 1
                    Seed = InputPosition

                Case 3
                    InitializeMatrix()

                    MatrixPrintMode.SectionTitle = _messages(15)
                    ' Sections 3 and 4 put the record's own group in the first column, ahead of
                    ' one column per group. That is why Seed is InputPosition + 1.
                    Iteration = _recordCount
                    Seed = InputPosition + 1

                Case 4
                    ' The row count for section 4 depends on how many records match Rows, so
                    ' FillRecordGrid sets Iteration.
                    MatrixPrintMode.SectionTitle = _messages(20) + StringTable2.GetText(50052) + Format(Rows, "")
                    Seed = InputPosition + 1

            End Select

            With _panel
                RichTextHelper.AppendNote(.RichTextBox_Notes, MatrixPrintMode.SectionTitle)
            End With

            If SectionStart = 4 Then
                FillRecordGrid()
            Else
                FillCategoryGrid()
            End If

            ' This reads Iteration after the fill call, because FillRecordGrid may change it. For
            ' example, 6 rows gives style 14.
            ReportSettings.LayoutSettings.ReportStyle = 8 + Iteration

            MatrixPrintMode.SkipTotal = 1
            MatrixPrintMode.Page = HeKind.PageTitle
            MatrixPrintMode.Dbl = ObservationCount
            ' LoopCounter 2 selects two header rows. Any other value gives one.
            If LoopCounter = 2 Then
                MatrixPrintMode.NumHeaders = 2
            Else
                MatrixPrintMode.NumHeaders = 1
            End If
            MatrixPrintMode.BoldHeaders = -1
            MatrixPrintMode.UnderlineHeaders = -1

            MatrixPrintMode.NumRows = Iteration
            MatrixPrintMode.NumColumns = Seed
            MatrixPrintMode.MaxRows = ReportSettings.LayoutSettings.MaxCount

            ' Per-variable sections allow four columns and use one ruler. Per-record sections
            ' allow five columns and use separate rulers for labels and data.
            Select Case SectionStart
                Case 1, 2
                    MatrixPrintMode.MaxColumns = 4
                    MatrixPrintMode.LabelRuler = _rulers(7)
                    MatrixPrintMode.DataRuler = _rulers(7)
                Case 3, 4
                    MatrixPrintMode.MaxColumns = 5
                    MatrixPrintMode.LabelRuler = _rulers(8)
                    MatrixPrintMode.DataRuler = _rulers(3)
            End Select
            MatrixPrintMode.RowsPerCell = 1
            MatrixPrintMode.UnderlineNextToLast = 0

            MatrixPrinter.PrintMatrix(MatrixPrintMode, CellValues, HeKind)
        End Sub

        Private Sub FillRecordGrid()
            ' The grid is sized for every record because the match count is not known yet. Rows
            ' beyond TargetCount + 1 stay empty, and the printer only reads Iteration rows.
            CellValues = New Object(_recordCount + 1, Seed + 1 - 1) {}

            AppHelpers.Tick()
            WriteColumnHeaders()

            TargetCount = 0
            For StepIndex = 1 To _recordCount
                If StepIndex Mod 1000 = 0 Then
                    AppHelpers.Tick()

                    With _panel
                        RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(StepIndex))
                    End With
                End If

                ' Only records whose PrimaryCluster equals the group held in Rows are written.
                ' TargetCount packs them into consecutive grid rows starting at row 2.
                If _records(StepIndex).PrimaryCluster = Rows Then
                    TargetCount = TargetCount + 1
                    CurrentLabel = _records(StepIndex).Label
                    ' When LabelIndex is positive, the label is prefixed with the record's
                    ' CurrentRow value.
                    If LabelIndex > 0 Then CurrentLabel = Format(_records(StepIndex).CurrentRow, "") + StringTable2.GetText(50052) + CurrentLabel

                    ' CurrentRow is set before TransformValues and ComputeCentreDistance run, in
                    ' the same order as section 3 of FillCategoryGrid.
                    CurrentRow = StepIndex

                    TransformValues()

                    CellValues(TargetCount + 1, 0) = CurrentLabel
                    For TotalColumns = 1 To Seed
                        If TotalColumns = 1 Then
                            CellValues(TargetCount + 1, TotalColumns + 1 - 1) = _records(StepIndex).PrimaryCluster
                        Else
                            ' Column 2 maps to index 1. ComputeCentreDistance leaves its result in
                            ' MeanSquare, which is read right after the call.
                            TargetCluster = TotalColumns - 1
                            ComputeCentreDistance()

                            CellValues(TargetCount + 1, TotalColumns + 1 - 1) = FormatHelpers.FormatNumber(MeanSquare, StringTable2.GetText(804723))
                        End If
                    Next

                End If

            Next

            ' The row count becomes the number of matched records. It is raised to 1 when none
            ' matched, so the printer still receives one row.
            Iteration = TargetCount
            MatrixPrintMode.Footer1 = _messages(21) + StringTable2.GetText(519221) + Format(TargetCount, "")
            If Iteration = 0 Then Iteration = 1

        End Sub

        Private Sub FillCategoryGrid()
            ' Allocates Iteration + 2 rows: the unused row 0, the header row, and one row per data
            ' line.
            CellValues = New Object(Iteration + 1, Seed + 1 - 1) {}

            WriteColumnHeaders()
            AppHelpers.Tick()

            Select Case SectionStart
                Case 1, 2
                    ' ResidualRanks(g) counts the records whose PrimaryCluster is g, for g from 1 to
                    ' InputPosition. It fills the counts row.
                    ReDim ResidualRanks(InputPosition)
                    ' Rows is the loop counter here, so it holds InputPosition + 1 once the loop
                    ' ends.
                    For Rows = 1 To InputPosition
                        For StepIndex = 1 To _recordCount
                            If _records(StepIndex).PrimaryCluster = Rows Then
                                ResidualRanks(Rows) += 1
                            End If
                        Next
                    Next
            End Select

            For StepIndex = 1 To Iteration
                If StepIndex Mod 1000 = 0 Then
                    AppHelpers.Tick()

                    With _panel
                        RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(StepIndex))
                    End With
                End If

                Select Case SectionStart
                    Case 1, 2
                        ' Every row before the last is a variable. The last row, where StepIndex =
                        ' Iteration, is labelled as the counts row and holds ResidualRanks.
                        If StepIndex < Iteration Then
                            CurrentLabel = CategoryNames(StepIndex)
                        Else
                            CurrentLabel = _messages(12)
                        End If
                    Case 3
                        CurrentLabel = _records(StepIndex).Label
                        If LabelIndex > 0 Then CurrentLabel = Format(_records(StepIndex).CurrentRow, "") + StringTable2.GetText(50052) + CurrentLabel
                        CurrentRow = StepIndex
                        TransformValues()
                End Select

                CellValues(StepIndex + 1, 0) = CurrentLabel
                For TotalColumns = 1 To Seed
                    Select Case SectionStart
                        Case 1
                            If StepIndex < Iteration Then
                                ' CovarianceMatrix is indexed (group, variable), the same order as
                                ' Contingency and InverseMatrix in BuildPage. Each grid row
                                ' therefore shows one variable across all groups.
                                CellValues(StepIndex + 1, TotalColumns + 1 - 1) = CovarianceMatrix(TotalColumns, StepIndex)
                            Else
                                CellValues(StepIndex + 1, TotalColumns + 1 - 1) = ResidualRanks(TotalColumns)
                            End If
                        Case 2
                            If StepIndex < Iteration Then
                                CellValues(StepIndex + 1, TotalColumns + 1 - 1) = InverseMatrix(TotalColumns, StepIndex)
                            Else
                                CellValues(StepIndex + 1, TotalColumns + 1 - 1) = ResidualRanks(TotalColumns)
                            End If
                        Case 3
                            If TotalColumns = 1 Then
                                ' Section 3 writes every record in file order, without a group
                                ' filter, so grid row StepIndex + 1 is record StepIndex.
                                CellValues(StepIndex + 1, TotalColumns + 1 - 1) = _records(StepIndex).PrimaryCluster
                            Else
                                TargetCluster = TotalColumns - 1
                                ComputeCentreDistance()

                                ' MeanSquare is read right after ComputeCentreDistance, which sets
                                ' it for the current TargetCluster.
                                CellValues(StepIndex + 1, TotalColumns + 1 - 1) = FormatHelpers.FormatNumber(MeanSquare, StringTable2.GetText(804723))
                            End If
                    End Select
                Next
            Next
        End Sub

        Private Sub WriteColumnHeaders()
            Select Case SectionStart
                Case 1, 2
                    ' For sections 1 and 2, the label-column header is fixed. For sections 3 and
                    ' 4, it depends on whether labels carry the CurrentRow prefix.
                    CellValues(1, 0) = _messages(13)
                Case 3, 4
                    If LabelIndex > 0 Then
                        CellValues(1, 0) = _messages(18)
                    Else
                        CellValues(1, 0) = _messages(17)
                    End If
            End Select

            For TotalColumns = 1 To Seed
                Select Case SectionStart
                    Case 1, 2
                        ' Each per-group column header is the same message followed by its number,
                        ' for example the message plus "3" for column 3.
                        CellValues(1, TotalColumns + 1 - 1) = _messages(11) + Format(TotalColumns, "")
                    Case 3, 4
                        ' In sections 3 and 4, column 1 is the group id. Later columns are
                        ' numbered from 1 so they line up with TargetCluster.
                        If TotalColumns = 1 Then
                            CellValues(1, TotalColumns + 1 - 1) = _messages(11)
                        Else
                            ' With Seed 4, the headers read message 11, then message 19 followed
                            ' by 1, 2 and 3.
                            CellValues(1, TotalColumns + 1 - 1) = _messages(19) + Format(TotalColumns - 1, "")
                        End If
                End Select
            Next

            AppHelpers.Tick()
        End Sub

    End Class

End Namespace

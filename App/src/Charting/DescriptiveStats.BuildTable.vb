' Builds the two-column "Parameters" table of a report for the current calculation item and hands
' it to MatrixPrinter to print. The item's Mode picks both the table height and which block of
' rows follows three common rows: a fixed 17-row layout for Labelled, or a per-group layout for
' Detailed and Ratios. Before the mode block is filled, ReportPrinter applies a mode-specific
' ruler, so tab settings are in place before the table is created. Rows that are skipped stay
' Nothing and separate the blocks.
Namespace Charting
Partial Friend NotInheritable Class DescriptiveStats
#Region "Class Level Declarations"

#End Region
#Region "Main Output Procedure"
    ''' <summary>
    ''' Fills a 1-based array, leaving row 0 and column 0 unused, while row advances through it;
    ''' each increment of 2 leaves one empty row.
    ''' </summary>
    Private Sub BuildTable()

        Dim labelCol As Integer
        Dim valueCol As Integer
        Dim designText As String
        Dim row As Integer
        Dim table(,) As Object
        Dim groupIndex As Integer
        Dim rowCount As Integer
        Dim nameIndex As Integer

        ' rowCount is the last usable row index, so ReDim gives exactly enough rows. In Labelled
        ' mode the final write lands on row 17. With 3 groups in the other modes, 7 + 3 = 10 is
        ' the row of the last group line.
        Select Case _currentItem.Mode
            Case ProbabilityCalculator.ComputeMode.Labelled
                rowCount = 17
                designText = "Deterministic Fisher Exact Tests"
            Case ProbabilityCalculator.ComputeMode.Detailed
                rowCount = 7 + _currentItem.GroupCount
                designText = "Dichotomous Comparison"
            Case ProbabilityCalculator.ComputeMode.Ratios
                rowCount = 7 + _currentItem.GroupCount
                designText = "Polychotomous Comparison"
        End Select

        ReDim table(rowCount, 2)
        labelCol = 1
        valueCol = 2
        row = 1

        table(row, labelCol) = "Trial Design"
        table(row, valueCol) = designText
        row = row + 1
        table(row, labelCol) = "Margin"
        table(row, valueCol) = _currentItem.Margin
        row = row + 1
        table(row, labelCol) = "Number of Subjects"
        ' Derived as Margin minus GroupsPerSubject; a Margin of 10 with 2 groups per subject shows
        ' 8.
        table(row, valueCol) = _currentItem.Margin - _currentItem.GroupsPerSubject
        row = row + 1

        Select Case _currentItem.Mode
            Case ProbabilityCalculator.ComputeMode.Labelled

                table(row, labelCol) = "Groups Per Subject"
                table(row, valueCol) = _currentItem.GroupsPerSubject
                row = row + 2

                ' The ruler selection differs by mode: index 6 is used here and index 7 for the
                ' per-group layout.
                ReportPrinter.ApplyTabsToSelection(_rulers(6), _heType)
                table(row, labelCol) = "Sample Size Per Group"
                table(row, valueCol) = _currentItem.SampleSizeText
                row = row + 1
                table(row, labelCol) = _currentItem.SampleSizeText
                table(row, valueCol) = _currentItem.SampleSizeDetail
                row = row + 1

                Dim group1String As String
                Select Case _currentItem.ActiveAlignment
                    Case ProbabilityCalculator.Alignment.EventOccurred
                        group1String = "Subjects Experiencing Event in Active Group"
                    Case ProbabilityCalculator.Alignment.NoEvent
                        group1String = "Subjects Not Experiencing Event in Active Group"
                    Case ProbabilityCalculator.Alignment.Success
                        group1String = "Subjects Having a Successful Outcome in Active Group"
                    Case ProbabilityCalculator.Alignment.NoImprovement
                        group1String = "Subjects Experiencing No Improvement in Active Group"
                End Select
                ' The two trailing spaces are added even when no alignment matched, so an
                ' unmatched alignment yields just "  ".
                group1String = group1String & "  "

                Dim group2String As String
                Select Case _currentItem.ReferenceAlignment
                    Case ProbabilityCalculator.Alignment.EventOccurred
                        group2String = "Subjects Experiencing Event in Reference Group"
                    Case ProbabilityCalculator.Alignment.NoEvent
                        group2String = "Subjects Not Experiencing Event in Reference Group"
                    Case ProbabilityCalculator.Alignment.Success
                        group2String = "Subjects Having a Successful Outcome in Reference Group"
                    Case ProbabilityCalculator.Alignment.NoImprovement
                        group2String = "Subjects Experiencing No Improvement in Reference Group"
                End Select
                group2String = group2String & "  "

                table(row, labelCol) = "Group Allocation Ratio (Ref:Active)" & _currentItem.AllocationText
                ' The colon and group description are appended only for a positive ratio; a ratio
                ' of 0 prints as just "0".
                table(row, valueCol) = CStr(_currentItem.GroupRatio) & If(_currentItem.GroupRatio > 0, ":" & group1String, "")

                row = row + 1
                table(row, labelCol) = "Allocation Ratio"
                table(row, valueCol) = CStr(_currentItem.AllocationRatio) & If(_currentItem.AllocationRatio > 0, ":" & group2String, "")

                row = row + 2
                table(row, labelCol) = "Total Sample Size"
                table(row, valueCol) = _currentItem.TotalSampleSize
                row = row + 1
                ' Concatenating "" turns a Nothing AllocationText into an empty string rather than
                ' leaving the cell Nothing.
                table(row, labelCol) = _currentItem.AllocationText & ""
                table(row, valueCol) = ""

                row = row + 1
                table(row, labelCol) = "    "
                ' Each group cell reads "count:percent%"; 30 of a total of 120 gives "30:25%"
                ' before _percentFormat is applied.
                table(row, valueCol) = _currentItem.GroupSizes(1) & ":" & FormatHelpers.FormatNumber(_currentItem.GroupSizes(1) / _currentItem.TotalSampleSize * 100, _percentFormat) & "%"

                row = row + 1
                table(row, labelCol) = "    "
                table(row, valueCol) = _currentItem.GroupSizes(2) & ":" & FormatHelpers.FormatNumber(_currentItem.GroupSizes(2) / _currentItem.TotalSampleSize * 100, _percentFormat) & "%"
                row = row + 2
                table(row, labelCol) = "Power"
                table(row, valueCol) = _currentItem.Power
                row = row + 1

                ' Row 17 is the last row this layout fills, matching the rowCount of 17 set above.
                table(row, labelCol) = "    " & "-This is a monotone relationship function of the parameter of interest"
                table(row, valueCol) = ""
                row = row + 1

            Case ProbabilityCalculator.ComputeMode.Detailed, ProbabilityCalculator.ComputeMode.Ratios
                ReportPrinter.ApplyTabsToSelection(_rulers(7), _heType)

                Dim groupNameList As String
                groupNameList = ""

                ' Builds a comma-separated list with no separator after the last name; a
                ' GroupCount of 0 leaves it empty.
                For nameIndex = 1 To _currentItem.GroupCount
                    groupNameList = groupNameList & _currentItem.GroupNames(nameIndex) & If(nameIndex < _currentItem.GroupCount, ", ", "")
                Next nameIndex

                table(row, labelCol) = "Number of Groups"
                ' Left caps the list at 65 characters and returns shorter lists unchanged, so long
                ' group names are cut off mid-name.
                table(row, valueCol) = CStr(_currentItem.GroupCount) & ":" & Microsoft.VisualBasic.Left(groupNameList, 65) & ""

                row = row + 1
                table(row, labelCol) = "Groups Per Subject"
                table(row, valueCol) = _currentItem.GroupsPerSubject
                row = row + 2
                table(row, labelCol) = "Group Subject Sample Sizes"
                table(row, valueCol) = _currentItem.TotalSampleSize
                row = row + 1

                ' Writes one row per group starting at row 8, so the loop ends exactly at row 7 +
                ' GroupCount.
                For groupIndex = 1 To _currentItem.GroupCount
                    table(row, labelCol) = "    Group " & CStr(groupIndex) & ": " & _currentItem.GroupNames(groupIndex)
                    table(row, valueCol) = CStr(_currentItem.GroupSizes(groupIndex)) & ":" & FormatHelpers.FormatNumber(_currentItem.GroupSizes(groupIndex) / _currentItem.TotalSampleSize * 100, _percentFormat) & "%"
                    row = row + 1
                Next groupIndex

        End Select

        ' The table is printed left-aligned with automatic column widths, and the title is built
        ' from _codeSuffix.
        MatrixPrinter.CreatePrintTable("Parameters for " & _codeSuffix, Nothing, Nothing, table, _heType, "", False, MatrixPrinter.JustifyKind.LeftAligned, MatrixPrinter.ColumnWidthMode.Auto, "", False)

    End Sub
#End Region
End Class
End Namespace

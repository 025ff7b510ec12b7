Namespace Charting
Partial Friend NotInheritable Class DescriptiveStats

    ''' <summary>
    ''' The table of AccumulateSums (mode 0 the runs table, else the pair table) as percentages of
    ''' each row's total; the column totals as percentages of the grand total, which becomes 100.
    ''' With asText the cells are formatted with the percent format.
    ''' </summary>
    Private Sub FillRowPercentages(ByVal mode As Integer, ByRef table As Object(,), ByRef total As Object, ByRef rowSums As Object(), ByRef columnSums As Object(), ByVal asText As Boolean)
        AccumulateSums(mode, table, total, rowSums, columnSums)
        For row As Integer = 1 To UBound(rowSums)
            For column As Integer = 1 To UBound(columnSums)
                table(row, column) = PercentOf(table(row, column), rowSums(row), asText)
            Next column
            rowSums(row) = PercentOf(rowSums(row), rowSums(row), asText)
        Next row
        For column As Integer = 1 To UBound(columnSums)
            columnSums(column) = PercentOf(columnSums(column), total, asText)
        Next column
        total = PercentOf(total, total, asText)
    End Sub

    ''' <summary>
    ''' As FillRowPercentages, with each cell a percentage of its column's total and the row totals
    ''' percentages of the grand total.
    ''' </summary>
    Private Sub FillColumnPercentages(ByVal mode As Integer, ByRef table As Object(,), ByRef total As Object, ByRef rowSums As Object(), ByRef columnSums As Object(), ByVal asText As Boolean)
        AccumulateSums(mode, table, total, rowSums, columnSums)
        For column As Integer = 1 To UBound(columnSums)
            For row As Integer = 1 To UBound(rowSums)
                table(row, column) = PercentOf(table(row, column), columnSums(column), asText)
            Next row
            columnSums(column) = PercentOf(columnSums(column), columnSums(column), asText)
        Next column
        For row As Integer = 1 To UBound(rowSums)
            rowSums(row) = PercentOf(rowSums(row), total, asText)
        Next row
        total = PercentOf(total, total, asText)
    End Sub

    ''' <summary>As FillRowPercentages, with every cell and total a percentage of the grand total.</summary>
    Private Sub FillTotalPercentages(ByVal mode As Integer, ByRef table As Object(,), ByRef total As Object, ByRef rowSums As Object(), ByRef columnSums As Object(), ByVal asText As Boolean)
        AccumulateSums(mode, table, total, rowSums, columnSums)
        For row As Integer = 1 To UBound(rowSums)
            For column As Integer = 1 To UBound(columnSums)
                table(row, column) = PercentOf(table(row, column), total, asText)
            Next column
            rowSums(row) = PercentOf(rowSums(row), total, asText)
        Next row
        For column As Integer = 1 To UBound(columnSums)
            columnSums(column) = PercentOf(columnSums(column), total, asText)
        Next column
        total = PercentOf(total, total, asText)
    End Sub

    ' 100 * part / whole (0 when whole is 0), as text in the percent format when asked.
    Private Function PercentOf(ByVal part As Object, ByVal whole As Object, ByVal asText As Boolean) As Object
        Dim value As Double = If(CDbl(whole) <> 0, 100.0 * CDbl(part) / CDbl(whole), 0.0)
        If asText Then Return FormatHelpers.FormatNumber(value, _percentFormat)
        Return value
    End Function

    ''' <summary>
    ''' Reads column d (a _varNumbers index) as a sequence of categories for the two-category and
    ''' several-category runs tests: each present value of a passing row gets the number of its
    ''' category in order of first appearance (Sequence(1..RowCount)), Counts holds the size of each
    ''' category and RowNames its value. No value gives the message of AnalyzeColumn.
    ''' </summary>
    Private Sub ComputeDetailedStats(ByVal d As Integer)
        Dim categories(,) As Object
        Dim category As Integer
        With _currentItem
            ReDim .Sequence(.N)
            ReDim .Counts(.N)
            ReDim categories(1, .N)
            .RowCount = 0
            .CategoryCount = 0
            _cellReference.InternalType = BRAVATRO.Enums._InternalType.Text
            For i As Integer = 1 To .N
                If i Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(i))
                End If
                If ConditionChecker.TryAdvance(i) Then
                    _cellReference.Row = i
                    _cellValue = ExportHelpers.GetRowValue(_cellReference)
                    If Not _cellReference.IsMissing Then
                        category = RankStatistics.FindValueIndex(_cellValue, .CategoryCount, 1, _cellReference.DataType, categories)
                        If category = 0 Then
                            .CategoryCount += 1
                            category = .CategoryCount
                            categories(1, category) = _cellValue
                        End If
                        .RowCount += 1
                        .Sequence(.RowCount) = category
                        .Counts(category) += 1
                    End If
                End If
            Next i
            If .RowCount = 0 Then
                _errorMessage = StringTable2.GetText(1174989) & FormatHelpers.FormatVariableName(ReportSettings.ColumnLabels(d), False) & StringTable2.GetText(1175028)
                Return
            End If
            ReDim Preserve .Sequence(.RowCount)
            ReDim Preserve .Counts(.CategoryCount)
            ReDim .RowNames(.CategoryCount)
            For category = 1 To .CategoryCount
                .RowNames(category) = CStr(categories(1, category))
            Next category
        End With
    End Sub

End Class
End Namespace

Namespace Charting
Partial Module TableLayout

    ''' <summary>
    ''' Prints one table of the descriptive-tables report into he through the matrix printer: the
    ''' section title followed by the table's title, the column labels as headings (the X label
    ''' above them), and one line per row, the rows of each layer in turn with the layer label
    ''' after the row label. Each cell prints its text. The row labels take extra's label ruler.
    ''' The variable counts (vnX, vnY, lastVarCol) and options were used to lay the table out
    ''' already; the printing does not read them.
    ''' </summary>
    Friend Sub PrintTable(ByVal sectionTitle As String, ByVal vnX As Integer, ByVal vnY As Integer, ByRef table As ResultTypes.TableData, ByRef options As ResultTypes.ReportOptions, ByRef extra As MatrixPrinter.MatPrintExtraType, ByVal lastVarCol As Integer, ByRef he As PlotData.HeType)
        Dim info As MatrixPrinter.MatPrintType
        MatrixPrinter.InitPrinter(info)
        info.Page = he.PageTitle
        info.SectionTitle = sectionTitle & If(table.Title <> "", StringTable2.GetText(268544) & table.Title, "")
        info.NumHeaders = If(table.XLabel <> "", 2, 1)
        Dim layers As Integer = MathHelper.Max(table.LayerCount, 1)
        Dim output(table.RowCount * layers + 1, table.ColumnCount) As Object
        Dim row, layer, col, k As Integer
        output(1, 0) = table.Subtitle
        For col = 1 To table.ColumnCount
            output(0, col) = table.XLabel
            output(1, col) = table.ColumnLabels(col)
        Next
        For row = 1 To table.RowCount
            For layer = 1 To layers
                k = k + 1
                output(k + 1, 0) = table.RowLabels(row) & If(table.LayerCount > 0, StringTable2.GetText(268544) & table.LayerLabels(layer), "")
                For col = 1 To table.ColumnCount
                    output(k + 1, col) = table.Cells(k, col).Text
                Next
            Next
        Next
        For col = 1 To info.ColFormat.GetUpperBound(0)
            info.ColFormat(col) = ""
        Next
        MatrixPrinter.PrintWithExtras(info, extra, output, he)
    End Sub

End Module
End Namespace

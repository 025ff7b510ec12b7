Imports System.Reflection
Imports Charting

' The grouped descriptive tables (DescTablesToDatabase, id 397) from their entry: one table per
' group of data rows, a row per statistic and a column per variable. The entry reads the variable
' from the panel's record 1; no file reads the groups or the statistic rows (the statistics list's
' texts are filled by nothing), so they are set here: rows 1 and 2 form group 1 (values 1 and 3,
' mean 2), rows 3 and 4 group 2 (values 5 and 9, mean 7).
Public Class DescTablesToDatabaseEntryTests
    <Fact>
    Public Sub EachGroupTableHoldsItsRowsMean()
        Dim d As New BRAVATRO.DescTablesToDatabase()
        Dim field = Function(name As String) d.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim panelData As ResultTypes.PanelData
        panelData.GroupCount = 1
        panelData.GroupOrder = New Integer() {0, 4}
        ' Statistic 4 is the mean; a negative entry makes it a row of the table.
        panelData.IncludeStats = New Integer(24) {}
        panelData.IncludeStats(4) = -1
        field("DataPanel").SetValue(d, panelData)
        field("BreakParms").SetValue(d, New PlotData.BreakParmType(1) {})
        field("NumResponseRows").SetValue(d, 1)
        field("VariableNames").SetValue(d, New String() {"", "", "", "", "Mean"})
        field("VariableNicknames").SetValue(d, New String(4) {})
        field("StatFormats").SetValue(d, New String() {"", "", "", "", "0.00"})
        field("RowGroups").SetValue(d, New Integer() {0, 1, 1, 2, 2})
        field("FirstRow").SetValue(d, 1) : field("LastRow").SetValue(d, 4) : field("MaxRecords").SetValue(d, 4)
        field("NumGroups").SetValue(d, 2)

        Dim records = Cells(200)
        records(1).Values(0) = "64"
        Dim columns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.SortColumnIndex = 100
        Try
            WithColumn(64, New Double() {1, 3, 5, 9}, Sub()
                                                           Using panel As New BRAVATRO.PanelFrm()
                                                               d.Run(397, records, panel)
                                                           End Using
                                                       End Sub)
        Finally
            ReportSettings.SortColumnIndex = columns
        End Try
        Dim tables = CType(field("ColumnTables").GetValue(d), ResultTypes.TableData())
        Assert.Equal("Mean", tables(1).RowLabels(1))
        Assert.Equal(2.0, CDbl(tables(1).Cells(1, 1).Value), 12)
        Assert.Equal("7.00", tables(2).Cells(1, 1).Text)
    End Sub
End Class

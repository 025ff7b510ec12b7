Imports System.Reflection
Imports Charting

' The descriptive procedures run from the entry PanelFrm.RunProcedure calls (Run(ProcIdNum,
' Records, panel)) on a few rows of the data window. Where no file says which panel cell holds
' an input (the variable, the rows, the message table), the test sets that field.
Public Class DescriptiveEntryTests
    Private Shared Function Cells(count As Integer) As PlotData.VariableInfo()
        Dim records(count) As PlotData.VariableInfo
        For i As Integer = 0 To count
            records(i).Values = New Object() {0}
        Next
        Return records
    End Function

    Private Shared Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    Private Shared Function GetField(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    Private Shared Function Texts(count As Integer) As String()
        Dim t(count) As String
        For i As Integer = 0 To count
            t(i) = "m" & i
        Next
        Return t
    End Function

    ' Writes the values into rows 1.. of a data-window column, runs the action, then clears them.
    Private Shared Sub WithColumn(column As Integer, values() As Double, run As Action)
        Dim sheet = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Try
            For r As Integer = 1 To values.Length
                ExportHelpers.SetCellValueSafe(sheet, r, column, values(r - 1))
            Next
            run()
        Finally
            For r As Integer = 1 To values.Length
                ExportHelpers.SetCellValueSafe(sheet, r, column, "")
            Next
        End Try
    End Sub

    <Fact>
    Public Sub OneColumnGivesTheHandMeanAndStandardDeviation()
        ' 2, 4, 4, 4, 5, 5, 7, 9: sum 40, mean 5; squared deviations 9+1+1+1+0+0+4+16 = 32,
        ' s = Sqrt(32 / 7) = 2.138; median (4 + 5) / 2 = 4.5.
        Dim values() As Double = {2, 4, 4, 4, 5, 5, 7, 9}
        Dim ds As New DescriptiveStatistics()
        SetField(ds, "Messages", Texts(99))
        SetField(ds, "VariableIndexes", New Integer() {0, 70})
        SetField(ds, "SelectedIndex", 1)
        SetField(ds, "FirstIndex", 1)
        SetField(ds, "LastIndex", 8)
        SetField(ds, "ValueCount", 8)
        SetField(ds, "SignificanceLevel", 0.05)
        SetField(ds, "GroupInfos", New Network.PairedStatistic(0) {})
        Using panel As New BRAVATRO.PanelFrm()
            WithColumn(70, values, Sub() ds.Run(51, Cells(160), panel))
        End Using
        Dim stats = CType(GetField(ds, "MeanState"), TestResultTypes.MeanType)
        Assert.Equal(8, CInt(stats.N))
        Assert.Equal(5.0, stats.Mean, 12)
        Assert.Equal(Math.Sqrt(32 / 7.0), stats.StdDev, 12)
        Assert.Equal(4.5, stats.Median, 12)
    End Sub
End Class

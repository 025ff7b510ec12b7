Imports Charting

Public Class ReportProcedureTests

    Private Shared Function PanelRecords(ByVal count As Integer) As PlotData.VariableInfo()
        Dim records(count) As PlotData.VariableInfo
        For i As Integer = 0 To count
            records(i).Values = New Object() {0}
        Next
        Return records
    End Function

    <Fact>
    Public Sub ReportWriterStopsWithItsMessageWhenTheDistanceScaleIsNotPositive()
        ' Summary type 3 needs a distance scale above zero (record 314): 0 ends the run before any
        ' data is read, with the settings message in the panel's notes.
        Dim records = PanelRecords(345)
        records(97).Values(0) = 3
        records(314).Values(0) = "0"
        Using panel As New BRAVATRO.PanelFrm()
            Dim writer As New ReportWriter()
            writer.Run(773, records, panel)
            Assert.EndsWith(StringTable2.GetText(1179968), panel.RichTextBox_Notes.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ReportWriterTakesTheDateAsAnEighteenthFeature()
        ' Seventeen feature variables (columns 1 to 17 at keys 25, 27 … 57) and the date variable
        ' (column 18, key 20) with a valid report date (key 24) and dates shown (key 317): the date
        ' joins the features as the eighteenth. No adjustment variable is set, so the settings
        ' then stop with that message in the notes.
        Dim records = PanelRecords(400)
        For i As Integer = 1 To 17
            records(23 + i + i).Values(0) = CStr(i)
        Next
        records(20).Values(0) = "18" : records(24).Values(0) = 45000 : records(317).Values(0) = 1
        ' The price format is the text form (key 95), so the shared formats are not read.
        records(95).Values(0) = 1
        Dim columns As Integer = ReportSettings.SortColumnIndex
        ReportSettings.SortColumnIndex = 100
        Try
            Using panel As New BRAVATRO.PanelFrm()
                Dim writer As New ReportWriter()
                writer.Run(773, records, panel)
                Assert.EndsWith(StringTable2.GetText(1180358), panel.RichTextBox_Notes.Text)
                Assert.Equal(18, CInt(GetField(writer, "DateColumnIndex")))
            End Using
        Finally
            ReportSettings.SortColumnIndex = columns
        End Try
    End Sub

    <Fact>
    Public Sub BootstrapTwoSampleSetupGivesTheSquaredPooledT()
        ' Samples 1, 2, 3 and 4, 5, 6: pooled variance (2 + 2) / 4 = 1, so
        ' T² = 3*3/6 * (2 - 5)^2 / 1 = 13.5 (t = 3 / sqrt(2/3) squared) on 4 degrees of freedom;
        ' F(1, 4) = 13.5 has the upper-tail probability 0.0213.
        Dim context As New StatTypes.AnalysisContext
        Dim a() As Double = {0, 1, 2, 3}
        Dim b() As Double = {0, 4, 5, 6}
        BootstrapLimits.ComputeT2Statistics(context, 3, 3, 0, a, b, Nothing)
        Assert.Equal(13.5, context.Results.T2Value, 9)
        Assert.Equal(4, context.Results.Df2, 9)
        Assert.Equal(0.0213, context.Results.PValue, 4)
        Assert.Equal(-3, context.Results.MeanVector(1), 9)
    End Sub

    <Fact>
    Public Sub FactorialAnalysisStopsWhenItsRunCountIsNotAPowerOfTwo()
        ' With no rows read the runs per value (0 / 0) are no power of two: the design check
        ' leaves its message and the run ends with it in the notes, before any table.
        Using panel As New BRAVATRO.PanelFrm()
            Dim builder As New ReportTableBuilder()
            builder.Run(27, PanelRecords(10), panel)
            Assert.Equal(StringTable2.GetText(909851), panel.RichTextBox_Notes.Text)
        End Using
    End Sub

End Class

Imports Charting

Public Class MixedModelTests
    <Fact>
    Public Sub ModelStatisticReadsTheSubjectsWorkFile()
        ' Two subjects, rows (1, x) with x = 1, 2 | 3, 4 and y = 1, 3 | 4, 4: the least-squares line
        ' is 0.5 + x, the residuals are -0.5, 0.5, 0.5, -0.5, so sse = 1 and sigma2 = 1 / (4 - 2).
        Dim state As New MixedModelTypes.AnalysisState
        Dim file As DataFile = Nothing
        Dim number As Integer
        Assert.True(FileHelpers.OpenDataFile(0, StringTable2.GetText(1037022), StringTable2.GetText(533622), number, file, FileHelpers.StorageFormat.ObjectInput))
        ReDim state.Subjects(2)
        For s As Integer = 1 To 2
            Dim record As New MixedModelTypes.MxM_SDataType
            ReDim record.Xi(2, 2) : ReDim record.Yi(2)
            For r As Integer = 1 To 2
                record.Xi(r, 1) = 1.0 : record.Xi(r, 2) = 2 * (s - 1) + r
            Next
            If s = 1 Then record.Yi(1) = 1 : record.Yi(2) = 3 Else record.Yi(1) = 4 : record.Yi(2) = 4
            state.Subjects(s).validRowsCount = 2
            file.Write(record)
        Next
        file.Close()
        state.Model.NumXs = 2
        state.NumSubjects = 2
        Try
            AnalysisRoutines.ComputeModelStatistic(state)
        Finally
            ' A file left in the session folder would be taken for an old data file when the data window opens one.
            IO.File.Delete(IO.Path.Combine(ReportSettings.SessionFolder, StringTable2.GetText(1037022) & StringTable2.GetText(533622)))
        End Try
        Assert.Equal(0.5, state.Sigma2, 9)
    End Sub
End Class

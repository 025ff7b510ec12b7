Public Class GridFormSaveReadTests
    <Fact>
    Public Sub NumbersInTwoColumnsAreSavedAndReadBack()
        Dim grid As BRAVATRO.GridForm = Charting.AppContext.ChartFormFactory.GetMainForm()
        ' A new, empty workbook, as the data window makes at start.
        grid.ResetFileInfo()
        grid.ResetWorkbook()
        For r As Integer = 0 To 2
            grid.DataSheet.SetValue(r, 0, r + 1.5)
            grid.DataSheet.SetValue(r, 1, 10 * (r + 1))
        Next
        ' The program's own data file: its extension (hidden string 173115) after the extension separator.
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        Dim file As String = IO.Path.Combine(folder, "data" & Charting.StringTable2.GetText(172067) & Charting.StringTable2.GetText(173115))
        Try
            Charting.ExportHelpers.FillFileInfo(file, grid._previousFileInfo, "")
            grid.SaveDataFile(file)
            Assert.True(IO.File.Exists(file))

            grid.ResetFileInfo()
            grid.ResetWorkbook()
            Assert.Null(grid.DataSheet.GetValue(0, 0))

            Charting.ExportHelpers.FillFileInfo(file, grid.CurrentFile, "")
            grid.LoadFileInfo(True)
            Assert.Equal(2.5, CDbl(grid.DataSheet.GetValue(1, 0)))
            Assert.Equal(30.0, CDbl(grid.DataSheet.GetValue(2, 1)))
        Finally
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub AnEditKeptUnsavedByAFailedSaveStillAsksToBeSaved()
        Dim grid As BRAVATRO.GridForm = Charting.AppContext.ChartFormFactory.GetMainForm()
        grid.ResetFileInfo()
        grid.ResetWorkbook()
        ' An edited sheet of the program's own file, whose name is taken by a folder.
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        Dim file As String = IO.Path.Combine(folder, "data" & Charting.StringTable2.GetText(172067) & Charting.StringTable2.GetText(173115))
        IO.Directory.CreateDirectory(file)
        Charting.ReportSettings.DataEntryMode = 1
        ' Answers Yes to the save question and closes the error boxes.
        Dim t As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().Where(Function(b) b.Visible).ToList()
                                   If f.Text = Charting.StringTable2.GetText(271882) Then f.DialogResult = Windows.Forms.DialogResult.Yes
                                   If f.Text = Charting.StringTable2.GetText(265176) OrElse f.Text = Charting.StringTable2.GetText(270498) Then f.DialogResult = Windows.Forms.DialogResult.OK
                               Next
                           End Sub
        Try
            Charting.ExportHelpers.FillFileInfo(file, Charting.ReportSettings.ReportLayout, "")
            t.Start()
            ' The failed save returns -2 (not 0, saved) and keeps the edited flag.
            Assert.Equal(-2S, grid.SaveMaybe())
            Assert.Equal(1, Charting.ReportSettings.DataEntryMode)
        Finally
            t.Dispose()
            Charting.ReportSettings.DataEntryMode = 0
            grid.ResetFileInfo()
            IO.Directory.Delete(folder, True)
        End Try
    End Sub
End Class

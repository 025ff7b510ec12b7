Imports System.IO
Imports Charting

Public Class DataFileImportTests
    <Fact>
    Public Sub DelimitedTextFileGivesItsValues()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Try
            Dim fileName As String = Path.Combine(folder, "data.csv")
            File.WriteAllText(fileName, "x,y" & vbLf & "1.5,a" & vbLf & "2,b" & vbLf)
            Dim f As New DataFile
            Assert.True(f.Open(FileHelpers.StorageFormat.TextInput, fileName, True))
            Dim rows As New List(Of String())
            Do While Not f.IsEndOfFile()
                Dim fields() As String = Nothing
                LineParser.ParseFields(f.ReadLine(), ",", fields)
                rows.Add(fields)
            Loop
            Assert.True(f.Close())
            Assert.Equal(3, rows.Count)
            Assert.Equal("y", rows(0)(2))
            Assert.Equal(1.5, Double.Parse(rows(1)(1), Globalization.CultureInfo.InvariantCulture))
            Assert.Equal("b", rows(2)(2))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub VariantsComeBackInTheirTypesFromABinaryFile()
        Dim fileName As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Try
            Dim f As New DataFile
            Assert.True(f.Open(FileHelpers.StorageFormat.BinaryOutput, fileName, True))
            For Each v As Object In New Object() {CShort(3), 2.25, "abc", Nothing}
                FileHelpers.WriteDataFileVariant(f, v)
            Next
            f.Close()
            Assert.True(f.Open(FileHelpers.StorageFormat.BinaryInput, fileName, True))
            Dim got As New List(Of Object)
            Do While Not f.IsEndOfFile()
                Dim v As Object = "unset"
                FileHelpers.ReadDataFileVariant(f, v)
                got.Add(v)
            Loop
            f.Close()
            Assert.Equal(New Object() {CShort(3), 2.25, "abc", Nothing}, got.ToArray())
        Finally
            File.Delete(fileName)
        End Try
    End Sub

    <Fact>
    Public Sub ReadingAMissingFileDoesNotOpen()
        Dim f As New DataFile
        Assert.False(f.Open(FileHelpers.StorageFormat.TextInput, Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "none.txt"), True))
    End Sub

    <Fact>
    Public Sub DelimitedFileOpenedInTheDataWindowFillsTheSheet()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Try
            Dim fileName As String = Path.Combine(folder, "data.csv")
            File.WriteAllText(fileName, "x,y" & vbLf & "1.5,3" & vbLf & "2,4" & vbLf)
            Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
            Dim info As New ImportSettings.FileInfoType
            info.Name = New String() {fileName, "", "", "", "", "", "", ""}
            info.Type = ValueModule._FileList.ASCII_CSV
            info.Delimiter = ","
            info.VarNamesRow = 1
            info.LinesPerObs = 1
            grid.CurrentFile = info
            grid.LoadFileInfo(True)
            Assert.Equal(1.5, CDbl(ExportHelpers.GetCellValue(grid.DataSheet, 1, 1)))
            Assert.Equal(4.0, CDbl(ExportHelpers.GetCellValue(grid.DataSheet, 2, 2)))
            Assert.Equal("y", CStr(ExportHelpers.GetCellValue(grid.VarInfoSheet, ImportSettings.VariableField.Column2 + 1, 2)))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub BackgroundOpenIsSetUpAsTheCurrentFile()
        ' A background open shows no dialog: it is not taken as cancelled, and the opened file
        ' becomes the report's file.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Try
            Dim fileName As String = Path.Combine(folder, "data.csv")
            File.WriteAllText(fileName, "x" & vbLf & "1" & vbLf)
            Dim grid As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
            Dim info As New ImportSettings.FileInfoType
            info.Name = New String() {fileName, "", "", "", "", "", "", ""}
            info.Type = ValueModule._FileList.ASCII_CSV
            info.Delimiter = ","
            info.VarNamesRow = 1
            info.LinesPerObs = 1
            grid.CurrentFile = info
            grid.LoadFileInfo(True)
            Assert.False(grid._openCancelled)
            Assert.Equal(fileName, ReportSettings.ReportLayout.Name(0))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub
End Class

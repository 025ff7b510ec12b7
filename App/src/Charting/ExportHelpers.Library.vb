Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Reads a data file of the program's own kind into the data window: the header, the filter
    ''' state, the value labels, the grid size, the variables and the cells, in the order
    ''' WriteLibrary writes them. ErrorOccurred is set when the file cannot be opened or read.
    ''' </summary>
    Public Sub LoadLibrary(ByVal fileName As String, ByRef ErrorOccurred As Boolean)
        Dim form As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
        Dim f As New DataFile
        If Not f.Open(FileHelpers.StorageFormat.BinaryInput, fileName, False) Then
            ErrorOccurred = True
            Exit Sub
        End If
        Dim Header As ImportSettings.ImportHeader = Nothing
        Dim Data As ImportSettings.SavData = form.Context
        Dim Labels As ImportSettings.ValueLabelSet = Nothing
        Dim Infos() As ImportSettings.VarInfoType = Nothing
        form.IsLoadingFile = True
        Try
            If RunLoadStages(f, Header, Data, Labels, Infos, ErrorOccurred) = 0 Then ErrorOccurred = True
        Finally
            f.Close()
            form.IsLoadingFile = False
            form.FpSpread1.ResumeLayout()
        End Try
        If Not ErrorOccurred Then
            form.Context = Data
            form.WorkbookState = Labels
            form.CurrentFile.Header = Header
        End If
    End Sub

    ''' <summary>
    ''' Writes the data window to fileName in the program's own kind of data file (read back by
    ''' LoadLibrary). Failed is set when the file cannot be written. A quick write (QuickWrite) is
    ''' the same write; the caller decides what it leaves unchanged.
    ''' </summary>
    Public Sub WriteLibrary(ByVal fileName As String, ByRef Failed As Boolean, ByVal QuickWrite As Boolean)
        Dim form As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
        Dim f As New DataFile
        If Not f.Open(FileHelpers.StorageFormat.BinaryOutput, fileName, False) Then
            Failed = True
            Exit Sub
        End If
        Try
            ' The grid is written whole: every variable and every row.
            ReportSettings.SheetState.OutputColumnCount = ReportSettings.SortColumnIndex
            ReportSettings.SheetState.OutputRowCount = form.DataSheet.RowCount
            WriteTestValues(f)
            WriteSavData(form.Context, f)
            WriteValueLabels(f)
            f.Write(ReportSettings.SheetState.OutputColumnCount)
            f.Write(ReportSettings.SheetState.OutputRowCount)
            WriteVariableInfos(f)
            WriteCellValues(f)
        Catch ex As Exception
            Failed = True
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>The stored part of the window's state: its filter.</summary>
    Private Sub ReadSavData(ByRef Data As ImportSettings.SavData, ByVal f As DataFile)
        ConditionChecker.ReadFilterFromStore(Data.Filter, f)
    End Sub

    Private Sub WriteSavData(ByRef Data As ImportSettings.SavData, ByVal f As DataFile)
        ConditionChecker.WriteFilterToStore(Data.Filter, f)
    End Sub

    ''' <summary>A limit of a colour rule, written as a date.</summary>
    Private Function ParseDate(ByVal text As String) As Date
        Return CDate(Trim(text))
    End Function

End Module
End Namespace

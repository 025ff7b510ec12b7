Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Reads the variables' information (names, labels, kinds ...) of one of the program's data
    ''' files into infos (1-based) without touching the data window (the load stages up to the
    ''' variable information). ErrorOccurred is set when the file cannot be opened or read; infos
    ''' then holds no variables.
    ''' </summary>
    Public Sub ReadInData(ByRef infos() As ImportSettings.VarInfoType, ByVal fileName As String, ByRef ErrorOccurred As Boolean)
        ReDim infos(0)
        Dim f As New DataFile
        If Not f.Open(FileHelpers.StorageFormat.BinaryInput, fileName, False) Then
            ErrorOccurred = True
            Exit Sub
        End If
        Dim Header As ImportSettings.ImportHeader = Nothing
        Dim Data As ImportSettings.SavData = Nothing
        Dim Labels As ImportSettings.ValueLabelSet = Nothing
        Try
            If RunLoadStages(f, Header, Data, Labels, infos, ErrorOccurred, 3) = 0 Then ErrorOccurred = True
        Finally
            f.Close()
            AppContext.ChartFormFactory.ActiveForm().FpSpread1.ResumeLayout()
        End Try
        If ErrorOccurred OrElse infos Is Nothing Then ReDim infos(0)
    End Sub

End Module
End Namespace

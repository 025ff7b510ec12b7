Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Reads only the value label lists of one of the program's data files (the load stages up to
    ''' the value labels). Failed is set when the file cannot be opened or read.
    ''' </summary>
    Public Sub ReadValueLabelLists(ByRef ValueLabels As ImportSettings.ValueLabelSet, ByVal fileName As String, ByRef Failed As Boolean)
        Dim f As New DataFile
        If Not f.Open(FileHelpers.StorageFormat.BinaryInput, fileName, False) Then
            Failed = True
            Exit Sub
        End If
        Dim Header As ImportSettings.ImportHeader = Nothing
        Dim Data As ImportSettings.SavData = Nothing
        Dim Infos() As ImportSettings.VarInfoType = Nothing
        Try
            If RunLoadStages(f, Header, Data, ValueLabels, Infos, Failed, 2) = 0 Then Failed = True
        Finally
            f.Close()
            AppContext.ChartFormFactory.ActiveForm().FpSpread1.ResumeLayout()
        End Try
    End Sub

    ''' <summary>The number of value label lists of the data window.</summary>
    Public Function LabelCount() As Integer
        Return AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelCount
    End Function

End Module
End Namespace

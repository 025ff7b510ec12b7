Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' After data were read in while the data window held back its checks of entries
    ''' (IsLoadingFile: names were written without SetVariableName's check): with checkNames the
    ''' name of every variable is checked as a typed one is (CheckColumnType, without a message:
    ''' made legal and different from the other variables' names, an altered name written back);
    ''' then the name lists the filter, formula and procedure code look names up in are read back,
    ''' labels included.
    ''' </summary>
    Public Sub CheckDataEntry(ByRef checkNames As Boolean)
        If checkNames Then
            Dim changed, hasError As Boolean
            Dim errorText As String = ""
            For column As Integer = 1 To ReportSettings.SortColumnIndex
                If CStr(GetFieldValue(ImportSettings.VariableField.Column2, column)) <> "" Then
                    CheckColumnType(column, changed, hasError, errorText, False)
                End If
            Next column
        End If
        SaveVariableInfo(True)
    End Sub

End Module
End Namespace

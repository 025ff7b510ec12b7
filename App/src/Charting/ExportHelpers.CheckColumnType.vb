Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Checks the name typed for variable column (1-based): it is made legal and different from
    ''' the other variables' names (MakeUniqueName, which writes an altered name back into the
    ''' grid). nameChanged and hasError are set when the typed name could not be kept; errorText
    ''' then shows the typed and the new name, in a message when showMessage.
    ''' </summary>
    Public Sub CheckColumnType(ByVal column As Integer, ByRef nameChanged As Boolean, ByRef hasError As Boolean, ByRef errorText As String, ByVal showMessage As Boolean)
        Dim typed As String = CStr(GetFieldValue(ImportSettings.VariableField.Column2, column))
        Dim name As String = typed
        SaveVariableInfo(False)
        MakeUniqueName(name, column, False, ReportSettings.SortColumnIndex, Tolerances.UpperColumnLabels, True)
        nameChanged = (name <> typed)
        hasError = nameChanged
        If nameChanged Then
            SaveVariableInfo(False)
            errorText = FormatHelpers.AddQuotes(typed, False) & " -> " & FormatHelpers.AddQuotes(name, False)
            If showMessage Then MsgBox(errorText, MsgBoxStyle.OkOnly)
        Else
            errorText = ""
        End If
    End Sub

End Module
End Namespace

' Two shared helpers open a VarSelFrm as a modal dialog to pick a variable and reduce its outcome
' to OK or Cancel. Each builds the form from the current index as a string, shows it only if
' variables exist, and accepts a result only when the dialog returned OK, was changed and holds a
' numeric value. That value is written back through the ByRef index, and the form is disposed on
' every path.
Namespace BRAVATRO
Partial Public NotInheritable Class VarSelFrm
    Inherits Form

    'Variable Output

    '-----------------------------------------------------------------------------------------
    '                                  Shared Functions
    '-----------------------------------------------------------------------------------------
#Region " ChooseVariable "

    ''' <summary>
    ''' VarIndex changes only when OK is returned; for example, an entered value of "3" sets it to
    ''' 3.
    ''' </summary>
    Friend Shared Function PromptForVariable(ByRef VarIndex As Integer, ByVal IncludeEntireTable As Charting.ImportSettings.VariableField, ByVal IncludeRowData As Boolean, ByVal ColumnNameLabel As String, ByVal HelpObj As Object) As DialogResult
        Dim ReturnOK As Boolean

        Dim VSFrm As New VarSelFrm(CStr(VarIndex), False, IncludeRowData, ColumnNameLabel, "", HelpObj, True, IncludeEntireTable)
        ' With no variables, the dialog is never shown and ReturnOK keeps its default False, so
        ' Cancel is returned.
        If VSFrm._variableCount > 0 Then
            If VSFrm.ShowDialog = DialogResult.OK Then
                ' Confirming without changing the selection counts as Cancel, so the caller keeps
                ' the index it passed in.
                If VSFrm.IsDirty = True Then
                    If IsNumeric(VSFrm.EnteredValue) = True Then
                        VarIndex = CInt(VSFrm.EnteredValue)
                        ReturnOK = True
                    Else
                        ReturnOK = False
                    End If
                Else
                    ReturnOK = False
                End If
            End If
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here
        ' whether or not it was shown.
        VSFrm.Dispose()

        If ReturnOK = True Then
            Return DialogResult.OK
        Else
            Return DialogResult.Cancel
        End If
    End Function

    ''' <summary>
    ''' Same flow as PromptForVariable, but the form is built with a filter type and a label taken
    ''' from the string table.
    ''' </summary>
    Friend Shared Function PromptForFilteredVariable(ByRef VarIndex As Integer, ByRef FilterTypeMine As Charting.ImportSettings.FilterType, ByVal HelpObj As Object) As DialogResult
        Dim ReturnOK As Boolean

        Dim VSFrm As New VarSelFrm(CStr(VarIndex), FilterTypeMine, False, False, Charting.StringTable2.GetText(328428), HelpObj)
        ' The same zero-variable check applies: an empty list returns Cancel without showing
        ' anything.
        If VSFrm._variableCount > 0 Then
            If VSFrm.ShowDialog = DialogResult.OK Then
                If VSFrm.IsDirty = True Then
                    If IsNumeric(VSFrm.EnteredValue) = True Then
                        VarIndex = CInt(VSFrm.EnteredValue)
                        ReturnOK = True
                    Else
                        ReturnOK = False
                    End If
                Else
                    ReturnOK = False
                End If
            End If
        End If
        ' Disposed on every path, as above.
        VSFrm.Dispose()

        If ReturnOK = True Then
            Return DialogResult.OK
        Else
            Return DialogResult.Cancel
        End If
    End Function


#End Region ' ChooseVariable



End Class 'End Cls

End Namespace

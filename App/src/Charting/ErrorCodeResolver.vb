' Converts a code to a nonzero integer: numeric text is converted directly, and other text is
' looked up with FindVariableIndex. A zero result raises error 33000, with a description built
' from string-table text, the label of the current selection entry and the quoted text.
Namespace Charting
Partial Module ErrorCodeResolver

    Private Function ResolveErrorCode(  _
                Optional ByVal code As String = "") As Integer

            Dim text As String
            If code <> "" Then
                text = code
            Else
                ' An omitted or empty code falls back to Items(1) of the current selection entry,
                ' passed through MacroRecorder.ResolveText.
                text = _
                    MacroRecorder.ResolveText(ReportSettings.SelectionCache.Entries(ReportSettings.SelectionCache.CurrentIndex).Items(1))
            End If
            Dim result As Integer

            If IsNumeric(text) Then
                result = CInt(text)
            Else
                result = _
                ExportHelpers.FindVariableIndex(text)
            End If

            ' Zero counts as failure, whether it comes from the lookup or from numeric text such
            ' as "0".
            If result = 0 Then
                Err.Description = StringTable2.GetText(1219685) & _
                           ReportSettings.SelectionCache.Entries(ReportSettings.SelectionCache.CurrentIndex).Label & _
                           StringTable2.GetText(1220809)
                Err.Description &= StringTable2.GetText(1220820) & _
                    FormatHelpers.QuoteText(text, False)
                Err.Raise(33000)

            End If

            Return result


        End Function

End Module
End Namespace

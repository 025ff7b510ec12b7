Namespace Charting

''' <summary>Clipboard jobs of the procedure panels' File menu.</summary>
Module ClipboardHelpers

    ''' <summary>
    ''' Copies the whole output document (the report window's text control) to the clipboard and
    ''' puts the reader's selection back. Without an output window there is nothing to copy.
    ''' </summary>
    Public Sub CopyOutputToClipboard()
        If ReportSettings.EditorHost Is Nothing Then Exit Sub
        With ReportSettings.EditorHost.textControl1
            Dim start As Integer = .Selection.Start
            Dim length As Integer = .Selection.Length
            .SelectAll()
            .Copy()
            .Select(start, length)
        End With
    End Sub

End Module
End Namespace

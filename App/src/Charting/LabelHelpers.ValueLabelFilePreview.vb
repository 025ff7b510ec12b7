Namespace Charting
Partial Module LabelHelpers

    ''' <summary>
    ''' What a value label file holds, for its preview: one line per value and label, the two
    ''' fields split as LookupValueLabel reads them. With allLines, lines that are no value and
    ''' label pair are shown too. "" when the file cannot be read.
    ''' </summary>
    Public Function ValueLabelFilePreview(ByVal fileName As String, ByVal allLines As Boolean) As String
        Dim desc As New System.Text.StringBuilder
        Dim fields() As String = Nothing
        Dim line As String
        Dim f As New DataFile
        If Not f.Open(FileHelpers.StorageFormat.Text, fileName, True) Then Return ""
        Try
            Do While Not f.EndOfFile()
                line = f.GetNextLine()
                If LineParser.GetColumnCount(line, StringTable2.GetText(171779), fields) = 2 Then
                    desc.Append(LineParser.TrimValue(fields(1))).Append(ControlChars.Tab).Append(LineParser.TrimValue(fields(2))).Append(ControlChars.CrLf)
                ElseIf allLines Then
                    desc.Append(line).Append(ControlChars.CrLf)
                End If
            Loop
        Finally
            f.Close()
        End Try
        Return desc.ToString()
    End Function

End Module
End Namespace

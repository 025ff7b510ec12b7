Namespace Charting
Partial Module ExportHelpers

    ' The import dialog keeps each preview column's choice in the column's Tag: the import flag,
    ' the separator (text 272517) and the data kind as a number ("True", separator, "2"). A column
    ' that has only its first default Tag (text 276862 followed by the kind) is imported.

    ''' <summary>True when the column whose Tag this is will be imported.</summary>
    Public Function IsColumnSelected(ByVal tag As String) As Boolean
        If String.IsNullOrEmpty(tag) Then Return False
        Dim sep As Integer = InStr(tag, StringTable2.GetText(272517))
        If sep = 0 Then Return True
        Dim flag As Boolean
        If Boolean.TryParse(Left(tag, sep - 1), flag) Then Return flag
        Return False
    End Function

    ''' <summary>The data kind at the end of the column's Tag; a Tag without one is numeric (Ascending2).</summary>
    Public Function FileColumnStringTypes(ByVal tag As String) As ValueModule.DataKind
        If String.IsNullOrEmpty(tag) Then Return ValueModule.DataKind.Ascending2
        Dim start As Integer = tag.Length
        While start > 0 AndAlso Char.IsDigit(tag(start - 1))
            start -= 1
        End While
        If start = tag.Length Then Return ValueModule.DataKind.Ascending2
        Return CType(CInt(tag.Substring(start)), ValueModule.DataKind)
    End Function

End Module
End Namespace

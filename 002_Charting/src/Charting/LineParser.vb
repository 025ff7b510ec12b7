Namespace Charting
''' <summary>
''' Splitting of settings strings, header lines, pasted text and data lines. Every split fills its
''' array from index 1 and returns the number of parts; slot 0 keeps what the caller put there.
''' </summary>
Public Module LineParser

    ''' <summary>
    ''' Splits text at each separator. Empty fields count, so a trailing separator gives an empty
    ''' last field; empty or missing text gives no fields.
    ''' </summary>
    Public Function ParseFields(ByVal text As String, ByVal separator As String, ByRef fields() As String) As Integer
        Dim parts() As String
        If text Is Nothing OrElse text = "" Then
            parts = New String() {}
        ElseIf separator Is Nothing OrElse separator = "" Then
            parts = New String() {text}
        Else
            parts = text.Split(New String() {separator}, StringSplitOptions.None)
        End If
        Return FillFrom(parts, fields)
    End Function

    Public Function GetColumnCount(ByVal text As String, ByVal separator As String, ByRef fields() As String) As Integer
        Return ParseFields(text, separator, fields)
    End Function

    ''' <summary>Splits at each blank; blanks side by side give empty fields.</summary>
    Public Function SplitFields(ByVal text As String, ByRef fields() As String) As Integer
        Return ParseFields(text, " ", fields)
    End Function

    ''' <summary>A value read from a line, without the blanks around it.</summary>
    Public Function TrimValue(ByVal text As String) As String
        Return Trim(text)
    End Function

    ''' <summary>Splits at runs of blanks and tabs: blanks before, after and between words make no fields.</summary>
    Public Function SplitWords(ByVal text As String, ByRef words() As String) As Integer
        Return FillFrom(If(text, "").Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries), words)
    End Function

    ''' <summary>The split of a data line whose delimiter is the blank.</summary>
    Public Function GetBlankColumnCount(ByVal text As String, ByRef fields() As String) As Integer
        Return SplitWords(text, fields)
    End Function

    ''' <summary>Text of a file name or a read field: cut at the first null character and trimmed.</summary>
    Public Function CleanText(ByVal text As String) As String
        If text Is Nothing Then Return ""
        Dim nullAt As Integer = text.IndexOf(ChrW(0))
        If nullAt >= 0 Then text = text.Substring(0, nullAt)
        Return text.Trim()
    End Function

    Private Function FillFrom(ByVal parts() As String, ByRef fields() As String) As Integer
        Dim first As String = ""
        If fields IsNot Nothing AndAlso fields.Length > 0 Then first = fields(0)
        ReDim fields(parts.Length)
        fields(0) = first
        For i As Integer = 1 To parts.Length
            fields(i) = parts(i - 1)
        Next
        Return parts.Length
    End Function

End Module
End Namespace

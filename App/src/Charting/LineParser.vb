Namespace Charting
''' <summary>
''' Splitting of settings strings, header lines, pasted text and data lines. Every split fills its
''' array from index 1 and returns the number of parts; slot 0 keeps what the caller put there.
''' </summary>
Partial Public Module LineParser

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

    ''' <summary>
    ''' ParseFields for fixed-position records: the array is made at least minUpper long (the slots
    ''' no part reaches are empty), so fixed positions can be read without checking the count, and
    ''' the parts start at firstIndex.
    ''' </summary>
    Public Function SplitFixedFields(ByVal text As String, ByVal separator As String, ByRef fields() As String, ByVal minUpper As Integer, ByVal firstIndex As Integer) As Integer
        Dim parts() As String = Nothing
        Dim count As Integer = ParseFields(text, separator, parts)
        ReDim fields(Math.Max(minUpper, count + firstIndex - 1))
        For i As Integer = 0 To fields.Length - 1
            fields(i) = ""
        Next
        For i As Integer = 1 To count
            fields(firstIndex + i - 1) = parts(i)
        Next
        Return count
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

    ''' <summary>
    ''' The 0-based position of text among the first index names (compared in upper case), given
    ''' back in index; -1 when none matches. The name lists are 1-based: names(1) is the first.
    ''' </summary>
    Public Sub LookupName(ByVal names() As String, ByRef index As Integer, ByVal text As String)
        Dim count As Integer = index
        index = -1
        If names Is Nothing Then Exit Sub
        For i As Integer = 1 To Math.Min(count, names.Length - 1)
            If UCase(names(i)) = text Then
                index = i - 1
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>Removes mark wherever it stands outside the parts enclosed by openMark and closeMark.</summary>
    Public Function RemoveOutside(ByVal text As String, ByVal mark As String, ByVal openMark As String, ByVal closeMark As String) As String
        Return ReplaceOutside(text, mark, "", openMark, closeMark)
    End Function

    ''' <summary>
    ''' Replaces mark by replacement wherever it stands outside the parts enclosed by openMark and
    ''' closeMark; the enclosed parts stay as they are.
    ''' </summary>
    Public Function ReplaceOutside(ByVal text As String, ByVal mark As String, ByVal replacement As String, ByVal openMark As String, ByVal closeMark As String) As String
        If String.IsNullOrEmpty(text) OrElse String.IsNullOrEmpty(mark) Then Return text
        Dim result As New System.Text.StringBuilder
        Dim inside As Boolean = False
        Dim pos As Integer = 0
        Do While pos < text.Length
            If inside AndAlso closeMark <> "" AndAlso String.CompareOrdinal(text, pos, closeMark, 0, closeMark.Length) = 0 Then
                inside = False
                result.Append(closeMark)
                pos += closeMark.Length
            ElseIf Not inside AndAlso openMark <> "" AndAlso String.CompareOrdinal(text, pos, openMark, 0, openMark.Length) = 0 Then
                inside = True
                result.Append(openMark)
                pos += openMark.Length
            ElseIf Not inside AndAlso String.CompareOrdinal(text, pos, mark, 0, mark.Length) = 0 Then
                result.Append(replacement)
                pos += mark.Length
            Else
                result.Append(text(pos))
                pos += 1
            End If
        Loop
        Return result.ToString()
    End Function

    ''' <summary>
    ''' Reads a list of numbers, split at blanks, tabs and the list separator of the culture, into
    ''' values(1..count) and returns count. Numbers outside minValue..maxValue and items that are no
    ''' number are left out. The callers pass 0 or 1 as kind; both read the same way.
    ''' </summary>
    Public Function FU_ReadArrayFromString(ByVal kind As Integer, ByVal text As String, ByRef values() As Double, ByVal minValue As Double, ByVal maxValue As Double) As Integer
        Dim separators As String = " " & ControlChars.Tab & Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
        Dim items() As String = If(text, "").Split(separators.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
        Dim number As Double
        Dim count As Integer = 0
        ReDim values(items.Length)
        For Each item As String In items
            If Double.TryParse(item, number) AndAlso number >= minValue AndAlso number <= maxValue Then
                count += 1
                values(count) = number
            End If
        Next
        Return count
    End Function

    ''' <summary>Splits a control name into its text and the number it ends with (0 when none).</summary>
    Public Sub SplitControlName(ByVal name As String, ByRef root As String, ByRef index As Integer)
        If name Is Nothing Then name = ""
        Dim cut As Integer = name.Length
        Do While cut > 0 AndAlso Char.IsDigit(name(cut - 1))
            cut -= 1
        Loop
        root = name.Substring(0, cut)
        index = If(cut < name.Length, CInt(name.Substring(cut)), 0)
    End Sub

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

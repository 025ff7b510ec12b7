''' <summary>
''' Splitting of definition lines, packed fields and value lists. Every split fills its array
''' from index 1 (slot 0 stays empty) and returns the number of parts.
''' </summary>
Public Module ColumnParser

    ''' <summary>Splits text at each separator; empty text gives no parts.</summary>
    Public Function SplitFields(ByVal text As String, ByVal separator As String, ByRef fields() As String) As Integer
        If text Is Nothing OrElse text = "" Then
            ReDim fields(0)
            Return 0
        End If
        Dim parts() As String
        If separator Is Nothing OrElse separator = "" Then
            parts = New String() {text}
        Else
            parts = text.Split(New String() {separator}, StringSplitOptions.None)
        End If
        ReDim fields(parts.Length)
        For i As Integer = 1 To parts.Length
            fields(i) = parts(i - 1)
        Next
        Return parts.Length
    End Function

    ''' <summary>
    ''' SplitFields for definition lines: the array is made at least minUpper long, so fixed
    ''' positions can be read without checking the count, and the parts start at firstIndex.
    ''' </summary>
    Public Function ParseFields(ByVal text As String, ByVal separator As String, ByRef fields() As String, ByVal minUpper As Integer, ByVal firstIndex As Integer) As Integer
        Dim parts() As String = Nothing
        Dim count As Integer = SplitFields(text, separator, parts)
        ReDim fields(Math.Max(minUpper, count + firstIndex - 1))
        For i As Integer = 0 To fields.Length - 1
            fields(i) = ""
        Next
        For i As Integer = 1 To count
            fields(firstIndex + i - 1) = parts(i)
        Next
        Return count
    End Function

    Public Function GetParams(ByVal text As String, ByVal separator As String, ByRef fields() As String) As Integer
        Return SplitFields(text, separator, fields)
    End Function

    Public Function SplitColumns(ByVal text As String, ByVal separator As String, ByRef fields() As String) As Integer
        Return SplitFields(text, separator, fields)
    End Function

    Public Function SplitToArray(ByVal text As String, ByVal separator As String, ByRef fields() As String) As Integer
        Return SplitFields(text, separator, fields)
    End Function

    ''' <summary>Splits at runs of blanks and tabs; leading and trailing blanks give no parts.</summary>
    Public Function Tokenize(ByVal text As String, ByRef tokens() As String) As Integer
        Dim parts() As String = If(text, "").Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
        ReDim tokens(parts.Length)
        For i As Integer = 1 To parts.Length
            tokens(i) = parts(i - 1)
        Next
        Return parts.Length
    End Function

    ''' <summary>A list of values: split at blanks and at the list separator of the culture.</summary>
    Public Function SplitValues(ByVal text As String, ByRef values() As String) As Integer
        Dim s As String = If(text, "")
        If Markers.ListSeparator <> "" Then s = s.Replace(Markers.ListSeparator, " ")
        Return Tokenize(s, values)
    End Function

    Public Sub ParseTextList(ByRef count As Integer, ByVal text As String, ByRef items() As String)
        count = SplitValues(text, items)
    End Sub

    ''' <summary>Ends a folder path with the directory separator.</summary>
    Public Sub NormalizePath(ByRef path As String)
        If path Is Nothing Then path = ""
        If path <> "" AndAlso Not path.EndsWith(IO.Path.DirectorySeparatorChar) AndAlso Not path.EndsWith(IO.Path.AltDirectorySeparatorChar) Then
            path &= IO.Path.DirectorySeparatorChar
        End If
    End Sub

End Module

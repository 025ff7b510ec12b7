Imports System.Globalization

''' <summary>Files and folders, and the items of a template file opened with DbSession.</summary>
Public Module FileChecker

    Public Enum AccessMode
        Read = 1
        Write = 2
    End Enum

    Public Function FileExists(ByVal path As String) As Boolean
        Return path IsNot Nothing AndAlso path <> "" AndAlso IO.File.Exists(path)
    End Function

    Public Function FolderExists(ByVal path As String) As Boolean
        Return path IsNot Nothing AndAlso path <> "" AndAlso IO.Directory.Exists(path)
    End Function

    Public Sub CreateFolder(ByVal path As String)
        If path Is Nothing OrElse path = "" Then Exit Sub
        IO.Directory.CreateDirectory(path)
    End Sub

    ''' <summary>1 when the folder (or file) exists, else 0.</summary>
    Public Function CheckFolder(ByVal path As String) As Integer
        If FolderExists(path) OrElse FileExists(path) Then Return 1
        Return 0
    End Function

    ' One item a line: a type letter, a colon and the value. Text keeps its line breaks through
    ' escapes, numbers and dates are written culture-free, so a file reads back the same
    ' anywhere.
    Public Sub WriteItem(ByVal template As DbSession, ByVal value As Object)
        Dim line As String
        If value Is Nothing OrElse IsDBNull(value) Then
            line = "N:"
        ElseIf TypeOf value Is String OrElse TypeOf value Is Char Then
            line = "S:" & CStr(value).Replace("\", "\\").Replace(vbCr, "\r").Replace(vbLf, "\n")
        ElseIf TypeOf value Is Boolean Then
            line = "B:" & If(CBool(value), "1", "0")
        ElseIf TypeOf value Is Date Then
            line = "T:" & CDate(value).ToString("o", CultureInfo.InvariantCulture)
        ElseIf TypeOf value Is Integer OrElse TypeOf value Is Short OrElse TypeOf value Is Long OrElse TypeOf value Is Byte Then
            line = "I:" & CLng(value).ToString(CultureInfo.InvariantCulture)
        Else
            line = "D:" & CDbl(value).ToString("R", CultureInfo.InvariantCulture)
        End If
        template.Writer.WriteLine(line)
    End Sub

    ''' <summary>Reads the next item; reading past the end of the file fails, as a file read does.</summary>
    Public Sub ReadItem(ByVal template As DbSession, ByRef value As Object)
        Dim line As String = template.Reader.ReadLine()
        If line Is Nothing Then Throw New IO.EndOfStreamException()
        If line.Length < 2 Then
            value = Nothing
            Exit Sub
        End If
        Dim text As String = line.Substring(2)
        Select Case line(0)
            Case "S"c
                Dim sb As New System.Text.StringBuilder(text.Length)
                Dim i As Integer = 0
                While i < text.Length
                    If text(i) = "\"c AndAlso i + 1 < text.Length Then
                        i += 1
                        Select Case text(i)
                            Case "r"c : sb.Append(vbCr)
                            Case "n"c : sb.Append(vbLf)
                            Case Else : sb.Append(text(i))
                        End Select
                    Else
                        sb.Append(text(i))
                    End If
                    i += 1
                End While
                value = sb.ToString()
            Case "B"c
                value = (text = "1")
            Case "T"c
                value = Date.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
            Case "I"c
                Dim n As Long = Long.Parse(text, CultureInfo.InvariantCulture)
                If n >= Integer.MinValue AndAlso n <= Integer.MaxValue Then value = CInt(n) Else value = n
            Case "D"c
                value = Double.Parse(text, CultureInfo.InvariantCulture)
            Case Else
                value = Nothing
        End Select
    End Sub

End Module

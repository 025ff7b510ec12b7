''' <summary>
''' Reads a number entry of a panel: a list of values ("0.1 0.2 0.5") or a series
''' ("0.1 TO 0.5 BY 0.1", the two words as the string table gives them; without BY the step is
''' 1). Every value must lie between minimum and maximum (both allowed). values gets the numbers
''' from index 1 and the count is returned; on a fault errorMsg gets the entry part at fault.
''' The name, mode, unit, index and panel arguments are taken as the callers pass them: the
''' reading does not depend on them.
''' </summary>
Public Module RangeParser

    Public Sub VerifyAndConvertToValues(ByVal text As String, ByVal name As String, ByVal maximum As Double, ByVal minimum As Double, ByVal mode1 As Integer, ByVal mode2 As Integer, ByVal unit As String, ByRef values() As Double, ByRef numCount As Integer, ByVal firstIndex As Integer, ByRef errorMsg As String, ByVal panel As Object, ByVal integersOnly As Boolean)
        numCount = ConvertEntry(text, maximum, minimum, values, errorMsg, integersOnly)
    End Sub

    Friend Function ConvertEntry(ByVal text As String, ByVal maximum As Double, ByVal minimum As Double, ByRef values() As Double, ByRef errorMsg As String, ByVal integersOnly As Boolean) As Integer
        Dim tokens() As String = Nothing
        Dim count As Integer = ColumnParser.SplitValues(UCase(If(text, "")), tokens)
        Dim result As New List(Of Double)
        errorMsg = ""
        Dim toWord As String = UCase(StringTable.Lookup(225136))
        Dim byWord As String = UCase(StringTable.Lookup(225141))
        Dim i As Integer = 1
        While i <= count AndAlso errorMsg = ""
            Dim first As Double
            If Not ReadNumber(tokens(i), first, errorMsg) Then Exit While
            If i + 2 <= count AndAlso tokens(i + 1) = toWord Then
                Dim last As Double, stepSize As Double = 1
                If Not ReadNumber(tokens(i + 2), last, errorMsg) Then Exit While
                i += 3
                If i + 1 <= count AndAlso tokens(i) = byWord Then
                    If Not ReadNumber(tokens(i + 1), stepSize, errorMsg) Then Exit While
                    i += 2
                End If
                If stepSize = 0 OrElse (last - first) / stepSize < 0 Then
                    errorMsg = Trim(text)
                    Exit While
                End If
                ' The small allowance keeps a last value that steps land on despite rounding.
                Dim n As Integer = CInt(Math.Floor((last - first) / stepSize + 0.0000001))
                For k As Integer = 0 To n
                    result.Add(Math.Round(first + k * stepSize, 12))
                Next
            Else
                result.Add(first)
                i += 1
            End If
        End While
        If errorMsg = "" AndAlso result.Count = 0 Then errorMsg = Trim(If(text, ""))
        If errorMsg = "" Then
            For Each v As Double In result
                If v < minimum OrElse v > maximum OrElse (integersOnly AndAlso v <> Math.Floor(v)) Then
                    errorMsg = CStr(v)
                    Exit For
                End If
            Next
        End If
        ReDim values(result.Count)
        For k As Integer = 1 To result.Count
            values(k) = result(k - 1)
        Next
        Return result.Count
    End Function

    Private Function ReadNumber(ByVal token As String, ByRef value As Double, ByRef errorMsg As String) As Boolean
        Dim fault As Integer
        NumericConverter.TryParseValue(token, value, fault)
        If fault <> 0 Then errorMsg = token
        Return fault = 0
    End Function

End Module

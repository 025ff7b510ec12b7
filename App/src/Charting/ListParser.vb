Namespace Charting
''' <summary>Reading lists of numbers that the user types into chart settings.</summary>
Module ListParser
    ''' <summary>
    ''' The numbers of a list typed with blanks, commas or semicolons between them, sorted upward into
    ''' values(1) to values(count); words that are not numbers are left out.
    ''' </summary>
    Public Sub ParseSortedNumbers(ByVal listText As String, ByRef count As Integer, ByRef values() As Double)
        count = 0
        ReDim values(0)
        If listText Is Nothing Then Exit Sub
        For Each word As String In listText.Split(New Char() {" "c, ","c, ";"c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If IsNumeric(word) Then
                count += 1
                ReDim Preserve values(count)
                values(count) = CDbl(word)
            End If
        Next
        Array.Sort(values, 1, count)
    End Sub
End Module
End Namespace

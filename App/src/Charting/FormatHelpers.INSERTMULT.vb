Namespace Charting
Partial Module FormatHelpers
    ''' <summary>
    ''' Writes out the products a fitted model's formula leaves implied, so that the expression
    ''' reader gets every one: a sign goes between a closing bracket, a digit or a letter and an
    ''' opening bracket that follows it (not after a function name, whose bracket holds its
    ''' argument), and between a closing bracket and a digit or letter. sign is the product sign;
    ''' blank means "*".
    ''' </summary>
    Public Sub INSERTMULT(ByRef formula As String, ByVal sign As String)
        If String.IsNullOrEmpty(formula) Then Exit Sub
        If String.IsNullOrEmpty(sign) Then sign = "*"
        Dim sb As New System.Text.StringBuilder
        Dim prev As Char = ControlChars.NullChar
        Dim wordStart As Integer = -1
        For k As Integer = 0 To formula.Length - 1
            Dim c As Char = formula(k)
            If prev <> ControlChars.NullChar Then
                If c = "("c AndAlso (prev = ")"c OrElse (Char.IsDigit(prev) AndAlso Not InWord(formula, k))) Then
                    sb.Append(sign)
                ElseIf prev = ")"c AndAlso (Char.IsLetterOrDigit(c) OrElse c = "."c) Then
                    sb.Append(sign)
                End If
            End If
            sb.Append(c)
            If Not Char.IsWhiteSpace(c) Then prev = c
        Next
        formula = sb.ToString()
    End Sub

    ''' <summary>True when the characters just before position k are part of a name (a letter
    ''' comes before the run of letters and digits ending at k - 1).</summary>
    Private Function InWord(ByVal text As String, ByVal k As Integer) As Boolean
        Dim j As Integer = k - 1
        While j >= 0 AndAlso (Char.IsLetterOrDigit(text(j)) OrElse text(j) = "."c OrElse text(j) = "_"c)
            If Char.IsLetter(text(j)) Then Return True
            j -= 1
        End While
        Return False
    End Function
End Module
End Namespace

Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' The output equals the input except that characters equal to resource 50052 are removed
    ''' outside groups. Group tracking follows the same delimiter and CloseFlag rules as
    ''' ReplaceUnquotedOperators.
    ''' </summary>
    Public Function StripParenthesizedText(ByVal onevariable As String) As String
        Dim x As String
        Dim Found As Boolean
        Dim length As Integer
        Dim nopen As Integer
        Dim CloseFlag As Boolean
        Dim TempString As String = ""

        length = onevariable.Length

        For nn As Integer = 1 To length
            x = Mid(onevariable, nn, 1)
            If x = ResourceStrings.GetString(175864) Then
                If Found Then
                    If Not CloseFlag Then
                        nopen = nopen + 1
                    Else : nopen = nopen - 1
                    End If
                    If nopen = 0 Then
                        Found = False
                    End If
                Else
                    Found = True
                    nopen = 1
                End If
                TempString = TempString & ResourceStrings.GetString(175864)
            ElseIf x = ResourceStrings.GetString(50052) Then
                If Found Then
                    TempString = TempString & x
                End If
            Else
                If Found Then
                    CloseFlag = True
                    TempString = TempString & x
                Else
                    TempString = TempString & x
                End If
            End If
        Next
        StripParenthesizedText = TempString
    End Function

End Module
End Namespace

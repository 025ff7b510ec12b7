''' <summary>
''' Turns the free text of a panel item (notes, file contents) into a form that holds no line
''' breaks or separators, so it can be stored as plain items of a template file, and back.
''' </summary>
Public Module PanelTextCodec

    Public Function Encode(ByVal text As String) As String
        If text Is Nothing OrElse text = "" Then Return ""
        Return System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(text))
    End Function

    ''' <summary>The text Encode was given; text that is not encoded comes back as it is.</summary>
    Public Function Decode(ByVal text As String) As String
        If text Is Nothing OrElse text = "" Then Return ""
        Try
            Return System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(text))
        Catch ex As FormatException
            Return text
        End Try
    End Function

End Module

''' <summary>
''' An open template file: items are written and read back one after the other, in the same
''' order (see FileChecker.WriteItem and ReadItem).
''' </summary>
Public Class DbSession

    Friend Reader As IO.StreamReader
    Friend Writer As IO.StreamWriter

    ''' <summary>Opens path for reading or writing (appending when append is set); False when it cannot.</summary>
    Public Function Open(ByVal mode As FileChecker.AccessMode, ByVal path As String, ByVal append As Boolean) As Boolean
        Close()
        Try
            If mode = FileChecker.AccessMode.Read Then
                Reader = New IO.StreamReader(path, System.Text.Encoding.UTF8)
            Else
                Writer = New IO.StreamWriter(path, append, System.Text.Encoding.UTF8)
            End If
            Return True
        Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is NotSupportedException
            Return False
        End Try
    End Function

    Public Sub Close()
        If Reader IsNot Nothing Then Reader.Dispose()
        If Writer IsNot Nothing Then Writer.Dispose()
        Reader = Nothing
        Writer = Nothing
    End Sub

End Class

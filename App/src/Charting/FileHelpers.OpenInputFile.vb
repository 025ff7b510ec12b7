Namespace Charting
Partial Module FileHelpers

    ''' <summary>
    ''' Whether fileName opens for reading: 1 when it does (the file is closed again), 0 when the
    ''' name is empty, the file is missing or it cannot be read.
    ''' </summary>
    Public Function OpenInputFile(ByVal fileName As String) As Integer
        If Not FileExists(fileName) Then Return 0
        Try
            Using IO.File.OpenRead(fileName)
            End Using
            Return 1
        Catch ex As IO.IOException
            Return 0
        Catch ex As UnauthorizedAccessException
            Return 0
        End Try
    End Function

End Module
End Namespace

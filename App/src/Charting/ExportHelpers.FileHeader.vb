Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Reads the header section in the order WriteTestValues writes it: the file version, the
    ''' title, then the placeholder fields (10 strings, 5 numbers, 5 integers, 5 flags).
    ''' </summary>
    Public Sub ReadHeader(ByRef header As ImportSettings.ImportHeader, ByVal f As DataFile)
        Dim i As Integer
        header.FileVersion = f.ReadDouble()
        header.Title = f.ReadString()
        For i = 1 To 10
            f.ReadString()
        Next
        For i = 1 To 5
            f.ReadDouble()
        Next
        For i = 1 To 5
            f.ReadInteger()
        Next
        For i = 1 To 5
            f.ReadBoolean()
        Next
    End Sub

End Module
End Namespace

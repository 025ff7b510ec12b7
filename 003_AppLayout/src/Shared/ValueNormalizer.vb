Public Module ValueNormalizer

    ''' <summary>
    ''' Brings a folder setting into the form the program uses (trimmed, ending with the
    ''' directory separator) and gives its state: 1 when the folder exists, 0 when it does not.
    ''' </summary>
    Public Sub Normalize(ByRef folder As String, ByRef state As Integer)
        folder = Trim(If(folder, ""))
        ColumnParser.NormalizePath(folder)
        state = If(FileChecker.FolderExists(folder), 1, 0)
    End Sub

End Module

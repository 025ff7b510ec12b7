Namespace Charting
Partial Module FileHelpers

    ''' <summary>
    ''' Opens the work file baseName &amp; extension of this session (in ReportSettings.SessionFolder)
    ''' into file. Mode 1 opens it in format as it is; any other mode opens it for writing (the
    ''' output form of format), which starts it anew. fileNumber is the old file number the
    ''' callers keep; the DataFile is the handle, and fileNumber is left as it is.
    ''' </summary>
    Public Function OpenDataFile(ByVal mode As Integer, ByVal baseName As String, ByVal extension As String, ByRef fileNumber As Integer, ByRef file As DataFile, ByVal format As StorageFormat) As Boolean
        If file Is Nothing Then file = New DataFile
        If mode <> 1 Then
            Select Case format
                Case StorageFormat.BinaryInput : format = StorageFormat.BinaryOutput
                Case StorageFormat.TextInput : format = StorageFormat.TextOutput
                Case StorageFormat.ObjectInput : format = StorageFormat.ObjectOutput
            End Select
        End If
        Return file.Open(format, IO.Path.Combine(ReportSettings.SessionFolder, baseName & extension), True)
    End Function

End Module
End Namespace

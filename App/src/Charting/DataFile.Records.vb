Imports System.IO

Namespace Charting
Partial Class DataFile

    ''' <summary>
    ''' Moves the position of a binary or object file, e.g. back to its start before the records
    ''' are read again.
    ''' </summary>
    Friend Sub Seek(ByVal offset As Long, ByVal origin As SeekOrigin)
        _stream.Seek(offset, origin)
    End Sub

    ''' <summary>
    ''' Reads the next whole record (a serializable structure, as an object file's Write stores it)
    ''' into record.
    ''' </summary>
    Friend Sub ReadRecord(Of T)(ByRef record As T)
        If _formatter Is Nothing Then _formatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        record = DirectCast(_formatter.Deserialize(_stream), T)
    End Sub

End Class
End Namespace

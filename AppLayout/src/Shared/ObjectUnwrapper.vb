Imports System.Runtime.Serialization.Formatters.Binary

Public Module ObjectUnwrapper

    ''' <summary>
    ''' A deep copy of a serializable object or structure: arrays inside it are copied too, so
    ''' changing the copy leaves the original as it was. Anything else comes back as it is.
    ''' </summary>
    Public Function CloneObject(ByVal source As Object) As Object
        If source Is Nothing OrElse Not source.GetType().IsSerializable Then Return source
        Using buffer As New IO.MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(buffer, source)
            buffer.Position = 0
            Return formatter.Deserialize(buffer)
        End Using
    End Function

    ''' <summary>
    ''' Loads a form before it is shown or used: its window is created. Reached through My.Forms,
    ''' a form that was closed in between comes back as a new instance.
    ''' </summary>
    Public Sub Unwrap(ByVal target As System.Windows.Forms.Form)
        Dim handle As IntPtr = target.Handle
    End Sub

End Module

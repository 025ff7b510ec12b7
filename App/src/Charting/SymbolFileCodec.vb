Namespace Charting
''' <summary>
''' The long texts of a saved panel (plot settings, names, expressions, template lines): packed so
''' that they hold no line breaks or separators and take less room in the file, and unpacked when
''' the file is read back.
''' </summary>
Public Module SymbolFileCodec

    Public Function Compress(ByVal text As String) As String
        If text Is Nothing OrElse text = "" Then Return ""
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(text)
        Using packed As New IO.MemoryStream()
            Using deflater As New IO.Compression.DeflateStream(packed, IO.Compression.CompressionMode.Compress, True)
                deflater.Write(bytes, 0, bytes.Length)
            End Using
            Return System.Convert.ToBase64String(packed.ToArray())
        End Using
    End Function

    ''' <summary>The text Compress was given; a text that is not packed comes back as it is.</summary>
    Public Function Decompress(ByVal text As String) As String
        If text Is Nothing OrElse text = "" Then Return ""
        Try
            Using packed As New IO.MemoryStream(System.Convert.FromBase64String(text))
                Using inflater As New IO.Compression.DeflateStream(packed, IO.Compression.CompressionMode.Decompress)
                    Using reader As New IO.StreamReader(inflater, System.Text.Encoding.UTF8)
                        Return reader.ReadToEnd()
                    End Using
                End Using
            End Using
        Catch ex As FormatException
            Return text
        Catch ex As IO.InvalidDataException
            Return text
        End Try
    End Function

End Module
End Namespace

Imports System.IO

Namespace Charting
Friend NotInheritable Class DataFile
    Friend _isOpen As Boolean
    Private _format As FileHelpers.StorageFormat
    Private _stream As FileStream
    Private _binaryReader As BinaryReader
    Private _binaryWriter As BinaryWriter
    Private _textReader As StreamReader
    Private _textWriter As StreamWriter
    Private _formatter As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

    Friend Function Open(ByVal mode As FileHelpers.StorageFormat, ByVal fileName As String, Optional ByVal silent As Boolean _
    = False) As Boolean
        ' This function is just an entry point. All error results in false

        _format = mode
        _isOpen = False

        Dim isWrite As Boolean = _
        mode = FileHelpers.StorageFormat.BinaryOutput Or mode = FileHelpers.StorageFormat.TextOutput Or _
         mode = FileHelpers.StorageFormat.ObjectOutput

        ' Check to see that the output directory exists
        Try

            Dim directoryName As String = Path.GetDirectoryName(fileName)

            If Not FileHelpers.IsValidDirectoryPath(directoryName) Then

                If isWrite Then
                    If MessageBox.Show(StringTable2.GetText(498015) & _
                    FormatHelpers.FormatPath(directoryName, False) & StringTable2.GetText(498038), _
                    StringTable2.GetText(498129), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        FileHelpers.MakeDirectory(directoryName)
                    Else
                        Return _isOpen
                    End If
                Else
                    Return _isOpen
                End If

            End If

            If isWrite Then

                Select Case _format
                    Case FileHelpers.StorageFormat.BinaryOutput
                        _stream = New FileStream(fileName, FileMode.Create, FileAccess.Write)
                        _binaryWriter = New BinaryWriter(_stream)

                    Case FileHelpers.StorageFormat.TextOutput
                        _textWriter = New StreamWriter(fileName)

                    Case FileHelpers.StorageFormat.ObjectOutput
                        _stream = New FileStream(fileName, FileMode.Create, FileAccess.Write)
                        _formatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

                End Select

                _isOpen = True

            Else

                If FileHelpers.FileExists(fileName) Then

                    Select Case _format
                        Case FileHelpers.StorageFormat.BinaryInput
                            _stream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
                            _binaryReader = New BinaryReader(_stream)

                        Case FileHelpers.StorageFormat.TextInput
                            _textReader = New StreamReader(fileName)

                        Case FileHelpers.StorageFormat.ObjectInput

                            _stream = New FileStream(fileName, FileMode.Open, FileAccess.Read)

                            _formatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

                    End Select

                    _isOpen = True

                End If

            End If

        Catch ex As Exception
            If Not silent Then
                Dim result As DialogResult = MessageBox.Show(ex.Message, StringTable2.GetText(265176), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try

        Return _isOpen

    End Function

    Friend Function Close() As Boolean
        If _isOpen Then
            Try
                Select Case _format
                    Case FileHelpers.StorageFormat.BinaryInput
                        _binaryReader.Close()
                        _stream.Close()
                    Case FileHelpers.StorageFormat.BinaryOutput
                        _binaryWriter.Close()
                        _stream.Close()
                    Case FileHelpers.StorageFormat.TextInput
                        _textReader.Close()
                    Case FileHelpers.StorageFormat.TextOutput
                        _textWriter.Close()
                    Case FileHelpers.StorageFormat.ObjectInput
                        _stream.Close()
                        _formatter = Nothing
                    Case FileHelpers.StorageFormat.ObjectOutput
                        _stream.Close()
                        _formatter = Nothing
                End Select
                _isOpen = False
            Catch ex As Exception
                _isOpen = False
            End Try
        End If
        Return Not _isOpen
    End Function

End Class
End Namespace

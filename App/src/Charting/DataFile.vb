Imports System.IO

Namespace Charting
''' <summary>
''' Wraps one file opened in one of six storage formats (binary, text or serialized object, each for
''' input or output); Open creates only the reader or writer that the format needs, and the other
''' methods pick their path from the format.
''' </summary>
Friend NotInheritable Class DataFile
    ''' <summary>
    ''' Set to True only after Open has created the reader or writer for the format; Close does
    ''' nothing unless it is set.
    ''' </summary>
    Friend _isOpen As Boolean
    ''' <summary>
    ''' Set by Open even when opening fails, so a later Close or read still switches on the last
    ''' requested format.
    ''' </summary>
    Private _format As FileHelpers.StorageFormat
    ''' <summary>
    ''' Used by the binary and object formats; the text formats never set it, so AtEndOfFile and
    ''' GetLength read text lengths from the reader or writer instead.
    ''' </summary>
    Private _stream As FileStream
    Private _binaryReader As BinaryReader
    Private _binaryWriter As BinaryWriter
    Private _textReader As StreamReader
    Private _textWriter As StreamWriter
    ''' <summary>
    ''' Used by both object formats to serialize to and deserialize from _stream, one value per
    ''' call.
    ''' </summary>
    Private _formatter As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

    ''' <summary>
    ''' Returns False without opening when a missing directory is not created, when an input file
    ''' does not exist, or when anything throws; silent suppresses only the error box, not the
    ''' question about creating the directory.
    ''' </summary>
    Friend Function Open(ByVal mode As FileHelpers.StorageFormat, ByVal fileName As String, Optional ByVal silent As Boolean _
    = False) As Boolean
        ' This function is just an entry point. All error results in false

        _format = mode
        _isOpen = False

        ' Only the three output formats count as writes; every other format takes the read path
        ' below.
        Dim isWrite As Boolean = _
        mode = FileHelpers.StorageFormat.BinaryOutput Or mode = FileHelpers.StorageFormat.TextOutput Or _
         mode = FileHelpers.StorageFormat.ObjectOutput

        ' Check to see that the output directory exists
        Try

            Dim directoryName As String = Path.GetDirectoryName(fileName)

            ' For a read, a missing directory ends here with False and no message; for a write,
            ' the user is asked whether to create it.
            If Not FileHelpers.IsValidDirectoryPath(directoryName) Then

                If isWrite Then
                    If MessageBox.Show(StringTable2.GetText(498015) & _
                    FormatHelpers.FormatPath(directoryName, False) & StringTable2.GetText(498038), _
                    StringTable2.GetText(498129), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        FileHelpers.MakeDirectory(directoryName)
                    Else
                        ' _isOpen was cleared above, so this returns False.
                        Return _isOpen
                    End If
                Else
                    Return _isOpen
                End If

            End If

            If isWrite Then

                Select Case _format
                    Case FileHelpers.StorageFormat.BinaryOutput
                        ' FileMode.Create truncates an existing file, so earlier contents are
                        ' lost.
                        _stream = New FileStream(fileName, FileMode.Create, FileAccess.Write)
                        _binaryWriter = New BinaryWriter(_stream)

                    Case FileHelpers.StorageFormat.TextOutput
                        ' This StreamWriter constructor overwrites an existing file rather than
                        ' appending to it.
                        _textWriter = New StreamWriter(fileName)

                    Case FileHelpers.StorageFormat.ObjectOutput
                        _stream = New FileStream(fileName, FileMode.Create, FileAccess.Write)
                        _formatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

                End Select

                _isOpen = True

            Else

                ' A missing input file leaves _isOpen False without any message.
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
            ' Only this message depends on silent; the return value is False either way.
            If Not silent Then
                MessageBox.Show(ex.Message, StringTable2.GetText(265176), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try

        Return _isOpen

    End Function

    ''' <summary>
    ''' Returns True when the file ends closed or was never open, and False only if a close throws;
    ''' _isOpen is cleared in both cases, so a second call does nothing.
    ''' </summary>
    Friend Function Close() As Boolean
        If _isOpen Then
            Try
                Select Case _format
                    Case FileHelpers.StorageFormat.BinaryInput
                        ' The reader closes its underlying stream as well, so the following close
                        ' of _stream has nothing left to release.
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
                Return False
            End Try
        End If
        Return Not _isOpen
    End Function

    ''' <summary>
    ''' Writes one value: a binary file writes it in its own type, an object file serializes it, a
    ''' text file writes it as a line (numbers in invariant form, so that the typed reads take it back).
    ''' </summary>
    Friend Sub Write(ByVal value As Object)
        ' In a binary file, the runtime type chooses the writer overload, so the written width
        ' matches the typed read: an Int16 takes two bytes and is read back with ReadShort.
        Select Case _format
            Case FileHelpers.StorageFormat.BinaryOutput
                ' Nothing has no type to ask, so it is handled as a String and written as an empty
                ' string.
                Select Case Type.GetTypeCode(If(value Is Nothing, GetType(String), value.GetType()))
                    Case TypeCode.Byte : _binaryWriter.Write(CByte(value))
                    Case TypeCode.Boolean : _binaryWriter.Write(CBool(value))
                    Case TypeCode.Int16 : _binaryWriter.Write(CShort(value))
                    Case TypeCode.Int32 : _binaryWriter.Write(CInt(value))
                    Case TypeCode.Int64 : _binaryWriter.Write(CLng(value))
                    Case TypeCode.Single : _binaryWriter.Write(CSng(value))
                    Case TypeCode.Double : _binaryWriter.Write(CDbl(value))
                    ' Decimal, Date, Char and any other type are written as strings, so they must
                    ' be read back with ReadString.
                    Case Else : _binaryWriter.Write(If(value Is Nothing, "", CStr(value)))
                End Select
            Case FileHelpers.StorageFormat.ObjectOutput
                ' Each call appends one serialized value, and ReadItem deserializes values in the
                ' same order.
                _formatter.Serialize(_stream, value)
            Case Else
                If TypeOf value Is Double OrElse TypeOf value Is Single Then
                    ' The "R" format and the invariant culture let ReadNumber parse the exact
                    ' value back in any locale: 0.1 is written as "0.1", never "0,1".
                    _textWriter.WriteLine(DirectCast(value, IFormattable).ToString("R", Globalization.CultureInfo.InvariantCulture))
                ElseIf TypeOf value Is IFormattable Then
                    _textWriter.WriteLine(DirectCast(value, IFormattable).ToString(Nothing, Globalization.CultureInfo.InvariantCulture))
                Else
                    ' Strings and Booleans are written as their text, for example "True", which
                    ' ReadBoolean converts back with CBool; Nothing writes an empty line.
                    _textWriter.WriteLine(value)
                End If
        End Select
    End Sub

    Friend Sub WriteValue(ByVal value As Object)
        Write(value)
    End Sub

    Friend Sub WriteNumber(ByVal value As Object)
        Write(value)
    End Sub

    ''' <summary>The next line of a text file; also given back through line. Nothing at the end.</summary>
    Friend Function ReadLine(Optional ByRef line As String = Nothing) As String
        ' Reads the text file only, and returns Nothing once the file is exhausted.
        line = _textReader.ReadLine()
        Return line
    End Function

    Friend Function GetNextLine() As String
        Return ReadLine()
    End Function

    Friend Function AtEndOfFile() As Boolean
        ' Peek returns -1 once no character remains; binary and object files compare the stream
        ' position with the length instead.
        If _format = FileHelpers.StorageFormat.TextInput Then Return _textReader.Peek() < 0
        Return _stream.Position >= _stream.Length
    End Function

    Friend Function EndOfFile() As Boolean
        Return AtEndOfFile()
    End Function

    Friend Function IsEndOfFile() As Boolean
        Return AtEndOfFile()
    End Function

    ''' <summary>The length of the open file in bytes.</summary>
    Friend Function GetLength() As Long
        ' The text formats have no _stream, so the length comes from the reader's or writer's base
        ' stream.
        If _format = FileHelpers.StorageFormat.TextInput Then Return _textReader.BaseStream.Length
        If _format = FileHelpers.StorageFormat.TextOutput Then Return _textWriter.BaseStream.Length
        Return _stream.Length
    End Function

    ''' <summary>The next value of an object or text file, for the typed reads.</summary>
    Private Function ReadItem() As Object
        ' Object files return the next deserialized value; text files return the next line, or
        ' Nothing at the end.
        If _format = FileHelpers.StorageFormat.ObjectInput Then Return _formatter.Deserialize(_stream)
        Return _textReader.ReadLine()
    End Function

    Private Function ReadNumber() As Double
        Dim item As Object = ReadItem()
        ' Text lines are parsed with the same invariant culture that Write used, while object
        ' values are converted directly; "3.5" becomes 3.5, and ReadInteger then rounds it to 4
        ' through CInt.
        If TypeOf item Is String Then Return Double.Parse(CStr(item), Globalization.CultureInfo.InvariantCulture)
        Return CDbl(item)
    End Function

    Friend Function ReadByte() As Byte
        ' The binary reads consume exactly the width that Write chose for the value's type, so
        ' reads must follow the same order and types as the writes.
        If _format = FileHelpers.StorageFormat.BinaryInput Then Return _binaryReader.ReadByte()
        Return CByte(ReadNumber())
    End Function

    Friend Function ReadShort() As Short
        If _format = FileHelpers.StorageFormat.BinaryInput Then Return _binaryReader.ReadInt16()
        Return CShort(ReadNumber())
    End Function

    Friend Function ReadInteger() As Integer
        If _format = FileHelpers.StorageFormat.BinaryInput Then Return _binaryReader.ReadInt32()
        Return CInt(ReadNumber())
    End Function

    Friend Function ReadLong() As Long
        If _format = FileHelpers.StorageFormat.BinaryInput Then Return _binaryReader.ReadInt64()
        Return CLng(ReadNumber())
    End Function

    Friend Function ReadSingle() As Single
        If _format = FileHelpers.StorageFormat.BinaryInput Then Return _binaryReader.ReadSingle()
        Return CSng(ReadNumber())
    End Function

    Friend Function ReadDouble() As Double
        If _format = FileHelpers.StorageFormat.BinaryInput Then Return _binaryReader.ReadDouble()
        Return ReadNumber()
    End Function

    Friend Function ReadBoolean() As Boolean
        If _format = FileHelpers.StorageFormat.BinaryInput Then Return _binaryReader.ReadBoolean()
        ' In text files, the line "True" or "False" converts through CBool; in object files, the
        ' stored Boolean is returned.
        Return CBool(ReadItem())
    End Function

    Friend Function ReadString() As String
        If _format = FileHelpers.StorageFormat.BinaryInput Then Return _binaryReader.ReadString()
        ' Binary files use the length-prefixed string that BinaryWriter wrote; other formats
        ' convert the next item to text.
        Return CStr(ReadItem())
    End Function

    Friend Function ReadText() As String
        Return ReadString()
    End Function

End Class
End Namespace

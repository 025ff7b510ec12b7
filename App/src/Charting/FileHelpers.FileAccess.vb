Namespace Charting
Partial Module FileHelpers

    ''' <summary>
    ''' How a DataFile is opened. The other names are the same modes as callers name them: Input,
    ''' Output, Sequential and the text names are the line files; Binary, ReadBinary and WriteBinary the
    ''' typed binary files.
    ''' </summary>
    Public Enum StorageFormat
        BinaryInput
        BinaryOutput
        TextInput
        TextOutput
        ObjectInput
        ObjectOutput
        Input = TextInput
        Output = TextOutput
        Sequential = TextInput
        Text = TextInput
        PlainText = TextInput
        TextFile = TextInput
        ReadBinary = BinaryInput
        WriteBinary = BinaryOutput
        Binary = BinaryInput
    End Enum

    Public Function FileExists(ByVal fileName As String) As Boolean
        Return Not String.IsNullOrEmpty(fileName) AndAlso IO.File.Exists(fileName)
    End Function

    Public Sub DeleteFile(ByVal fileName As String)
        If FileExists(fileName) Then IO.File.Delete(fileName)
    End Sub

    Public Sub MakeDirectory(ByVal directoryName As String)
        IO.Directory.CreateDirectory(directoryName)
    End Sub

    ''' <summary>
    ''' Splits a path after its last separator: the folder keeps the separator, a bare file name
    ''' gives an empty folder.
    ''' </summary>
    Public Sub SplitPath(ByVal fullPath As String, ByRef folder As String, ByRef fileName As String)
        If fullPath Is Nothing Then fullPath = ""
        Dim cut As Integer = fullPath.LastIndexOfAny(New Char() {IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar, IO.Path.VolumeSeparatorChar})
        folder = fullPath.Substring(0, cut + 1)
        fileName = fullPath.Substring(cut + 1)
    End Sub

    ''' <summary>Length of a text, Nothing counting as empty.</summary>
    Public Function TextLength(ByVal text As String) As Integer
        Return Len(text)
    End Function

    ''' <summary>
    ''' A new file name for a chart's metafile in the temporary folder: the base name with the
    ''' first number whose file does not exist yet, and the suffix (an extension or a tag).
    ''' </summary>
    Public Function MakeMetaFileName(ByVal baseName As String, ByVal suffix As String) As String
        ' A base given with a leading folder separator ("\Chart") names a file in the temporary folder too.
        baseName = If(baseName, "").TrimStart("\"c, "/"c)
        Dim number As Integer = 1
        Dim fileName As String
        Do
            fileName = IO.Path.Combine(IO.Path.GetTempPath(), baseName & number & suffix)
            number += 1
        Loop While FileExists(fileName)
        Return fileName
    End Function
End Module
End Namespace

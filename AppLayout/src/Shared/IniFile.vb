Imports System.IO

''' <summary>
''' The settings file the program keeps: one text file in the user's application-data folder,
''' held in memory once opened. Entries are found by a root (IniSections), a group and a key,
''' and stored as "[root:group]" sections of "key=value" lines.
''' </summary>
Public Module IniFile

    ''' <summary>
    ''' The storage roots. Each pair names one root: the callers write the dates under Dates and
    ''' read them under Machine, the folder entry under Folders and User, the favourites and
    ''' recent pages under Settings and General, the panel file lists under MRU and Main.
    ''' </summary>
    Public Enum IniSections
        Machine = 1
        Dates = Machine
        User = 2
        Folders = User
        General = 3
        Settings = General
        Main = 4
        MRU = Main
    End Enum

    Private ReadOnly Entries As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
    Private FilePath As String = ""
    Private IsOpen As Boolean

    ''' <summary>Opens the settings file (the program's own when fileName is empty) and reads all of it.</summary>
    Public Sub Open(Optional ByVal fileName As String = "")
        If fileName = "" Then
            Dim appName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
            fileName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), appName, appName & ".ini")
        End If
        FilePath = fileName
        Entries.Clear()
        IsOpen = True
        LoadFile(FilePath, 0, False)
    End Sub

    ''' <summary>
    ''' The stored value, or defaultValue when the entry is absent. As with a fixed read buffer,
    ''' at most bufferSize - 1 characters come back.
    ''' </summary>
    Public Function ReadValue(ByVal root As IniSections, ByVal group As String, ByVal key As String, ByVal defaultValue As Object, ByVal bufferSize As Integer) As String
        EnsureOpen()
        Dim result As String = Nothing
        Dim sect As Dictionary(Of String, String) = Nothing
        If Not (Entries.TryGetValue(SectionName(root, group), sect) AndAlso sect.TryGetValue(key, result)) Then
            result = CStr(defaultValue)
        End If
        If result Is Nothing Then result = ""
        If bufferSize > 0 AndAlso result.Length > bufferSize - 1 Then result = result.Substring(0, bufferSize - 1)
        Return result
    End Function

    ''' <summary>The path of a system folder, by its shell folder number (35: common application data).</summary>
    Public Function ReadValue(ByVal folderId As Integer) As String
        Try
            Return Environment.GetFolderPath(CType(folderId, Environment.SpecialFolder))
        Catch ex As ArgumentException
            Return ""
        End Try
    End Function

    Public Function ReadString(ByVal root As IniSections, ByVal group As String, ByVal key As String, ByVal defaultValue As Object, ByVal bufferSize As Integer) As String
        Return ReadValue(root, group, key, defaultValue, bufferSize)
    End Function

    ''' <summary>Stores a value; with saveNow the file is written at once.</summary>
    Public Sub WriteValue(ByVal root As IniSections, ByVal group As String, ByVal key As String, ByVal value As Object, ByVal saveNow As Boolean)
        EnsureOpen()
        Dim name As String = SectionName(root, group)
        If Not Entries.ContainsKey(name) Then Entries(name) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Entries(name)(key) = If(value Is Nothing, "", CStr(value))
        If saveNow Then WriteSettings()
    End Sub

    Public Sub WriteKey(ByVal root As IniSections, ByVal group As String, ByVal key As String, ByVal value As Object, ByVal saveNow As Boolean)
        WriteValue(root, group, key, value, saveNow)
    End Sub

    ''' <summary>The number a stored text stands for (0 when it is not a number).</summary>
    Public Function ParseValue(ByVal text As String) As Double
        Return NumericConverter.ParseNumber(text)
    End Function

    ''' <summary>The stored initial capacity (General root, no group), or defaultValue.</summary>
    Public Function ReadCapacity(ByVal defaultValue As Integer) As Integer
        Dim n As Double = NumericConverter.ParseNumber(ReadValue(IniSections.General, "", "InitialCapacity", defaultValue, 500))
        If n < 1 Then Return defaultValue
        Return CInt(n)
    End Function

    ' The Read* steps of the startup read one root again from a settings file (the program's
    ' own when fileName is empty). With keepCurrent, entries already held are not replaced.
    Public Sub ReadGeneral(ByVal fileName As String, ByVal keepCurrent As Boolean)
        LoadRoot(IniSections.General, fileName, keepCurrent)
    End Sub

    Public Sub ReadLayout(ByVal fileName As String, ByVal keepCurrent As Boolean)
        LoadRoot(IniSections.Main, fileName, keepCurrent)
    End Sub

    Public Sub ReadPrinting(ByVal fileName As String, ByVal keepCurrent As Boolean)
        LoadRoot(IniSections.User, fileName, keepCurrent)
    End Sub

    Public Sub ReadDefaults()
        LoadRoot(IniSections.Machine, "", False)
    End Sub

    Public Sub ReadRecentFiles()
        LoadRoot(IniSections.MRU, "", False)
    End Sub

    ''' <summary>Writes every entry held to the settings file.</summary>
    Public Sub WriteSettings()
        If Not IsOpen OrElse FilePath = "" Then Exit Sub
        Dim dir As String = Path.GetDirectoryName(FilePath)
        If dir <> "" AndAlso Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
        Using w As New StreamWriter(FilePath, False, System.Text.Encoding.UTF8)
            For Each sect As KeyValuePair(Of String, Dictionary(Of String, String)) In Entries
                w.WriteLine("[" & sect.Key & "]")
                For Each entry As KeyValuePair(Of String, String) In sect.Value
                    w.WriteLine(entry.Key & "=" & entry.Value.Replace(vbCrLf, " ").Replace(vbLf, " "))
                Next
                w.WriteLine()
            Next
        End Using
    End Sub

    ''' <summary>Writes the file and closes it: the next access opens it again.</summary>
    Public Sub Flush()
        WriteSettings()
        Entries.Clear()
        IsOpen = False
    End Sub

    Private Sub EnsureOpen()
        If Not IsOpen Then Open(FilePath)
    End Sub

    Private Function SectionName(ByVal root As IniSections, ByVal group As String) As String
        Return CInt(root).ToString() & ":" & group
    End Function

    Private Sub LoadRoot(ByVal root As IniSections, ByVal fileName As String, ByVal keepCurrent As Boolean)
        EnsureOpen()
        If fileName = "" Then fileName = FilePath
        LoadFile(fileName, root, keepCurrent)
    End Sub

    ' Reads the sections of one root (0: every root) from fileName into the entries held.
    Private Sub LoadFile(ByVal fileName As String, ByVal root As Integer, ByVal keepCurrent As Boolean)
        If fileName = "" OrElse Not File.Exists(fileName) Then Exit Sub
        Dim prefix As String = CStr(root) & ":"
        Dim sect As Dictionary(Of String, String) = Nothing
        For Each line As String In File.ReadAllLines(fileName, System.Text.Encoding.UTF8)
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                Dim name As String = line.Substring(1, line.Length - 2)
                If root = 0 OrElse name.StartsWith(prefix) Then
                    If Not Entries.TryGetValue(name, sect) Then
                        sect = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        Entries(name) = sect
                    End If
                Else
                    sect = Nothing
                End If
            ElseIf sect IsNot Nothing Then
                Dim eq As Integer = line.IndexOf("="c)
                If eq > 0 Then
                    Dim key As String = line.Substring(0, eq)
                    If Not (keepCurrent AndAlso sect.ContainsKey(key)) Then sect(key) = line.Substring(eq + 1)
                End If
            End If
        Next
    End Sub

End Module

''' <summary>The grid sizes of the data screens, as kept in the settings file.</summary>
Public Module ScreenSettings

    Public RowHeight As Integer
    Public ColumnWidth As Integer
    Public GridRows As Integer
    Public GridColumns As Integer

    ''' <summary>
    ''' The full path of a document named in a panel: a name without a folder is taken from
    ''' the program's folder.
    ''' </summary>
    Public Function ResolveFileName(ByVal fileName As String) As String
        If fileName Is Nothing OrElse Trim(fileName) = "" Then Return ""
        fileName = Trim(fileName)
        If IO.Path.IsPathRooted(fileName) Then Return fileName
        Return IO.Path.Combine(Application.StartupPath, fileName)
    End Function

End Module

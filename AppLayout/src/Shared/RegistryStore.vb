''' <summary>Values the installation keeps in the registry.</summary>
Public Module RegistryStore

    ''' <summary>
    ''' The value valueName under subKey of a registry root (1 classes root, 2 current user,
    ''' 3 local machine, 4 users), or defaultValue when it is not there.
    ''' </summary>
    Public Function ReadValue(ByVal root As Integer, ByVal subKey As String, ByVal valueName As String, ByVal defaultValue As String) As String
        Dim baseKey As Microsoft.Win32.RegistryKey
        Select Case root
            Case 1 : baseKey = Microsoft.Win32.Registry.ClassesRoot
            Case 2 : baseKey = Microsoft.Win32.Registry.CurrentUser
            Case 3 : baseKey = Microsoft.Win32.Registry.LocalMachine
            Case 4 : baseKey = Microsoft.Win32.Registry.Users
            Case Else : Return defaultValue
        End Select
        Try
            Dim key As Microsoft.Win32.RegistryKey = If(subKey = "", baseKey, baseKey.OpenSubKey(subKey))
            If key Is Nothing Then Return defaultValue
            Dim value As Object = key.GetValue(valueName)
            ' The root keys are shared and stay open.
            If key IsNot baseKey Then key.Close()
            If value Is Nothing Then Return defaultValue
            Return CStr(value)
        Catch ex As Exception When TypeOf ex Is Security.SecurityException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is IO.IOException
            Return defaultValue
        End Try
    End Function

End Module

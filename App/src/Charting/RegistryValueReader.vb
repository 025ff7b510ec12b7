Namespace Charting
Module RegistryValueReader

#Region " Registry Values "
    ''' <summary>
    ''' Hive 0 or 2 reads the product's subkey under current user, 1 or 3 under local machine; 4 and
    ''' 5 read a fixed key from local machine and current user.
    ''' </summary>
    Public Function ReadRegistryValue(ByRef hive As Integer, ByRef subKeyName As String, ByRef valueName As String, ByRef defaultValue As String) As String

        Dim ReturnedValue As String
        Dim key As Microsoft.Win32.RegistryKey
        Dim Key1 As String
        Select Case hive

            Case 0, 2
                'Specifies the current user section in the registry
                Key1 = ReportSettings.Registry_Renlevo & StringTable2.GetText(148695) & subKeyName & StringTable2.GetText(148695)
                key = AppContext.RegistryAccess.Registry.CurrentUser.OpenSubKey(Key1)

            Case 1, 3
                'Specifies the local machine section in the registry
                Key1 = ReportSettings.Registry_Renlevo & StringTable2.GetText(148695) & subKeyName & StringTable2.GetText(148695)
                key = AppContext.RegistryAccess.Registry.LocalMachine.OpenSubKey(Key1)

            Case 4
                'Specifies the local machine section in the registry
                Key1 = StringTable2.GetText(512557)
                key = AppContext.RegistryAccess.Registry.LocalMachine.OpenSubKey(Key1)
            Case 5
                'Specifies the current user section in the registry
                Key1 = StringTable2.GetText(512557)
                key = AppContext.RegistryAccess.Registry.CurrentUser.OpenSubKey(Key1)
        End Select
        ' Any other hive leaves key Nothing, so it also returns "".
        If key Is Nothing Then
            ' A missing key gives "", not the caller's default.
            ReturnedValue = ""
        Else
            ' The default applies only when the value is missing, and is trimmed too.
            ReturnedValue = Trim(CStr(key.GetValue(valueName, defaultValue)))
            key.Close()
        End If
        Return ReturnedValue
    End Function
#End Region

End Module
End Namespace

Partial Module CalendarState
    Public Sub ProcessSettingsStep(ByRef d As Integer)
        Select Case d
            Case 0
                With SharedState.Store
                    .Dpi = CInt(Val(IniFile.ReadValue(IniFile.IniSections.Machine, ResourceStrings.Lookup(255336), ResourceStrings.Lookup(299331), ResourceStrings.Lookup(1976), 500)))
                    .FileName = IniFile.ReadValue(IniFile.IniSections.User, ResourceStrings.Lookup(299370), ResourceStrings.Lookup(299379), ResourceStrings.Lookup(1976), 500)
                    .Scale = IniFile.ParseValue(.FileName)
                    .Visible = IniFile.ReadValue(IniFile.IniSections.Machine, ResourceStrings.Lookup(255336), ResourceStrings.Lookup(299418), ResourceStrings.Lookup(1976), 500) = ResourceStrings.Lookup(20279)
                End With
            Case 1
                Dim reg_val As String = Trim(SharedState.Store.FileName)
                If Len(reg_val) > 0 Then
                    IniFile.WriteValue(IniFile.IniSections.User, ResourceStrings.Lookup(299370), ResourceStrings.Lookup(299379), reg_val, True)
                Else
                    IniFile.WriteValue(IniFile.IniSections.User, ResourceStrings.Lookup(299370), ResourceStrings.Lookup(299379), ResourceStrings.Lookup(1976), True)
                End If
        End Select
    End Sub

    Public Sub ValidateLicense()
        While True
            RefreshStatus()
            Select Case SharedState.Store.Status
                Case ReportModule.StatusCode.Ready
                    SharedState.Store.Footer = ResourceStrings.Lookup(299425)
                    SharedState.Store.Prefix = ResourceStrings.Lookup(299454)
                Case ReportModule.StatusCode.Queued
                    SharedState.Store.Footer = ""
                    SharedState.Store.Prefix = ResourceStrings.Lookup(299479)
                Case ReportModule.StatusCode.Failed
                    If Today.ToOADate > SharedState.Store.Opacity - 31 Then
                        SharedState.Store.Footer = ResourceStrings.Lookup(299544) & Date.FromOADate(SharedState.Store.Opacity).ToShortDateString & ResourceStrings.Lookup(62606)
                    Else
                        SharedState.Store.Footer = ""
                    End If
                    SharedState.Store.Prefix = ResourceStrings.Lookup(299585) & Date.FromOADate(SharedState.Store.Opacity).ToShortDateString & ResourceStrings.Lookup(62606)
                Case ReportModule.StatusCode.Skipped
                    SharedState.Store.Footer = ResourceStrings.Lookup(299652)
                    SharedState.Store.Prefix = ResourceStrings.Lookup(299687)
                Case ReportModule.StatusCode.Running
                    If Today.ToOADate > SharedState.Store.Opacity - 31 Then
                        SharedState.Store.Footer = ResourceStrings.Lookup(299748) & Date.FromOADate(SharedState.Store.Opacity).ToShortDateString & ResourceStrings.Lookup(62606)
                    Else
                        SharedState.Store.Footer = ResourceStrings.Lookup(299809)
                    End If
                    SharedState.Store.Prefix = ResourceStrings.Lookup(299844) & Date.FromOADate(SharedState.Store.Opacity).ToShortDateString & ResourceStrings.Lookup(62606)
                Case ReportModule.StatusCode.Paused
                    SharedState.Store.Footer = ResourceStrings.Lookup(299901)
                    SharedState.Store.Prefix = ResourceStrings.Lookup(299956)
                Case ReportModule.StatusCode.Completed
                    If Today.ToOADate > SharedState.Store.Opacity - 31 Then
                        SharedState.Store.Footer = ResourceStrings.Lookup(300007) & Date.FromOADate(SharedState.Store.Opacity).ToShortDateString & ResourceStrings.Lookup(62606)
                    Else
                        SharedState.Store.Footer = ResourceStrings.Lookup(300076)
                    End If
                    SharedState.Store.Prefix = ResourceStrings.Lookup(300119) & Date.FromOADate(SharedState.Store.Opacity).ToShortDateString & ResourceStrings.Lookup(62606)
                Case ReportModule.StatusCode.Cancelled
                    SharedState.Store.Footer = ResourceStrings.Lookup(300184)
                    SharedState.Store.Prefix = ResourceStrings.Lookup(300247)
                Case ReportModule.StatusCode.Pending, ReportModule.StatusCode.Retrying
                    SharedState.Store.Padding = CInt(SharedState.Store.Opacity - SharedState.Store.Quality + 1)
                    SharedState.Store.Footer = ResourceStrings.Lookup(300306) & SharedState.Store.Padding & ResourceStrings.Lookup(300381)
                    SharedState.Store.Prefix = ResourceStrings.Lookup(300418) & SharedState.Store.Padding & ResourceStrings.Lookup(300381)
                Case ReportModule.StatusCode.None
                    SharedState.Store.Padding = CInt(SharedState.Store.Opacity - SharedState.Store.Quality + 1)
                    SharedState.Store.Footer = ResourceStrings.Lookup(300489) & SharedState.Store.Padding & ResourceStrings.Lookup(300381)
                    SharedState.Store.Prefix = ResourceStrings.Lookup(300546) & SharedState.Store.Padding & ResourceStrings.Lookup(300381)
                Case ReportModule.StatusCode.Timeout, ReportModule.StatusCode.Aborted
                    SharedState.Store.Footer = ResourceStrings.Lookup(300599)
                    SharedState.Store.Prefix = ResourceStrings.Lookup(300650)
                Case ReportModule.StatusCode.Unknown
                    SharedState.Store.Footer = ResourceStrings.Lookup(300697)
                    SharedState.Store.Prefix = ResourceStrings.Lookup(300770)
                Case ReportModule.StatusCode.Rejected
                    SharedState.Store.Footer = ResourceStrings.Lookup(300839)
                    SharedState.Store.Prefix = ResourceStrings.Lookup(300910)
                Case Else
                    SharedState.Store.Footer = ResourceStrings.Lookup(300977)
                    SharedState.Store.Prefix = ResourceStrings.Lookup(301006)
            End Select
            If Not (SharedState.Store.Compressed Or (SharedState.Store.Status = ReportModule.StatusCode.Pending Or SharedState.Store.Status = ReportModule.StatusCode.Retrying Or SharedState.Store.Status = ReportModule.StatusCode.Timeout Or SharedState.Store.Status = ReportModule.StatusCode.Aborted)) OrElse SharedState.Store.Visible Then Exit While
            StartTrial()
        End While
    End Sub

    Public Sub StartTrial()
        Dim regval As String
        regval = Trim(CStr(Today.ToOADate))
        IniFile.WriteValue(IniFile.IniSections.Machine, ResourceStrings.Lookup(255336), ResourceStrings.Lookup(299418), ResourceStrings.Lookup(20279), True)
        IniFile.WriteValue(IniFile.IniSections.Machine, ResourceStrings.Lookup(255336), ResourceStrings.Lookup(299331), regval, True)
        SharedState.Store.Visible = True
        SharedState.Store.Dpi = CInt(regval)
    End Sub
End Module

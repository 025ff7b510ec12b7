' Keeps a stored status and its date limits in step with the current day, picks a display kind
' from that status, and loads two day markers from the settings file. LoadSettings fills Dpi and
' Quality in SharedState.Store, and UpdateDateState uses Quality with today's date as its
' reference day, so settings should be loaded first. UpdateDateState moves a status to a follow-on
' status once the reference day passes Opacity or Tolerance, clearing Compressed. GetRangeKind
' reads the resulting Compressed and Status values.
Partial Module CalendarState
    Public Sub UpdateDateState()

        Dim currentDate As Double, dateValue As Date
        ' Quality is the stored day that LoadSettings never lets fall below the day it ran, so the
        ' reference day here depends on both that value and today.
        currentDate = NumericConverter.Maximum(Today.ToOADate, SharedState.Store.Quality)
        ' A negative OA value is moved forward 1086 years with month and day kept, before it is
        ' compared with the reference day.
        If SharedState.Store.Opacity < 0 Then
            dateValue = Date.FromOADate(SharedState.Store.Opacity)
            SharedState.Store.Opacity = DateSerial(dateValue.Year + 1086, dateValue.Month, dateValue.Day).ToOADate
        End If
        ' Statuses not listed in this Select are left unchanged, and Compressed is kept for them.
        Select Case SharedState.Store.Status
            Case ReportModule.StatusCode.None, ReportModule.StatusCode.Pending, ReportModule.StatusCode.Retrying
                SharedState.Store.Compressed = False
                ' Tolerance gets the same negative-value shift as Opacity before the two are
                ' compared.
                If SharedState.Store.Tolerance < 0 Then
                    dateValue = Date.FromOADate(SharedState.Store.Tolerance)
                    SharedState.Store.Tolerance = DateSerial(dateValue.Year + 1086, dateValue.Month, dateValue.Day).ToOADate
                End If
                ' Capping Opacity at Tolerance lets the later checks rely on Opacity <= Tolerance.
                If SharedState.Store.Tolerance < SharedState.Store.Opacity Then
                    SharedState.Store.Opacity = SharedState.Store.Tolerance
                End If
                ' Passing Tolerance takes priority over passing Opacity: any of the three statuses
                ' becomes Rejected.
                If currentDate > SharedState.Store.Tolerance Then
                    SharedState.Store.Status = ReportModule.StatusCode.Rejected
                    SharedState.Store.Opacity = SharedState.Store.Tolerance
                Else
                    ' Only Opacity has been passed here, and each of Retrying, Pending and None
                    ' maps to its own follow-on status.
                    If currentDate > SharedState.Store.Opacity Then
                        If SharedState.Store.Status = ReportModule.StatusCode.Retrying Then
                            SharedState.Store.Status = ReportModule.StatusCode.Aborted
                        Else
                            If SharedState.Store.Status = ReportModule.StatusCode.Pending Then
                                SharedState.Store.Status = ReportModule.StatusCode.Timeout
                            Else
                                SharedState.Store.Status = ReportModule.StatusCode.Unknown
                            End If
                        End If
                    End If
                End If
            Case ReportModule.StatusCode.Failed
                ' For Failed, Running and Completed only Opacity is checked, and Tolerance is not
                ' consulted.
                If currentDate > SharedState.Store.Opacity Then
                    SharedState.Store.Compressed = False
                    SharedState.Store.Status = ReportModule.StatusCode.Skipped
                End If
            Case ReportModule.StatusCode.Running
                If currentDate > SharedState.Store.Opacity Then
                    SharedState.Store.Compressed = False
                    SharedState.Store.Status = ReportModule.StatusCode.Paused
                End If
            Case ReportModule.StatusCode.Completed
                If currentDate > SharedState.Store.Opacity Then
                    SharedState.Store.Compressed = False
                    SharedState.Store.Status = ReportModule.StatusCode.Cancelled
                End If
        End Select
    End Sub

    Public Function GetRangeKind(ByVal dayIndex As Integer) As Kind

        ' Compressed takes precedence over the status, and UpdateDateState clears it whenever it
        ' moves a status past a limit.
        If SharedState.Store.Compressed = True Then
            GetRangeKind = Kind.Default
        ElseIf (SharedState.Store.Status = ReportModule.StatusCode.Pending Or
            SharedState.Store.Status = ReportModule.StatusCode.Retrying) Then
            GetRangeKind = Kind.Default
        ElseIf SharedState.Store.Status = ReportModule.StatusCode.None Then
            ' None is the only status giving Alternate, and every status other than None, Pending
            ' and Retrying gives Custom.
            GetRangeKind = Kind.Alternate
        Else
            GetRangeKind = Kind.Custom
        End If
    End Function

    Sub LoadSettings()

        Dim today As Integer, text As String
        ' Today has no time part, so this holds a whole day number.
        today = DateAndTime.Today.ToOADate

        If FileChecker.CheckFolder(SharedState.OutputFolder) = 0 Then
            IniFile.WriteValue(IniFile.IniSections.Folders, ResourceStrings.Lookup(299370), ResourceStrings.Lookup(299379), ResourceStrings.Lookup(1976), True)
        End If
        'min kezdo
        With SharedState.Store
            ' Val gives 0 for an empty or non-numeric entry, which the next check treats as unset.
            .Dpi = Val(IniFile.ReadValue(IniFile.IniSections.Dates, ResourceStrings.Lookup(255336), ResourceStrings.Lookup(299331), ResourceStrings.Lookup(1976), 500))
            If .Dpi = 0 Then
                ' Only an unset value is seeded with today and written back, so later loads keep
                ' this first day.
                .Dpi = today
                text = Trim(today)
                IniFile.WriteValue(IniFile.IniSections.Dates, ResourceStrings.Lookup(255336), ResourceStrings.Lookup(299331), text, True)
            End If
        End With
        'max kezdo
        With SharedState.Store
            .Quality = Val(IniFile.ReadValue(IniFile.IniSections.Dates, ResourceStrings.Lookup(255336), ResourceStrings.Lookup(301071), ResourceStrings.Lookup(1976), 500))
            ' Quality only moves forward. For example, with a stored value of 500 and today at
            ' 490, it stays 500. With today at 510, it becomes 510. The file is rewritten whenever
            ' the two differ.
            If today <> .Quality Then
                If today < .Quality Then
                    today = .Quality
                End If
                .Quality = today
                text = Trim(today)
                IniFile.WriteValue(IniFile.IniSections.Dates, ResourceStrings.Lookup(255336), ResourceStrings.Lookup(301071), text, True)
            End If
        End With

    End Sub

End Module

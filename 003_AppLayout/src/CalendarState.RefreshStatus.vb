Partial Module CalendarState
    ''' <summary>
    ''' Sets the licence state from what is stored: the key read by ProcessSettingsStep (FileName),
    ''' the first start date (Dpi) and the latest start date (Quality, which UpdateDateState takes
    ''' when it is later than today). No stored key registers the program, so Compressed stays
    ''' False and the state is the trial: it runs StartupLimit days from the first start date, its
    ''' last day going into Opacity and Tolerance. UpdateDateState then moves an expired trial on
    ''' (Pending to Timeout, or to Rejected once Tolerance has passed).
    ''' </summary>
    Public Sub RefreshStatus()
        With SharedState.Store
            .Compressed = False
            .Status = ReportModule.StatusCode.Pending
            .Opacity = .Dpi + SharedState.StartupLimit - 1
            .Tolerance = .Opacity
        End With
        UpdateDateState()
    End Sub
End Module

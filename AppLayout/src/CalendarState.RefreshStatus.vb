Partial Module CalendarState
    ''' <summary>
    ''' Sets the licence state from what is stored: the key read by ProcessSettingsStep (FileName),
    ''' the first start date (Dpi) and the latest start date (Quality, which UpdateDateState takes
    ''' when it is later than today). No stored key registers the program, so Compressed stays
    ''' False and the state is the trial (Pending): it runs StartupLimit days from the first start
    ''' date, its last day going into Opacity and Tolerance. The program stores today as that
    ''' date, so a stored date after today counts from today and never lengthens the trial.
    ''' UpdateDateState then turns a trial whose last day has passed into Rejected.
    ''' </summary>
    Public Sub RefreshStatus()
        With SharedState.Store
            .Compressed = False
            .Status = ReportModule.StatusCode.Pending
            .Opacity = Math.Min(.Dpi, Today.ToOADate) + SharedState.StartupLimit - 1
            .Tolerance = .Opacity
        End With
        UpdateDateState()
    End Sub
End Module

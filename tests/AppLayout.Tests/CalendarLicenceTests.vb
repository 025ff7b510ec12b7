Imports App.Layout

''' <summary>The trial and licence state that CalendarState works out from the stored dates and key.</summary>
Public Class CalendarLicenceTests
    Private Shared Sub Stored(ByVal firstStart As Double, ByVal latestStart As Double, ByVal key As String)
        SharedState.StartupLimit = 30
        SharedState.Store = New ReportModule.ExportOptions()
        SharedState.Store.Dpi = CInt(firstStart)
        SharedState.Store.Quality = CInt(latestStart)
        SharedState.Store.FileName = key
        SharedState.Store.Scale = IniFile.ParseValue(key)
    End Sub

    <Fact>
    Public Sub TrialRunsItsDaysAndAKeyDoesNotRegister()
        Stored(Today.ToOADate - 5, Today.ToOADate, "12345-67890")
        CalendarState.RefreshStatus()
        Assert.Equal(ReportModule.StatusCode.Pending, SharedState.Store.Status)
        Assert.False(SharedState.Store.Compressed)
        Assert.Equal(Today.ToOADate + 24, SharedState.Store.Opacity)
    End Sub

    <Fact>
    Public Sub ExpiredTrialIsRefused()
        Stored(Today.ToOADate - 40, Today.ToOADate, "12345-67890")
        CalendarState.RefreshStatus()
        Assert.Equal(ReportModule.StatusCode.Rejected, SharedState.Store.Status)
        Assert.False(SharedState.Store.Compressed)
        Assert.Equal(CalendarState.Kind.Custom, CalendarState.GetRangeKind(0))
    End Sub

    <Fact>
    Public Sub ClockSetBackOrLaterFirstDateDoesNotExtendTheTrial()
        ' The latest start lies past the trial's end: today set back does not bring it back.
        Stored(Today.ToOADate - 20, Today.ToOADate + 15, "")
        CalendarState.RefreshStatus()
        Assert.Equal(ReportModule.StatusCode.Rejected, SharedState.Store.Status)
        ' A first start date after today counts from today.
        Stored(Today.ToOADate + 365, Today.ToOADate, "")
        CalendarState.RefreshStatus()
        Assert.Equal(Today.ToOADate + 29, SharedState.Store.Opacity)
    End Sub
End Class

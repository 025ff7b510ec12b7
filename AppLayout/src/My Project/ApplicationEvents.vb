Namespace My
    ''' <summary>
    ''' The application's events. Startup runs before the main window is made: the splash, the
    ''' settings, the data folders, the licence and trial check and the preferences
    ''' (CalendarState.Startup).
    ''' </summary>
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            CalendarState.Startup()
        End Sub
    End Class
End Namespace

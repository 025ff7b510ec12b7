''' <summary>
''' The last step of CalendarState.CloseAllWindows before the main window closes. The windows are
''' closed and the settings written by then, and the files give it no work of its own, so it
''' changes nothing.
''' </summary>
Public Module ShutdownHelper

    Public Sub Finish()
    End Sub

End Module

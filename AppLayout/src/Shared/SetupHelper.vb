''' <summary>
''' The set-up step of CalendarState.Startup after the licence check: it makes the program's two
''' output windows, which the main window's output menu shows, the report writers write into and
''' CloseAllWindows asks to save and closes. They start empty.
''' </summary>
Public Module SetupHelper

    Public Sub Run()
        SharedState.MainOutputForm = New BRAVATRO.OutputFrm(Charting.DpiScaler.SizeMode.Normal, 0)
        SharedState.MainOutputForm.StartOutputFrm()
        SharedState.SecondaryOutputForm = New BRAVATRO.OutputFrm(Charting.DpiScaler.SizeMode.Normal, 0)
        SharedState.SecondaryOutputForm.StartOutputFrm()
    End Sub

End Module

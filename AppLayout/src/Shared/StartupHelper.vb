''' <summary>
''' The step of CalendarState.Startup between Initialize and the licence check. The files give it
''' no work of its own: what the start needs before the check (folders, settings, the catalogue,
''' the tables of Initialize) is done by the steps around it, so it changes nothing.
''' </summary>
Public Module StartupHelper

    Public Sub Prepare()
    End Sub

End Module

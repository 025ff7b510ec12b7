Namespace Charting

''' <summary>Closes the program's windows at exit.</summary>
Module FormManager

    ''' <summary>
    ''' Ends the program: sets the shut-down flag (so the main window's closing handler saves its
    ''' settings and lets the close through), closes every other open window, then the main window.
    ''' </summary>
    Public Sub ExitFrms()
        ReportSettings.ShutDownFlag = CInt(True)
        Dim main As Form = Nothing
        Dim open As New List(Of Form)
        For Each f As Form In Application.OpenForms
            open.Add(f)
        Next
        For Each f As Form In open
            If TypeOf f Is BRAVATRO.GridForm Then
                main = f
            ElseIf Not f.IsDisposed Then
                f.Close()
            End If
        Next
        If main IsNot Nothing Then main.Close()
    End Sub

End Module
End Namespace

Namespace Charting
Partial Public Module LineParser

    ''' <summary>Tells the user of the error that stopped a command: its number and description.</summary>
    Public Sub ReportProgramError()
        MessageBox.Show(CStr(Err.Number) & ": " & Err.Description, ReportSettings.ProgramName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

End Module
End Namespace

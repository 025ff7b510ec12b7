Namespace BRAVATRO
''' <summary>
''' The floating selection window (ReportSettings.SelectFormState = 1): a tool window that stays in
''' front only while the program is active.
''' </summary>
Public Class SelectRENLEVOFrm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ClientSize = New Size(240, 320)
    End Sub
End Class
End Namespace

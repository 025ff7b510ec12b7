Namespace BRAVATRO
''' <summary>
''' The tool window that holds the data window's toolbars when they float (Preferences.FloatFlag): it
''' hides while the data window is minimized and stays in front only while the program is active.
''' </summary>
Public Class ToolBarsFrm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ClientSize = New Size(300, 60)
    End Sub
End Class
End Namespace

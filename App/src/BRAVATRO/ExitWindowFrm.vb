Namespace BRAVATRO

''' <summary>
''' Asked when the data window is closed: minimize the program (ExitMessageButtonResult 0), exit it
''' (1), or go back to it (2, also when the dialog is closed otherwise).
''' </summary>
Public Class ExitWindowFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents MinimizeButton As System.Windows.Forms.Button
    Friend WithEvents ExitButton As System.Windows.Forms.Button
    Friend WithEvents BackButton As System.Windows.Forms.Button

    ''' <summary>The choice: 0 minimize, 1 exit, 2 go back.</summary>
    Public ExitMessageButtonResult As Integer = 2

    Public Sub New()
        InitializeComponent()
        Me.Text = Charting.ReportSettings.ProgramName
    End Sub

    Private Sub OnChoiceClick(ByVal sender As Object, ByVal e As EventArgs) Handles MinimizeButton.Click, ExitButton.Click, BackButton.Click
        If sender Is MinimizeButton Then
            ExitMessageButtonResult = 0
        ElseIf sender Is ExitButton Then
            ExitMessageButtonResult = 1
        Else
            ExitMessageButtonResult = 2
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub InitializeComponent()
        Me.MinimizeButton = New System.Windows.Forms.Button()
        Me.ExitButton = New System.Windows.Forms.Button()
        Me.BackButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.MinimizeButton.Location = New System.Drawing.Point(12, 12)
        Me.MinimizeButton.Size = New System.Drawing.Size(90, 28)
        Me.MinimizeButton.Name = "MinimizeButton"
        Me.MinimizeButton.Text = "Minimize"
        Me.ExitButton.Location = New System.Drawing.Point(108, 12)
        Me.ExitButton.Size = New System.Drawing.Size(90, 28)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Text = "Exit"
        Me.BackButton.Location = New System.Drawing.Point(204, 12)
        Me.BackButton.Size = New System.Drawing.Size(90, 28)
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Text = "Cancel"
        Me.CancelButton = Me.BackButton
        Me.ClientSize = New System.Drawing.Size(306, 52)
        Me.Controls.Add(Me.MinimizeButton)
        Me.Controls.Add(Me.ExitButton)
        Me.Controls.Add(Me.BackButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "ExitWindowFrm"
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace

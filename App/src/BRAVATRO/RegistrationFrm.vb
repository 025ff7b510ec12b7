Namespace BRAVATRO
''' <summary>
''' The registration window that the licence checks show when the program is not registered.
''' ShowRegistration shows it modally; a key typed in is checked on OK, and no key is valid, so
''' it is refused, nothing is stored and the window stays open until Cancel.
''' </summary>
Public NotInheritable Class RegistrationFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents KeyLabel As System.Windows.Forms.Label
    Friend WithEvents KeyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton_ As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.KeyLabel = New System.Windows.Forms.Label()
        Me.KeyTextBox = New System.Windows.Forms.TextBox()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelButton_ = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.KeyLabel.AutoSize = True
        Me.KeyLabel.Location = New System.Drawing.Point(12, 15)
        Me.KeyLabel.Name = "KeyLabel"
        Me.KeyLabel.Text = "Key:"
        Me.KeyTextBox.Location = New System.Drawing.Point(60, 12)
        Me.KeyTextBox.Name = "KeyTextBox"
        Me.KeyTextBox.Size = New System.Drawing.Size(260, 20)
        Me.OkButton.Location = New System.Drawing.Point(164, 44)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.Text = "OK"
        Me.CancelButton_.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton_.Location = New System.Drawing.Point(245, 44)
        Me.CancelButton_.Name = "CancelButton_"
        Me.CancelButton_.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton_.Text = "Cancel"
        Me.AcceptButton = Me.OkButton
        Me.CancelButton = Me.CancelButton_
        Me.ClientSize = New System.Drawing.Size(334, 80)
        Me.Controls.Add(Me.KeyLabel)
        Me.Controls.Add(Me.KeyTextBox)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton_)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RegistrationFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>Shows the window modally and returns when it is closed.</summary>
    Public Sub ShowRegistration()
        KeyTextBox.Text = ""
        ShowDialog()
    End Sub

    ''' <summary>No key is valid: every key typed in is refused.</summary>
    Public Shared Function IsValidKey(ByVal key As String) As Boolean
        Return False
    End Function

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        If Not IsValidKey(KeyTextBox.Text) Then
            MessageBox.Show(Me, "The key is not valid.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            KeyTextBox.Focus()
        End If
    End Sub
End Class
End Namespace

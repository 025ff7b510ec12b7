Namespace BRAVATRO

''' <summary>
''' Asks the user to pick one of two choices (the first is picked at the start): a prompt, two
''' option buttons, OK and Cancel.
''' </summary>
Public Class ChoiceFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents PromptLabel As System.Windows.Forms.Label
    Friend WithEvents RadioButtonEqual As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonNotEqual As System.Windows.Forms.RadioButton
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton1 As System.Windows.Forms.Button

    ''' <summary>Choice1 and Choice2 label the two option buttons; Prompt is the question, Caption the title.</summary>
    Public Sub New(ByVal Choice1 As String, ByVal Choice2 As String, ByVal Prompt As String, ByVal Caption As String)
        InitializeComponent()
        RadioButtonEqual.Text = Choice1
        RadioButtonNotEqual.Text = Choice2
        PromptLabel.Text = Prompt
        Me.Text = Caption
    End Sub

    ''' <summary>The first option button.</summary>
    Public Function GetRadButton1() As System.Windows.Forms.RadioButton
        Return RadioButtonEqual
    End Function

    Private Sub InitializeComponent()
        Me.PromptLabel = New System.Windows.Forms.Label()
        Me.RadioButtonEqual = New System.Windows.Forms.RadioButton()
        Me.RadioButtonNotEqual = New System.Windows.Forms.RadioButton()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButton1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.PromptLabel.Location = New System.Drawing.Point(12, 9)
        Me.PromptLabel.Size = New System.Drawing.Size(320, 40)
        Me.PromptLabel.Name = "PromptLabel"
        Me.RadioButtonEqual.Location = New System.Drawing.Point(24, 55)
        Me.RadioButtonEqual.Size = New System.Drawing.Size(300, 20)
        Me.RadioButtonEqual.Name = "RadioButtonEqual"
        Me.RadioButtonEqual.Checked = True
        Me.RadioButtonNotEqual.Location = New System.Drawing.Point(24, 80)
        Me.RadioButtonNotEqual.Size = New System.Drawing.Size(300, 20)
        Me.RadioButtonNotEqual.Name = "RadioButtonNotEqual"
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(176, 112)
        Me.OKButton.Size = New System.Drawing.Size(75, 25)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Text = "OK"
        Me.CancelButton1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton1.Location = New System.Drawing.Point(257, 112)
        Me.CancelButton1.Size = New System.Drawing.Size(75, 25)
        Me.CancelButton1.Name = "CancelButton1"
        Me.CancelButton1.Text = "Cancel"
        Me.AcceptButton = Me.OKButton
        Me.CancelButton = Me.CancelButton1
        Me.ClientSize = New System.Drawing.Size(344, 149)
        Me.Controls.Add(Me.PromptLabel)
        Me.Controls.Add(Me.RadioButtonEqual)
        Me.Controls.Add(Me.RadioButtonNotEqual)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.CancelButton1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "ChoiceFrm"
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace

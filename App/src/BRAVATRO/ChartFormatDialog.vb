Namespace BRAVATRO
''' <summary>
''' The frame of the chart format dialogs that the chart code opens with the values to edit and reads back
''' after ShowDialog: OK keeps the values (Cancelled False), Cancel or closing the window keeps Cancelled True.
''' </summary>
Public Class ChartFormatDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>True unless the dialog was closed with OK.</summary>
    Friend Cancelled As Boolean = True
    Private WithEvents Btn_OK As New System.Windows.Forms.Button
    Private WithEvents Btn_Cancel As New System.Windows.Forms.Button

    Public Sub New()
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ClientSize = New Size(360, 240)
        Btn_OK.Text = "OK"
        Btn_Cancel.Text = "Cancel"
        Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Controls.Add(Btn_OK)
        Me.Controls.Add(Btn_Cancel)
        Me.AcceptButton = Btn_OK
        Me.CancelButton = Btn_Cancel
        InitForm()
    End Sub

    ''' <summary>The title of the dialog.</summary>
    Friend Property Caption As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    ''' <summary>Places the OK and Cancel buttons at the bottom right, for the dialog's current size.</summary>
    Friend Sub InitForm()
        Btn_Cancel.Location = New Point(Me.ClientSize.Width - Btn_Cancel.Width - 12, Me.ClientSize.Height - Btn_Cancel.Height - 12)
        Btn_OK.Location = New Point(Btn_Cancel.Left - Btn_OK.Width - 8, Btn_Cancel.Top)
        Btn_OK.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Btn_Cancel.Anchor = Btn_OK.Anchor
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        Cancelled = True
        MyBase.OnShown(e)
    End Sub

    Private Sub Btn_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_OK.Click
        Cancelled = False
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace

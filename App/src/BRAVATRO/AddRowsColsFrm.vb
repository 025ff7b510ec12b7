Namespace BRAVATRO

''' <summary>Asks how many rows and how many columns to add to the data sheet.</summary>
Public Class AddRowsColsFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents RowsCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnsCombo As System.Windows.Forms.ComboBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton1 As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>The number of rows to add.</summary>
    Public Function GetRowsCombo() As System.Windows.Forms.ComboBox
        Return RowsCombo
    End Function

    ''' <summary>The number of columns to add.</summary>
    Public Function GetColumnsCombo() As System.Windows.Forms.ComboBox
        Return ColumnsCombo
    End Function

    Private Sub InitializeComponent()
        Me.RowsCombo = New System.Windows.Forms.ComboBox()
        Me.ColumnsCombo = New System.Windows.Forms.ComboBox()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButton1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.RowsCombo.Location = New System.Drawing.Point(12, 12)
        Me.RowsCombo.Size = New System.Drawing.Size(120, 21)
        Me.RowsCombo.Name = "RowsCombo"
        Me.RowsCombo.Items.AddRange(New Object() {"0", "10", "100", "1000", "10000"})
        Me.RowsCombo.Text = "0"
        Me.ColumnsCombo.Location = New System.Drawing.Point(12, 42)
        Me.ColumnsCombo.Size = New System.Drawing.Size(120, 21)
        Me.ColumnsCombo.Name = "ColumnsCombo"
        Me.ColumnsCombo.Items.AddRange(New Object() {"0", "1", "5", "10", "100"})
        Me.ColumnsCombo.Text = "0"
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(150, 12)
        Me.OKButton.Size = New System.Drawing.Size(75, 25)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Text = "OK"
        Me.CancelButton1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton1.Location = New System.Drawing.Point(150, 42)
        Me.CancelButton1.Size = New System.Drawing.Size(75, 25)
        Me.CancelButton1.Name = "CancelButton1"
        Me.CancelButton1.Text = "Cancel"
        Me.AcceptButton = Me.OKButton
        Me.CancelButton = Me.CancelButton1
        Me.ClientSize = New System.Drawing.Size(240, 80)
        Me.Controls.Add(Me.RowsCombo)
        Me.Controls.Add(Me.ColumnsCombo)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.CancelButton1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "AddRowsColsFrm"
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace

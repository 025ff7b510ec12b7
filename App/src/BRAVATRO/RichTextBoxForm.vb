Namespace BRAVATRO
''' <summary>A window that shows rich text in a read-only box filling it.</summary>
Public Class RichTextBoxForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents RichTextBox1 As New System.Windows.Forms.RichTextBox

    Public Sub New()
        RichTextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        RichTextBox1.ReadOnly = True
        Me.Controls.Add(RichTextBox1)
        Me.ClientSize = New Size(480, 360)
    End Sub
End Class
End Namespace

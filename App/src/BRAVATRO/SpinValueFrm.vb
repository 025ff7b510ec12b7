Namespace BRAVATRO
''' <summary>
''' The dialog that asks for one whole number (NumericUpDown1, with its help text in CHelpText) for a chart
''' variable; on OK CValue holds the number. The placement and size values (cTop, cLeft, cBottom, cRight,
''' cCex) come back as they were given.
''' </summary>
Public Class SpinValueFrm
    Inherits ChartFormatDialog
    Friend WithEvents NumericUpDown1 As New System.Windows.Forms.NumericUpDown
    Friend CHelpText As New System.Windows.Forms.Label
    Friend CValue As Integer
    Friend CVarName As String
    Friend cGraphicsInit As Integer
    Friend cTop As Integer
    Friend cLeft As Integer
    Friend cBottom As Integer
    Friend cRight As Integer
    Friend cCex As Double

    ''' <summary>A dialog for the number now at unitNumber.</summary>
    Public Sub New(ByVal unitNumber As Integer)
        MyBase.New()
        CValue = unitNumber
        CHelpText.Location = New Point(12, 12)
        CHelpText.Size = New Size(Me.ClientSize.Width - 24, 60)
        NumericUpDown1.Location = New Point(12, 80)
        Me.Controls.Add(CHelpText)
        Me.Controls.Add(NumericUpDown1)
    End Sub

    Public Sub New()
        Me.New(0)
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If Not Cancelled Then CValue = CInt(NumericUpDown1.Value)
        MyBase.OnFormClosing(e)
    End Sub
End Class
End Namespace

Namespace BRAVATRO

''' <summary>
''' The sort dialog of the data window: up to three sort variables (item 0 of each list is none,
''' item k is variable k) and for each whether it sorts ascending.
''' </summary>
Public Class SortFrm
    Inherits System.Windows.Forms.Form

    Friend SortColumns(2) As System.Windows.Forms.ComboBox
    Friend CheckAsc(2) As System.Windows.Forms.CheckBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton1 As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
        For i As Integer = 0 To 2
            SortColumns(i).Items.Add("")
            For v As Integer = 1 To Charting.ReportSettings.SortColumnIndex
                If Charting.ReportSettings.VarNames IsNot Nothing AndAlso v <= UBound(Charting.ReportSettings.VarNames) Then
                    SortColumns(i).Items.Add(Charting.ReportSettings.VarNames(v))
                Else
                    SortColumns(i).Items.Add(CStr(v))
                End If
            Next v
            SortColumns(i).SelectedIndex = 0
        Next i
    End Sub

    Private Sub InitializeComponent()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButton1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        For i As Integer = 0 To 2
            SortColumns(i) = New System.Windows.Forms.ComboBox()
            SortColumns(i).DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            SortColumns(i).Location = New System.Drawing.Point(12, 12 + 30 * i)
            SortColumns(i).Size = New System.Drawing.Size(180, 21)
            SortColumns(i).Name = "SortColumns" & i
            CheckAsc(i) = New System.Windows.Forms.CheckBox()
            CheckAsc(i).Location = New System.Drawing.Point(200, 12 + 30 * i)
            CheckAsc(i).Size = New System.Drawing.Size(20, 21)
            CheckAsc(i).Checked = True
            CheckAsc(i).Name = "CheckAsc" & i
            Me.Controls.Add(SortColumns(i))
            Me.Controls.Add(CheckAsc(i))
        Next i
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(64, 104)
        Me.OKButton.Size = New System.Drawing.Size(75, 25)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Text = "OK"
        Me.CancelButton1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton1.Location = New System.Drawing.Point(145, 104)
        Me.CancelButton1.Size = New System.Drawing.Size(75, 25)
        Me.CancelButton1.Name = "CancelButton1"
        Me.CancelButton1.Text = "Cancel"
        Me.AcceptButton = Me.OKButton
        Me.CancelButton = Me.CancelButton1
        Me.ClientSize = New System.Drawing.Size(232, 141)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.CancelButton1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "SortFrm"
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace

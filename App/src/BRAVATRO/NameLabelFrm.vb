Namespace BRAVATRO

''' <summary>
''' Edits the name (IsName) or the label of a variable: variable VarNo, or the active column's
''' variable when VarNo is 0.
''' </summary>
Friend Class NameLabelFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton1 As System.Windows.Forms.Button

    Private ReadOnly _varNo As Integer
    Private ReadOnly _isName As Boolean

    Friend Sub New(ByVal VarNo As Integer, ByVal IsName As Boolean)
        InitializeComponent()
        If VarNo = 0 Then VarNo = Charting.AppContext.ChartFormFactory.ActiveForm().DataSheet.ActiveColumnIndex + 1
        _varNo = VarNo
        _isName = IsName
        If IsName Then
            ValueTextBox.Text = CStr(Charting.ExportHelpers.GetFieldValue(Charting.ImportSettings.VariableField.Column2, VarNo))
        Else
            ValueTextBox.Text = Charting.ExportHelpers.GetVariableLabel(VarNo)
        End If
    End Sub

    Private Sub OnOKClick(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        If _isName Then
            ' The checked name is written once, with the sheet's change handler on, which shows it in the variable sheet.
            Charting.ExportHelpers.SetVariableName(_varNo, True, False, ValueTextBox.Text, False)
            Charting.ExportHelpers.SaveVariableInfo(False)
        Else
            Charting.ExportHelpers.ApplyCellChange(ValueTextBox.Text, Charting.ImportSettings.VariableField.ColumnHeader2, _varNo)
        End If
    End Sub

    Private Sub InitializeComponent()
        Me.ValueTextBox = New System.Windows.Forms.TextBox()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButton1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.ValueTextBox.Location = New System.Drawing.Point(12, 12)
        Me.ValueTextBox.Size = New System.Drawing.Size(288, 21)
        Me.ValueTextBox.Name = "ValueTextBox"
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(144, 44)
        Me.OKButton.Size = New System.Drawing.Size(75, 25)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Text = "OK"
        Me.CancelButton1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton1.Location = New System.Drawing.Point(225, 44)
        Me.CancelButton1.Size = New System.Drawing.Size(75, 25)
        Me.CancelButton1.Name = "CancelButton1"
        Me.CancelButton1.Text = "Cancel"
        Me.AcceptButton = Me.OKButton
        Me.CancelButton = Me.CancelButton1
        Me.ClientSize = New System.Drawing.Size(312, 81)
        Me.Controls.Add(Me.ValueTextBox)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.CancelButton1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "NameLabelFrm"
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace

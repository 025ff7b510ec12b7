Namespace BRAVATRO

''' <summary>
''' Asks which rows (all, those the filter keeps, or a list of row ranges) and which columns (all
''' or a list of column ranges) a save or export takes. The range lists go to
''' ReportSettings.SheetState.RowText and ColumnText, where the export reads them.
''' </summary>
Friend Class ExportSubsetFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents RowOptionBox As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnOptionBox As System.Windows.Forms.ComboBox
    Friend WithEvents RowTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ColumnTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton1 As System.Windows.Forms.Button

    Private ReadOnly _rowOptions() As Charting.ImportSettings.ExportOption = {Charting.ImportSettings.ExportOption.All, Charting.ImportSettings.ExportOption.Filtered, Charting.ImportSettings.ExportOption.Range}
    Private ReadOnly _columnOptions() As Charting.ImportSettings.ExportOption = {Charting.ImportSettings.ExportOption.All, Charting.ImportSettings.ExportOption.Range}

    ''' <summary>The section (save as, subset export ...) the dialog is shown for.</summary>
    Friend ReadOnly Section As Charting.ImportSettings.DataSection

    Friend Sub New(ByVal Section As Charting.ImportSettings.DataSection)
        Me.Section = Section
        InitializeComponent()
        For Each o As Charting.ImportSettings.ExportOption In _rowOptions
            RowOptionBox.Items.Add(o.ToString())
        Next
        For Each o As Charting.ImportSettings.ExportOption In _columnOptions
            ColumnOptionBox.Items.Add(o.ToString())
        Next
        RowOptionBox.SelectedIndex = Math.Max(0, Array.IndexOf(_rowOptions, Charting.ReportSettings.SheetState.RowOption))
        ColumnOptionBox.SelectedIndex = Math.Max(0, Array.IndexOf(_columnOptions, Charting.ReportSettings.SheetState.ColumnOption))
        RowTextBox.Text = Charting.ReportSettings.SheetState.RowText
        ColumnTextBox.Text = Charting.ReportSettings.SheetState.ColumnText
    End Sub

    ''' <summary>The rows chosen.</summary>
    Friend ReadOnly Property RowOption As Charting.ImportSettings.ExportOption
        Get
            Return _rowOptions(RowOptionBox.SelectedIndex)
        End Get
    End Property

    ''' <summary>The columns chosen.</summary>
    Friend ReadOnly Property ColumnOption As Charting.ImportSettings.ExportOption
        Get
            Return _columnOptions(ColumnOptionBox.SelectedIndex)
        End Get
    End Property

    Private Sub OnOptionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RowOptionBox.SelectedIndexChanged, ColumnOptionBox.SelectedIndexChanged
        RowTextBox.Enabled = RowOptionBox.SelectedIndex >= 0 AndAlso RowOption = Charting.ImportSettings.ExportOption.Range
        ColumnTextBox.Enabled = ColumnOptionBox.SelectedIndex >= 0 AndAlso ColumnOption = Charting.ImportSettings.ExportOption.Range
    End Sub

    Private Sub OnOKClick(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        Charting.ReportSettings.SheetState.RowText = RowTextBox.Text
        Charting.ReportSettings.SheetState.ColumnText = ColumnTextBox.Text
    End Sub

    Private Sub InitializeComponent()
        Me.RowOptionBox = New System.Windows.Forms.ComboBox()
        Me.ColumnOptionBox = New System.Windows.Forms.ComboBox()
        Me.RowTextBox = New System.Windows.Forms.TextBox()
        Me.ColumnTextBox = New System.Windows.Forms.TextBox()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButton1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.RowOptionBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RowOptionBox.Location = New System.Drawing.Point(12, 12)
        Me.RowOptionBox.Size = New System.Drawing.Size(120, 21)
        Me.RowOptionBox.Name = "RowOptionBox"
        Me.RowTextBox.Location = New System.Drawing.Point(140, 12)
        Me.RowTextBox.Size = New System.Drawing.Size(160, 21)
        Me.RowTextBox.Name = "RowTextBox"
        Me.ColumnOptionBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ColumnOptionBox.Location = New System.Drawing.Point(12, 42)
        Me.ColumnOptionBox.Size = New System.Drawing.Size(120, 21)
        Me.ColumnOptionBox.Name = "ColumnOptionBox"
        Me.ColumnTextBox.Location = New System.Drawing.Point(140, 42)
        Me.ColumnTextBox.Size = New System.Drawing.Size(160, 21)
        Me.ColumnTextBox.Name = "ColumnTextBox"
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(144, 76)
        Me.OKButton.Size = New System.Drawing.Size(75, 25)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Text = "OK"
        Me.CancelButton1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton1.Location = New System.Drawing.Point(225, 76)
        Me.CancelButton1.Size = New System.Drawing.Size(75, 25)
        Me.CancelButton1.Name = "CancelButton1"
        Me.CancelButton1.Text = "Cancel"
        Me.AcceptButton = Me.OKButton
        Me.CancelButton = Me.CancelButton1
        Me.ClientSize = New System.Drawing.Size(312, 113)
        Me.Controls.Add(Me.RowOptionBox)
        Me.Controls.Add(Me.RowTextBox)
        Me.Controls.Add(Me.ColumnOptionBox)
        Me.Controls.Add(Me.ColumnTextBox)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.CancelButton1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "ExportSubsetFrm"
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace

Namespace BRAVATRO
''' <summary>
''' The unstack-data window (Data > Arrange): the values of one column are split by the values of a
''' group column into one column per group, in the order the groups first appear, written from the
''' first result column on. Rows whose group is empty are left out.
''' </summary>
Public Class SpreadUnStackDataFrm
    Inherits System.Windows.Forms.Form

    Private ReadOnly Label_DataColumn As New Label
    Private ReadOnly Label_GroupColumn As New Label
    Private ReadOnly Label_FirstResultVar As New Label
    Friend ReadOnly TextBox_DataColumn As New TextBox
    Friend ReadOnly TextBox_GroupColumn As New TextBox
    Friend ReadOnly TextBox_FirstResultVar As New TextBox
    Private WithEvents Btn_Apply As New Button
    Private WithEvents Btn_Close As New Button

    Public Sub New()
        Me.Text = "Unstack Data"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(360, 160)
        Label_DataColumn.Text = "Values"
        Label_GroupColumn.Text = "Groups"
        Label_FirstResultVar.Text = "First result column"
        Label_DataColumn.SetBounds(12, 16, 130, 20)
        TextBox_DataColumn.SetBounds(150, 12, 190, 24)
        Label_GroupColumn.SetBounds(12, 48, 130, 20)
        TextBox_GroupColumn.SetBounds(150, 44, 190, 24)
        Label_FirstResultVar.SetBounds(12, 80, 130, 20)
        TextBox_FirstResultVar.SetBounds(150, 76, 190, 24)
        Btn_Apply.Text = "Unstack"
        Btn_Apply.SetBounds(184, 122, 75, 26)
        Btn_Close.Text = "Close"
        Btn_Close.SetBounds(265, 122, 75, 26)
        Me.CancelButton = Btn_Close
        Me.Controls.AddRange(New Control() {Label_DataColumn, TextBox_DataColumn, Label_GroupColumn, TextBox_GroupColumn, Label_FirstResultVar, TextBox_FirstResultVar, Btn_Apply, Btn_Close})
    End Sub

    Private Sub Btn_Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub

    Private Sub Btn_Apply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Apply.Click
        Dim dataCol As Integer = ParserHelpers.ParseVariable(0, Trim(TextBox_DataColumn.Text))
        Dim groupCol As Integer = ParserHelpers.ParseVariable(0, Trim(TextBox_GroupColumn.Text))
        Dim firstResult As Integer = ParserHelpers.ParseVariable(0, Trim(TextBox_FirstResultVar.Text))
        If dataCol <= 0 OrElse groupCol <= 0 OrElse firstResult <= 0 Then
            MessageBox.Show("Enter the value column, the group column and the first result column.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim sheet As FarPoint.Win.Spread.SheetView = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim rowCount As Integer = sheet.NonEmptyRowCount
        Dim lastRow As Integer = Math.Max(ExportHelpers.FindLastFilledRow(dataCol, rowCount), ExportHelpers.FindLastFilledRow(groupCol, rowCount))
        Dim values(lastRow - 1) As Object
        Dim groups(lastRow - 1) As Object
        For r As Integer = 1 To lastRow
            values(r - 1) = ExportHelpers.GetCellValue(sheet, r, dataCol)
            groups(r - 1) = ExportHelpers.GetCellValue(sheet, r, groupCol)
        Next r
        Dim columns As List(Of List(Of Object)) = Unstack(values, groups)
        If (dataCol >= firstResult AndAlso dataCol < firstResult + columns.Count) OrElse (groupCol >= firstResult AndAlso groupCol < firstResult + columns.Count) Then
            MessageBox.Show("The result columns overlap the value or group column.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        For c As Integer = 0 To columns.Count - 1
            For r As Integer = 0 To columns(c).Count - 1
                ExportHelpers.SetCellValueSafe(sheet, r + 1, firstResult + c, columns(c)(r))
            Next r
            ' Old values below the new column are cleared.
            For r As Integer = columns(c).Count + 1 To rowCount
                ExportHelpers.SetCellValueSafe(sheet, r, firstResult + c, Nothing)
            Next r
        Next c
    End Sub

    ''' <summary>One list of values per group, the groups in the order they first appear; empty groups are left out.</summary>
    Friend Shared Function Unstack(ByVal values() As Object, ByVal groups() As Object) As List(Of List(Of Object))
        Dim names As New List(Of String)
        Dim columns As New List(Of List(Of Object))
        For i As Integer = 0 To values.Length - 1
            If groups(i) Is Nothing OrElse CStr(groups(i)) = "" Then Continue For
            Dim g As Integer = names.IndexOf(CStr(groups(i)))
            If g < 0 Then
                names.Add(CStr(groups(i)))
                columns.Add(New List(Of Object))
                g = names.Count - 1
            End If
            columns(g).Add(values(i))
        Next i
        Return columns
    End Function

End Class
End Namespace

Namespace BRAVATRO
''' <summary>
''' The create-contrast-variables window: a categorical column with k levels gives k - 1 contrast
''' columns, written from the first result column on. The levels are sorted (numbers by value, else as
''' text) and the last one is the reference. Indicator: 1 at the column's level, else 0. Deviation:
''' 1 at the column's level, -1 at the reference, else 0. A row with an empty category stays empty.
''' </summary>
Public Class SpreadCreateContrastFrm
    Inherits System.Windows.Forms.Form

    Private ReadOnly Label_FactorColumn As New Label
    Private ReadOnly Label_ContrastType As New Label
    Private ReadOnly Label_FirstResultVar As New Label
    Friend ReadOnly TextBox_FactorColumn As New TextBox
    Friend ReadOnly ComboBox_ContrastType As New ComboBox
    Friend ReadOnly TextBox_FirstResultVar As New TextBox
    Private WithEvents Btn_Apply As New Button
    Private WithEvents Btn_Close As New Button

    Public Sub New()
        Me.Text = "Create Contrast Variables"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(360, 160)
        Label_FactorColumn.Text = "Categorical column"
        Label_ContrastType.Text = "Contrast type"
        Label_FirstResultVar.Text = "First result column"
        Label_FactorColumn.SetBounds(12, 16, 130, 20)
        TextBox_FactorColumn.SetBounds(150, 12, 190, 24)
        Label_ContrastType.SetBounds(12, 48, 130, 20)
        ComboBox_ContrastType.SetBounds(150, 44, 190, 24)
        ComboBox_ContrastType.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox_ContrastType.Items.AddRange(New Object() {"Indicator (0, 1)", "Deviation (-1, 0, 1)"})
        ComboBox_ContrastType.SelectedIndex = 0
        Label_FirstResultVar.SetBounds(12, 80, 130, 20)
        TextBox_FirstResultVar.SetBounds(150, 76, 190, 24)
        Btn_Apply.Text = "Create"
        Btn_Apply.SetBounds(184, 122, 75, 26)
        Btn_Close.Text = "Close"
        Btn_Close.SetBounds(265, 122, 75, 26)
        Me.CancelButton = Btn_Close
        Me.Controls.AddRange(New Control() {Label_FactorColumn, TextBox_FactorColumn, Label_ContrastType, ComboBox_ContrastType, Label_FirstResultVar, TextBox_FirstResultVar, Btn_Apply, Btn_Close})
    End Sub

    Private Sub Btn_Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub

    Private Sub Btn_Apply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Apply.Click
        Dim factorCol As Integer = ParserHelpers.ParseVariable(0, Trim(TextBox_FactorColumn.Text))
        Dim firstResult As Integer = ParserHelpers.ParseVariable(0, Trim(TextBox_FirstResultVar.Text))
        If factorCol <= 0 OrElse firstResult <= 0 Then
            MessageBox.Show("Enter the categorical column and the first result column.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim sheet As FarPoint.Win.Spread.SheetView = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Dim rowCount As Integer = sheet.NonEmptyRowCount
        Dim lastRow As Integer = ExportHelpers.FindLastFilledRow(factorCol, rowCount)
        Dim categories(lastRow - 1) As Object
        For r As Integer = 1 To lastRow
            categories(r - 1) = ExportHelpers.GetCellValue(sheet, r, factorCol)
        Next r
        Dim contrasts(,) As Object = Contrast(categories, ComboBox_ContrastType.SelectedIndex = 1)
        Dim columnCount As Integer = contrasts.GetLength(1)
        If factorCol >= firstResult AndAlso factorCol < firstResult + columnCount Then
            MessageBox.Show("The result columns overlap the categorical column.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        For c As Integer = 0 To columnCount - 1
            For r As Integer = 0 To lastRow - 1
                ExportHelpers.SetCellValueSafe(sheet, r + 1, firstResult + c, contrasts(r, c))
            Next r
        Next c
    End Sub

    ''' <summary>The contrast columns of the categories (rows × (levels - 1)); Nothing where the category is empty.</summary>
    Friend Shared Function Contrast(ByVal categories() As Object, ByVal deviation As Boolean) As Object(,)
        Dim levels As New List(Of String)
        For Each v As Object In categories
            If v IsNot Nothing AndAlso CStr(v) <> "" AndAlso Not levels.Contains(CStr(v)) Then levels.Add(CStr(v))
        Next
        levels.Sort(Function(a As String, b As String) If(IsNumeric(a) AndAlso IsNumeric(b), CDbl(a).CompareTo(CDbl(b)), String.Compare(a, b, StringComparison.CurrentCulture)))
        Dim result(categories.Length - 1, Math.Max(levels.Count - 2, -1)) As Object
        For r As Integer = 0 To categories.Length - 1
            If categories(r) Is Nothing OrElse CStr(categories(r)) = "" Then Continue For
            Dim level As Integer = levels.IndexOf(CStr(categories(r)))
            For c As Integer = 0 To levels.Count - 2
                If level = c Then
                    result(r, c) = 1
                ElseIf deviation AndAlso level = levels.Count - 1 Then
                    result(r, c) = -1
                Else
                    result(r, c) = 0
                End If
            Next c
        Next r
        Return result
    End Function

End Class
End Namespace

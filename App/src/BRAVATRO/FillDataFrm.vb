Namespace BRAVATRO
''' <summary>
''' The fill dialog of the data window (Data > Fill): fills the selected cells of the data sheet, down
''' each selected column, with a start value and an increment (a series), or repeats a text.
''' </summary>
Public Class FillDataFrm
    Inherits ChartFormatDialog

    Private ReadOnly StartLabel As New Label
    Private ReadOnly StepLabel As New Label
    Friend ReadOnly TextBox_Start As New TextBox
    Friend ReadOnly TextBox_Step As New TextBox

    Public Sub New()
        StartLabel.Text = "Start"
        StartLabel.SetBounds(12, 16, 90, 20)
        TextBox_Start.SetBounds(110, 12, 120, 24)
        TextBox_Start.Text = "1"
        StepLabel.Text = "Increment"
        StepLabel.SetBounds(12, 52, 90, 20)
        TextBox_Step.SetBounds(110, 48, 120, 24)
        TextBox_Step.Text = "1"
        Me.Controls.AddRange(New Control() {StartLabel, TextBox_Start, StepLabel, TextBox_Step})
    End Sub

    ''' <summary>Shows the dialog and, on OK, fills the data sheet's selection (or the active cell).</summary>
    Friend Sub FillData()
        Dim sheet As FarPoint.Win.Spread.SheetView = AppContext.ChartFormFactory.GetMainForm().DataSheet
        Me.ShowDialog()
        If Cancelled Then Exit Sub
        Dim ranges() As FarPoint.Win.Spread.Model.CellRange = sheet.GetSelections()
        If ranges Is Nothing OrElse ranges.Length = 0 Then
            ranges = New FarPoint.Win.Spread.Model.CellRange() {New FarPoint.Win.Spread.Model.CellRange(sheet.ActiveRowIndex, sheet.ActiveColumnIndex, 1, 1)}
        End If
        For Each range As FarPoint.Win.Spread.Model.CellRange In ranges
            ' A whole column (Row -1) is filled over the rows that hold data; a whole row over the used columns.
            Dim firstRow As Integer = Math.Max(range.Row, 0)
            Dim rowCount As Integer = If(range.Row < 0, sheet.NonEmptyRowCount, range.RowCount)
            Dim firstCol As Integer = Math.Max(range.Column, 0)
            Dim colCount As Integer = If(range.Column < 0, sheet.NonEmptyColumnCount, range.ColumnCount)
            For c As Integer = firstCol To firstCol + colCount - 1
                For k As Integer = 0 To rowCount - 1
                    ExportHelpers.SetCellValueSafe(sheet, firstRow + k + 1, c + 1, FillValue(TextBox_Start.Text, TextBox_Step.Text, k))
                Next k
            Next c
        Next range
    End Sub

    ''' <summary>The value of the k-th cell (from 0): start + k × increment when both are numbers, else the start text.</summary>
    Friend Shared Function FillValue(ByVal start As String, ByVal increment As String, ByVal k As Integer) As Object
        If IsNumeric(start) AndAlso IsNumeric(increment) Then Return CDbl(start) + k * CDbl(increment)
        Return start
    End Function

End Class
End Namespace

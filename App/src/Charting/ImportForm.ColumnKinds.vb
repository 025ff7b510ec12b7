Namespace Charting
Partial Friend NotInheritable Class ImportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>Shows the import's progress text in the data window's status line.</summary>
    Private Sub ShowStatus(ByVal text As String)
        ExportHelpers.ShowStatus(text, True, True)
    End Sub

    ''' <summary>
    ''' The data kind chosen for import column column (1-based, in import order): the special data
    ''' types recorded when the columns were chosen, numeric (Ascending2) for every other column.
    ''' </summary>
    Private Function GetColumnKind(ByVal column As Integer) As ValueModule.DataKind
        For i As Integer = 1 To ImportInfo.NumSpecialDataTypes
            If ImportInfo.SDTNewVarNo(i) = column Then Return ImportInfo.SDTDataType(i)
        Next
        Return ValueModule.DataKind.Ascending2
    End Function

    ''' <summary>The data kind of a file's column type (ValueModule.ColumnType), as the preview column's Tag ends.</summary>
    Private Function FileColumnTypes(ByVal fileType As Integer) As ValueModule.DataKind
        Select Case fileType
            Case ValueModule.ColumnType.Text
                Return ValueModule.DataKind.Text2
            Case ValueModule.ColumnType.Date
                Return ValueModule.DataKind.Date2
            Case Else
                Return ValueModule.DataKind.Ascending2
        End Select
    End Function

    ''' <summary>Shows the name of preview column column (0-based) in the heading above the preview.</summary>
    Private Sub ShowColumnInfo(ByVal column As Integer)
        If column < 0 OrElse column >= PreviewSheet.ColumnCount Then Return
        Label11.Text = PreviewSheet.Columns(column).Label
    End Sub

    ''' <summary>Makes the data-kind cell (row 1) of preview column column (0-based) the active cell, ready for a change of kind.</summary>
    Private Sub SelectColumnType(ByVal column As Integer)
        If column < 0 OrElse column >= PreviewSheet.ColumnCount Then Return
        PreviewSheet.SetActiveCell(1, column)
    End Sub

    ''' <summary>The number of characters on line lineNumber (1-based) of the text preview; 0 past its end.</summary>
    Private Function GetLineOffset(ByVal lineNumber As Integer) As Integer
        Dim lines As String() = DataFileTextBox.Lines
        If lineNumber < 1 OrElse lineNumber > lines.Length Then Return 0
        Return lines(lineNumber - 1).Length
    End Function

End Class
End Namespace

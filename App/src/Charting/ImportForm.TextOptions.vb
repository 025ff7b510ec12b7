Namespace Charting
Partial Friend NotInheritable Class ImportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The text options of a text file: the line that holds the variable names (first entry: none)
    ''' and the number of lines one observation takes. The file is read again with them when the
    ''' next step is shown, and the text preview marks the names' lines.
    ''' </summary>
    Private Sub OnTextOptionsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VarNamesRowBox.SelectedIndexChanged, LinesPerObsBox.SelectedIndexChanged
        If Not _isGridEditable Then Return
        ImportInfo.VarNamesRow = Math.Max(VarNamesRowBox.SelectedIndex, 0)
        ImportInfo.LinesPerObs = Math.Max(LinesPerObsBox.SelectedIndex, 0) + 1
        _hasPendingChanges = True
        HighlightCurrentRow()
    End Sub

    ''' <summary>The numbers of the text preview's lines are drawn beside it, again when it scrolls.</summary>
    Private Sub OnLineNumberPicturePaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles LineNumberPicture.Paint
        DrawLineNumbers(e.Graphics)
    End Sub

    Private Sub OnDataFileTextBoxScroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataFileTextBox.VScroll
        LineNumberPicture.Invalidate()
    End Sub

End Class
End Namespace

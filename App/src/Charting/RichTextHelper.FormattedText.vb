Namespace Charting
Partial Module RichTextHelper

    ''' <summary>A note put together line by line before it is shown.</summary>
    Public Structure FormattedText
        Public Text As String
    End Structure

    ''' <summary>Shows the note in the box, from its start.</summary>
    Public Sub ShowFormattedText(ByVal box As System.Windows.Forms.RichTextBox, ByVal note As FormattedText)
        box.Text = note.Text
        box.SelectionStart = 0
    End Sub

    ''' <summary>
    ''' A grid that takes the focus or changes column shows its help in the help box of its form (the
    ''' RichTextBox named RichTextBox_Notes): the header of its active column, which says what the
    ''' column takes. The help topics the grid's Tag names are not in the files.
    ''' </summary>
    Public Sub Help_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        Dim spread As FarPoint.Win.Spread.FpSpread = TryCast(sender, FarPoint.Win.Spread.FpSpread)
        If spread Is Nothing OrElse spread.FindForm() Is Nothing Then Exit Sub
        Dim boxes() As System.Windows.Forms.Control = spread.FindForm().Controls.Find("RichTextBox_Notes", True)
        If boxes.Length = 0 Then Exit Sub
        With spread.ActiveSheet
            boxes(0).Text = .ColumnHeader.Cells(0, .ActiveColumnIndex).Text
        End With
    End Sub

End Module
End Namespace

Namespace Charting
''' <summary>Writing into the rich text boxes of the panels (the notes box of a procedure panel).</summary>
Partial Module RichTextHelper

    ''' <summary>
    ''' Adds a note as a line of its own at the end of the box and scrolls to it. A note that is
    ''' Nothing (a label table's slot its code leaves unset) is an empty note, as in VB's strings.
    ''' </summary>
    Public Sub AppendNote(ByVal box As System.Windows.Forms.RichTextBox, ByVal note As String)
        If box.TextLength > 0 AndAlso Not box.Text.EndsWith(vbLf) Then box.AppendText(vbCrLf)
        box.AppendText(note & "")
        box.SelectionStart = box.TextLength
        box.ScrollToCaret()
    End Sub

End Module
End Namespace

Namespace Charting
Partial Module RichTextHelper

    ''' <summary>The same call as AppendNote.</summary>
    Public Sub AppendText(ByVal box As System.Windows.Forms.RichTextBox, ByVal note As String)
        AppendNote(box, note)
    End Sub

    ''' <summary>Puts text in the box in place of what it held.</summary>
    Public Sub SetRichText(ByVal box As System.Windows.Forms.RichTextBox, ByVal text As String)
        box.Text = text
    End Sub

    ''' <summary>Hides a procedure panel's text results box: a panel shows it only once it has results.</summary>
    Public Sub HideResultsBox(ByVal panel As BRAVATRO.PanelFrm)
        panel.RichTextBox_TextOutput.Visible = False
    End Sub

End Module
End Namespace

Namespace Charting
Partial Module RichTextHelper

    ''' <summary>How the rich text boxes of a dialog keep to their panels.</summary>
    Public Enum AnchorMode
        [Default]
        Standard
        SizeAndPosition
    End Enum

    ''' <summary>
    ''' Takes the border off every rich text box on the form, since the panel around each box draws
    ''' it. With Standard the boxes are also anchored to all four sides of their panels.
    ''' </summary>
    Public Sub DisableBorderStyles(ByVal form As System.Windows.Forms.Control, ByVal mode As AnchorMode)
        For Each child As System.Windows.Forms.Control In form.Controls
            If TypeOf child Is System.Windows.Forms.RichTextBox Then
                DirectCast(child, System.Windows.Forms.RichTextBox).BorderStyle = System.Windows.Forms.BorderStyle.None
                If mode = AnchorMode.Standard Then
                    child.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
                End If
            End If
            DisableBorderStyles(child, mode)
        Next
    End Sub

End Module
End Namespace

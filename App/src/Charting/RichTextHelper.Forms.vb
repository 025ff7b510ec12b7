Namespace Charting
Partial Module RichTextHelper

    ''' <summary>
    ''' The other names the dialogs call DisableBorderStyles by (ValuesFrm with Standard,
    ''' SymbolFormatFrm with SizeAndPosition): the rich text boxes lose their borders and, with
    ''' Standard, are anchored to their panels.
    ''' </summary>
    Public Sub ApplyAnchors(ByVal form As System.Windows.Forms.Control, ByVal mode As AnchorMode)
        DisableBorderStyles(form, mode)
    End Sub

    Public Sub LoadFormSizeAndPos(ByVal form As System.Windows.Forms.Control, ByVal mode As AnchorMode)
        DisableBorderStyles(form, mode)
    End Sub

End Module
End Namespace

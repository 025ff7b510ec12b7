Namespace Charting
Partial Module RichTextHelper

    ''' <summary>How a dialog is laid out when it is first shown (the callers pass one of these).</summary>
    Public Enum AnchorMode
        [Default] = 0
        Standard = 1
        SizeAndPosition = 2
    End Enum

    ''' <summary>
    ''' Scales the dialog and its controls from their designed size to this screen, as
    ''' DpiScaler.ScaleForm does; the callers then scale their splitter distances themselves.
    ''' </summary>
    Public Sub ApplyAnchors(ByVal frm As System.Windows.Forms.Form, ByVal mode As AnchorMode)
        DpiScaler.ScaleForm(frm, mode <> AnchorMode.Default)
    End Sub

    Public Sub LoadFormSizeAndPos(ByVal frm As System.Windows.Forms.Form, ByVal mode As AnchorMode)
        ApplyAnchors(frm, mode)
    End Sub

    Public Sub DisableBorderStyles(ByVal frm As System.Windows.Forms.Form, ByVal mode As AnchorMode)
        ApplyAnchors(frm, mode)
    End Sub

End Module
End Namespace

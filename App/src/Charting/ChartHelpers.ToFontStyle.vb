Namespace Charting
Partial Module ChartHelpers

    ''' <summary>The font style of a text line's flags (non-zero is on): bold, italic, underline.</summary>
    Friend Function ToFontStyle(ByVal bold As Integer, ByVal italics As Integer, ByVal underline As Integer) As System.Drawing.FontStyle
        Dim style As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
        If bold <> 0 Then style = style Or System.Drawing.FontStyle.Bold
        If italics <> 0 Then style = style Or System.Drawing.FontStyle.Italic
        If underline <> 0 Then style = style Or System.Drawing.FontStyle.Underline
        Return style
    End Function

End Module
End Namespace

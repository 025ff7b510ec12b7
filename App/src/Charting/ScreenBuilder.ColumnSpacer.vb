Namespace Charting
Partial Module ScreenBuilder

    ''' <summary>
    ''' One column spacer of a list's item text: its left and width, written as the control records
    ''' write a place ("&lt;left&gt;_width&lt;width&gt;"), with "_hidden" added when it is not shown.
    ''' </summary>
    Public Function BuildColumnSpacer(ByVal left As Integer, ByVal width As Integer, ByVal visible As Boolean) As String
        Return CStr(left) & "_width" & CStr(width) & If(visible, "", "_hidden")
    End Function

End Module
End Namespace

Namespace Charting
Partial Module ChartHelpers
    ''' <summary>
    ''' Sets the dash style of a pen from a line's pattern choice: 0 solid, 1 dashes, 2 dots, 3 dash-dot,
    ''' 4 dash-dot-dot; other choices draw solid.
    ''' </summary>
    Public Sub ApplyDashPattern(ByVal patternChoice As Integer, ByRef pen As Pen)
        Select Case patternChoice
            Case 1
                pen.DashStyle = Drawing2D.DashStyle.Dash
            Case 2
                pen.DashStyle = Drawing2D.DashStyle.Dot
            Case 3
                pen.DashStyle = Drawing2D.DashStyle.DashDot
            Case 4
                pen.DashStyle = Drawing2D.DashStyle.DashDotDot
            Case Else
                pen.DashStyle = Drawing2D.DashStyle.Solid
        End Select
    End Sub
End Module
End Namespace

Imports System.Drawing

Namespace Charting
Partial Module AxisRangeCalculator

    ''' <summary>
    ''' Reserves room for a title or axis label while a chart's sides are laid out from the outside
    ''' in: loc moves past the label's margin above, place takes the label's position, and loc moves
    ''' past the label's height and its margin below. An inactive or empty label takes no room
    ''' (place = loc).
    ''' </summary>
    Public Sub ReserveLabelSpace(ByRef loc As Integer, ByRef place As Integer, ByRef g As Graphics, ByVal label As ChartStructures.TextLineStructure)
        Dim width, height As Single
        If label.Active = 0 Or String.IsNullOrEmpty(label.Text) Then
            place = loc
            Exit Sub
        End If
        loc += LabelMargin(label.MarginAbove, label.LayType)
        place = loc
        TextMeasurer.MeasureText(label, width, height, g)
        loc += CInt(height) + LabelMargin(label.MarginBelow, label.LayType)
    End Sub

    Private Function LabelMargin(ByVal margins() As Integer, ByVal layType As Integer) As Integer
        If margins Is Nothing OrElse layType < 0 OrElse layType > margins.GetUpperBound(0) Then Return 0
        Return margins(layType)
    End Function

    ''' <summary>
    ''' InitExtraLines for a chart with stage lines (the QC chart): the stage list's numbers give
    ''' vertical lines too, after the grid lists.
    ''' </summary>
    Public Sub InitExtraLines(ByRef count As Integer, ByRef lines() As ChartStructures.ExtraLineStructure, ByRef lineEnds() As ChartStructures.LineAddEndsType,
                              ByVal verticalMajor As ChartStructures.Line1Type, ByVal verticalMinor As ChartStructures.Line1Type, ByVal verticalStage As ChartStructures.Line1Type,
                              ByVal horizontalMajor As ChartStructures.Line1Type, ByVal horizontalMinor As ChartStructures.Line1Type)
        InitExtraLines(count, lines, lineEnds, verticalMajor, verticalMinor, horizontalMajor, horizontalMinor)
        AddGridListLines(3, verticalStage, count, lines, lineEnds)
    End Sub

End Module
End Namespace

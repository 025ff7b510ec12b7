Namespace Charting
Partial Module ContourRenderer

    ''' <summary>Whether two contour coordinates are the same point: equal up to a relative 1E-9.</summary>
    Private Function NearlyEqual(ByVal a As Double, ByVal b As Double) As Boolean
        Return Math.Abs(a - b) <= 0.000000001 * Math.Max(1.0, Math.Max(Math.Abs(a), Math.Abs(b)))
    End Function

    ''' <summary>
    ''' Starts a new contour line record for group groupIdx at contourValue. The records 1 to
    ''' Header are kept packed (MergeLines closes the gap a merged record leaves), so the new record
    ''' goes after the last one and Header ends at it.
    ''' </summary>
    Private Sub FindEmptyRecord(ByVal groupIdx As Integer, ByVal contourValue As Double, ByRef lines As ContourPlotList)
        lines.Header += 1
        ReDim Preserve lines.Items(lines.Header)
        With lines.Items(lines.Header)
            .Level = groupIdx
            .RefValue = contourValue
            .IsEmpty = False
            .IsClosed = False
            .NumCoords = 0
            ReDim .XCoordP(0)
            ReDim .YCoordP(0)
        End With
    End Sub

End Module
End Namespace

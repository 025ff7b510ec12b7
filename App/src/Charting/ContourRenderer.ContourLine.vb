Namespace Charting
Partial Module ContourRenderer

    ''' <summary>
    ''' One contour line being traced: its group (Level) and contour value (RefValue), the points
    ''' XCoordP/YCoordP(1 to NumCoords), whether it closed on itself, and IsEmpty when the record
    ''' is free for a new line.
    ''' </summary>
    <Serializable()>
    Structure ContourLine
        Implements ICloneable

        Public Level As Integer
        Public RefValue As Double
        Public IsEmpty As Boolean
        Public IsClosed As Boolean
        Public NumCoords As Integer
        Public XCoordP() As Double
        Public YCoordP() As Double

        Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As ContourLine = DirectCast(MemberwiseClone(), ContourLine)
            If XCoordP IsNot Nothing Then Copy.XCoordP = CType(XCoordP.Clone, Double())
            If YCoordP IsNot Nothing Then Copy.YCoordP = CType(YCoordP.Clone, Double())
            Return Copy
        End Function

    End Structure

End Module
End Namespace

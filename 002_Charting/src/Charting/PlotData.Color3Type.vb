Namespace Charting
Partial Module PlotData

    ''' <summary>
    ''' The three color channel values of a color, in Values; A and Components hold the same
    ''' channels for the callers that name them so.
    ''' </summary>
    <Serializable()> _
    Public Structure Color3Type
        Implements ICloneable
        Public Values() As Integer
        Public A() As Integer
        Public Components() As Integer

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New Color3Type
            If Values IsNot Nothing Then Copy.Values = DirectCast(Values.Clone(), Integer())
            If A IsNot Nothing Then Copy.A = DirectCast(A.Clone(), Integer())
            If Components IsNot Nothing Then Copy.Components = DirectCast(Components.Clone(), Integer())
            Return Copy
        End Function
    End Structure

End Module
End Namespace

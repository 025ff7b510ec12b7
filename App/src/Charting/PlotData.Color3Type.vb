Namespace Charting
Partial Module PlotData

    ''' <summary>
    ''' The three color channel values of a color, in Values.
    ''' </summary>
    <Serializable()> _
    Public Structure Color3Type
        Implements ICloneable
        Public Values() As Integer

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New Color3Type
            If Values IsNot Nothing Then Copy.Values = DirectCast(Values.Clone(), Integer())
            Return Copy
        End Function
    End Structure

End Module
End Namespace

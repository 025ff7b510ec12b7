Namespace Charting
Partial Module Statistics

    ''' <summary>
    ''' The smallest and largest value of a set and their range; Init is set once they hold values.
    ''' </summary>
    <Serializable()> _
    Public Structure MinMaxType
        Implements ICloneable
        Public Min As Double
        Public Max As Double
        Public Range As Double
        Public Init As Integer

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), MinMaxType)
        End Function
    End Structure

End Module
End Namespace

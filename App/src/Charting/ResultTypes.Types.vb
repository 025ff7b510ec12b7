Namespace Charting
Partial Module ResultTypes

    ''' <summary>A confidence interval of a result: its lower and upper limit.</summary>
    <Serializable()> _
    Public Structure ConLimitType
        Implements ICloneable
        Public Lower As Double
        Public Upper As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), ConLimitType)
        End Function
    End Structure

    ''' <summary>A cell of a result table: its value and its text.</summary>
    <Serializable()> _
    Public Structure Cell2
        Implements ICloneable
        Public Value As Object
        Public Text As String

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), Cell2)
        End Function
    End Structure

End Module
End Namespace

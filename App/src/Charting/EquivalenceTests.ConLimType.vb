Namespace Charting
Partial Module EquivalenceTests

    ''' <summary>
    ''' A confidence interval: the estimate (Value), its standard error and the lower and upper limits.
    ''' </summary>
    <System.Serializable()> _
    Structure ConLimType
        Implements System.ICloneable
        Public Lower As Double
        Public SE As Double
        Public Upper As Double
        Public Value As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            ' Every field is a Double, so the copy is complete.
            Return DirectCast(MemberwiseClone(), ConLimType)
        End Function
    End Structure

End Module
End Namespace

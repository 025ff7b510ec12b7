Namespace Charting
Partial Module TestResultTypes

    ''' <summary>
    ''' The lower, upper and two-sided probabilities of a test.
    ''' </summary>
    <Serializable()> _
    Public Structure Hypo2Type
        Implements ICloneable
        Public Lower As Double
        Public Upper As Double
        Public Both As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), Hypo2Type)
        End Function
    End Structure

    ''' <summary>
    ''' An F test of equal variances: the ratio, its probability, the level and the decision code
    ''' Faccept.
    ''' </summary>
    <Serializable()> _
    Public Structure EqualVarianceType
        Implements ICloneable
        Public Alpha As Double
        Public FRatio As Double
        Public FProb As Double
        Public Faccept As Integer

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), EqualVarianceType)
        End Function
    End Structure

End Module
End Namespace

Namespace Charting
Partial Module StatTypes

    ''' <summary>A range of a statistic: its lower and upper bound.</summary>
    <Serializable()> _
    Public Structure StatRange
        Implements ICloneable
        Public Lower As Double
        Public Upper As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), StatRange)
        End Function
    End Structure

    ''' <summary>A specification range: its lower and upper limit.</summary>
    <Serializable()> _
    Public Structure SpecRange
        Implements ICloneable
        Public Lower As Double
        Public Upper As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), SpecRange)
        End Function
    End Structure

    ''' <summary>A correlation test: its statistic and probability.</summary>
    <Serializable()> _
    Public Structure CorrType
        Implements ICloneable
        Public Value As Double
        Public Prob As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), CorrType)
        End Function
    End Structure

    ''' <summary>Bartlett's test of equal variances: its statistic and probability.</summary>
    <Serializable()> _
    Public Structure BartlettType
        Implements ICloneable
        Public Value As Double
        Public Prob As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), BartlettType)
        End Function
    End Structure

    ''' <summary>
    ''' A stored result variable: whether it is stored, its name and the first and last column it
    ''' takes.
    ''' </summary>
    <Serializable()> _
    Public Structure MLStoreType
        Implements ICloneable
        Public Active As Integer
        Public Name As String
        Public FCol As Integer
        Public LCol As Integer
        Public NCols As Integer

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), MLStoreType)
        End Function
    End Structure

End Module
End Namespace

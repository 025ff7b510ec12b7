Namespace Charting
Partial Module ChartDataModule

    ''' <summary>
    ''' The lower and upper limit of a control chart line or interval.
    ''' </summary>
    <Serializable()> _
    Public Structure LimitsType
        Implements ICloneable
        Public Lower As Double
        Public Upper As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), LimitsType)
        End Function
    End Structure

    ''' <summary>
    ''' A distribution title of one or two words: N words, the whole Label and its two words.
    ''' </summary>
    <Serializable()> _
    Public Structure DistTitleType
        Implements ICloneable
        Public N As Integer
        Public Label As String
        Public Word1 As String
        Public Word2 As String

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), DistTitleType)
        End Function
    End Structure

    ''' <summary>
    ''' The counts and time ranges of one Kaplan-Meier group, for its failed and censored rows.
    ''' </summary>
    <Serializable()> _
    Public Structure KMGroupType
        Implements ICloneable
        Public N As Integer
        Public NumRowsFail As Integer
        Public NumRowsCensor As Integer
        Public SumRowsFail As Double
        Public SumRowsCensor As Double
        Public TMin As Double
        Public TMax As Double
        Public TMinFail As Double
        Public TMaxFail As Double
        Public TMinCensor As Double
        Public TMaxCensor As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), KMGroupType)
        End Function
    End Structure

End Module
End Namespace

' Defines a serializable structure holding Double results, several decision strings and a
' ConfidenceLimit value, with a Clone that builds a new copy one field at a time.
Namespace Charting
Partial Module EquivalenceTests


    <System.Serializable()> _
   Structure EquivTestType
        Implements System.ICloneable
        Public Alpha As Double
        Public ConfidenceLimit As ConLimType
        Public Decision As String
        Public Decision1 As String
        Public Decision2 As String
        Public LowBound As Double
        Public MinBound As Double
        Public PValue As Double
        Public PValue1 As Double
        Public PValue2 As Double
        Public UpBound As Double
        Public ZScore As Double


        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As EquivTestType

            Copy.Alpha = Alpha
            ' ConfidenceLimit is the only field copied through its own Clone. Every other field is
            ' a Double or an immutable String, so plain assignment already gives the copy values
            ' that later changes to the original cannot reach.
            Copy.ConfidenceLimit = ConfidenceLimit.Clone()
            Copy.Decision = Decision
            Copy.Decision1 = Decision1
            Copy.Decision2 = Decision2
            Copy.LowBound = LowBound
            Copy.MinBound = MinBound
            Copy.PValue = PValue
            Copy.PValue1 = PValue1
            Copy.PValue2 = PValue2
            Copy.UpBound = UpBound
            Copy.ZScore = ZScore

            Return Copy
        End Function
    End Structure

End Module
End Namespace

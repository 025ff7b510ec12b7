Namespace Charting
Partial Module ValueModule

    ''' <summary>
    ''' The range of values selected for a variable: its smallest and largest non-missing value
    ''' (see BreakVariableBuilder.ComputeVariableRanges).
    ''' </summary>
    <Serializable>
    Structure GetValueSelectType
        Implements ICloneable
        Public minimum As Double
        Public maximum As Double

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me
        End Function
    End Structure

End Module
End Namespace

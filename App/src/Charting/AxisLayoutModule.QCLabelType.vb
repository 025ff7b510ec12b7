Namespace Charting
Partial Module AxisLayoutModule

    ''' <summary>
    ''' The value label at the end of a QC plot line (centre, lower or upper limit): the value,
    ''' its formatted text, whether it lies inside the axis range and the measured text size.
    ''' </summary>
    <Serializable()>
    Friend Structure QCLabelType
        Implements ICloneable

        Public Value As Double
        Public Text As String
        Public IsInRange As Boolean
        Public Height As Single
        Public Width As Single

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function

    End Structure

End Module
End Namespace

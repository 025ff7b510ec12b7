Namespace Charting
Partial Module StatTypes

    ''' <summary>
    ''' One trial point of the population search: its betas (1-based) and the criterion value
    ''' they give.
    ''' </summary>
    <Serializable()>
    Public Structure FBIterType
        Implements ICloneable

        Dim Beta() As Double
        Dim Obj As Double

        ''' <summary>Copies the betas, so the copy does not share the array with the original.</summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim copy As FBIterType
            If Beta IsNot Nothing Then copy.Beta = CType(Beta.Clone(), Double())
            copy.Obj = Obj
            Return copy
        End Function
    End Structure

End Module
End Namespace

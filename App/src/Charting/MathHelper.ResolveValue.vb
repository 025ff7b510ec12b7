Namespace Charting
    Partial Module MathHelper

        ''' <summary>An operand as its value; a missing one (Nothing or DBNull) as empty text.</summary>
        Public Function ResolveValue(ByVal value As Object) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Return value
        End Function

    End Module
End Namespace

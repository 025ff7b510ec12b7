Namespace BRAVATRO
    ''' <summary>Compares strings by their character codes (ordinal), for sorting text values.</summary>
    Public Class OrdinalComparer
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Return String.CompareOrdinal(If(x Is Nothing, "", CStr(x)), If(y Is Nothing, "", CStr(y)))
        End Function
    End Class
End Namespace

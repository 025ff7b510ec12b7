Namespace BRAVATRO
    ''' <summary>
    ''' One row of values (columns 0..LastColumn) as a sort key: rows compare column by column,
    ''' numbers by value, anything else as text by character codes.
    ''' </summary>
    Public Class MultiArray
        Implements IComparable

        Private ReadOnly _values() As Object
        Private ReadOnly _lastColumn As Integer

        Public Sub New(ByVal values() As Object, ByVal lastColumn As Long)
            _values = CType(values.Clone(), Object())
            _lastColumn = CInt(lastColumn)
        End Sub

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim other As MultiArray = DirectCast(obj, MultiArray)
            For j As Integer = 0 To Math.Min(_lastColumn, other._lastColumn)
                Dim a As Object = _values(j), b As Object = other._values(j)
                Dim c As Integer
                If a IsNot Nothing AndAlso b IsNot Nothing AndAlso IsNumeric(a) AndAlso IsNumeric(b) Then
                    c = CDbl(a).CompareTo(CDbl(b))
                Else
                    c = String.CompareOrdinal(If(a Is Nothing, "", CStr(a)), If(b Is Nothing, "", CStr(b)))
                End If
                If c <> 0 Then Return c
            Next
            Return _lastColumn.CompareTo(other._lastColumn)
        End Function
    End Class
End Namespace

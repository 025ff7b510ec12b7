Namespace Charting
Partial Module FactorSelection

    ''' <summary>
    ''' Before entry count of values is written: when count passes capacity (the highest index
    ''' values has room for), capacity grows by growBy and values is enlarged to it, keeping its
    ''' entries. base is the lowest index the caller uses (0 here), so values always spans base to
    ''' capacity.
    ''' </summary>
    Public Sub EnsureCapacity(ByVal count As Integer, ByVal base As Integer, ByRef capacity As Integer, ByVal growBy As Integer, ByRef values() As Integer)
        If values Is Nothing Then
            capacity = Math.Max(capacity, base)
            ReDim values(capacity)
        End If
        While count > capacity
            capacity += growBy
        End While
        If values.GetUpperBound(0) < capacity Then ReDim Preserve values(capacity)
    End Sub

End Module
End Namespace

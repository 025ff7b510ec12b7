Namespace Charting
Partial Module MathHelper

    ''' <summary>
    ''' The size a row-value buffer indexed by variable number needs once variable varNo is read
    ''' too: the larger of count and varNo.
    ''' </summary>
    Public Function AddVarNo(ByVal count As Integer, ByVal varNo As Integer) As Integer
        If varNo > count Then Return varNo
        Return count
    End Function

End Module
End Namespace

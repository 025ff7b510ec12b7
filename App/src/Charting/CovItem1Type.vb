Namespace Charting
Partial Module PlotData
''' <summary>
''' One covariate entry. All three fields are value types, so a plain assignment already gives an
''' independent copy. Clone returns the same values boxed as Object for callers working through
''' ICloneable.
''' </summary>
<Serializable()> _
    Public Structure CovItem1Type
    Implements System.ICloneable

    ''' <summary>
    ''' The result is boxed. Callers unbox it with CType(..., CovItem1Type), as CovItemType.Clone
    ''' does.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim CItem As New CovItem1Type
        With CItem
            .Type = Type
            .Value = Value
            .Percentile = Percentile
        End With
        Return CItem
    End Function
    Public Type As Integer
    Public Value As Double
    Public Percentile As Double
End Structure
End Module
End Namespace

Namespace Charting
Partial Module StorageHelper

    ''' <summary>The setting for a chart of one grouping factor (oneFactor) or of two (twoFactors).</summary>
    Public Function SelectByFactorCount(ByVal numFactors As Integer, ByVal oneFactor As Object, ByVal twoFactors As Object) As Object
        Return If(numFactors = 1, oneFactor, twoFactors)
    End Function

End Module
End Namespace

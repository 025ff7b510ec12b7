Namespace Charting
Partial Module ArrayHelper

    ''' <summary>Resets the special-function settings of a fit's plots: no offset (the
    ''' normal-scores plot sets its own).</summary>
    Public Sub InitialiseSpecialFunctions(ByRef specialFunctions As CurveFit.CFSpecialFunctionsType)
        specialFunctions.Offset = 0
    End Sub

End Module
End Namespace

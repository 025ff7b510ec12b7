Namespace Charting
Partial Module Integration
    Partial Friend NotInheritable Class IntegrationJob
        ''' <summary>
        ''' The distribution the job integrates: normal, centred on Estimate with standard deviation
        ''' Error, so that Integrate2 over LowerLimit..UpperLimit gives its probability there and over
        ''' the default infinite bounds gives 1. A standard deviation that is not positive gives 0.
        ''' </summary>
        Friend Function Density(ByVal x As Double) As Double
            If [Error] <= 0 Then Return 0
            Return MathHelper2.NormalDensity((x - Estimate) / [Error]) / [Error]
        End Function
    End Class
End Module
End Namespace

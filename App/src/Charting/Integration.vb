' Integrates the job's Density function with the Extreme.Mathematics adaptive integrator, treating
' an omitted bound as infinite and returning -1.7E+308 when integration throws.
Imports Extreme.Mathematics
Imports Extreme.Mathematics.Calculus

Namespace Charting
Partial Module Integration
    Partial Friend NotInheritable Class IntegrationJob

        Friend Kind As IntegrandKind
        Friend LowerLimit As Double
        Friend UpperLimit As Double
        Friend Estimate As Double
        Friend [Error] As Double
        Friend MinimumValue As Double
        Friend MaximumValue As Double
        Friend Tolerance As Double

        ' Integrates the distribution over this interval, using adaptive Gauss-Kronrod
        ' integration with 10 and 21 points.
        Friend Function Integrate2(Optional ByVal lower As Double = -1.7E+308, Optional ByVal upper As Double = -1.7E+308) As Double
            Dim upperBound As Double
            Dim func As Func(Of Double, Double)
            Dim integrator As New AdaptiveIntegrator()
            Dim area As Double
            Dim lowerBound As Double
            Try
                ' -1.7E+308 is the default of both parameters and marks an omitted bound, so
                ' calling Integrate2() with no arguments integrates over the whole real line.
                If lower = -1.7E+308 Then
                    lowerBound = Double.NegativeInfinity
                Else
                    lowerBound = lower
                End If
                ' The upper sentinel is also negative but maps to positive infinity, so passing
                ' exactly -1.7E+308 as upper gives an unbounded upper limit.
                If upper = -1.7E+308 Then
                    upperBound = Double.PositiveInfinity
                Else
                    upperBound = upper
                End If

                ' Swap the bounds if necessary.
                If lowerBound > upperBound Then
                    ' Lower 5 and upper 2 integrate over 2 to 5.
                    MathHelper.Swap(lowerBound, upperBound)
                End If

                ' Create a function delegate.
                func = New Func(Of Double, Double)(AddressOf Density)

                ' Assign a delegate function, if requested.
                Select Case Kind
                    Case IntegrandKind.Density
                        func = New Func(Of Double, Double)(AddressOf Density)
                    Case Else
                        ' No selection made.
                End Select

                ' Integrate.
                area = integrator.Integrate(func, lowerBound, upperBound)
            Catch ex As Exception
                ' Any exception becomes this sentinel, so callers must test the returned value.
                area = -1.7E+308
            End Try
            Return area
        End Function

    End Class
End Module
End Namespace

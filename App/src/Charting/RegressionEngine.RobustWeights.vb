' Turns residuals into robust weights for the reweighted fit. ComputeResidual loads a row and
' returns the response minus the fitted value under the coefficients stored for one robust
' iteration, or the missing code -1.7E+308. ComputeRobustWeight divides a residual by that
' iteration's MAD and applies the rule chosen by Rob.RType. Both functions must therefore be
' called with an iteration whose Rob.Beta, MAD and RobustLimit are already filled.
Namespace Charting
Partial Module RegressionEngine
    Public Function ComputeResidual(ByRef rowIndex As Integer, ByRef iteration As Integer, ByRef regression As Network.MRType, ByRef observation As StatisticalRecords.MLObsType) As Double
        'Calculates the residual for a row using the parameters of the given robust iteration.
        'Missing values result in the missing value code for the residual
        Dim R, RX1 As Integer
        Dim FR, FV As Double
        Dim B, RB As Double
        ' Row indexes of 0 or below and a missing response both return the missing code; only the
        ' response is checked against that code.
        If rowIndex > 0 Then
            'get data on the row
            ObservationLoader.LoadObservation(rowIndex, regression, observation)
            'get response value
            FV = observation.Xd(regression.MCY)
            If FV <> -1.7E+308 Then
                'initialize regression coefficients
                B = regression.Mat.Beta(0)
                RB = regression.Rob.Beta(iteration, 0)
                For R = 1 To regression.NAX
                    RX1 = regression.i(R)
                    FR = observation.Xd(RX1)
                    B = B + FR * regression.Mat.Beta(RX1)
                    RB = RB + FR * regression.Rob.Beta(iteration, RX1)
                Next R
                ' The returned residual uses RB, which is built from Rob.Beta at the given
                ' iteration. With Rob.Beta giving 1 + 2x, x = 3 and a response of 8, it is 8 - 7 =
                ' 1.
                ComputeResidual = FV - RB
            Else
                ComputeResidual = -1.7E+308
            End If
        Else
            ComputeResidual = -1.7E+308
        End If
    End Function

    Public Function ComputeRobustWeight(ByRef residual As Double, ByRef iteration As Integer, ByRef regression As Network.MRType) As Double
        Dim scaled, weight As Double
        If residual = -1.7E+308 Then
            weight = 0.0#
        Else
            ' With MAD 1, a residual of 2 gives scaled = 2.
            Dim scale As Double = regression.Rob.C * regression.Rob.MAD(iteration)
            scaled = Math.Abs(residual) / regression.Rob.MAD(iteration)
            Dim u, result As Double
            ' Beyond RobustLimit, RType 2 gives C/scaled, so C = 4 and a residual of 8 with MAD 1
            ' give 0.5; every other type gives 0.
            If scaled > regression.Rob.RobustLimit(iteration) Then
                Select Case regression.Rob.RType
                    Case 0
                        result = 0.0#
                    Case 1
                        result = 0.0#
                    Case 2
                        result = regression.Rob.C / scaled
                    Case Else
                        result = 0.0#
                End Select
            ElseIf scaled = 0.0# Then
                ' A zero residual gets weight 1 under every type.
                result = 1.0#
            Else
                ' Inside the limit, RType 0 gives |1 + cos u| with u = residual/(C*MAD) while |u|
                ' is at most pi, so C = 1, MAD = 1 and a residual of 2 give about 0.584. RType 1
                ' gives (1 - (scaled/C)^2)^2, so scaled = 2 with C = 4 gives 0.5625. All other
                ' types give 1.
                Select Case regression.Rob.RType
                    Case 0
                        u = residual / scale
                        If Math.Abs(u) <= 3.14159265358979 Then
                            result = Math.Abs(1.0# + Math.Cos(u))
                        Else
                            result = 0.0#
                        End If
                    Case 1
                        u = scaled / regression.Rob.C
                        u = 1.0# - u * u
                        result = u * u
                    Case 2
                        result = 1.0#
                    Case Else
                        result = 1.0#
                End Select
            End If
            weight = result
        End If
        Return weight
    End Function

End Module
End Namespace

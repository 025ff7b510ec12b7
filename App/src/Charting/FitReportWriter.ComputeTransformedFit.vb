Namespace Charting
Partial Friend NotInheritable Class FitReportWriter

    ''' <summary>
    ''' The fit at one raw X value: X is transformed (XTransNo) into the scratch row 0, the model
    ''' and its prediction standard error are evaluated there (ComputePredictionStdError), and
    ''' yHatTran gets the fitted value in transformed units, sdErr its standard error and yHatRaw the
    ''' percent-th percentile of the prediction (the fitted value itself at 50) back in raw units.
    ''' A missing X or fit leaves the outputs at -1.7E+308.
    ''' </summary>
    Friend Shared Sub ComputeTransformedFit(ByVal xRaw As Double, ByVal percent As Double, ByRef d As CurveFit.CFitType, _
                                      ByRef yHatRaw As Double, ByRef yHatTran As Double, ByRef sdErr As Double)
        yHatRaw = -1.7E+308
        yHatTran = -1.7E+308
        sdErr = -1.7E+308
        Dim x As Double = CurveFitMath.ForwardTransform(d.FPT.XTransNo, xRaw)
        If x = -1.7E+308 Then Exit Sub
        d.Row = 0
        d.XTran(0) = x
        Dim power As Double = x
        For i As Integer = 2 To d.FPT.MaxPower
            power = power * x
            d.XPwr(i, 0) = power
        Next
        ComputePredictionStdError(d)
        If d.Yhat0 = -1.7E+308 Then Exit Sub
        yHatTran = d.Yhat0
        sdErr = d.SdErrYhat
        Dim shift As Double = 0
        If percent <> 50 Then shift = MathHelper2.InverseNormal(percent / 100) * sdErr
        yHatRaw = CurveFitMath.InverseTransform(d.FPT.YTransNo, yHatTran + shift)
    End Sub

End Class
End Namespace

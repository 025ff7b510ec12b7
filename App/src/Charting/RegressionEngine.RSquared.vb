' Returns the R-squared of the response on the regressors listed in subModel.i, using the same
' forward elimination and back-substitution as the full fits but on the subset's own copy of the
' matrices. The index must list NumActiveXs regressors with the response in slot NumActiveXs+1, as
' BuildActiveIndex leaves it. AMatrix is reduced in place and Beta is reallocated, so each call
' needs a fresh Mat; this is why callers clone regression.Mat before every call.
Namespace Charting
Partial Module RegressionEngine
    Public Function ComputeR2(ByRef regression As Network.MRType, ByRef subModel As Statistics.MRSubMDLType, ByRef panel As BRAVATRO.PanelFrm) As Double
        'Purpose: Take a selected subset of the x variables, sweep to find beta coefficients and return
        'the model r-squared for the regression of y on these x variables
        Dim MCY, j, I, N, XR, XC, XJ, INTt As Integer
        Dim rowA, colA, rowB, colB, rowD, colD, rowY, colY As Integer
        Dim Z As Double
        Dim r2 As Double
        Dim F As Double
        Dim k, I2, Ifin As Integer
        r2 = 0.0#
        subModel.Mat.Beta = New Double(regression.MC) {}
        k = subModel.NumActiveXs + 1
        Ifin = subModel.NumActiveXs
        ' MCY is the response slot taken from the last index entry, not the fixed regression.MCY.
        MCY = subModel.i(k)
        'keep a copy of the cross products before sweeping
        For I = 1 To k
            ' The unreduced triangle is copied into Mat.C because elimination overwrites AMatrix,
            ' while the sum of squares below needs the original response cross products.
            XC = subModel.i(I)
            For I2 = I To k
                XR = subModel.i(I2)
                rowA = regression.IR(XC, XR)
                colA = regression.IC(XC, XR)
                subModel.Mat.C(rowA, colA) = subModel.Mat.AMatrix(rowA, colA)
            Next I2
        Next I
        ' Elimination runs over the subset's slots in index order; a pivot below tolerance is
        ' zeroed and its multiplier F set to 0, so it changes nothing.
        AppHelpers.Tick()
        '*** sweep the diagonal elements, one at a time
        For I2 = 2 To k
            XR = subModel.i(I2)
            N = I2 - 1
            For I = 1 To N
                XC = subModel.i(I)
                rowD = regression.IR(XC, XC)
                colD = regression.IC(XC, XC)
                If subModel.Mat.AMatrix(rowD, colD) <= ReportSettings.Tolerance Then
                    subModel.Mat.AMatrix(rowD, colD) = 0.0#
                    F = 0.0#
                Else
                    rowB = regression.IR(XR, XC)
                    colB = regression.IC(XR, XC)
                    F = subModel.Mat.AMatrix(rowB, colB) / subModel.Mat.AMatrix(rowD, colD)
                End If
                For j = I2 To k
                    XJ = subModel.i(j)
                    rowA = regression.IR(XJ, XR)
                    colA = regression.IC(XJ, XR)
                    rowB = regression.IR(XJ, XC)
                    colB = regression.IC(XJ, XC)
                    subModel.Mat.AMatrix(rowA, colA) = subModel.Mat.AMatrix(rowA, colA) - (subModel.Mat.AMatrix(rowB, colB) * F)
                Next j
            Next I
        Next I2
        ' Back-substitution runs from the last regressor up. A zeroed pivot leaves its coefficient
        ' at 0, and that 0 then drops out of the corrections for earlier slots.
        AppHelpers.Tick()
        ' *** Build the beta matrix going backwards cause we start at the bottom of the sweep operation
        For j = Ifin To 1 Step -1
            XR = subModel.i(j)
            rowD = regression.IR(XR, XR)
            colD = regression.IC(XR, XR)
            subModel.Mat.Beta(XR) = 0.0#
            If subModel.Mat.AMatrix(rowD, colD) <= ReportSettings.Tolerance Then
                subModel.Mat.AMatrix(rowD, colD) = 0.0#
            Else
                rowY = regression.IR(MCY, XR)
                colY = regression.IC(MCY, XR)
                subModel.Mat.Beta(XR) = subModel.Mat.AMatrix(rowY, colY) / subModel.Mat.AMatrix(rowD, colD)
                If j <> Ifin Then
                    INTt = j + 1
                    For I2 = INTt To Ifin
                        XC = subModel.i(I2)
                        rowA = regression.IR(XC, XR)
                        colA = regression.IC(XC, XR)
                        subModel.Mat.Beta(XR) = subModel.Mat.Beta(XR) - subModel.Mat.Beta(XC) * subModel.Mat.AMatrix(rowA, colA) / subModel.Mat.AMatrix(rowD, colD)
                    Next I2
                End If
            End If
        Next j
        AppHelpers.Tick()
        'CALCULATE SUMS OF SQUARES AND R-SQUARED
        For j = 1 To Ifin
            XR = subModel.i(j)
            If Math.Abs(subModel.Mat.Beta(XR)) < ReportSettings.Tolerance Then subModel.Mat.Beta(XR) = 0.0#
            rowY = regression.IR(MCY, XR)
            colY = regression.IC(MCY, XR)
            ' The regression sum of squares is the sum of Beta times the original response cross
            ' product; Beta 2 with a cross product of 4 adds 8.
            r2 = r2 + subModel.Mat.Beta(XR) * subModel.Mat.C(rowY, colY)
        Next j
        ' Dividing by SST gives R-squared, so 8 over an SST of 10 gives 0.8. An SST of zero or
        ' less returns 0.
        If regression.SST > 0.0# Then
            Z = r2 / regression.SST
        Else
            Z = 0.0#
        End If
        Return Z
    End Function

End Module
End Namespace

' Lays out the index structures that the fits in RegressionEngine read, and derives eigen systems
' from the correlation and cross-product matrices. InitializeDesign sets the slot counts and marks
' every slot active, with the response in the last one. It also fills IR and IC, which map any
' pair of slots to a row and column of the storage arrays. ComputeEigenSystems reads Mat.Corr and
' Mat.Axx through those tables, so both matrices and the index must be filled before it is called.
Namespace Charting
Partial Module RegressionEngine
    Public Sub InitializeDesign(ByRef regression As Network.MRType, ByRef panel As BRAVATRO.PanelFrm)

        ' With NumXs 3 and an intercept, MC is 3, which gives two regressor slots with the
        ' response in slot 3. Without an intercept, MC is 4 and there are three regressor slots.
        If regression.Mdl.NoInt = 0 Then
            regression.MC = regression.Mdl.NumXs
        Else
            regression.MC = regression.Mdl.NumXs + 1
        End If
        regression.NX = regression.MC - 1
        regression.NAX = regression.NX
        regression.MCY = regression.MC
        regression.NAX1 = regression.NAX + 1
        ReDim regression.i(regression.NAX1)
        'SET INDEX VECTOR 'I' TO ALL ACTIVE VARIABLES
        Dim R, I, j As Integer
        Dim K As Object
        ' i(0) keeps the 0 from the ReDim, and the convergence loops of the fits read it as the
        ' intercept slot.
        For I = 1 To regression.NAX1
            regression.i(I) = I
        Next I

        'OVERLAY MATRICES WITH CORRECT ROW AND COLUMN SUBSCRIPTS
        MatrixPrinter.ComputeBlockPosition(regression.MC, regression.MC, regression.MaxRIndex, regression.MaxCIndex)
        ' ComputeBlockPosition(MC, MC) above gives the largest storage row and column, which the
        ' fits use to size AX and AMatrix. The tables below cover every pair from 0 to MC.
        ReDim regression.IC(regression.MC, regression.MC)
        ReDim regression.IR(regression.MC, regression.MC)

        For R = 0 To regression.MC
            For K = 0 To regression.MC
                MatrixPrinter.ComputeBlockPosition(R, K, I, j)
                regression.IR(R, K) = I
                regression.IC(R, K) = j
            Next K
        Next R

    End Sub

    Public Sub ComputeEigenSystems(ByRef regression As Network.MRType)
        If regression.NAX > 0 Then
            Dim work(regression.NAX, regression.NAX) As Double
            Dim XR, I, colPos, rowPos, XC, J As Integer
            ' The correlation system covers only the regressor slots 1 to NAX and leaves out the
            ' response slot.
            For I = 1 To regression.NAX
                XR = regression.i(I)
                For J = 1 To regression.NAX
                    XC = regression.i(J)
                    rowPos = regression.IR(XR, XC)
                    colPos = regression.IC(XR, XC)
                    work(I, J) = regression.Mat.Corr(rowPos, colPos)
                Next J
            Next I
            ReDim regression.Mat.CorrEv(regression.NAX)
            ReDim regression.Mat.CorrEvC(regression.NAX, regression.NAX)
            MatrixPrinter.EigenDecompose(regression.NAX, 1, work, regression.Mat.CorrEv, regression.Mat.CorrEvC)
            AppHelpers.Tick()
            ' The work array is reallocated one size larger because the cross-product system also
            ' includes the response slot.
            ReDim work(regression.NAX1, regression.NAX1)
            For I = 1 To regression.NAX1
                XR = regression.i(I)
                For J = 1 To regression.NAX1
                    XC = regression.i(J)
                    rowPos = regression.IR(XR, XC)
                    colPos = regression.IC(XR, XC)
                    work(I, J) = regression.Mat.Axx(rowPos, colPos)
                Next J
            Next I
            ReDim regression.Mat.AxxEv(regression.NAX1)
            ReDim regression.Mat.AxxEvC(regression.NAX1, regression.NAX1)
            MatrixPrinter.EigenDecompose(regression.NAX1, 1, work, regression.Mat.AxxEv, regression.Mat.AxxEvC)
        End If
    End Sub

End Module
End Namespace

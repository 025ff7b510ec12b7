' Computes one reweighting pass of an iterative robust regression and rebuilds the weighted
' cross-product matrix from it. A first pass over the used rows scales each residual by the
' previous pass's MAD and turns it into a psi value and a derivative weight. Those derivatives
' give the average A and the correction factor Lambda. A second pass replaces each kept row's
' response with a pseudo-observation and accumulates running weighted means, min/max and centred
' cross-products into d.Mat, then sets BuiltFlag and DFe.
Namespace Charting
Module RobustRegressionModule
    Public Sub ComputeRobustEstimates(ByRef d As Network.MRType, ByRef e As BRAVATRO.PanelFrm)

        Dim RowNumber, IRow, i, j, k, l, m, q As Integer
        Dim W, lambda, SumWeightsOld, S_X, delta_x, AX, MaxAbsU As Double
        Dim XWk, u_scaled, w_f, u As Double

        Dim Obs As StatisticalRecords.MLObsType

        Dim EpsValue As Double
        Dim u_array() As Double
        Dim Resid_array() As Double
        Dim Skip_array() As Integer

        Dim MaxPasses As Integer
        k = MathHelper.Larger(d.Rob.iter - 1, 0)

        ' Initialize Some Matrix and Arrays
        d.BuiltFlag = 0
        d.Warning = ""

        ReDim d.Mat.AX(d.MaxRIndex, d.MaxCIndex)
        ReDim d.Mat.AMatrix(d.MaxRIndex, d.MaxCIndex)
        ReDim d.Mat.C(d.MaxRIndex, d.MaxCIndex)
        ReDim d.Mat.XX(d.MaxRIndex, d.MaxCIndex)

        ReDim d.Mat.Mean(d.MC)
        ReDim d.Mat.Beta(d.MC)
        ReDim d.Mat.Iss(d.MC)
        ReDim d.Mat.MinHold(d.MC)
        ReDim d.Mat.MaxHold(d.MC)

        ReDim d.Mat.SeBeta(d.MC)
        ReDim d.Mat.StdBeta(d.MC)
        ReDim d.Mat.TvBeta(d.MC)
        ReDim d.Mat.TpBeta(d.MC)
        ReDim d.Mat.Sqr2(d.MC)
        ReDim d.Mat.Smpr2(d.MC)
        ReDim d.Mat.InvDiag(d.MC)
        ReDim d.Mat.SimpleCorr(d.MC)
        ReDim d.Mat.PartialCorr(d.MC)
        ReDim d.Mat.IncSeqSS(d.MC)
        ReDim d.Mat.LastSS(d.MC)
        ReDim d.Mat.VarianceInflation(d.MC)

        ' Initialize counters
        d.N = 0
        d.SumWeights = 0.0#

        ' clear min and max
        For j = 1 To d.MC
            ' These sentinels make the first kept value of each column become both its minimum and
            ' its maximum.
            d.Mat.MinHold(j) = 1.7E+308
            d.Mat.MaxHold(j) = -1.7E+308
        Next j

        ' index of the previous iteration's scale
        k = d.Rob.iter - 1
        If k < 0 Then k = 0

        ' sums of weights
        SumWeightsOld = 0.0#
        S_X = 0.0#

        ' These arrays are indexed by the source row IRow, not by RowNumber, so they are sized to
        ' the total row count.
        ReDim Resid_array(d.NumRows.Total)
        ReDim u_array(d.NumRows.Total)
        ReDim Skip_array(d.NumRows.Total)

        ' compute residuals and robust weights
        For RowNumber = 1 To d.NumRows.Used

            IRow = d.A.Row(RowNumber)

            If RowNumber Mod 100 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(e.RichTextBox_Notes, StringTable2.GetText(268331) & IRow)
            End If

            ' get weight, xs, yvalue, and yvar
            ObservationLoader.LoadObservation(IRow, d, Obs)

            ' scale u
            EpsValue = d.Rob.MAD(k)
            If EpsValue < ReportSettings.Tolerance Then
                EpsValue = 1.0#
            End If
            w_f = 1.0#

            ' compute u
            u = RegressionEngine.ComputeResidual(IRow, k, d, Obs)
            ' The -1.7E+308 sentinel marks a row with no computable residual; such rows are left
            ' out of S_X and are never flagged in Skip_array.
            If u <> -1.7E+308 Then

                ' store residuals and scaled residual
                XWk = Obs.Xd(d.MCY)
                ' This stores the response minus its residual, which is the base that the
                ' pseudo-observation is built on in the second pass.
                Resid_array(IRow) = XWk - u
                u_scaled = u / EpsValue
                delta_x = Math.Abs(u_scaled)

                Select Case d.Rob.RType
                    ' Example with C=4 and u_scaled=2: t=0.25, so W=0.75*(1-1.25)=-0.1875 and
                    ' psi=2*0.5625=1.125.
                    Case 1      ' bisquare
                        If delta_x <= d.Rob.C Then
                            MaxAbsU = u_scaled / d.Rob.C
                            MaxAbsU = MaxAbsU * MaxAbsU
                            W = (1.0# - MaxAbsU) * (1.0# - 5.0# * MaxAbsU)
                            u_array(IRow) = u_scaled * (1.0# - MaxAbsU) * (1.0# - MaxAbsU)
                        Else
                            W = 0.0#
                            u_array(IRow) = 0.0#
                        End If
                    ' This branch clips psi at plus or minus C and gives a derivative of 1 inside
                    ' the band and 0 outside. For example, with C=1.5 and u_scaled=-3, psi is -1.5
                    ' and W is 0.
                    Case 2
                        If delta_x <= d.Rob.C Then
                            W = 1.0#
                            u_array(IRow) = u_scaled
                        Else
                            W = 0.0#
                            If u_scaled >= 0.0# Then u_array(IRow) = d.Rob.C Else u_array(IRow) = -d.Rob.C
                        End If
                End Select
                Skip_array(IRow) = 1

                SumWeightsOld = SumWeightsOld + W * Obs.Weight
                S_X = S_X + Obs.Weight

            End If
        Next

        If S_X > 0# Then
            ' A is the observation-weighted mean of the psi derivatives; it falls back to 1 when
            ' no row was usable.
            d.Rob.A = SumWeightsOld / S_X
        Else
            d.Rob.A = 1.0#
        End If

        ' find correction factor from average weight
        If d.Rob.A > 0.0# And S_X > 0.0# Then
            ' The parameter count includes the intercept unless NoInt is set. For example, with 3
            ' parameters, S_X=100 and A=0.8, Lambda is 1+0.03*0.25=1.0075.
            MaxPasses = d.NAX
            If d.Mdl.NoInt = 0 Then MaxPasses = MaxPasses + 1
            d.Rob.Lambda = 1.0# + (MaxPasses) / S_X * (1.0# - d.Rob.A) / d.Rob.A
        Else
            d.Rob.Lambda = 1.0#
        End If

        ' Compute the adjusted observations and assemble cross-product matrix
        If d.Rob.A > 0.0# Then
            ' This must be computed here, because the loop below reuses k as a column counter and
            ' would change which MAD(k) is read.
            lambda = d.Rob.Lambda * d.Rob.MAD(k) / d.Rob.A
        Else
            lambda = d.Rob.Lambda * d.Rob.MAD(k)
        End If

        For RowNumber = 1 To d.NumRows.Used

            IRow = d.A.Row(RowNumber)

            If Skip_array(IRow) = 1 Then

                If RowNumber Mod 100 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(e.RichTextBox_Notes, StringTable2.GetText(268331) & IRow)
                End If

                ' get weight, xs, yvalue, and yvar
                ObservationLoader.LoadObservation(IRow, d, Obs)
                XWk = Obs.Xd(d.MCY)
                ' The response becomes base + lambda*psi. Every other column keeps its loaded
                ' value.
                Obs.Xd(d.MCY) = Resid_array(IRow) + lambda * u_array(IRow)

                ' accumulate sums
                W = Obs.Weight
                d.N = d.N + 1
                SumWeightsOld = d.SumWeights
                d.SumWeights = d.SumWeights + W

                ' This is an incremental weighted update. For each column, delta moves the mean
                ' toward the new value, and the cross-product grows by the previous weight sum
                ' times delta times the deviation of column q from its mean. The mean of j is
                ' updated only after its inner loop, so each product pairs deviations from the
                ' means held before this row.
                For k = 1 To d.NAX1
                    j = d.i(k)
                    AX = Obs.Xd(j)

                    ' find min and max
                    If AX < d.Mat.MinHold(j) Then d.Mat.MinHold(j) = AX
                    If AX > d.Mat.MaxHold(j) Then d.Mat.MaxHold(j) = AX

                    ' Compute [x'][w][x]
                    delta_x = 0.0#
                    If d.N > 1 Then
                        If d.SumWeights > 0.0# Then
                            delta_x = W * (AX - d.Mat.Mean(j)) / d.SumWeights
                        End If
                        d.Si = SumWeightsOld * delta_x
                        For l = k To d.NAX1
                            q = d.i(l)
                            m = d.IR(q, j)
                            i = d.IC(q, j)
                            d.Mat.AX(m, i) = d.Mat.AX(m, i) + d.Si * (Obs.Xd(q) - d.Mat.Mean(q))
                        Next

                    ElseIf d.SumWeights > 0.0# Then
                        delta_x = W * (AX - d.Mat.Mean(j)) / d.SumWeights
                    End If

                    d.Mat.Mean(j) = d.Mat.Mean(j) + delta_x
                Next
            End If
        Next

        ' make sure done
        If d.N > 0 And d.SumWeights > 0.0# Then d.BuiltFlag = 1

        'Set degrees of freedom
        d.DFe = d.N + d.Mdl.NoInt - d.MC

    End Sub

End Module
End Namespace

' Computes the residual scale for the current robust pass. Residuals of every used row are taken
' under Rob.Beta at Rob.iter, and rows whose residual is the missing code are dropped. Order
' statistics of the sorted values then give the median, the quartiles, the limit at which
' ComputeRobustWeight changes rule, and the MAD that the next FitRobustWeighted pass divides by.
Imports BRAVATRO

Namespace Charting
Partial Module RegressionEngine
    Public Sub ComputeRobustScale(ByRef regression As Network.MRType, ByRef panel As PanelFrm)
        ' Both arrays are 1-based and hold C values at most; any positions above C are ignored.
        Dim ra(regression.Nobs) As Double
        Dim rr(regression.Nobs) As Double

        Dim ra1 As Double
        Dim C, j As Integer
        Dim obs_temp1 As StatisticalRecords.MLObsType
        Dim F As Double
        Dim j2 As Integer
        C = 0
        For j = 1 To regression.NumRows.Used
            'get data on row j and compute its residual F
            j2 = regression.A.Row(j)
            If j Mod 400 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(j2))
            End If
            F = ComputeResidual(j2, regression.Rob.iter, regression, obs_temp1)
            'F holds the missing value code if the row has any missing values in X or Y
            If F <> -1.7E+308 Then
                C = C + 1
                ra(C) = F
            End If
        Next j
        ' With no usable residual, Rob.FormError is set and none of the scale values for this pass
        ' are written.
        If C < 1 Then
            regression.Rob.FormError = StringTable2.GetText(1062515)
            Exit Sub
        End If
        RankUtilities.SortValues2(C, ra)
        ' Averaging the positions Int(C/2 + 0.75) and Int(C/2 + 1) gives the middle of the sorted
        ' values: for C = 5 both positions are 3, and for C = 4 they are 2 and 3.
        ra1 = (ra(CInt(Int((0.5 * C) + 0.75))) + ra(CInt(Int((0.5 * C) + 1.0#)))) / 2.0#
        ' rr keeps the absolute residuals, which are sorted separately for the final quartiles.
        For j = 1 To C
            rr(j) = Math.Abs(ra(j))
        Next j
        RankUtilities.SortValues2(C, rr)
        ' These quartiles are of the signed residuals and serve only the zero-MAD fallback below.
        ' The same fields are overwritten with absolute-residual figures at the end, so the order
        ' of these steps must stay. With C = 8 the lower quartile averages positions 2 and 3.
        regression.Rob.R25(regression.Rob.iter) = (ra(CInt(Int((0.25 * C) + 0.75))) + ra(CInt(Int((0.25 * C) + 1.0#)))) / 2.0#
        regression.Rob.R50(regression.Rob.iter) = (ra(CInt(Int((0.5 * C) + 0.75))) + ra(CInt(Int((0.5 * C) + 1.0#)))) / 2.0#
        regression.Rob.R75(regression.Rob.iter) = (ra(CInt(Int((0.75 * C) + 0.75))) + ra(CInt(Int((0.75 * C) + 1.0#)))) / 2.0#
        regression.Rob.R100(regression.Rob.iter) = ra(C)
        ' RType 0 sets the limit to |C| times pi, so C = 2 gives about 6.283; every other type
        ' uses |C|.
        Select Case regression.Rob.RType
            Case 0
                regression.Rob.RobustLimit(regression.Rob.iter) = Math.Abs(regression.Rob.C * 3.14159265358979)
            Case Else
                regression.Rob.RobustLimit(regression.Rob.iter) = Math.Abs(regression.Rob.C)
        End Select
        ' ra is reused to hold absolute deviations from the median computed above.
        For j = 1 To C
            ra(j) = Math.Abs(ra(j) - ra1)
        Next j
        RankUtilities.SortValues2(C, ra)
        regression.Rob.MAD(regression.Rob.iter) = (ra(CInt(Int((0.5 * C) + 0.75))) + ra(CInt(Int((0.5 * C) + 1.0#)))) / 2.0#
        ' A zero MAD falls back to half the spread between the signed lower and upper quartiles.
        If regression.Rob.MAD(regression.Rob.iter) = 0.0# Then
            regression.Rob.MAD(regression.Rob.iter) = (regression.Rob.R75(regression.Rob.iter) - regression.Rob.R25(regression.Rob.iter)) / 2.0#
        End If
        ' Dividing by Rob.Cs rescales the MAD, so a raw MAD of 1 with Cs 0.5 becomes 2.
        regression.Rob.MAD(regression.Rob.iter) = regression.Rob.MAD(regression.Rob.iter) / regression.Rob.Cs
        ' The final quartiles, and R100 as the largest value, describe the absolute residuals.
        regression.Rob.R25(regression.Rob.iter) = (rr(CInt(Int((0.25 * C) + 0.75))) + rr(CInt(Int((0.25 * C) + 1.0#)))) / 2.0#
        regression.Rob.R50(regression.Rob.iter) = (rr(CInt(Int((0.5 * C) + 0.75))) + rr(CInt(Int((0.5 * C) + 1.0#)))) / 2.0#
        regression.Rob.R75(regression.Rob.iter) = (rr(CInt(Int((0.75 * C) + 0.75))) + rr(CInt(Int((0.75 * C) + 1.0#)))) / 2.0#
        regression.Rob.R100(regression.Rob.iter) = rr(C)
    End Sub

End Module
End Namespace

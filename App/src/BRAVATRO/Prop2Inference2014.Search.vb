' ConfigureSearch fills the _options and _bootOptions settings from the first V2 entry of numbered
' rows in _cellRows. It works in three passes. First it switches on and sizes four cb_ search
' blocks, then switches off or marks as dropped the blocks whose input count exceeds a limit. Next
' it fills the bootstrap settings. Last it copies thresholds, model choices and labels into
' _options. The limit checks compare against MaxN values, and row 218 sets some of them earlier in
' the method, so the order of steps matters.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class Prop2Inference2014

    Private Sub ConfigureSearch()
        With _options
            ' A numeric condition is True when nonzero, so the block is switched on only when both
            ' factors are nonzero; a zero in either leaves cb_P1 as it was. Every block's NumBins
            ' comes from row 219, rounded by CInt.
            If ((.cw_Endogenous_1_Vars * .cw_Endogenous_1_NonmissingN)) Then
                .cb_P1.Active = 1
                .cb_P1.NumSteps = 5
                .cb_P1.NumBins = CInt(MathHelper.ReadDouble(_cellRows(219).V2(0)))
                .cb_P1.Reduct = 0.1
            End If
            If ((.cw_Endogenous_2_Vars * .cw_Endogenous_2_NonmissingN)) Then
                .cb_P2.Active = 1
                .cb_P2.NumSteps = 7
                .cb_P2.NumBins = CInt(MathHelper.ReadDouble(_cellRows(219).V2(0)))
                .cb_P2.Reduct = 0.1
            End If

            ' Row 218 supplies both the integer count and the MaxN limit of cb_P2 and cb_P2Pooled.
            ' CInt rounds halves to even, so 2.5 gives 2, while MaxN keeps the unrounded 2.5.
            .cw_N_Endogenous_2_Vars = CInt(MathHelper.ReadDouble(_cellRows(218).V2(0)))
            .cb_P2.MaxN = MathHelper.ReadDouble(_cellRows(218).V2(0))
            .cb_P2Pooled.MaxN = MathHelper.ReadDouble(_cellRows(218).V2(0))

            If ((.cw_Endogenous_1_Vars * .cw_Endogenous_1_Vrs_Active)) Then
                .cb_P1_p2aSt.Active = 1
                .cb_P1_p2aSt.NumSteps = 5
                .cb_P1_p2aSt.NumBins = CInt(MathHelper.ReadDouble(_cellRows(219).V2(0)))
                .cb_P1_p2aSt.Reduct = 0.1
            End If
            If ((.cw_Endogenous_2_Vars * .cw_Endogenous_2_Vrs_Active)) Then
                .cb_P2Pooled.Active = 1
                .cb_P2Pooled.NumSteps = 7
                .cb_P2Pooled.NumBins = CInt(MathHelper.ReadDouble(_cellRows(219).V2(0)))
                .cb_P2Pooled.Reduct = 0.1

            End If
            ' cb_P1.MaxN and cb_P1_p2aSt.MaxN are not assigned in this method, so these checks use
            ' whatever values those limits already hold.
            If ((.InputValues.cw_Endogenous_1_Vars_N1 > .cb_P1.MaxN)) Then
                .cw_Dropped_P1n = 1
                .cw_Active_P1n = 0
            End If
            If ((.InputValues.cw_Endogenous_1_Vars_N1 > .cw_N_Endogenous_2_Vars)) Then
                .cw_Dropped_P1 = 1
                .cw_Active_P1 = 0
            End If
            ' Exceeding this limit switches off cb_P1_p2aSt and cb_P2Pooled even if the steps
            ' above have just switched them on.
            If ((.InputValues.cw_Endogenous_1_Vars_N1 > .cb_P1_p2aSt.MaxN)) Then
                .cw_MI_p2a_P1 = 0
                .cb_P1_p2aSt.Active = 0
                .cb_P2Pooled.Active = 0

                .cw_Dropped_p2a = 1
            End If
        End With

        With _bootOptions
            RandomSource.SetSeed(_cellRows(35).V2(0), .Seed)

            Dim mcArgs As Object() = {_cellRows(22).V2(0)}
            Dim mcCopyBack As Boolean() = {True}
            ' Makes a late-bound call to a Math member whose name comes from the string table,
            ' with row 22's value as its only argument. The copy-back flag writes any change the
            ' call makes to that argument back into row 22.
            Dim mcResult As Object = CompilerServices.NewLateBinding.LateGet(Nothing, GetType(Math), StringTable2.GetText(166521), mcArgs, Nothing, Nothing, mcCopyBack)
            If mcCopyBack(0) Then _cellRows(22).V2(0) = mcArgs(0)
            .MCActive = CInt(mcResult)
            .MCIters = CInt(MathHelper.ReadDouble(_cellRows(33).V2(0)))

            .Active = _options.cw_Bootstrap
            ' Caps Azero at 1e-20. A tolerance of 1e-6 becomes 1e-20, while 1e-25 is kept.
            .Azero = ReportSettings.Tolerance
            If .Azero > 1.0E-20 Then .Azero = 1.0E-20

            .Nb = CInt(MathHelper.ReadDouble(_cellRows(23).V2(0)))
            .Redos = CInt(MathHelper.ReadDouble(_cellRows(24).V2(0)))
            ' Percentiles is one more than row 26's value, while CL_Type takes row 25 unchanged.
            .Percentiles = CInt(_cellRows(26).V2(0) + 1)
            .CL_Type = CInt(_cellRows(25).V2(0))

            .NAlphas = 1
            ' ReDim without Preserve replaces Alpha with a new array of indexes 0 and 1,
            ' discarding its earlier contents.
            ReDim .Alpha(1)
        End With

        With _options
            .cw_T = MathHelper.ReadDouble(_cellRows(28).V2(0))
            .cw_DF = MathHelper.ReadDouble(_cellRows(30).V2(0))

            .cw_Diff_N_P1_P2 = MathHelper.ReadDouble(_cellRows(31).V2(0))

            .cw_MI_N_ZPooled = MathHelper.ReadDouble(_cellRows(339).V2(0))
            .cw_N_diffP = MathHelper.ReadDouble(_cellRows(322).V2(0))
            .cw_N_diffseP = MathHelper.ReadDouble(_cellRows(332).V2(0))
            .cw_N_diffLCL = MathHelper.ReadDouble(_cellRows(302).V2(0))
            .cw_N_diffUCL = MathHelper.ReadDouble(_cellRows(304).V2(0))
            .cw_N_Zexact = MathHelper.ReadDouble(_cellRows(314).V2(0))
            .cw_N_P1successes = MathHelper.ReadDouble(_cellRows(369).V2(0))
            .cw_N_P2successes = MathHelper.ReadDouble(_cellRows(379).V2(0))
            .cw_MI_N_diffp = MathHelper.ReadDouble(_cellRows(389).V2(0))
            .cw_MI_N_diffp_p2a = MathHelper.ReadDouble(_cellRows(341).V2(0))
            .cw_N_power = MathHelper.ReadDouble(_cellRows(464).V2(0))
            .cw_N_zdifflist = MathHelper.ReadDouble(_cellRows(361).V2(0))

            .ce_N_Beta_mdes = MathHelper.ReadDouble(_cellRows(53).V2(0))

            ' Turns the value into a ratio above 1. The absolute value is taken, 0 or exactly 1
            ' become 1.01, and values below 1 are inverted. For example, -0.5 becomes 0.5 and then
            ' 2, and 3 stays 3.
            .ce_zValueForDiffLCL_p2a_tot = Math.Abs(MathHelper.ReadDouble(_cellRows(54).V2(0)))
            If .ce_zValueForDiffLCL_p2a_tot = 0# Or .ce_zValueForDiffLCL_p2a_tot = 1.0 Then .ce_zValueForDiffLCL_p2a_tot = 1.01
            If .ce_zValueForDiffLCL_p2a_tot < 1.0 Then .ce_zValueForDiffLCL_p2a_tot = 1 / .ce_zValueForDiffLCL_p2a_tot

            .ce_diffUCL_p2a_tot = Math.Abs(MathHelper.ReadDouble(_cellRows(55).V2(0)))
            If .ce_diffUCL_p2a_tot = 0# Or .ce_diffUCL_p2a_tot = 1.0 Then .ce_diffUCL_p2a_tot = 1.01
            If .ce_diffUCL_p2a_tot < 1.0 Then .ce_diffUCL_p2a_tot = 1 / .ce_diffUCL_p2a_tot

            ' A blank row 56 falls back to the negated ce_N_Beta_mdes. Otherwise the row's value
            ' is made negative.
            If Trim(_cellRows(56).V2(0)) <> "" Then
                .ce_negtzvalueObs = -Math.Abs(MathHelper.ReadDouble(_cellRows(56).V2(0)))
            Else
                .ce_negtzvalueObs = -.ce_N_Beta_mdes
            End If


            ' The ratio above is always greater than 1, so its reciprocal lies between 0 and 1. A
            ' supplied value of 0 or at least 1 is replaced by that reciprocal: 1.5 with a ratio
            ' of 2 gives 0.5.
            If Trim(_cellRows(57).V2(0)) <> "" Then
                .ce_LLpValue = Math.Abs(MathHelper.ReadDouble(_cellRows(57).V2(0)))
            Else
                If .ce_zValueForDiffLCL_p2a_tot > 0 Then .ce_LLpValue = 1 / .ce_zValueForDiffLCL_p2a_tot
            End If
            If .ce_LLpValue = 0# Or .ce_LLpValue >= 1.0 Then .ce_LLpValue = 1 / .ce_zValueForDiffLCL_p2a_tot

            ' Follows the same rules as ce_LLpValue, using ce_diffUCL_p2a_tot as the fallback
            ' ratio.
            If Trim(_cellRows(58).V2(0)) <> "" Then
                .ce_LUpValue = Math.Abs(MathHelper.ReadDouble(_cellRows(58).V2(0)))
            Else
                If .ce_diffUCL_p2a_tot > 0 Then .ce_LUpValue = 1 / .ce_diffUCL_p2a_tot
            End If
            If .ce_LUpValue = 0# Or .ce_LUpValue >= 1.0 Then .ce_LUpValue = 1 / .ce_diffUCL_p2a_tot

            With .cb_ReDo
                ' M1 uses row 219, the same value the search blocks use for NumBins.
                .M1 = CInt(MathHelper.ReadDouble(_cellRows(219).V2(0)))
            End With

            ' The model index is row 43's value plus one when row 91 is positive, and 0 otherwise.
            ' It is written to both _options and InputValues so that the two stay equal.
            If _cellRows(91).V2(0) > 0 Then
                .cw_Model_p1 = CInt(_cellRows(43).V2(0) + 1)
                .InputValues.cw_Model_p1 = CInt(_cellRows(43).V2(0) + 1)
            Else
                .cw_Model_p1 = 0
                .InputValues.cw_Model_p1 = 0
            End If
            .cw_Power2 = Math.Abs(MathHelper.ReadDouble(_cellRows(44).V2(0)))
            .InputValues.cw_Power2 = Math.Abs(MathHelper.ReadDouble(_cellRows(44).V2(0)))

            ' Each label is formatted with the current _rowIndex. Row 20 feeds both cw_AlphaLabel
            ' and cw_Independent_1_Var_label.
            .cw_Sample1Label = FormatHelpers.FormatNumber(_cellRows(457).V2(0), _rowIndex)
            .cw_Sample2Label = FormatHelpers.FormatNumber(_cellRows(456).V2(0), _rowIndex)

            .cw_AlphaLabel = FormatHelpers.FormatNumber(_cellRows(20).V2(0), _rowIndex)
            .cw_HA_alt = FormatHelpers.FormatNumber(_cellRows(7).V2(0), _rowIndex)
            .cw_Endogenous_1_Var_label = FormatHelpers.FormatNumber(_cellRows(19).V2(0), _rowIndex)
            .cw_Independent_1_Var_label = FormatHelpers.FormatNumber(_cellRows(20).V2(0), _rowIndex)
            .cw_P2Label = FormatHelpers.FormatNumber(_cellRows(15).V2(0), _rowIndex)

        End With

    End Sub

End Class
End Namespace

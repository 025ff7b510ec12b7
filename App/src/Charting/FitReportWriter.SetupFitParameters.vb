' Reads a curve-fit setup from the Cells collection into a CFitType record passed ByRef, ready for
' a fit to run. SetupFitParameters first calls ReadFormatsAndPercentiles, which must run first
' because it sets YVar and XVar, which the labels and row counts use. It then picks the inner
' functions from boolean cells, reads and range-checks the iteration controls, sizes the parameter
' arrays and counts observations. A failed check sets d.FormError and returns at once, leaving
' later fields unset, so callers should test FormError before using the record.
Namespace Charting
Partial Friend NotInheritable Class FitReportWriter

    Private Sub SetupFitParameters(ByRef d As CurveFit.CFitType)
        Call ReadFormatsAndPercentiles(d)
        d.FPT.YVar = d.YVar
        d.FPT.LabY = ExportHelpers.BuildLabel(d.VariableNames, 0.0#, 0, d.YVar)
        ' Transform number 6 is treated as raw y further down, so the transformed label is derived
        ' from LabY through FuncSym entry 6.
        d.FPT.YTransNo = 6
        d.FPT.LabTranY = FormatHelpers.ReplaceAllOccurrences(0, d.FuncSym(d.FPT.YTransNo), StringTable2.GetText(3920), d.FPT.LabY)
        d.FPT.XVar = d.XVar
        d.FPT.LabX = ExportHelpers.BuildLabel(d.VariableNames, 0.0#, 0, d.XVar)
        d.FPT.XTransNo = 6
        ' XTransNo is also 6, so the transformed x label is just the raw label.
        d.FPT.LabTranX = d.FPT.LabX
        d.FPT.ModelClass = 2
        ' ******************************************************************************************************************                                                       
        ' *
        ' *           Set initial values and arrays.
        ' *
        ' ******************************************************************************************************************
        d.FPT.InnLimit = 16
        d.FPT.InnNumerLimit = 8
        ' ReDim without Preserve clears earlier contents, and slots are used from index 1 to
        ' InnLimit, so element 0 is never filled.
        ReDim d.FPT.Add(d.FPT.InnLimit), d.FPT.Inn(d.FPT.InnLimit), d.FPT.Mult(d.FPT.InnLimit)
        Dim c, l, ID, i, Nvars As Integer
        ' Define the inner functions.                          
        c = 0
        ' Slots 1 to 8 are packed in the fixed order of cells 31, 32, 33, 29, 30, 27, 28, 26, and
        ' c counts the enabled ones. For example, if only cells 27 and 26 are true, Inn(1)=2 and
        ' Inn(2)=1, and slots 3 to 8 keep their default.
        If CBool(Cells(31).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 6
        End If
        If CBool(Cells(32).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 7
        End If
        If CBool(Cells(33).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 8
        End If
        If CBool(Cells(29).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 4
        End If
        If CBool(Cells(30).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 5
        End If
        If CBool(Cells(27).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 2
        End If
        If CBool(Cells(28).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 3
        End If
        If CBool(Cells(26).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 1
        End If
        ' Define the higher-order inner functions.
        c = 8
        ' This set always starts at slot 9, whatever the first set used, so eight enabled entries
        ' reach slot 16, which is InnLimit.
        If CBool(Cells(131).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 6
        End If
        If CBool(Cells(132).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 7
        End If
        If CBool(Cells(133).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 8
        End If
        If CBool(Cells(134).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 4
        End If
        If CBool(Cells(135).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 5
        End If
        If CBool(Cells(136).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 2
        End If
        If CBool(Cells(137).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 3
        End If
        If CBool(Cells(138).Values(0)) Then
            c += 1
            d.FPT.Inn(c) = 1
        End If
        ' Every slot gets an additive offset of 0 and a multiplier of 1, so each inner function
        ' starts unshifted and unscaled.
        For l = 1 To d.FPT.InnLimit ' initialize
            d.FPT.Add(l) = 0.0#
            d.FPT.Mult(l) = 1.0#
        Next
        d.FPT.Azero = MathHelper.ReadDouble(Cells(51).Values(0))
        If IsNumeric(Cells(71).Values(0)) Then
            d.ScaleFactor = MathHelper.ReadDouble(Cells(71).Values(0))
        Else
            ' If cell 71 is not numeric, the default is the square root of pi/2, about 1.2533.
            d.ScaleFactor = Math.Sqrt(Math.PI / 2)
        End If
        d.Lambda = MathHelper.ReadDouble(Cells(46).Values(0))
        d.LambdaIncrease = MathHelper.ReadDouble(Cells(47).Values(0))
        d.LambdaDecrease = MathHelper.ReadDouble(Cells(48).Values(0))
        d.NashPhi = MathHelper.ReadDouble(Cells(49).Values(0))
        ' The values are stored before they are checked. The checks run in the order Lambda,
        ' decrease, increase and NashPhi, and only the first failure's message is kept.
        If d.Lambda < 0.000000001 Or d.Lambda > 1000 Then
            d.FormError = ReportSettings.Messages(578)
            Exit Sub
        End If
        If d.LambdaDecrease < 0.000000001 Or d.LambdaDecrease > 1000 Then
            d.FormError = ReportSettings.Messages(579)
            Exit Sub
        End If
        If d.LambdaIncrease < 0.000000001 Or d.LambdaIncrease > 1000 Then
            d.FormError = ReportSettings.Messages(580)
            Exit Sub
        End If
        If d.NashPhi < 0 Or d.NashPhi > 100 Then
            d.FormError = ReportSettings.Messages(581)
            Exit Sub
        End If
        d.MaxIters = CInt(MathHelper.ReadDouble(Cells(50).Values(0)))
        d.ShowIters = CInt(Cells(56).Values(0))
        d.ShowRS = CInt(Cells(55).Values(0))
        d.ShowEstimation = CInt(Cells(53).Values(0))
        d.ShowHighPrecision = CInt(Cells(62).Values(0))
        d.ShowAOV = CInt(Cells(61).Values(0))
        d.ShowCorrs = CInt(Cells(57).Values(0))
        d.ShowResid = CInt(Cells(58).Values(0))
        d.FPT.Alpha = MathHelper.ReadDouble(Cells(54).Values(0))
        ' The confidence percentage becomes a tail fraction, so 95 gives (100-95)/100 = 0.05.
        d.FPT.Alpha = (100.0# - d.FPT.Alpha) / 100.0#
        d.ShowProbPlotRaw = CInt(Cells(91).Values(0))
        d.ShowFuncPlotRaw = CInt(Cells(107).Values(0))
        d.ShowResidPlotRaw = CInt(Cells(89).Values(0))
        d.FPT.NumFpts = CInt(MathHelper.ReadDouble(Cells(55).Values(0)))
        ' Because YTransNo was set to 6 above, this branch is taken and the transformed-scale
        ' plots are switched off.
        If d.FPT.YTransNo = 6 Then ' Raw y
            d.ShowProbPlotTrans = 0
            d.ShowResidPlotTrans = 0
            d.ShowFuncPlotTrans = 0
        End If
        d.FPT.NumParms = 0
        ' These arrays are sized by d.MaxBetas, which must already be set when this runs.
        ReDim d.FPT.Beta(d.MaxBetas), d.FBeta(d.MaxBetas), d.FPT.FixedBound(d.MaxBetas)
        d.NumVars = 2
        ReDim d.Vt(d.NumVars)
        d.Vt(1).VarNo = d.XVar
        d.Vt(2).VarNo = d.YVar
        ' NumObs is the highest last-filled row, up to ID, over Y and every variable in Vt. For
        ' example, if X ends at row 40 and Y at row 38, NumObs is 40.
        ID = ExportHelpers.GetLastDataRow()
        i = ExportHelpers.FindLastFilledRow(d.YVar, ID)
        For Nvars = 1 To d.NumVars
            l = ExportHelpers.FindLastFilledRow(d.Vt(Nvars).VarNo, ID)
            If l > i Then i = l
        Next
        ' This replaces the LabX built earlier, but LabTranX keeps that earlier value.
        d.FPT.LabX = ReportSettings.ColumnLabels(d.XVar)
        d.FPT.NumObs = i
        ' A fit needs at least two rows, so one or zero rows stop the setup with an error.
        If d.FPT.NumObs < 2 Then
            d.FormError = StringTable2.GetText(824025)
            Exit Sub
        End If
        ' Initialize iterations arrays.
        d.MaxIterLines = 50
        ' The iteration log holds 50 lines, and both counters are reset so each fit starts from
        ' zero.
        ReDim d.Iter(d.MaxIterLines)
        d.NumIterLines = 0
        d.Iteration = 0
    End Sub

    ''' <summary>
    ''' Fills the output formats, the Y and X variable numbers, and the z values used for percentile
    ''' plots and the lower and upper bounds.
    ''' </summary>
    Private Sub ReadFormatsAndPercentiles(ByRef d As CurveFit.CFitType)
        With d
            ' ******************************************************************************************************************
            ' *
            ' *  Get the variable numbers and variable names.
            ' *
            ' ******************************************************************************************************************
            .FmtY = FormatHelpers.GetNumberFormat(Cells(97).Values(0), d.Dbl)
            ' Each format comes from its own cell, with d.Dbl passed along to GetNumberFormat.
            .FmtX = FormatHelpers.GetNumberFormat(Cells(98).Values(0), d.Dbl)
            .FmtB = FormatHelpers.GetNumberFormat(Cells(99).Values(0), d.Dbl)
            .FmtSb = FormatHelpers.GetNumberFormat(Cells(100).Values(0), d.Dbl)
            .FmtR2 = FormatHelpers.GetNumberFormat(Cells(101).Values(0), d.Dbl)
            .FmtTS = FormatHelpers.GetNumberFormat(Cells(102).Values(0), d.Dbl)
            .FmtCI = FormatHelpers.GetNumberFormat(Cells(103).Values(0), d.Dbl)
            .FmtSS = FormatHelpers.GetNumberFormat(Cells(104).Values(0), d.Dbl)
            .FmtLm = FormatHelpers.GetNumberFormat(Cells(105).Values(0), d.Dbl)
            .FmtPr = FormatHelpers.GetNumberFormat(Cells(106).Values(0), d.Dbl)
            .FmtPct = FormatHelpers.GetNumberFormat(Cells(126).Values(0), d.Dbl)
            .VariableNames = CInt(Cells(52).Values(0))
            ' Y comes from cell 1 and X from cell 3.
            .YVar = ParserHelpers.ParseVariable(1, Cells(1).Values(0))
            .XVar = ParserHelpers.ParseVariable(1, Cells(3).Values(0))
        End With
        ' ******************************************************************************************************************
        ' *
        ' *  Get the percentiles and make z values for plots.
        ' *
        ' ******************************************************************************************************************
        d.NumPercentiles = LineParser.FU_ReadArrayFromString(1, CStr(Cells(66).Values(0)), d.Percentile, 0.00000000000001R, 99.999999999999R)
        ' FPT and FPTs get identical z arrays, with index 0 unused.
        ReDim d.FPT.Z(d.NumPercentiles), d.FPTs.Z(d.NumPercentiles)
        Dim c As Integer
        For c = 1 To d.NumPercentiles
            d.FPT.Z(c) = MathHelper2.NormalQuantile(d.Percentile(c) / 100.0#)
            d.FPTs.Z(c) = d.FPT.Z(c)
        Next
        ' Bounds are entered as percentages, so 2.5 becomes 0.025, which gives a Zlo of about
        ' -1.96. These bounds have no range check.
        d.FPT.AlphaL = MathHelper.ReadDouble(Cells(35).Values(0)) / 100.0#
        d.FPT.AlphaU = MathHelper.ReadDouble(Cells(36).Values(0)) / 100.0#
        d.FPT.Zlo = MathHelper2.NormalQuantile(d.FPT.AlphaL) ' Lower Z value.
        d.FPT.Zup = MathHelper2.NormalQuantile(d.FPT.AlphaU) ' Upper Z value.
        d.FPTs.Zlo = d.FPT.Zlo
        d.FPTs.Zup = d.FPT.Zup
    End Sub

End Class
End Namespace

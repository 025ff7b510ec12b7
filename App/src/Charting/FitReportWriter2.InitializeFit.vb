' Builds a curve-fit job record from numbered setting cells, for a model with numerator and
' denominator input lists. InitializeFit first calls LoadDisplayOptions, which sets the number
' formats, the X and Y variable numbers and the percentile and interval z-values. InitializeFit
' then fills the model inputs, the damping settings, the report switches and the observation count
' on the same ByRef record. When a check fails, it sets FormError and returns early, so the caller
' should test FormError before fitting.
Option Strict Off
Option Explicit On
Namespace Charting

    Partial Friend NotInheritable Class FitReportWriter2

        Private Sub InitializeFit(ByRef d As CurveFit.CFitType)

            ' This must run first, because the labels below read the YVar, XVar and VariableNames
            ' it sets.
            LoadDisplayOptions(d)

            d.FPT.YVar = d.YVar
            With d.FPT
                .LabY = ExportHelpers.BuildLabel(d.VariableNames, 0#, 0, d.YVar)
                ' Y and X are both given transform number 6; the X transformed label is just a
                ' copy of LabX, while the Y one is built from the function symbol for that number.
                .YTransNo = 6
                .LabTranY = FormatHelpers.ReplaceAllOccurrences(0, d.FuncSym(d.FPT.YTransNo), StringTable2.GetText(3920), d.FPT.LabY)
                .XVar = d.XVar
                .LabX = ExportHelpers.BuildLabel(d.VariableNames, 0#, 0, d.XVar)
                .XTransNo = 6
                .LabTranX = .LabX
            End With

            d.FPT.ModelClass = 2
            d.FPT.InnLimit = 16
            d.FPT.InnNumerLimit = 8
            ' Slots 1 to 8 of Inn hold numerator inputs and slots 9 to 16 hold denominator inputs;
            ' ReDim leaves unchecked slots at zero.
            ReDim d.FPT.Add(d.FPT.InnLimit)
            ReDim d.FPT.Inn(d.FPT.InnLimit)
            ReDim d.FPT.Mult(d.FPT.InnLimit)
            ' Each checked box takes the next free slot, so the inputs are packed with no gaps.
            ' For example, if only cells 31 and 26 are checked, Inn(1)=6, Inn(2)=1 and slots 3 to
            ' 8 stay 0.
            Dim Inx As Integer = 0
            'Numerator variables
            If _settingCells(31).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 6
            If _settingCells(32).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 7
            If _settingCells(33).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 8
            If _settingCells(29).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 4
            If _settingCells(30).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 5
            If _settingCells(27).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 2
            If _settingCells(28).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 3
            If _settingCells(26).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 1
            'Denominator variables
            Inx = 8
            If _settingCells(131).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 6
            If _settingCells(132).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 7
            If _settingCells(133).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 8
            If _settingCells(134).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 4
            If _settingCells(135).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 5
            If _settingCells(136).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 2
            If _settingCells(137).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 3
            If _settingCells(138).Values(0) Then Inx = Inx + 1 : d.FPT.Inn(Inx) = 1
            ' Every slot gets an additive offset of 0 and a multiplier of 1, including unused
            ' ones.
            For Inx = 1 To d.FPT.InnLimit : d.FPT.Add(Inx) = 0.0# : d.FPT.Mult(Inx) = 1.0# : Next Inx

            d.FPT.Azero = MathHelper.ReadDouble(_settingCells(51).Values(0))

            ' If the cell is not numeric, a fixed constant is used instead of the setting.
            If IsNumeric(_settingCells(71).Values(0)) Then d.ScaleFactor = MathHelper.ReadDouble(_settingCells(71).Values(0)) Else d.ScaleFactor = Math.Sqrt(1.570796326794895)

            'Nash
            d.Lambda = MathHelper.ReadDouble(_settingCells(46).Values(0))
            d.LambdaIncrease = MathHelper.ReadDouble(_settingCells(47).Values(0))
            d.LambdaDecrease = MathHelper.ReadDouble(_settingCells(48).Values(0))
            d.NashPhi = MathHelper.ReadDouble(_settingCells(49).Values(0))

            ' Each damping value must lie between 1e-9 and 1000, and NashPhi between 0 and 100.
            ' The first failure sets its own message and stops, leaving every later field unset.
            If d.Lambda < 1 / 1000000000.0# Or d.Lambda > 1000.0# Then d.FormError = ReportSettings.Messages(578) : Exit Sub
            If d.LambdaDecrease < 1 / 1000000000.0# Or d.LambdaDecrease > 1000.0# Then d.FormError = ReportSettings.Messages(579) : Exit Sub
            If d.LambdaIncrease < 1 / 1000000000.0# Or d.LambdaIncrease > 1000.0# Then d.FormError = ReportSettings.Messages(580) : Exit Sub
            If d.NashPhi < 0.0# Or d.NashPhi > 100.0# Then d.FormError = ReportSettings.Messages(581) : Exit Sub

            d.MaxIters = MathHelper.ReadDouble(_settingCells(50).Values(0))

            d.ShowIters = CInt(_settingCells(56).Values(0)) 'yes/no
            d.ShowRS = CInt(_settingCells(55).Values(0)) 'yes/no
            d.ShowEstimation = CInt(_settingCells(53).Values(0)) 'yes/no
            d.ShowHighPrecision = CInt(_settingCells(62).Values(0)) 'yes/no
            d.ShowAOV = CInt(_settingCells(61).Values(0)) 'yes/no
            d.ShowCorrs = CInt(_settingCells(57).Values(0)) 'yes/no
            d.ShowResid = CInt(_settingCells(58).Values(0)) 'yes/no
            d.FPT.Alpha = MathHelper.ReadDouble(_settingCells(54).Values(0))
            ' A confidence percentage becomes a tail fraction here: 95 gives (100-95)/100 = 0.05.
            d.FPT.Alpha = (100.0# - d.FPT.Alpha) / 100.0#

            d.ShowProbPlotRaw = CInt(_settingCells(91).Values(0)) 'Yes/No
            d.ShowFuncPlotRaw = CInt(_settingCells(107).Values(0)) 'Yes/No
            d.ShowResidPlotRaw = CInt(_settingCells(89).Values(0)) 'Yes/No
            d.FPT.NumFpts = MathHelper.ReadDouble(_settingCells(55).Values(0))

            ' YTransNo was set to 6 above, so this always clears the three transformed-plot
            ' switches.
            If d.FPT.YTransNo = 6 Then d.ShowProbPlotTrans = 0 : d.ShowResidPlotTrans = 0 : d.ShowFuncPlotTrans = 0

            d.FPT.NumParms = 0
            ' The parameter count starts at zero, and the Beta arrays are sized from MaxBetas as
            ' it stands on entry.
            ReDim d.FPT.Beta(d.MaxBetas) : ReDim d.FBeta(d.MaxBetas) : ReDim d.FPT.FixedBound(d.MaxBetas)
            d.NumVars = 2
            ReDim d.Vt(d.NumVars)

            d.Vt(1).VarNo = d.XVar
            d.Vt(2).VarNo = d.YVar

            ' NumObs becomes the largest last-filled row found among Y and every entry of Vt,
            ' searching up to the sheet's last data row.
            Dim Test As Integer = ExportHelpers.GetLastDataRow()
            Dim NumObs As Integer = ExportHelpers.FindLastFilledRow(d.YVar, Test)
            For Nx As Integer = 1 To d.NumVars
                Dim TestObs As Integer = ExportHelpers.FindLastFilledRow(d.Vt(Nx).VarNo, Test)
                If TestObs > NumObs Then NumObs = TestObs
            Next Nx
            ' This replaces the LabX built from VariableNames with the plain column label.
            d.FPT.LabX = ReportSettings.ColumnLabels(d.XVar)
            d.FPT.NumObs = NumObs

            ' Fewer than two observations stops setup with an error message.
            If d.FPT.NumObs < 2 Then d.FormError = StringTable2.GetText(824025) : Exit Sub

            d.MaxIterLines = 50
            ' The iteration log holds at most 50 lines, and both counters restart at zero for a
            ' new fit.
            ReDim d.Iter(d.MaxIterLines)
            d.NumIterLines = 0
            d.Iteration = 0

        End Sub
        Private Sub LoadDisplayOptions(ByRef d As CurveFit.CFitType)

            ' Every format uses the same Dbl value from the record, together with a per-quantity
            ' setting cell.
            d.FmtY = FormatHelpers.GetNumberFormat(_settingCells(97).Values(0), d.Dbl)
            d.FmtX = FormatHelpers.GetNumberFormat(_settingCells(98).Values(0), d.Dbl)

            d.FmtB = FormatHelpers.GetNumberFormat(_settingCells(99).Values(0), d.Dbl)
            d.FmtSb = FormatHelpers.GetNumberFormat(_settingCells(100).Values(0), d.Dbl)
            d.FmtR2 = FormatHelpers.GetNumberFormat(_settingCells(101).Values(0), d.Dbl)
            d.FmtTS = FormatHelpers.GetNumberFormat(_settingCells(102).Values(0), d.Dbl)
            d.FmtCI = FormatHelpers.GetNumberFormat(_settingCells(103).Values(0), d.Dbl)
            d.FmtSS = FormatHelpers.GetNumberFormat(_settingCells(104).Values(0), d.Dbl)
            d.FmtLm = FormatHelpers.GetNumberFormat(_settingCells(105).Values(0), d.Dbl)
            d.FmtPr = FormatHelpers.GetNumberFormat(_settingCells(106).Values(0), d.Dbl)
            d.FmtPct = FormatHelpers.GetNumberFormat(_settingCells(126).Values(0), d.Dbl)

            d.VariableNames = CInt(_settingCells(52).Values(0))
            d.YVar = ParserHelpers.ParseVariable(1, _settingCells(1).Values(0))
            d.XVar = ParserHelpers.ParseVariable(1, _settingCells(3).Values(0))

            ' The reader gets the bounds 1e-14 and 99.999999999999 and returns the count it stored
            ' in Percentile. The Z arrays are then sized to that count.
            d.NumPercentiles = LineParser.FU_ReadArrayFromString(1, _settingCells(66).Values(0), d.Percentile, 1.0E-14, 99.999999999999)
            ReDim d.FPT.Z(d.NumPercentiles) : ReDim d.FPTs.Z(d.NumPercentiles)
            ' Percentages are made into fractions before the quantile call, so 97.5 becomes 0.975.
            ' FPTs gets an identical copy of each Z.
            For Px As Integer = 1 To d.NumPercentiles : d.FPT.Z(Px) = MathHelper2.NormalQuantile(d.Percentile(Px) / 100.0#) : d.FPTs.Z(Px) = d.FPT.Z(Px) : Next

            ' The lower and upper interval limits are also entered as percentages and divided by
            ' 100, then turned into z-values that both FPT and FPTs share.
            d.FPT.AlphaL = MathHelper.ReadDouble(_settingCells(35).Values(0)) / 100.0#
            d.FPT.AlphaU = MathHelper.ReadDouble(_settingCells(36).Values(0)) / 100.0#
            d.FPT.Zlo = MathHelper2.NormalQuantile(d.FPT.AlphaL)
            d.FPT.Zup = MathHelper2.NormalQuantile(d.FPT.AlphaU)
            d.FPTs.Zlo = d.FPT.Zlo : d.FPTs.Zup = d.FPT.Zup

        End Sub

    End Class
End Namespace
